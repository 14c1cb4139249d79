' Converts office documents for PDF output by driving Word and Access through late-bound COM
' automation. Each Word overload opens the document, points Word's active printer at a PostScript
' printer, and prints to a uniquely named temporary .ps file. It then waits for that file with
' WaitForFileCreation, restores Word's printer and alert settings, and passes the file to
' BuildPDF. The Access routine stops at a PostScript file: it routes the report to the PostScript
' driver, starts the pdfosend.exe helper and opens the report for printing. The shared fields are
' read here and must already hold values before either path runs.
Imports System.IO
Imports System.Collections
Imports System.Reflection
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports System.Management
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class CreatePDF

#Region "Word"

    ''' <summary>
    ''' This overload always prints through PRINT_DRIVER and calls BuildPDF with no job options file
    ''' and spooling off.
    ''' </summary>
    Public Sub G_CreatePDFfromWord(ByVal strPDFFile As String, ByVal strWordDocument As String, ByVal strPassword As String, ByVal strWritePassword As String, ByVal strPages As String, ByVal blnApplySecurity As Boolean)
        '********************************************************************************************************
        'Purpose:       This method creates a PS file from a Word Document File and calls the BuildPDF()
        '               method to build the PDF file.
        'Inputs:        strPDFFile - PDF file name to be created
        '               strWordDocument - Path of the Word Document (.DOC) to be processed
        '               strPassword - Password to open the Word Document (can be left blank)
        '               strWritePassword - Password to edit the Word Document (can be left blank)
        '               strPages - Optional (Empty String or starting (x) and ending (y) page number)
        '               blnApplySecurity - Flag to determine if security or no security should be applied.
        'Outputs:       PDF file with optional password security settings.
        'Date/Time:     09/09/2008 - 4:27 PM
        '********************************************************************************************************
        If Not (File.Exists(strWordDocument)) Then
            ' The check comes before Word is started, so a missing file is reported without
            ' launching Word and without going through the Catch wrapper.
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strWordDocument & " does not exist.")
            Exit Sub
        End If

        Dim objWordDoc As Object = Nothing
        Dim objWordApp As Object = Nothing
        Dim strPSFile As String
        Dim strOldPrinter As String = Nothing

        Try

            ' Each call starts its own Word instance, and the Finally block quits it, so no
            ' running Word session is reused.
            objWordApp = CreateObject("Word.Application")
            ' Empty passwords are allowed, so unprotected documents open through the same call.
            objWordDoc = objWordApp.Documents.Open(strWordDocument, PasswordDocument:=strPassword, WritePasswordDocument:=strWritePassword)
            ' Setting DisplayAlerts to 0 suppresses Word dialogs that would otherwise block
            ' unattended automation. It is set back to -1 after printing.
            objWordApp.DisplayAlerts = 0

            ' The current printer is saved so Word's setting can be put back once the PostScript
            ' file exists.
            strOldPrinter = objWordApp.ActivePrinter
            objWordApp.ActivePrinter = PRINT_DRIVER
            ' The leftover file is deleted so that WaitForFileCreation can only see the file
            ' produced by this print job.
            strPSFile = TempFilePath & UniqueFileName() & ".ps"
            'Delete pre-existing PS file
            If (File.Exists(strPSFile)) Then Kill(strPSFile)

            ' Len returns a number, which converts to True when nonzero. An empty or all-blank
            ' strPages therefore prints the whole document, while "2-5" prints only pages 2
            ' through 5.
            If Len(Trim(strPages)) Then
                ' Range 4 tells Word to print the page list in Pages. Background:=False makes
                ' PrintOut finish spooling before it returns.
                objWordDoc.PrintOut(Outputfilename:=strPSFile, Range:=4, Pages:=strPages, Background:=False)
            Else
                objWordDoc.PrintOut(Outputfilename:=strPSFile, Background:=False)
            End If

            ' Printer settings are restored and BuildPDF is called only after the .ps file has
            ' been created.
            WaitForFileCreation(strPSFile)

            'Restore original printer/alerts settings
            objWordApp.ActivePrinter = strOldPrinter
            objWordApp.DisplayAlerts = -1

            ' Passes an empty job options path and turns the last BuildPDF flag (spooling) off.
            BuildPDF(strPSFile, strPDFFile, "", blnApplySecurity, False, False)

        Catch ex As Exception
            ' Rewraps the error with its full text, including the stack trace, as the message and
            ' keeps the original as InnerException. The Finally block still closes Word.
            Throw New Exception(ex.ToString, ex)
        Finally
            If (Not objWordDoc Is Nothing) Then
                ' Close(False) discards changes, so Word shows no save prompt before Quit.
                objWordDoc.Close(False)
                Marshal.ReleaseComObject(objWordDoc) : objWordDoc = Nothing
            End If

            If (Not objWordApp Is Nothing) Then
                If strOldPrinter IsNot Nothing Then objWordApp.ActivePrinter = strOldPrinter
                objWordApp.Quit()
                ' Releasing the COM reference lets the Word process end instead of lingering after
                ' Quit.
                Marshal.ReleaseComObject(objWordApp) : objWordApp = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as the first overload, except that the caller can choose the printer.
    ''' </summary>
    Public Sub G_CreatePDFfromWord(ByVal strPDFFile As String, ByVal strWordDocument As String, ByVal strPassword As String, ByVal strWritePassword As String, ByVal strPages As String, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String)
        '********************************************************************************************************
        'Purpose:       This method creates a PS file from a Word Document File and calls the BuildPDF()
        '               method to build the PDF file.
        'Inputs:        strPDFFile - PDF file name to be created
        '               strWordDocument - Path of the Word Document (.DOC) to be processed
        '               strPassword - Password to open the Word Document (can be left blank)
        '               strWritePassword - Password to edit the Word Document (can be left blank)
        '               strPages - Optional (Empty String or starting (x) and ending (y) page number)
        '               blnApplySecurity - Flag to determine if security or no security should be applied.
        '               strPrinter - Name of the printer object to use for printing
        'Outputs:       PDF file with optional password security settings.
        'Date/Time:     09/25/2008 - 1:30 PM
        '********************************************************************************************************
        If Not (File.Exists(strWordDocument)) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strWordDocument & " does not exist.")
            Exit Sub
        End If

        Dim objWordDoc As Object = Nothing
        Dim objWordApp As Object = Nothing
        Dim strPSFile As String
        Dim strOldPrinter As String = Nothing

        Try

            objWordApp = CreateObject("Word.Application")
            objWordDoc = objWordApp.Documents.Open(strWordDocument, PasswordDocument:=strPassword, WritePasswordDocument:=strWritePassword)
            objWordApp.DisplayAlerts = 0
            strOldPrinter = objWordApp.ActivePrinter
            ' A blank or whitespace-only strPrinter, such as "  ", falls back to PRINT_DRIVER.
            If Trim(strPrinter) <> "" Then
                objWordApp.ActivePrinter = strPrinter
            Else
                objWordApp.ActivePrinter = PRINT_DRIVER
            End If

            strPSFile = TempFilePath & UniqueFileName() & ".ps"
            'Delete pre-existing PS file
            If (File.Exists(strPSFile)) Then Kill(strPSFile)

            If Len(Trim(strPages)) Then
                objWordDoc.PrintOut(Outputfilename:=strPSFile, Range:=4, Pages:=strPages, Background:=False)
            Else
                objWordDoc.PrintOut(Outputfilename:=strPSFile, Background:=False)
            End If

            WaitForFileCreation(strPSFile)

            'Restore original printer/alerts settings
            objWordApp.ActivePrinter = strOldPrinter
            objWordApp.DisplayAlerts = -1

            ' Still no job options file and no spooling; only the printer choice differs from the
            ' first overload.
            BuildPDF(strPSFile, strPDFFile, "", blnApplySecurity, False, False)

        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            If (Not objWordDoc Is Nothing) Then
                objWordDoc.Close(False)
                Marshal.ReleaseComObject(objWordDoc) : objWordDoc = Nothing
            End If

            If (Not objWordApp Is Nothing) Then
                If strOldPrinter IsNot Nothing Then objWordApp.ActivePrinter = strOldPrinter
                objWordApp.Quit()
                Marshal.ReleaseComObject(objWordApp) : objWordApp = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Adds a spooling flag and a job options file, and passes both straight through to BuildPDF.
    ''' </summary>
    Public Sub G_CreatePDFfromWord(ByVal strPDFFile As String, ByVal strWordDocument As String, ByVal strPassword As String, ByVal strWritePassword As String, ByVal strPages As String, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String, ByVal blnSpoolJobs As Boolean, ByVal strJobOptionsFile As String)
        '********************************************************************************************************
        'Purpose:       This method creates a PS file from a Word Document File and calls the BuildPDF()
        '               method to build the PDF file.
        'Inputs:        strPDFFile - PDF file name to be created
        '               strWordDocument - Path of the Word Document (.DOC) to be processed
        '               strPassword - Password to open the Word Document (can be left blank)
        '               strWritePassword - Password to edit the Word Document (can be left blank)
        '               strPages - Optional (Empty String or starting (x) and ending (y) page number)
        '               blnApplySecurity - Flag to determine if security or no security should be applied.
        '               strPrinter - Name of the printer object to use for printing
        '               strJobOptionsFile - Path of file, previously saved, with Jobs’ Options Settings
        'Outputs:       PDF file with optional password security settings.
        'Date/Time:     09/25/2008 - 1:30 PM
        '********************************************************************************************************
        If Not (File.Exists(strWordDocument)) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strWordDocument & " does not exist.")
            Exit Sub
        End If

        Dim objWordDoc As Object = Nothing
        Dim objWordApp As Object = Nothing
        Dim strPSFile As String
        Dim strOldPrinter As String = Nothing

        Try

            objWordApp = CreateObject("Word.Application")
            objWordDoc = objWordApp.Documents.Open(strWordDocument, PasswordDocument:=strPassword, WritePasswordDocument:=strWritePassword)
            objWordApp.DisplayAlerts = 0
            strOldPrinter = objWordApp.ActivePrinter
            If Trim(strPrinter) <> "" Then
                objWordApp.ActivePrinter = strPrinter
            Else
                objWordApp.ActivePrinter = PRINT_DRIVER
            End If

            strPSFile = TempFilePath & UniqueFileName() & ".ps"
            'Delete pre-existing PS file
            If (File.Exists(strPSFile)) Then Kill(strPSFile)

            If Len(Trim(strPages)) Then
                objWordDoc.PrintOut(Outputfilename:=strPSFile, _
                                    Range:=4, _
                                    Pages:=strPages, _
                                    Background:=False)
            Else
                objWordDoc.PrintOut(Outputfilename:=strPSFile, _
                                    Background:=False)
            End If

            WaitForFileCreation(strPSFile)

            'Restore original printer/alerts settings
            objWordApp.ActivePrinter = strOldPrinter
            objWordApp.DisplayAlerts = -1

            ' Unlike the other overloads, this call forwards strJobOptionsFile and blnSpoolJobs to
            ' BuildPDF.
            BuildPDF(strPSFile, strPDFFile, strJobOptionsFile, blnApplySecurity, False, blnSpoolJobs)

        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            If (Not objWordDoc Is Nothing) Then
                objWordDoc.Close(False)
                Marshal.ReleaseComObject(objWordDoc) : objWordDoc = Nothing
            End If

            If (Not objWordApp Is Nothing) Then
                If strOldPrinter IsNot Nothing Then objWordApp.ActivePrinter = strOldPrinter
                objWordApp.Quit()
                Marshal.ReleaseComObject(objWordApp) : objWordApp = Nothing
            End If
        End Try

    End Sub

