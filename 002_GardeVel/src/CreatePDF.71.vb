' Converts a presentation file into a PDF by driving PowerPoint through late-bound COM calls. Each
' overload opens the presentation in a new PowerPoint instance and points its active printer at a
' PostScript printer. It then prints to a uniquely named .ps file under the temporary path, waits
' for that file, restores the previous printer and quits PowerPoint before handing the file to
' BuildPDF. The four overloads repeat this sequence and differ only in what they forward:
' security, a slide range, a chosen printer, spooling and a job options file. Any failure inside
' the Try is rethrown as a new Exception wrapping the original, after the Finally block has closed
' whatever COM objects are still held.
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class CreatePDF

    ''' <summary>Error number used to raise errors to the caller</summary>

#Region " CreatePDFfromPowerPoint() Overloaded Methods "

    ''' <summary>
    ''' Converts every slide: both print bounds are -1, and BuildPDF gets an empty job options
    ''' string with its three Boolean arguments all False.
    ''' </summary>
    Public Sub CreatePDFfromPowerPoint(ByVal strPDFFile As String, ByVal strPPDocument As String)

        ' Err.Raise throws at once, so a missing presentation is reported with the APP_ERROR
        ' number and the assembly name as source before any PowerPoint instance is started.
        If Not File.Exists(strPPDocument) Then

            ' Raise an error and exit the function
            Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                      "File " & strPPDocument & " does not exist.")

            Exit Sub

        End If

        ' Declared outside the Try so the Finally block can see them; the Finally tests each one
        ' for Nothing to learn whether it is still held.
        Dim objPP As Object, objPres As Object

        Try

            ' Create an instance of Powerpoint
            objPP = CreateObject("Powerpoint.Application")

            ' -1 is the COM value for true, so PowerPoint is made visible and then minimized on
            ' the next line.
            objPP.Visible = -1
            objPP.WindowState = 2 'ppWindowMinimized

            ' Attach to the selected PowerPoint presentation
            objPres = objPP.Presentations.Open(strPPDocument)

            ' Set print options
            objPres.PrintOptions.PrintInBackground = 0
            objPres.PrintOptions.PrintColorType = 1 'ppPrintBlackAndWhite = 1

            ' The user's current printer is saved here so it can be put back once the PostScript
            ' file has been printed.
            Dim strPrinter As String = objPres.PrintOptions.ActivePrinter

            ' Set the Acrobat Distiller as the active printer
            objPres.PrintOptions.ActivePrinter = PrinterName()

            ' Determine the PS file's path and name
            Dim strPSfilename As String = TempFilePath
            ' The temporary path is joined by plain concatenation, with no separator added here,
            ' then given a unique name and the .ps extension.
            strPSfilename = strPSfilename & UniqueFileName() & ".ps"

            ' A leftover file with the same name is removed first, so any file found after
            ' printing was written by this print job.
            If File.Exists(strPSfilename) Then

                ' Delete the PS file
                Kill(strPSfilename)

            End If

            ' Generate PS file
            objPres.PrintOut(PrintToFile:=strPSfilename, _
                             From:=-1, _
                             To:=-1)

            ' Wait until the PS file has been created
            WaitForFileCreation(strPSfilename)

            ' Restore the original active printer
            objPres.PrintOptions.ActivePrinter = strPrinter

            ' Close the Powerpoint file
            objPres.Close()
            ' Releasing and clearing each reference here, before BuildPDF runs, means PowerPoint
            ' has quit before the PDF is built, and the Finally block then finds Nothing and does
            ' not close or quit a second time.
            Marshal.ReleaseComObject(objPres)
            objPres = Nothing
            objPP.Quit()
            Marshal.ReleaseComObject(objPP)
            objPP = Nothing

            ' Generate an Acrobat file from the PS file
            BuildPDF(strPSfilename, strPDFFile, "", False, False, False)

        Catch excError As Exception

            ' Re-raise the error
            Throw New Exception(excError.ToString, excError)

        Finally

            ' On the success path both references are already Nothing, so these branches only run
            ' when an exception stopped the sequence with the presentation or application still
            ' open.
            If Not objPres Is Nothing Then

                objPres.Close()
                Marshal.ReleaseComObject(objPres)
                objPres = Nothing

            End If

            ' The application is quit after its presentation is closed, in the same order as in
            ' the Try block.
            If Not objPP Is Nothing Then

                objPP.Quit()
                Marshal.ReleaseComObject(objPP)
                objPP = Nothing

            End If

        End Try


    End Sub

    ''' <summary>
    ''' Same sequence as the two-argument overload, except that blnApplySecurity is forwarded to
    ''' BuildPDF; the whole presentation is still printed.
    ''' </summary>
    Public Sub CreatePDFfromPowerPoint(ByVal strPDFFile As String, _
                                       ByVal strPPDocument As String, _
                                       ByVal blnApplySecurity As Boolean)

        ' Checked before PowerPoint starts; Err.Raise throws, so nothing below runs for a missing
        ' file.
        If Not File.Exists(strPPDocument) Then

            ' Raise an error and exit the function
            Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                      "File " & strPPDocument & " does not exist.")

            Exit Sub

        End If

        Dim objPP As Object, objPres As Object

        Try

            ' Create an instance of Powerpoint
            objPP = CreateObject("Powerpoint.Application")

            objPP.Visible = -1
            objPP.WindowState = 2 'ppWindowMinimized

            ' Attach to the selected PowerPoint presentation
            objPres = objPP.Presentations.Open(strPPDocument)

            ' Set print options
            objPres.PrintOptions.PrintInBackground = 0
            objPres.PrintOptions.PrintColorType = 1 'ppPrintBlackAndWhite = 1

            ' Kept so the user's printer choice can be restored after the PostScript output is
            ' written.
            Dim strPrinter As String = objPres.PrintOptions.ActivePrinter

            ' Set the Acrobat Distiller as the active printer
            objPres.PrintOptions.ActivePrinter = PrinterName()

            ' Determine the PS file's path and name
            Dim strPSfilename As String = TempFilePath
            strPSfilename = strPSfilename & UniqueFileName() & ".ps"

            ' A stale .ps file of the same name is deleted so the wait below sees only the new
            ' output.
            If File.Exists(strPSfilename) Then

                ' Delete the PS file
                Kill(strPSfilename)

            End If

            ' Generate PS file
            objPres.PrintOut(PrintToFile:=strPSfilename, _
                             From:=-1, _
                             To:=-1)

            ' Wait until the PS file has been created
            WaitForFileCreation(strPSfilename)

            ' Restore the original active printer
            objPres.PrintOptions.ActivePrinter = strPrinter

            ' Close the Powerpoint file
            objPres.Close()
            ' Released here before BuildPDF; clearing each reference to Nothing keeps the Finally
            ' block from repeating Close and Quit.
            Marshal.ReleaseComObject(objPres)
            objPres = Nothing
            objPP.Quit()
            Marshal.ReleaseComObject(objPP)
            objPP = Nothing

            ' Generate an Acrobat file from the PS file
            BuildPDF(strPSfilename, strPDFFile, "", blnApplySecurity, False, False)

        Catch excError As Exception

            ' Re-raise the error
            Throw New Exception(excError.ToString, excError)

        Finally

            ' Reached with a live presentation only when an exception was thrown before the
            ' release in the Try block.
            If Not objPres Is Nothing Then

                objPres.Close()
                Marshal.ReleaseComObject(objPres)
                objPres = Nothing

            End If

            If Not objPP Is Nothing Then

                objPP.Quit()
                Marshal.ReleaseComObject(objPP)
                objPP = Nothing

            End If

        End Try


    End Sub

    ''' <summary>
    ''' Prints only a slide range: any bound below 1 is sent to PrintOut as -1, the value the
    ''' shorter overloads pass for both bounds. For example, a start of 0 and an end of 5 give From
    ''' -1 and To 5, while 3 and 7 are passed unchanged.
    ''' </summary>
    Public Sub CreatePDFfromPowerPoint(ByVal strPDFFile As String, _
                                       ByVal strPPDocument As String, _
                                       ByVal blnApplySecurity As Boolean, _
                                       ByVal lngStartSlide As Integer, _
                                       ByVal lngEndSlide As Integer)

        If Not File.Exists(strPPDocument) Then

            ' Raise an error and exit the function
            Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                      "File " & strPPDocument & " does not exist.")

            Exit Sub

        End If

        Dim objPP As Object, objPres As Object

        Try

            ' Create an instance of Powerpoint
            objPP = CreateObject("Powerpoint.Application")

            objPP.Visible = -1
            objPP.WindowState = 2 'ppWindowMinimized

            ' Attach to the selected PowerPoint presentation
            objPres = objPP.Presentations.Open(strPPDocument)

            ' Set print options
            objPres.PrintOptions.PrintInBackground = 0
            objPres.PrintOptions.PrintColorType = 1 'ppPrintBlackAndWhite = 1

            Dim strPrinter As String = objPres.PrintOptions.ActivePrinter

            ' Set the Acrobat Distiller as the active printer
            objPres.PrintOptions.ActivePrinter = PrinterName()

            ' Determine the PS file's path and name
            Dim strPSfilename As String = TempFilePath
            ' The range mapping in the PrintOut call below uses IIf, which evaluates both
            ' branches; both are plain integers, so this has no side effect.
            strPSfilename = strPSfilename & UniqueFileName() & ".ps"

            If File.Exists(strPSfilename) Then

                ' Delete the PS file
                Kill(strPSfilename)

            End If

            ' Generate PS file
            objPres.PrintOut(PrintToFile:=strPSfilename, _
                             From:=IIf(lngStartSlide < 1, -1, lngStartSlide), _
                             To:=IIf(lngEndSlide < 1, -1, lngEndSlide))

            ' Wait until the PS file has been created
            WaitForFileCreation(strPSfilename)

            ' Restore the original active printer
            objPres.PrintOptions.ActivePrinter = strPrinter

            ' Close the Powerpoint file
            objPres.Close()
            ' PowerPoint is shut down here, ahead of BuildPDF, and the cleared references tell the
            ' Finally block there is nothing left to close.
            Marshal.ReleaseComObject(objPres)
            objPres = Nothing
            objPP.Quit()
            Marshal.ReleaseComObject(objPP)
            objPP = Nothing

            ' Generate an Acrobat file from the PS file
            BuildPDF(strPSfilename, strPDFFile, "", blnApplySecurity, False, False)

        Catch excError As Exception

            ' Re-raise the error
            Throw New Exception(excError.ToString, excError)

        Finally

            ' Only runs for a presentation left open by an exception raised earlier in the Try
            ' block.
            If Not objPres Is Nothing Then

                objPres.Close()
                Marshal.ReleaseComObject(objPres)
                objPres = Nothing

            End If

            If Not objPP Is Nothing Then

                objPP.Quit()
                Marshal.ReleaseComObject(objPP)
                objPP = Nothing

            End If

        End Try


    End Sub

    ''' <summary>
    ''' Full overload: a non-blank strDistiller replaces the default PrinterName(), and
    ''' strJobOptionsFile and blnSpoolJobs are forwarded to BuildPDF with the security flag. Slide
    ''' bounds below 1 become -1, as in the range overload.
    ''' </summary>
    Public Sub CreatePDFfromPowerPoint(ByVal strPDFFile As String, _
                                       ByVal strPPDocument As String, _
                                       ByVal blnApplySecurity As Boolean, _
                                       ByVal lngStartSlide As Integer, _
                                       ByVal lngEndSlide As Integer, _
                                       ByVal strDistiller As String, _
                                       ByVal blnSpoolJobs As Boolean, _
                                       ByVal strJobOptionsFile As String)

        If Not File.Exists(strPPDocument) Then

            ' Raise an error and exit the function
            Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                      "File " & strPPDocument & " does not exist.")

            Exit Sub

        End If

        Dim objPP As Object, objPres As Object

        Try

            ' Create an instance of Powerpoint
            objPP = CreateObject("Powerpoint.Application")

            objPP.Visible = -1
            objPP.WindowState = 2 'ppWindowMinimized

            ' Attach to the selected PowerPoint presentation
            objPres = objPP.Presentations.Open(strPPDocument)

            ' Set print options
            objPres.PrintOptions.PrintInBackground = 0
            objPres.PrintOptions.PrintColorType = 1 'ppPrintBlackAndWhite = 1

            ' Saved before the printer is switched, whichever printer is chosen below, so the same
            ' original is restored afterwards.
            Dim strPrinter As String = objPres.PrintOptions.ActivePrinter

            ' Set the Acrobat Distiller as the active printer
            If Trim(strDistiller) <> "" Then

                ' Trim is used only for the test, so a name with surrounding spaces is passed as
                ' given; Nothing trims to an empty string and selects the default instead.
                objPres.PrintOptions.ActivePrinter = strDistiller

            Else

                ' Blank or whitespace-only input falls back to the printer the shorter overloads
                ' always use.
                objPres.PrintOptions.ActivePrinter = PrinterName()

            End If

            ' Determine the PS file's path and name
            Dim strPSfilename As String = TempFilePath
            ' Built the same way as in the other overloads, so the chosen printer does not change
            ' where the .ps file goes.
            strPSfilename = strPSfilename & UniqueFileName() & ".ps"

            If File.Exists(strPSfilename) Then

                ' Delete the PS file
                Kill(strPSfilename)

            End If

            ' Generate PS file
            objPres.PrintOut(PrintToFile:=strPSfilename, _
                             From:=IIf(lngStartSlide < 1, -1, lngStartSlide), _
                             To:=IIf(lngEndSlide < 1, -1, lngEndSlide))

            ' Wait until the PS file has been created
            WaitForFileCreation(strPSfilename)

            ' Restore the original active printer
            objPres.PrintOptions.ActivePrinter = strPrinter

            ' Close the Powerpoint file
            objPres.Close()
            ' PowerPoint is closed and released before BuildPDF, so the conversion step runs with
            ' no COM objects held.
            Marshal.ReleaseComObject(objPres)
            objPres = Nothing
            objPP.Quit()
            Marshal.ReleaseComObject(objPP)
            objPP = Nothing

            ' Generate an Acrobat file from the PS file
            BuildPDF(strPSfilename, strPDFFile, strJobOptionsFile, blnApplySecurity, False, blnSpoolJobs)

        Catch excError As Exception

            ' Re-raise the error
            Throw New Exception(excError.ToString, excError)

        Finally

            ' Cleanup for a presentation still open after a failure; on success the reference is
            ' already Nothing.
            If Not objPres Is Nothing Then

                objPres.Close()
                Marshal.ReleaseComObject(objPres)
                objPres = Nothing

            End If

            ' Quits the PowerPoint instance if an exception left it running, after the
            ' presentation above has been closed.
            If Not objPP Is Nothing Then

                objPP.Quit()
                Marshal.ReleaseComObject(objPP)
                objPP = Nothing

            End If

        End Try


    End Sub

#End Region

End Class
