' Produces a PostScript file from an existing text file by printing it to a PostScript printer
' whose output goes to a file, by one of two routes. The Word overloads open the text in an
' automated Word instance, switch Word's active printer, print straight to the target path and
' switch back, closing and quitting whatever Word objects were created in Finally. The Notepad
' overloads instead change the Windows default printer, start the hidden pdfosend.exe helper with
' a tilde-separated argument naming the output path, then have Notepad print the file, restoring
' the saved default in Finally. Every overload rejects a missing text file first, deletes any
' existing output before printing, and calls WaitForFileCreation on the output path before
' returning.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.IO
Imports System
Imports System.Management
Imports ADODB
Partial Public NotInheritable Class CreatePDF

	''' <summary>
	''' Error number passed to every Err.Raise here, both for a missing text file and for a missing
	''' pdfosend.exe.
	''' </summary>
	''' <summary>
	''' Message raised when pdfosend.exe is in neither m_strWinSysDir nor m_strAppPath; the Notepad
	''' overloads start that helper before printing.
	''' </summary>

    ''' <summary>
    ''' Word route: prints strTextFile to the printer named by PrinterName(), writing the PostScript
    ''' to strPSFile.
    ''' </summary>
    Public Sub CreatePSfromTextFile(ByVal strPSFile As String, ByVal strTextFile As String)

        ' Checked before Word is started, so a bad path fails without launching Word; being
        ' outside the Try, this raise reaches the caller unwrapped.
        If Not File.Exists(strTextFile) Then
            Err.Raise(APP_ERROR, _
                      Assembly.GetExecutingAssembly().GetName().Name, _
                      "File " & strTextFile & " does not exist.")
            Exit Sub
        End If

        ' Declared As Object and called late-bound, which relies on Option Strict Off; an
        ' uninitialised Object is Nothing, so the Finally checks skip objects never created.
        Dim objDoc As Object
        Dim objWord As Object
        Dim strCurrentPrinter As String

        Try
            objWord = CreateObject("Word.Application")
            objDoc = objWord.Documents.Open(strTextFile)

            ' Alerts are set to 0 for the print and back to -1 afterwards, on the success path
            ' only.
            objWord.DisplayAlerts = 0

            ' Saves Word's own active printer for restoring; unlike the Notepad overloads, this
            ' route does not touch the Windows default.
            strCurrentPrinter = objWord.ActivePrinter
            objWord.ActivePrinter = PrinterName()

            ' Deleting earlier output first means a file at strPSFile after printing comes from
            ' this run.
            If File.Exists(strPSFile) = True Then Kill(strPSFile)
            ' OutputFileName sends the job to strPSFile instead of the device, and
            ' Background:=False makes PrintOut return only after Word has spooled it.
            objDoc.PrintOut(Outputfilename:=strPSFile, Background:=False)
            WaitForFileCreation(strPSFile)

            ' This restore sits inside Try, so it runs only when printing succeeded; after an
            ' exception Finally quits Word without it.
            objWord.ActivePrinter = strCurrentPrinter
            objWord.DisplayAlerts = -1

            objDoc.Content.Font.Reset()
        Catch ex As Exception
            ' The new message holds the full text of the original exception, stack trace included,
            ' and the original stays as InnerException.
            Throw New Exception(ex.ToString(), ex)
        Finally
            If Not objDoc Is Nothing Then
                ' Close(False) discards changes, so the Font.Reset above never reaches the text
                ' file.
                objDoc.Close(False)
                Marshal.ReleaseComObject(objDoc)
                objDoc = Nothing
            End If

            If Not objWord Is Nothing Then
                ' Quit ends the Word instance started here; ReleaseComObject then drops this
                ' code's COM reference to it.
                objWord.Quit()
                Marshal.ReleaseComObject(objWord)
                objWord = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same Word route, but a non-blank strDistiller names the printer.
    ''' </summary>
    Public Sub CreatePSfromTextFile(ByVal strPSFile As String, ByVal strTextFile As String, ByVal strDistiller As String)

        If Not File.Exists(strTextFile) Then
            Err.Raise(APP_ERROR, _
                      Assembly.GetExecutingAssembly().GetName().Name, _
                      "File " & strTextFile & " does not exist.")
            Exit Sub
        End If

        Dim objDoc As Object
        Dim objWord As Object
        Dim strCurrentPrinter As String

        Try
            objWord = CreateObject("Word.Application")
            objDoc = objWord.Documents.Open(strTextFile)

            objWord.DisplayAlerts = 0

            strCurrentPrinter = objWord.ActivePrinter
            ' Trim and Len treat Nothing as empty, so Nothing, "" or "   " all fall back to
            ' PrinterName().
            If Len(Trim(strDistiller)) <> 0 Then
                objWord.ActivePrinter = strDistiller
            Else
                objWord.ActivePrinter = PrinterName()
            End If

            If File.Exists(strPSFile) = True Then Kill(strPSFile)
            objDoc.PrintOut(Outputfilename:=strPSFile, Background:=False)
            WaitForFileCreation(strPSFile)

            objWord.ActivePrinter = strCurrentPrinter
            objWord.DisplayAlerts = -1

            objDoc.Content.Font.Reset()
        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            If Not objDoc Is Nothing Then
                objDoc.Close(False)
                Marshal.ReleaseComObject(objDoc)
                objDoc = Nothing
            End If

            If Not objWord Is Nothing Then
                objWord.Quit()
                Marshal.ReleaseComObject(objWord)
                objWord = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Word route that always selects the fixed PRINT_DRIVER name.
    ''' </summary>
    Public Sub G_CreatePSfromTextFile(ByVal strPSFile As String, ByVal strTextFile As String)

        If Not File.Exists(strTextFile) Then
            Err.Raise(APP_ERROR, _
                      Assembly.GetExecutingAssembly().GetName().Name, _
                      "File " & strTextFile & " does not exist.")
            Exit Sub
        End If

        Dim objDoc As Object
        Dim objWord As Object
        Dim strCurrentPrinter As String

        Try
            objWord = CreateObject("Word.Application")
            objDoc = objWord.Documents.Open(strTextFile)

            objWord.DisplayAlerts = 0

            strCurrentPrinter = objWord.ActivePrinter
            objWord.ActivePrinter = PRINT_DRIVER

            If File.Exists(strPSFile) = True Then Kill(strPSFile)
            objDoc.PrintOut(Outputfilename:=strPSFile, Background:=False)
            WaitForFileCreation(strPSFile)

            objWord.ActivePrinter = strCurrentPrinter
            objWord.DisplayAlerts = -1

            objDoc.Content.Font.Reset()
        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            If Not objDoc Is Nothing Then
                objDoc.Close(False)
                Marshal.ReleaseComObject(objDoc)
                objDoc = Nothing
            End If

            If Not objWord Is Nothing Then
                objWord.Quit()
                Marshal.ReleaseComObject(objWord)
                objWord = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Word route that uses strPrinter when given, otherwise PRINT_DRIVER.
    ''' </summary>
    Public Sub G_CreatePSfromTextFile(ByVal strPSFile As String, _
                                      ByVal strTextFile As String, _
                                      ByVal strPrinter As String)
        If Not File.Exists(strTextFile) Then
            Err.Raise(APP_ERROR, _
                      Assembly.GetExecutingAssembly().GetName().Name, _
                      "File " & strTextFile & " does not exist.")
            Exit Sub
        End If

        Dim objDoc As Object
        Dim objWord As Object
        Dim strCurrentPrinter As String

        Try
            objWord = CreateObject("Word.Application")
            objDoc = objWord.Documents.Open(strTextFile)

            objWord.DisplayAlerts = 0

            strCurrentPrinter = objWord.ActivePrinter
            ' Example: strPrinter "  " trims to "", Len is 0, so PRINT_DRIVER is selected.
            If Len(Trim(strPrinter)) <> 0 Then
                objWord.ActivePrinter = strPrinter
            Else
                objWord.ActivePrinter = PRINT_DRIVER
            End If

            If File.Exists(strPSFile) = True Then Kill(strPSFile)
            objDoc.PrintOut(Outputfilename:=strPSFile, Background:=False)
            WaitForFileCreation(strPSFile)

            objWord.ActivePrinter = strCurrentPrinter
            objWord.DisplayAlerts = -1

            objDoc.Content.Font.Reset()
        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            If Not objDoc Is Nothing Then
                objDoc.Close(False)
                Marshal.ReleaseComObject(objDoc)
                objDoc = Nothing
            End If

            If Not objWord Is Nothing Then
                objWord.Quit()
                Marshal.ReleaseComObject(objWord)
                objWord = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Notepad route: makes the PrinterName() printer the Windows default, starts pdfosend.exe,
    ''' then has Notepad print the file.
    ''' </summary>
    Public Sub CreatePSfromTextFile2(ByVal strPSFile As String, ByVal strTextFile As String)

        If Not File.Exists(strTextFile) Then
            Err.Raise(APP_ERROR, _
                      Assembly.GetExecutingAssembly().GetName().Name, _
                      "File " & strTextFile & " does not exist.")
            Exit Sub
        End If

        Dim iret As Integer, strCurrentPrinter As String
        ' A new PrintDocument's settings start on the system default printer, so reading
        ' PrinterName captures the default that Finally restores.
        Dim objPS As New Drawing.Printing.PrintDocument

        Try
            strCurrentPrinter = objPS.PrinterSettings.PrinterName
            Dim strPSPrinter As String = PrinterName()
            ' Must come before Notepad starts, because notepad /p prints to the default printer.
            SetDefPrinter(strPSPrinter)

            If File.Exists(strPSFile) = True Then Kill(strPSFile)

            ' The helper starts hidden before Notepad and Shell does not wait for it; its argument
            ' is three tilde-terminated fields, e.g. strPSFile "a.ps" gives "save pdf file as~save
            ' pdf file as~a.ps~".
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                iret = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~save pdf file as~" & _
                strPSFile & "~", AppWinStyle.Hide, False)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                iret = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~save pdf file as~" & _
                strPSFile & "~", AppWinStyle.Hide, False)
            Else
                ' Inside Try this raise is caught below and rewrapped, and Finally still restores
                ' the default printer.
                Err.Raise(APP_ERROR, Nothing, PDFSEND_MSG)
            End If

            ' The text path is quoted so a path with spaces reaches Notepad as one argument; Shell
            ' returns without waiting for the print.
            iret = Shell("notepad.exe /p """ & strTextFile & """", AppWinStyle.Hide, False)
            ' Since neither Shell call waits, this call is what holds the method until the output
            ' path is handled.
            WaitForFileCreation(strPSFile)
        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            ' Runs on success and failure alike, putting back the default read at the start.
            SetDefPrinter(strCurrentPrinter)
        End Try

    End Sub

    ''' <summary>
    ''' As the two-argument Notepad overload, but a non-blank strDistiller becomes the default
    ''' printer; blank or Nothing falls back to PrinterName().
    ''' </summary>
    Public Sub CreatePSfromTextFile2(ByVal strPSFile As String, _
                                     ByVal strTextFile As String, _
                                     ByVal strDistiller As String)

        If Not File.Exists(strTextFile) Then
            Err.Raise(APP_ERROR, _
                      Assembly.GetExecutingAssembly().GetName().Name, _
                      "File " & strTextFile & " does not exist.")
            Exit Sub
        End If

        Dim iret As Integer, strCurrentPrinter As String
        Dim objPS As New Drawing.Printing.PrintDocument

        Try
            strCurrentPrinter = objPS.PrinterSettings.PrinterName
            ' Reassigning the ByVal parameter changes only the local copy, not the caller's
            ' string.
            If Len(Trim(strDistiller)) = 0 Then _
               strDistiller = PrinterName()
            SetDefPrinter(strDistiller)

            If File.Exists(strPSFile) = True Then Kill(strPSFile)

            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                iret = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~save pdf file as~" & _
                strPSFile & "~", AppWinStyle.Hide, False)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                iret = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~save pdf file as~" & _
                strPSFile & "~", AppWinStyle.Hide, False)
            Else
                Err.Raise(APP_ERROR, Nothing, PDFSEND_MSG)
            End If

            iret = Shell("notepad.exe /p """ & strTextFile & """", AppWinStyle.Hide, False)
            WaitForFileCreation(strPSFile)
        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            SetDefPrinter(strCurrentPrinter)
        End Try

    End Sub

    ''' <summary>
    ''' Adds strSaveWindowCaption, which replaces the second tilde field passed to pdfosend.exe.
    ''' </summary>
    Public Sub CreatePSfromTextFile2(ByVal strPSFile As String, _
                                     ByVal strTextFile As String, _
                                     ByVal strDistiller As String, _
                                     ByVal strSaveWindowCaption As String)

        If Not File.Exists(strTextFile) Then
            Err.Raise(APP_ERROR, _
                      Assembly.GetExecutingAssembly().GetName().Name, _
                      "File " & strTextFile & " does not exist.")
            Exit Sub
        End If

        Dim iret As Integer, strCurrentPrinter As String
        Dim objPS As New Drawing.Printing.PrintDocument

        Try
            strCurrentPrinter = objPS.PrinterSettings.PrinterName
            If Len(Trim(strDistiller)) = 0 Then _
               strDistiller = PrinterName()
            SetDefPrinter(strDistiller)

            If File.Exists(strPSFile) = True Then Kill(strPSFile)

            ' Example: a blank or Nothing caption becomes "save pdf file as", giving the same
            ' command as the three-argument overload; caption "Save As" with "a.ps" gives "save
            ' pdf file as~Save As~a.ps~".
            If Trim(strSaveWindowCaption) = "" Then _
               strSaveWindowCaption = "save pdf file as"
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                iret = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~" & _
                strSaveWindowCaption & "~" & strPSFile & "~", AppWinStyle.Hide, False)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                iret = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~" & _
                strSaveWindowCaption & "~" & strPSFile & "~", AppWinStyle.Hide, False)
            Else
                Err.Raise(APP_ERROR, Nothing, PDFSEND_MSG)
            End If

            ' Notepad prints to whatever is the default at this moment, which is strDistiller as
            ' set above.
            iret = Shell("notepad.exe /p """ & strTextFile & """", AppWinStyle.Hide, False)
            WaitForFileCreation(strPSFile)
        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            ' Restores the default captured before strDistiller was applied, whether or not
            ' printing succeeded.
            SetDefPrinter(strCurrentPrinter)
        End Try

    End Sub

End Class