#End Region

#Region " Access "

    ''' <summary>
    ''' Prints a named report from an Access database to strPSFile through the PostScript driver
    ''' with the help of pdfosend.exe. No PDF is built here. Printer changes are undone and Access
    ''' is closed in Finally, even when an error occurs.
    ''' </summary>
    Public Sub G_CreatePSfromAccessReport(ByVal strPSFile As String, ByVal strDatabase As String, ByVal strReportName As String)
        '********************************************************************************************************
        'Purpose:       This method creates a PS file from an Access report stored in a Database
        'Inputs:        strPSFile - PS file name to be created
        '               strDatabase - Path of the Access database that holds the report
        '               strReportName - Name of the report in the database that will be converted to pdf
        'Outputs:       PS file
        'Date/Time:     09/09/2008 - 4:27 PM
        '********************************************************************************************************
        If Not (File.Exists(strDatabase)) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        Dim objAccessApp As Object = Nothing
        Dim intTaskID As Integer

        Try

            objAccessApp = CreateObject("Access.Application")

            ' Older Access versions change the Windows default printer, which Finally restores
            ' from m_strDefPrinter. Newer versions set the Printer property of the Access
            ' application instead.
            If m_AccVer < 10 Then
                SetDefPrinter(PRINT_DRIVER)
            Else
                objAccessApp.Printer = objAccessApp.Printers(PRINT_DRIVER)
            End If
            ' The database is opened only after the printer is chosen, so the report printed below
            ' goes to the PostScript driver.
            objAccessApp.OpenCurrentDatabase(filepath:=strDatabase)
            If (File.Exists(strPSFile)) Then Kill(strPSFile)

            ' The Windows system folder is searched before m_strAppPath. If the helper is in
            ' neither, the raised error goes to Catch, and Finally still restores the printer and
            ' quits Access.
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                ' The tilde-separated argument string carries strPSFile. Shell starts the hidden
                ' helper and returns without waiting, so the helper runs while the report prints
                ' below.
                intTaskID = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & strPSFile & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                intTaskID = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & strPSFile & "~", AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , "Error! Can't find file PDFOSEND.EXE. Please copy this file into the same path as PDFO.OCX or into your Window's System Directory.")
            End If

            ' View 0 prints the report directly. For version 10 and later, the fifth argument
            ' (WindowMode 1) keeps its window hidden.
            If m_AccVer > 9 Then
                objAccessApp.DoCmd.OpenReport(strReportName, 0, "", "", 1)
            Else
                objAccessApp.DoCmd.OpenReport(strReportName, 0, "", "")
            End If

            ' Closes the report object (type 3) without saving design changes (2), leaving the
            ' database open for the cleanup in Finally.
            objAccessApp.DoCmd.Close(3, strReportName, 2)

        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            ' Only the pre-10 path changed the system default printer, so only that path restores
            ' it.
            If m_AccVer < 10 Then
                SetDefPrinter(m_strDefPrinter)
            End If

            If (Not objAccessApp Is Nothing) Then
                ' The database is closed before Quit, and the COM reference is then released so
                ' the Access process can end.
                objAccessApp.CloseCurrentDatabase()
                objAccessApp.Quit()
                Marshal.ReleaseComObject(objAccessApp) : objAccessApp = Nothing
            End If
        End Try

    End Sub

#End Region

End Class
