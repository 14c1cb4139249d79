' Converts a plain text file to a PDF by one of two routes. The G_CreatePDFfromTextFile overloads
' open the text in Word through late-bound COM and print it to a uniquely named .ps file in the
' temp path. They then wait for that file, shut Word down and pass the .ps path to BuildPDF. The
' CreatePDFfromText3 overloads instead swap the Windows default printer and launch pdfosend.exe
' twice to answer the save and security dialogs. They then have Notepad print the text file, wait
' for the PDF and put the old default printer back in a Finally block. Every entry point first
' raises APP_ERROR if the text file is missing, and any later failure is rethrown wrapped in a new
' Exception whose message is the full text of the original.
Imports System.IO
Imports System.Math
Imports System.Management
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Drawing.Printing

Partial Public NotInheritable Class CreatePDF

#Region "Constants & Fields"

    ''' <summary>
    ''' Message raised when pdfosend.exe is found in neither m_strWinSysDir nor m_strAppPath, the
    ''' only two folders the Notepad route looks in.
    ''' </summary>

#End Region

    '\\*!
    '\\ Document: G_CreatePDFfromTextFile
    '\\
    '\\ Overview:
    '\\
    '\\ This function creates a PDF from a text file by loading Word,
    '\\ printing the text file, then making the multi-step call to
    '\\ the *.ps file to a PDF.
    '\\
    '\\ MODULE_STATUS:
    '\\ PRODUCTION
    '\\
    '\\ KNOWN_BUGS:
    '\\ NONE
    '\\*!
    '----------------------------------------------------------------------------
    Public Sub G_CreatePDFfromTextFile( _
                ByVal strPDFFile As String, _
                ByVal strTextFile As String, _
                ByVal blnApplySecurity As Boolean)

        ' This check sits outside the Try, so the error reaches the caller as raised rather than
        ' wrapped, and Word is never started.
        If Not System.IO.File.Exists(strTextFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, _
            "File " & strTextFile & " does not exist.")
            Exit Sub
        End If

        Dim myWordApp As Object
        Dim myWordDocument As Object

        Try
            ' Late binding through CreateObject means every Word member used below is resolved at
            ' run time, so a misspelled member fails only when reached.
            myWordApp = CreateObject("Word.Application")
            myWordDocument = myWordApp.Documents.Open(strTextFile)

            ' 0 turns off Word's alert dialogs so nothing blocks the unattended print; -1 later
            ' turns all alerts back on.
            myWordApp.DisplayAlerts = 0

            ' The printer Word had active is kept so it can be put back after printing and before
            ' Word quits.
            Dim strCurPrinter As String = myWordApp.ActivePrinter
            myWordApp.ActivePrinter = PRINT_DRIVER

            Dim strOutputFile = TempFilePath

            ' The unique name is appended with no separator, so the TempFilePath value must end in
            ' a backslash: C:\Temp\ plus a name of ab12 gives C:\Temp\ab12.ps.
            strOutputFile = strOutputFile & UniqueFileName() & ".ps"

            ' If output *.ps file exists then kill it
            If File.Exists(strOutputFile) Then
                ' Removing any earlier file at this path means a file present after printing comes
                ' from this run.
                Kill(strOutputFile)
            End If

            ' Print contents of the text buffer to file
            myWordDocument.PrintOut(Outputfilename:=strOutputFile, _
                Background:=False)

            ' Check to see that *.ps file was generated
            WaitForFileCreation(strOutputFile)

            ' The printer and alert setting are restored only on the success path; if printing
            ' throws, the Finally block closes Word without restoring them.
            myWordApp.ActivePrinter = strCurPrinter
            myWordApp.DisplayAlerts = -1

            ' Reset and close Word document
            myWordDocument.Content.Font.Reset()
            ' False closes without saving, so Word never writes the reset font or anything else
            ' back to the source text file.
            myWordDocument.Close(False)
            ' Clearing the variable after release makes the Finally guard see Nothing, so the
            ' document is not closed a second time.
            Marshal.ReleaseComObject(myWordDocument)
            myWordDocument = Nothing

            ' Quit Word application
            myWordApp.Quit()
            ' Word is quit before BuildPDF runs, so a failure during conversion leaves no Word
            ' instance behind and the Finally guard is skipped.
            Marshal.ReleaseComObject(myWordApp)
            myWordApp = Nothing

            ' Convert the *.ps file to a PDF
            BuildPDF(strOutputFile, strPDFFile, "", blnApplySecurity, False, False)

        Catch ex As Exception
            ' Wraps every failure, Word COM errors and BuildPDF errors alike, with a message that
            ' is the inner exception's whole ToString text, stack trace included.
            Throw New Exception(ex.ToString(), ex)
        Finally
            ' Only a failure before the normal close leaves a live document here; it is discarded
            ' unsaved.
            If myWordDocument IsNot Nothing Then
                myWordDocument.Close(False)
                Marshal.ReleaseComObject(myWordDocument)
                myWordDocument = Nothing
            End If

            ' Quits Word on the failure path so no hidden Word instance is left running.
            If myWordApp IsNot Nothing Then
                myWordApp.Quit()
                Marshal.ReleaseComObject(myWordApp)
                myWordApp = Nothing
            End If
        End Try
    End Sub

    '\\*!
    '\\ Document: G_CreatePDFfromTextFile
    '\\
    '\\ Overview:
    '\\
    '\\ This function creates a PDF from a text file by loading Word,
    '\\ printing the text file, then making the multi-step call to
    '\\ the *.ps file to a PDF.
    '\\
    '\\ MODULE_STATUS:
    '\\ PRODUCTION
    '\\
    '\\ KNOWN_BUGS:
    '\\ NONE
    '\\*!
    '----------------------------------------------------------------------------
    Public Sub G_CreatePDFfromTextFile( _
                ByVal strPDFFile As String, _
                ByVal strTextFile As String, _
                ByVal blnApplySecurity As Boolean, _
                ByVal strPrinter As String)

        If Not System.IO.File.Exists(strTextFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, _
            "File " & strTextFile & " does not exist.")
            Exit Sub
        End If

        Dim myWordApp As Object
        Dim myWordDocument As Object

        Try
            myWordApp = CreateObject("Word.Application")
            myWordDocument = myWordApp.Documents.Open(strTextFile)

            myWordApp.DisplayAlerts = 0

            Dim strCurPrinter As String = myWordApp.ActivePrinter

            ' A blank or all-space name falls back to PRINT_DRIVER; for example, "  " trims to
            ' empty and selects the generic PostScript driver.
            If Trim(strPrinter) <> "" Then
                myWordApp.ActivePrinter = strPrinter
            Else
                myWordApp.ActivePrinter = PRINT_DRIVER
            End If

            Dim strOutputFile = TempFilePath

            strOutputFile = strOutputFile & UniqueFileName() & ".ps"

            ' If output *.ps file exists then kill it
            If File.Exists(strOutputFile) Then
                Kill(strOutputFile)
            End If

            ' Print contents of the text buffer to file
            myWordDocument.PrintOut(Outputfilename:=strOutputFile, _
                Background:=False)

            ' Check to see that *.ps file was generated
            WaitForFileCreation(strOutputFile)

            ' Puts back whatever printer was active before, regardless of which printer was chosen
            ' above.
            myWordApp.ActivePrinter = strCurPrinter
            myWordApp.DisplayAlerts = -1

            ' Reset and close Word document
            myWordDocument.Content.Font.Reset()
            myWordDocument.Close(False)
            Marshal.ReleaseComObject(myWordDocument)
            myWordDocument = Nothing

            ' Quit Word application
            myWordApp.Quit()
            Marshal.ReleaseComObject(myWordApp)
            myWordApp = Nothing

            ' Convert the *.ps file to a PDF
            BuildPDF(strOutputFile, strPDFFile, "", blnApplySecurity, False, False)

        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            If myWordDocument IsNot Nothing Then
                myWordDocument.Close(False)
                Marshal.ReleaseComObject(myWordDocument)
                myWordDocument = Nothing
            End If

            If myWordApp IsNot Nothing Then
                myWordApp.Quit()
                Marshal.ReleaseComObject(myWordApp)
                myWordApp = Nothing
            End If
        End Try
    End Sub

    '\\*!
    '\\ Document: G_CreatePDFfromTextFile
    '\\
    '\\ Overview:
    '\\
    '\\ This function creates a PDF from a text file by loading Word,
    '\\ printing the text file, then making the multi-step call to
    '\\ the *.ps file to a PDF.
    '\\
    '\\ MODULE_STATUS:
    '\\ PRODUCTION
    '\\
    '\\ KNOWN_BUGS:
    '\\ NONE
    '\\*!
    '----------------------------------------------------------------------------
    Public Sub G_CreatePDFfromTextFile( _
                ByVal strPDFFile As String, _
                ByVal strTextFile As String, _
                ByVal blnApplySecurity As Boolean, _
                ByVal strPrinter As String, _
                ByVal blnSpoolJobs As Boolean, _
                ByVal strJobOptionsFile As String)

        If Not System.IO.File.Exists(strTextFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, _
            "File " & strTextFile & " does not exist.")
            Exit Sub
        End If

        Dim myWordApp As Object
        Dim myWordDocument As Object

        Try
            myWordApp = CreateObject("Word.Application")
            myWordDocument = myWordApp.Documents.Open(strTextFile)

            myWordApp.DisplayAlerts = 0

            Dim strCurPrinter As String = myWordApp.ActivePrinter

            ' Printer selection matches the four-argument overload; the difference is that
            ' strJobOptionsFile and blnSpoolJobs go on to BuildPDF, where the other overloads pass
            ' an empty string and False.
            If Trim(strPrinter) <> "" Then
                myWordApp.ActivePrinter = strPrinter
            Else
                myWordApp.ActivePrinter = PRINT_DRIVER
            End If

            Dim strOutputFile = TempFilePath

            strOutputFile = strOutputFile & UniqueFileName() & ".ps"

            ' If output *.ps file exists then kill it
            If File.Exists(strOutputFile) Then
                Kill(strOutputFile)
            End If

            ' Print contents of the text buffer to file
            myWordDocument.PrintOut(Outputfilename:=strOutputFile, _
                Background:=False)

            ' Check to see that *.ps file was generated
            WaitForFileCreation(strOutputFile)

            myWordApp.ActivePrinter = strCurPrinter
            myWordApp.DisplayAlerts = -1

            ' Reset and close Word document
            myWordDocument.Content.Font.Reset()
            myWordDocument.Close(False)
            Marshal.ReleaseComObject(myWordDocument)
            myWordDocument = Nothing

            ' Quit Word application
            myWordApp.Quit()
            Marshal.ReleaseComObject(myWordApp)
            myWordApp = Nothing

            ' Convert the *.ps file to a PDF
            BuildPDF(strOutputFile, strPDFFile, strJobOptionsFile, blnApplySecurity, False, blnSpoolJobs)

        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            If myWordDocument IsNot Nothing Then
                myWordDocument.Close(False)
                Marshal.ReleaseComObject(myWordDocument)
                myWordDocument = Nothing
            End If

            If myWordApp IsNot Nothing Then
                myWordApp.Quit()
                Marshal.ReleaseComObject(myWordApp)
                myWordApp = Nothing
            End If
        End Try
    End Sub

    '\\*!
    '\\ Document: CreatePDFfromText3
    '\\
    '\\ Overview:
    '\\
    '\\ This function creates a PDF from a text file by printing it
    '\\ with Notepad to the PDF printer, while pdfosend.exe answers
    '\\ the save and security dialogs.
    '\\
    '\\ MODULE_STATUS:
    '\\ PRODUCTION
    '\\
    '\\ KNOWN_BUGS:
    '\\ NONE
    '\\*!
    '----------------------------------------------------------------------------
    Public Sub CreatePDFfromText3(ByVal strPDFFile As String, ByVal strTextFile As String)
        ' As in the Word route, the check is outside the Try, so a missing text file leaves the
        ' default printer untouched.
        If Not System.IO.File.Exists(strTextFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, _
            "File " & strTextFile & " does not exist.")
            Exit Sub
        End If

        Dim intReturn As Integer
        ' A new PrintDocument's PrinterSettings name the current Windows default printer, which is
        ' how the old default is captured for the Finally block.
        Dim objPrintDoc As New PrintDocument()
        Dim strResetPrinter As String

        Try
            ' Save current printer name.
            strResetPrinter = objPrintDoc.PrinterSettings.PrinterName

            ' Set default printer to Acrobat Distiller.
            SetDefPrinter(PrinterName())

            ' Delete PDF file if exists.
            If File.Exists(strPDFFile) Then
                ' Deleting an existing PDF first means a file present after the wait was written
                ' by this run.
                Kill(strPDFFile)
            End If

            ' Helpers must start before Notepad because notepad /p prints straight to the default
            ' printer set above and the dialogs appear during that print. The system folder copy
            ' is preferred over the one in m_strAppPath.
            If File.Exists(m_strWinSysDir & "\" & "pdfosend.exe") Then
                ' Start pdfosend.exe.
                intReturn = Shell(m_strWinSysDir & _
                                  "\" & _
                                  "pdfosend.exe" & _
                                  " save pdf file" & _
                                  " as~" & _
                                  "save pdf file as~" & _
                                  strPDFFile & _
                                  "~", vbHide)
                ' Shell returns once the process starts, so both helpers run side by side. The
                ' first gets save pdf file as~save pdf file as~ followed by the PDF path and ~,
                ' the second adobe pdf - security~adobe pdf - security~.
                intReturn = Shell(m_strWinSysDir & _
                                  "\" & _
                                  "pdfosend.exe" & _
                                  " adobe pdf - security~" & _
                                  "adobe pdf - security~", vbHide)
            ElseIf File.Exists(m_strAppPath & "\" & "pdfosend.exe") Then
                ' Start pdfosend.exe.
                intReturn = Shell(m_strAppPath & _
                                  "\" & _
                                  "pdfosend.exe" & _
                                  " save pdf file" & _
                                  " as~" & _
                                  "save pdf file as~" & _
                                  strPDFFile & _
                                  "~", vbHide)
                intReturn = Shell(m_strAppPath & _
                                  "\" & _
                                  "pdfosend.exe" & _
                                  " adobe pdf - security~" & _
                                  "adobe pdf - security~", vbHide)
            Else
                ' Raised inside the Try after the default printer has already changed, so it comes
                ' out wrapped at the Catch while Finally still restores the printer.
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            ' Execute Notepad to print text file.
            intReturn = Shell("notepad.exe /p" & " " & Chr(34) _
                                               & strTextFile _
                                               & Chr(34), vbHide)

            ' Check to see that pdf file was generated.
            WaitForFileCreation(strPDFFile)

        Catch ex As Exception
            ' Failures from Shell or WaitForFileCreation are wrapped here; the Finally below
            ' restores the default printer either way.
            Throw New Exception(ex.ToString(), ex)
        Finally
            ' Reset printer.
            SetDefPrinter(strResetPrinter)
        End Try
    End Sub

    '\\*!
    '\\ Document: CreatePDFfromText3
    '\\
    '\\ Overview:
    '\\
    '\\ This function creates a PDF from a text file by printing it
    '\\ with Notepad to the given PDF printer, while pdfosend.exe answers
    '\\ the save and security dialogs with the given window captions.
    '\\
    '\\ MODULE_STATUS:
    '\\ PRODUCTION
    '\\
    '\\ KNOWN_BUGS:
    '\\ NONE
    '\\*!
    '----------------------------------------------------------------------------
    Public Sub CreatePDFfromText3(ByVal strPDFFile As String, _
                                  ByVal strTextFile As String, _
                                  ByVal strDistiller As String, _
                                  ByVal blnCloseAcrobat As Boolean, _
                                  ByVal strSaveWindowCaption As String, _
                                  ByVal strSecurityWindowCaption As String)
        If Not System.IO.File.Exists(strTextFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, _
            "File " & strTextFile & " does not exist.")
            Exit Sub
        End If

        Dim intReturn As Integer
        Dim objPrintDoc As New PrintDocument()
        Dim strResetPrinter As String

        Try
            ' Save current printer name.
            strResetPrinter = objPrintDoc.PrinterSettings.PrinterName

            ' Set default printer to Acrobat Distiller.
            If Len(Trim(strDistiller)) <> 0 Then
                ' A non-blank strDistiller becomes the default printer; a blank or all-space value
                ' falls back to PrinterName(), as in the two-argument overload.
                SetDefPrinter(strDistiller)
            Else
                SetDefPrinter(PrinterName())
            End If

            ' Delete PDF file if exists.
            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            ' Blank captions fall back to the captions the two-argument overload always sends, so
            ' passing empty strings reproduces its behaviour.
            If Trim(strSaveWindowCaption) = "" Then
                strSaveWindowCaption = "save pdf file as"
            End If

            If Trim(strSecurityWindowCaption) = "" Then
                strSecurityWindowCaption = "adobe pdf - security"
            End If

            ' Each helper gets a fixed first field and the caller's caption as the second. With
            ' strSaveWindowCaption of Save As and strPDFFile of C:\out\a.pdf, the first command
            ' line ends in save pdf file as~Save As~C:\out\a.pdf~.
            If File.Exists(m_strWinSysDir & "\" & "pdfosend.exe") Then
                ' Start pdfosend.exe.
                intReturn = Shell(m_strWinSysDir & _
                                  "\" & _
                                  "pdfosend.exe" & _
                                  " save pdf file" & _
                                  " as~" & _
                                  strSaveWindowCaption & _
                                  "~" & _
                                  strPDFFile & _
                                  "~", vbHide)
                intReturn = Shell(m_strWinSysDir & _
                                  "\" & _
                                  "pdfosend.exe" & _
                                  " adobe pdf - security~" & _
                                  strSecurityWindowCaption & _
                                  "~", vbHide)
            ElseIf File.Exists(m_strAppPath & "\" & "pdfosend.exe") Then
                ' Start pdfosend.exe.
                intReturn = Shell(m_strAppPath & _
                                  "\" & _
                                  "pdfosend.exe" & _
                                  " save pdf file" & _
                                  " as~" & _
                                  strSaveWindowCaption & _
                                  "~" & _
                                  strPDFFile & _
                                  "~", vbHide)
                intReturn = Shell(m_strAppPath & _
                                  "\" & _
                                  "pdfosend.exe" & _
                                  " adobe pdf - security~" & _
                                  strSecurityWindowCaption & _
                                  "~", vbHide)
            Else
                ' Raised inside the Try, so it is wrapped at the Catch and the original default
                ' printer is put back by Finally.
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            ' Execute Notepad to print text file.
            intReturn = Shell("notepad.exe /p" & " " & Chr(34) _
                                               & strTextFile _
                                               & Chr(34), vbHide)

            ' Check to see that pdf file was generated.
            WaitForFileCreation(strPDFFile)

            ' Runs only after WaitForFileCreation returns; if the wait or any earlier step throws,
            ' CloseAcrobat is skipped.
            If blnCloseAcrobat Then
                CloseAcrobat()
            End If

        Catch ex As Exception
            ' Same wrapping as the other overloads; the printer captured in strResetPrinter is
            ' restored after this rethrow.
            Throw New Exception(ex.ToString(), ex)
        Finally
            ' Reset printer.
            SetDefPrinter(strResetPrinter)
        End Try
    End Sub

End Class
