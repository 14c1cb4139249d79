' Converts a presentation to PDF in two stages. It starts its own PowerPoint instance, opens the
' file and prints slides through a PostScript driver into a uniquely named temporary .ps file,
' then shuts PowerPoint down and hands that file to BuildPDF. The four overloads share this
' sequence and differ only in what they add: a security flag, a slide range, a printer name, and
' the spooling and job-options settings. Each call owns its PowerPoint instance and presentation,
' released inside the Try on success or in Finally after a failure. Option Strict is off because
' every PowerPoint call is late-bound through Object.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class CreatePDF
    ''' <summary>
    ''' Error number raised by every overload when the input presentation does not exist.
    ''' </summary>

    ''' <summary>
    ''' Simplest form: prints the whole presentation and passes no security, no job-options file and
    ''' no spooling to BuildPDF.
    ''' </summary>
    Public Sub G_CreatePDFfromPowerPoint(strPDFFile As String, strPPDocument As String)
        ' Checked before PowerPoint is started, so a missing file never creates a COM instance.
        If Not File.Exists(strPPDocument) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strPPDocument & " does not exist.")
            Exit Sub
        End If

        Dim objApp As Object = Nothing
        Dim objPresent As Object = Nothing
        Dim objPresentations As Object
        Dim strPrinter As String
        Dim strPSFile As String
        Try
            ' Late-bound creation of a new PowerPoint instance; both object variables start as
            ' Nothing so Finally can tell whether anything still needs closing.
            objApp = CreateObject("Powerpoint.Application")
            ' -1 is the Office true value, so the window is visible, though the next line
            ' minimizes it.
            objApp.Visible = -1
            objApp.WindowState = 2 'ppWindowMinimized

            objPresentations = objApp.Presentations
            objPresent = objPresentations.Open(strPPDocument)

            ' Background printing is turned off so PrintOut does its work in the foreground before
            ' returning.
            objPresent.PrintOptions.PrintInBackground = 0
            objPresent.PrintOptions.PrintColorType = 1 'ppPrintColor
            ' The active printer is saved here so it can be put back once printing to the
            ' PostScript driver is done.
            strPrinter = objPresent.PrintOptions.ActivePrinter
            objPresent.PrintOptions.ActivePrinter = PRINT_DRIVER

            strPSFile = TempFilePath
            strPSFile = strPSFile & UniqueFileName() & ".ps"
            ' A leftover file with the same name is deleted so the file found after printing comes
            ' from this run.
            If File.Exists(strPSFile) Then Kill(strPSFile)

            ' From and To of -1 print the whole presentation.
            objPresent.PrintOut(PrintToFile:=strPSFile, From:=-1, To:=-1)

            ' The printer is not restored and PowerPoint is not closed until this call returns.
            WaitForFileCreation(strPSFile)

            objPresent.PrintOptions.ActivePrinter = strPrinter
            objPresent.Close()
            ' The presentation is released here, before the application quits, and set to Nothing
            ' so Finally does not close it a second time.
            Marshal.ReleaseComObject(objPresent)
            objPresent = Nothing

            objApp.Quit()
            Marshal.ReleaseComObject(objApp)
            objApp = Nothing

            'Creating PDF from ps
            BuildPDF(strPSFile, strPDFFile, "", False, False, False)
        Catch ex As Exception
            ' Wraps the failure, using its full text as the message and keeping it as the inner
            ' exception; Finally still runs afterward.
            Throw New Exception(ex.ToString, ex)
        Finally
            ' A live object reaches this point only when an exception skipped the normal cleanup,
            ' for example a failing Open or PrintOut.
            If Not IsNothing(objPresent) Then
                objPresent.Close()
                Marshal.ReleaseComObject(objPresent)
                objPresent = Nothing
            End If
            If Not IsNothing(objApp) Then
                objApp.Quit()
                Marshal.ReleaseComObject(objApp)
                objApp = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as the two-argument form, except that blnApplySecurity is passed through to
    ''' BuildPDF.
    ''' </summary>
    Public Sub G_CreatePDFfromPowerPoint(strPDFFile As String, strPPDocument As String, blnApplySecurity As Boolean)
        If Not File.Exists(strPPDocument) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strPPDocument & " does not exist.")
            Exit Sub
        End If

        Dim objApp As Object = Nothing
        Dim objPresent As Object = Nothing
        Dim objPresentations As Object
        Dim strPrinter As String
        Dim strPSFile As String
        Try
            objApp = CreateObject("Powerpoint.Application")
            objApp.Visible = -1
            objApp.WindowState = 2 'ppWindowMinimized

            objPresentations = objApp.Presentations
            objPresent = objPresentations.Open(strPPDocument)

            objPresent.PrintOptions.PrintInBackground = 0
            objPresent.PrintOptions.PrintColorType = 1 'ppPrintColor
            strPrinter = objPresent.PrintOptions.ActivePrinter
            objPresent.PrintOptions.ActivePrinter = PRINT_DRIVER

            strPSFile = TempFilePath
            strPSFile = strPSFile & UniqueFileName() & ".ps"
            If File.Exists(strPSFile) Then Kill(strPSFile)

            objPresent.PrintOut(PrintToFile:=strPSFile, From:=-1, To:=-1)

            WaitForFileCreation(strPSFile)

            objPresent.PrintOptions.ActivePrinter = strPrinter
            objPresent.Close()
            Marshal.ReleaseComObject(objPresent)
            objPresent = Nothing

            objApp.Quit()
            Marshal.ReleaseComObject(objApp)
            objApp = Nothing

            'Creating PDF from ps
            BuildPDF(strPSFile, strPDFFile, "", blnApplySecurity, False, False)
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            If Not IsNothing(objPresent) Then
                objPresent.Close()
                Marshal.ReleaseComObject(objPresent)
                objPresent = Nothing
            End If
            If Not IsNothing(objApp) Then
                objApp.Quit()
                Marshal.ReleaseComObject(objApp)
                objApp = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds a slide range to the secured form; any bound below 1 becomes -1, the value the
    ''' overloads without a range pass.
    ''' </summary>
    Public Sub G_CreatePDFfromPowerPoint(strPDFFile As String, strPPDocument As String, blnApplySecurity As Boolean, lngStartSlide As Integer, lngEndSlide As Integer)
        If Not File.Exists(strPPDocument) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strPPDocument & " does not exist.")
            Exit Sub
        End If

        Dim objApp As Object = Nothing
        Dim objPresent As Object = Nothing
        Dim objPresentations As Object
        Dim strPrinter As String
        Dim strPSFile As String
        Try
            objApp = CreateObject("Powerpoint.Application")
            objApp.Visible = -1
            objApp.WindowState = 2 'ppWindowMinimized

            objPresentations = objApp.Presentations
            objPresent = objPresentations.Open(strPPDocument)

            objPresent.PrintOptions.PrintInBackground = 0
            objPresent.PrintOptions.PrintColorType = 1 'ppPrintColor
            strPrinter = objPresent.PrintOptions.ActivePrinter
            objPresent.PrintOptions.ActivePrinter = PRINT_DRIVER

            strPSFile = TempFilePath
            strPSFile = strPSFile & UniqueFileName() & ".ps"
            If File.Exists(strPSFile) Then Kill(strPSFile)

            ' Example: start 0 and end 5 give From -1 and To 5, while start 2 and end 4 give From
            ' 2 and To 4.
            objPresent.PrintOut(PrintToFile:=strPSFile,
                                From:=IIf(lngStartSlide < 1, -1, lngStartSlide),
                                To:=IIf(lngEndSlide < 1, -1, lngEndSlide))

            WaitForFileCreation(strPSFile)

            objPresent.PrintOptions.ActivePrinter = strPrinter
            objPresent.Close()
            Marshal.ReleaseComObject(objPresent)
            objPresent = Nothing

            objApp.Quit()
            Marshal.ReleaseComObject(objApp)
            objApp = Nothing

            'Creating PDF from ps
            BuildPDF(strPSFile, strPDFFile, "", blnApplySecurity, False, False)
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            If Not IsNothing(objPresent) Then
                objPresent.Close()
                Marshal.ReleaseComObject(objPresent)
                objPresent = Nothing
            End If
            If Not IsNothing(objApp) Then
                objApp.Quit()
                Marshal.ReleaseComObject(objApp)
                objApp = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Full form: the caller chooses the printer, and the job-options file and spooling flag are
    ''' passed to BuildPDF.
    ''' </summary>
    Public Sub G_CreatePDFfromPowerPoint(strPDFFile As String, strPPDocument As String, blnApplySecurity As Boolean,
                                         lngStartSlide As Integer, lngEndSlide As Integer,
                                         strPrinter As String, blnSpoolJobs As Boolean,
                                         strJobOptionsFile As String)
        If Not File.Exists(strPPDocument) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strPPDocument & " does not exist.")
            Exit Sub
        End If

        Dim objApp As Object = Nothing
        Dim objPresent As Object = Nothing
        Dim objPresentations As Object
        ' Kept apart from the strPrinter parameter: the parameter holds the caller's choice, and
        ' this holds the printer to restore.
        Dim strCurrentPrinter As String
        Dim strPSFile As String
        Try
            objApp = CreateObject("Powerpoint.Application")
            objApp.Visible = -1
            objApp.WindowState = 2 'ppWindowMinimized

            objPresentations = objApp.Presentations
            objPresent = objPresentations.Open(strPPDocument)

            objPresent.PrintOptions.PrintInBackground = 0
            objPresent.PrintOptions.PrintColorType = 1 'ppPrintColor
            strCurrentPrinter = objPresent.PrintOptions.ActivePrinter

            ' Because of Trim, an empty or whitespace-only name falls back to the PostScript
            ' driver; for example, "  " selects PRINT_DRIVER.
            If Trim(strPrinter) <> "" Then
                objPresent.PrintOptions.ActivePrinter = strPrinter
            Else
                objPresent.PrintOptions.ActivePrinter = PRINT_DRIVER
            End If

            strPSFile = TempFilePath
            strPSFile = strPSFile & UniqueFileName() & ".ps"
            If File.Exists(strPSFile) Then Kill(strPSFile)

            objPresent.PrintOut(PrintToFile:=strPSFile,
                                From:=IIf(lngStartSlide < 1, -1, lngStartSlide),
                                To:=IIf(lngEndSlide < 1, -1, lngEndSlide))

            WaitForFileCreation(strPSFile)

            ' Restores the printer read before the override, whichever printer was actually used.
            objPresent.PrintOptions.ActivePrinter = strCurrentPrinter
            objPresent.Close()
            Marshal.ReleaseComObject(objPresent)
            objPresent = Nothing

            ' PowerPoint is fully shut down before BuildPDF runs, so if BuildPDF throws, Finally
            ' finds both variables set to Nothing and does nothing.
            objApp.Quit()
            Marshal.ReleaseComObject(objApp)
            objApp = Nothing

            'Creating PDF from ps
            BuildPDF(strPSFile, strPDFFile, strJobOptionsFile, blnApplySecurity, False, blnSpoolJobs)
        Catch ex As Exception
            ' Same wrapping as the other overloads; the PowerPoint cleanup in Finally still runs.
            Throw New Exception(ex.ToString, ex)
        Finally
            If Not IsNothing(objPresent) Then
                objPresent.Close()
                Marshal.ReleaseComObject(objPresent)
                objPresent = Nothing
            End If
            If Not IsNothing(objApp) Then
                objApp.Quit()
                Marshal.ReleaseComObject(objApp)
                objApp = Nothing
            End If
        End Try
    End Sub
End Class
