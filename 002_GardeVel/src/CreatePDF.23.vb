' Turns word-processor files into PostScript by printing them from a hidden instance of Word, and
' finds text in a PDF with Acrobat. The three print methods share one sequence: check the source
' exists, start Word, save its active printer, open the document, silence alerts, choose a
' printer, delete any old output, print to file in the foreground, wait for the file, then restore
' the printer and alerts. Their Finally blocks close the document unsaved and quit Word.
' FindTextInPDF opens the PDF directly, or, when a password is given, drives Acrobat's open and
' password dialogs with the pdfosend.exe helper found through the two path fields.
Imports System.IO

Partial Public NotInheritable Class CreatePDF

#Region " Class Constants"
    ''' <summary>
    ''' Error number given to the Err.Raise calls here that report a missing file or a missing
    ''' helper.
    ''' </summary>
#End Region

#Region " Class Variables"
#End Region

#Region " Class Methods"
    '        Required Arguments
    '        strPSFile - PostScript output file name
    '        strMiscFile - Word DOC, Wordperfect WPD, Lotus WK* file. Note-Including extension for Word & Wordperfect files is necessary (.doc and .wpd)
    '        strDistiller - PostScript Distiller

    '        Purpose
    '        Print a document through Word to a PostScript file

    '        Dependencies
    '        PrinterName()
    '        WaitForFileCreation()
    Public Sub CreatePSfromMiscFile(ByVal strPSFile As String, ByVal strMiscFile As String, ByVal strDistiller As String)

        ' Checked before Word is started, so a missing source never launches Word; Err.Raise
        ' throws here.
        If Not File.Exists(strMiscFile) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strMiscFile & " does not exist.")
            Exit Sub
        End If

        Dim objMiscFile As Object
        Dim objWordApp As Object
        Dim strCurrentPrinter As String

        Try
            ' Late-bound, so every call starts a new Word instance, and the Finally block
            ' below quits it.
            objWordApp = CreateObject("Word.Application")
            ' Kept so the printer can be switched back once the print is done.
            strCurrentPrinter = objWordApp.ActivePrinter  ' Save current default printer
            objMiscFile = objWordApp.Documents.Open(strMiscFile)
            ' 0 turns Word's alerts off while printing, and -1 turns them back on further
            ' down.
            objWordApp.DisplayAlerts = 0
            ' A Nothing, empty or all-blank distiller falls back to whatever PrinterName
            ' returns.
            If Len(Trim$(strDistiller)) = 0 Then strDistiller = PrinterName()
            objWordApp.ActivePrinter = strDistiller
            ' Removing old output means the file waited for below can only be the one this
            ' print writes.
            If File.Exists(strPSFile) Then Kill(strPSFile)
            ' Background:=False makes Word finish the print before it returns. PrintToFile
            ' sends the driver's output to strPSFile, so the chosen printer decides what the
            ' file holds.
            objMiscFile.PrintOut(Outputfilename:=strPSFile, Background:=False, PrintToFile:=True)
            ' Must run before Word quits in Finally, so the print can finish writing the file.
            WaitForFileCreation(strPSFile)
            objWordApp.ActivePrinter = strCurrentPrinter
            objWordApp.DisplayAlerts = -1
        Catch Ex As Exception
            RestoreWordPrinter(objWordApp, strCurrentPrinter)
            ' Ex.ToString puts the original type and stack trace in the message, and Ex stays
            ' as InnerException.
            Throw New System.Exception(Ex.ToString, Ex)
        Finally
            ' The document is Nothing here when Documents.Open failed, so only opened
            ' documents are closed. Close(False) discards changes and ReleaseComObject drops
            ' the COM reference.
            If objMiscFile IsNot Nothing Then
                objMiscFile.Close(False)
                Marshal.ReleaseComObject(objMiscFile)
                objMiscFile = Nothing
            End If
            If objWordApp IsNot Nothing Then
                ' Quit comes after the document is closed, so Word has no open file left when
                ' it exits.
                objWordApp.Quit()
                Marshal.ReleaseComObject(objWordApp)
                objWordApp = Nothing
            End If
        End Try

    End Sub

    '        Required Arguments
    '        strPSFile - PostScript output file name
    '        strMiscFile - Word DOC, Wordperfect WPD, Lotus WK* file.

    '        Purpose
    '        Print a document through Word to a PostScript file using the generic PostScript printer

    '        Dependencies
    '        WaitForFileCreation()
    Public Sub G_CreatePSfromMiscFile(ByVal strPSFile As String, ByVal strMiscFile As String)

        If Not File.Exists(strMiscFile) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strMiscFile & " does not exist.")
            Exit Sub
        End If

        Dim objMiscFile As Object
        Dim objWordApp As Object
        Dim strCurrentPrinter As String
        Dim strPrinter As String

        Try
            objWordApp = CreateObject("Word.Application")
            strCurrentPrinter = objWordApp.ActivePrinter  ' Save current default printer
            objMiscFile = objWordApp.Documents.Open(strMiscFile)
            objWordApp.DisplayAlerts = 0
            ' This overload always prints through the generic PostScript driver.
            strPrinter = PRINT_DRIVER
            objWordApp.ActivePrinter = strPrinter
            If File.Exists(strPSFile) Then Kill(strPSFile)
            objMiscFile.PrintOut(Outputfilename:=strPSFile, Background:=False, PrintToFile:=True)
            WaitForFileCreation(strPSFile)
            objWordApp.ActivePrinter = strCurrentPrinter
            objWordApp.DisplayAlerts = -1
        Catch Ex As Exception
            RestoreWordPrinter(objWordApp, strCurrentPrinter)
            Throw New System.Exception(Ex.ToString, Ex)
        Finally
            If objMiscFile IsNot Nothing Then
                objMiscFile.Close(False)
                Marshal.ReleaseComObject(objMiscFile)
                objMiscFile = Nothing
            End If
            If objWordApp IsNot Nothing Then
                objWordApp.Quit()
                Marshal.ReleaseComObject(objWordApp)
                objWordApp = Nothing
            End If
        End Try

    End Sub

    '        Required Arguments
    '        strPSFile - PostScript output file name
    '        strMiscFile - Word DOC, Wordperfect WPD, Lotus WK* file.
    '        strPrinter - PostScript printer (generic PostScript printer if empty)

    '        Purpose
    '        Print a document through Word to a PostScript file

    '        Dependencies
    '        WaitForFileCreation()
    Public Sub G_CreatePSfromMiscFile(ByVal strPSFile As String, ByVal strMiscFile As String, ByVal strPrinter As String)

        If Not File.Exists(strMiscFile) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strMiscFile & " does not exist.")
            Exit Sub
        End If

        Dim objMiscFile As Object
        Dim objWordApp As Object
        Dim strCurrentPrinter As String

        Try
            objWordApp = CreateObject("Word.Application")
            strCurrentPrinter = objWordApp.ActivePrinter  ' Save current default printer
            objMiscFile = objWordApp.Documents.Open(strMiscFile)
            objWordApp.DisplayAlerts = 0
            ' Trim turns Nothing into an empty string, so a Nothing, empty or blank printer
            ' name picks the generic driver.
            If Trim(strPrinter) = "" Then strPrinter = PRINT_DRIVER
            objWordApp.ActivePrinter = strPrinter
            If File.Exists(strPSFile) Then Kill(strPSFile)
            objMiscFile.PrintOut(Outputfilename:=strPSFile, Background:=False, PrintToFile:=True)
            WaitForFileCreation(strPSFile)
            objWordApp.ActivePrinter = strCurrentPrinter
            objWordApp.DisplayAlerts = -1
        Catch Ex As Exception
            RestoreWordPrinter(objWordApp, strCurrentPrinter)
            Throw New System.Exception(Ex.ToString, Ex)
        Finally
            If objMiscFile IsNot Nothing Then
                objMiscFile.Close(False)
                Marshal.ReleaseComObject(objMiscFile)
                objMiscFile = Nothing
            End If
            If objWordApp IsNot Nothing Then
                objWordApp.Quit()
                Marshal.ReleaseComObject(objWordApp)
                objWordApp = Nothing
            End If
        End Try

    End Sub

    '        Required Arguments
    '        strPDFFile - PDF file name
    '        strText - text to search for in the PDF file.

    '        Optional Arguments
    '        blnCaseSensitive  - Search is case sensitive (default = False). 
    '        blnWholeWordsOnly - Whole words only (default False).
    '        strOpenPassword - User Password (default no password).
    '        strOpenWindowCaption - The caption of the Acrobat Window "open file" (default "open").
    '        PasswordWindowCaption - The caption of the Acrobat Window "Enter Password" (default "password").

    '        Purpose
    '        Find text in PDF.

    '        Dependencies
    '        AcrobatVersion()
    Public Sub FindTextInPDF(ByVal strPDFFile As String, ByVal strText As String, Optional ByVal blnCaseSensitive As Boolean = False, Optional ByVal blnWholeWordsOnly As Boolean = False, Optional ByVal strOpenPassword As String = "", Optional ByVal strOpenWindowCaption As String = "open", Optional ByVal strPasswordWindowCaption As String = "password")
        Dim intRet As Integer
        Dim blnOpenOK As Boolean
        Dim objPDFDoc, objAcrApp, objAcrAVDoc As Object
        Dim intErrNumber As Integer
        Dim strErrDescription As String

        If Not File.Exists(strPDFFile) = True Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If

        ' From here on, any error jumps to CPDF_Error, which shuts Acrobat down and raises
        ' again.
        On Error GoTo CPDF_Error

        ' Both objects are made up front. The password branch later replaces the PDDoc with
        ' the one from the active view.
        objAcrApp = CreateObject("AcroExch.App")
        objPDFDoc = CreateObject("AcroExch.PDDoc")

        ' The helper runs twice, hidden, with tilde-separated arguments: a command, a window
        ' caption and a value, the file name for "open" and the password for "password".
        If Not Trim$(strOpenPassword) = "" Then
            ' Shell does not wait for the helper, so both processes are already running when
            ' Acrobat's Open command runs below.
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                intRet = Shell(m_strWinSysDir & "\pdfosend.exe open~" & strOpenWindowCaption & "~" & strPDFFile & "~", AppWinStyle.Hide)
                intRet = Shell(m_strWinSysDir & "\pdfosend.exe password~" & strPasswordWindowCaption & "~" & strOpenPassword & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                intRet = Shell(m_strAppPath & "\pdfosend.exe open~" & strOpenWindowCaption & "~" & strPDFFile & "~", AppWinStyle.Hide)
                intRet = Shell(m_strAppPath & "\pdfosend.exe password~" & strPasswordWindowCaption & "~" & strOpenPassword & "~", AppWinStyle.Hide)
            Else
                ' This lands in CPDF_Error, which raises the error again with the assembly
                ' name as its source.
                Err.Raise(APP_ERROR, vbNullString, PDFSEND_MSG)
            End If

            ' Runs Acrobat's Open command, whose dialogs carry the captions passed to the
            ' helper.
            objAcrApp.MenuItemExecute("Open")
            objAcrAVDoc = CreateObject("AcroExch.AVDoc")
            objAcrAVDoc.Open(strPDFFile, "")
            ' The active view is taken as the document, and GetPDDoc gives the PDDoc used for
            ' the later Close.
            objAcrAVDoc = objAcrApp.GetActiveDoc
            objPDFDoc = objAcrAVDoc.GetPDDoc
            blnOpenOK = True
        Else
            intRet = objPDFDoc.Open(strPDFFile)
            blnOpenOK = (intRet <> 0)
            If blnOpenOK Then
                ' Val reads the leading number of the version text, so "6.0" gives 6 and takes
                ' this branch.
                If Val(AcrobatVersion()) > 5 Then
                    ' The view title is the file name after the last backslash. For
                    ' "C:\Docs\a.pdf", InStrRev gives 8 and Mid from 9 gives "a.pdf"; with no
                    ' backslash the whole path is used.
                    objAcrAVDoc = objPDFDoc.OpenAVDoc(Mid$(strPDFFile, InStrRev(strPDFFile, "\") + 1))
                Else
                    objAcrAVDoc = objPDFDoc.OpenAVDoc("")
                End If
            End If
        End If

        If blnOpenOK Then
            ' The arguments are the text, case sensitivity, whole words only, and True to
            ' start the search at the top of the document.
            If objAcrAVDoc.FindText(strText, blnCaseSensitive, blnWholeWordsOnly, True) Then
                ' On a match Acrobat is shown with the view left open at the found text, and
                ' only the PDDoc handle is closed.
                objAcrApp.Show()
                objPDFDoc.Close()
            Else
                ' With no match the view closes without saving and Acrobat exits.
                objAcrAVDoc.Close(True)
                objPDFDoc.Close()
                objAcrApp.Exit()
            End If
            ' Only the application object goes through ReleaseComObject; the view and document
            ' references are just set to Nothing.
            objAcrAVDoc = Nothing
            objPDFDoc = Nothing
            Marshal.ReleaseComObject(objAcrApp)
            objAcrApp = Nothing
        Else
            objPDFDoc = Nothing
            Marshal.ReleaseComObject(objAcrApp)
            objAcrApp = Nothing
            Err.Raise(APP_ERROR, vbNullString, "Can't open file " & strPDFFile & ".")
        End If
        ' Stops the success path from running on into the error handler below.
        Exit Sub

CPDF_Error:
        intErrNumber = Err.Number
        strErrDescription = Err.Description
        ' Resume Next lets every cleanup step run even when an earlier one fails or an object
        ' is Nothing.
        On Error Resume Next
        If Not objAcrAVDoc Is Nothing Then
            objAcrAVDoc.Close(True)
            objAcrAVDoc = Nothing
        End If
        If Not objPDFDoc Is Nothing Then
            objPDFDoc.Close()
            objPDFDoc = Nothing
        End If
        ' Exit closes Acrobat before its COM reference is released.
        If Not objAcrApp Is Nothing Then
            objAcrApp.Exit()
            Marshal.ReleaseComObject(objAcrApp)
            objAcrApp = Nothing
        End If
        ' Raises again with the saved Err number and description, using the assembly name as
        ' the source.
        Err.Raise(intErrNumber, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, strErrDescription)

    End Sub
#End Region

    ''' <summary>
    ''' Puts Word's saved printer back after a failed step; a failure here is ignored so the
    ''' original error is the one reported.
    ''' </summary>
    Private Shared Sub RestoreWordPrinter(ByVal objWordApp As Object, ByVal strPrinter As String)
        If objWordApp Is Nothing OrElse strPrinter Is Nothing Then Exit Sub
        Try
            objWordApp.ActivePrinter = strPrinter
        Catch
        End Try
    End Sub
End Class
