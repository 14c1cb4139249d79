' Converts one worksheet of an Excel workbook, either its used range or a given range, into a PDF
' by driving Excel through late-bound COM, printing the cells to a uniquely named temporary
' PostScript file and passing that file to BuildPDF. All three public methods follow the same
' order: check that the workbook exists, open it, suppress alerts, turn off gridlines, print to
' file, call WaitForFileCreation, release the sheet, workbook and Excel objects, then build the
' PDF. The full method takes passwords, a printer name, job options, spooling and security flags,
' while the two G_ overloads print to the fixed PRINT_DRIVER and pass defaults to BuildPDF. Each
' Finally block closes and releases whatever is still held if a step throws.
Imports System
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Management
Imports Microsoft.VisualBasic
Partial Public NotInheritable Class CreatePDF

#Region "Excel Files"

    ''' <summary>
    ''' varExcelWorksheet is passed straight to Worksheets(), so it may be an index or a sheet name.
    ''' strRange selects UsedRange when it equals "used_range" in any letter case; otherwise it is
    ''' used as an Excel range address such as "A1:D20".
    ''' </summary>
    Public Sub CreatePDFfromExcel( _
        ByVal strPDFFile As String, _
        ByVal strExcelWorkbook As String, _
        ByVal varExcelWorksheet As Object, _
        ByVal strRange As String, _
        ByVal strPassword As String, _
        ByVal strWriteResPassword As String, _
        ByVal strDistiller As String, _
        ByVal blnSpoolJobs As Boolean, _
        ByVal strJobOptionsFile As String, _
        ByVal blnApplySecurity As Boolean)

        Dim varWorkBook As Object
        Dim varWorkSheet As Object
        Dim obXLApplication As Object
        Dim strPostScriptFile As String
        Dim ex As Exception

        ' The path is checked before Excel is started, so a missing workbook never creates an
        ' Excel instance; the raised error uses the executing assembly's name as its source.
        If System.IO.File.Exists(strExcelWorkbook) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        Try
            obXLApplication = CreateObject("Excel.Application")
            ' Passwords go to Excel as the named Open arguments Password and WriteResPassword.
            varWorkBook = obXLApplication.Workbooks.Open(strExcelWorkbook, Password:=strPassword, WriteResPassword:=strWriteResPassword)
            ' Excel's prompts stay suppressed during printing and are switched back on just before
            ' cleanup.
            obXLApplication.DisplayAlerts = False
            varWorkSheet = varWorkBook.Worksheets(varExcelWorksheet)
            ' The gridline change is never saved, because every Close call passes False.
            varWorkSheet.PageSetup.PrintGridlines = False

            ' Trim makes a whitespace-only printer name count as blank, which falls back to
            ' PrinterName().
            If Trim$(strDistiller) = "" Then
                strDistiller = PrinterName()
            End If

            strPostScriptFile = TempFilePath

            ' For example, if TempFilePath is "C:\Temp\" and UniqueFileName() returns "abc", the
            ' output goes to "C:\Temp\abc.ps"; the two parts are joined with no separator added.
            strPostScriptFile = strPostScriptFile & UniqueFileName() & ".ps"
            ' Any file already at the target path is deleted, so the PostScript output starts from
            ' nothing.
            If System.IO.File.Exists(strPostScriptFile) = True Then Kill(strPostScriptFile)

            ' LCase makes "USED_RANGE" and "Used_Range" both print the used range.
            If LCase$(strRange) = "used_range" Then
                varWorkSheet.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPostScriptFile, ActivePrinter:=strDistiller)
            Else
                varWorkSheet.Range(strRange).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPostScriptFile, ActivePrinter:=strDistiller)
            End If
            ' The PostScript file must exist before Excel quits and before BuildPDF reads it.
            WaitForFileCreation(strPostScriptFile)

            ' The sheet is released before the workbook is closed, and the workbook before Excel
            ' quits. Each variable is set to Nothing, so the Finally block skips work already done
            ' on success.
            obXLApplication.DisplayAlerts = True
            Marshal.ReleaseComObject(varWorkSheet)
            varWorkSheet = Nothing
            varWorkBook.Close(False)
            Marshal.ReleaseComObject(varWorkBook)
            varWorkBook = Nothing
            obXLApplication.Quit()
            Marshal.ReleaseComObject(obXLApplication)
            obXLApplication = Nothing
            ' BuildPDF runs only after Excel has been released, so it only needs the PostScript
            ' path; its fifth argument is always False here.
            BuildPDF(strPostScriptFile, strPDFFile, strJobOptionsFile, blnApplySecurity, False, blnSpoolJobs)
        Catch ex
            ' The original exception is kept as the inner exception, and its full text becomes the
            ' new message.
            Throw New Exception(ex.ToString, ex)
        Finally
            ' The Finally block also runs on success, but then every reference is Nothing. After a
            ' failure it closes the workbook without saving and releases the sheet before the
            ' workbook.
            If Not varWorkBook Is Nothing Then
                varWorkBook.Close(False)
                If Not varWorksheet Is Nothing Then
                    Marshal.ReleaseComObject(varWorksheet)
                    varWorksheet = Nothing
                End If
                Marshal.ReleaseComObject(varWorkBook)
                varWorkBook = Nothing
            End If
            ' Quit is called even after an error, so the background Excel instance is not left
            ' running.
            If Not obXLApplication Is Nothing Then
                obXLApplication.Quit()
                Marshal.ReleaseComObject(obXLApplication)
                obXLApplication = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' This overload opens the workbook without passwords, always prints to PRINT_DRIVER, and calls
    ''' BuildPDF with no job options and every flag False.
    ''' </summary>
    Public Sub G_CreatePDFfromExcel( _
    ByVal strPDFFile As String, _
    ByVal strExcelWorkbook As String, _
    ByVal varExcelWorksheet As Object, _
    ByVal strRange As String)

        Dim varWorkBook As Object
        Dim varWorkSheet As Object
        Dim obXLApplication As Object
        Dim strPostScriptFile As String
        Dim ex As Exception

        If System.IO.File.Exists(strExcelWorkbook) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        Try
            obXLApplication = CreateObject("Excel.Application")
            varWorkBook = obXLApplication.Workbooks.Open(strExcelWorkbook)
            obXLApplication.DisplayAlerts = False
            varWorkSheet = varWorkBook.Worksheets(varExcelWorksheet)
            varWorkSheet.PageSetup.PrintGridlines = False

            strPostScriptFile = TempFilePath

            strPostScriptFile = strPostScriptFile & UniqueFileName() & ".ps"
            If System.IO.File.Exists(strPostScriptFile) = True Then Kill(strPostScriptFile)

            If LCase$(strRange) = "used_range" Then
                ' The printer is fixed here, so the PrinterName() fallback never applies.
                varWorkSheet.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPostScriptFile, ActivePrinter:=PRINT_DRIVER)
            Else
                varWorkSheet.Range(strRange).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPostScriptFile, ActivePrinter:=PRINT_DRIVER)
            End If
            WaitForFileCreation(strPostScriptFile)

            obXLApplication.DisplayAlerts = True
            Marshal.ReleaseComObject(varWorkSheet)
            varWorkSheet = Nothing
            varWorkBook.Close(False)
            Marshal.ReleaseComObject(varWorkBook)
            varWorkBook = Nothing
            obXLApplication.Quit()
            Marshal.ReleaseComObject(obXLApplication)
            obXLApplication = Nothing
            ' An empty job-options string and False for security, the fifth argument and spooling
            ' are passed.
            BuildPDF(strPostScriptFile, strPDFFile, "", False, False, False)

        Catch ex
            Throw New Exception(ex.ToString, ex)
        Finally
            If Not varWorkBook Is Nothing Then
                varWorkBook.Close(False)
                If Not varWorksheet Is Nothing Then
                    Marshal.ReleaseComObject(varWorksheet)
                    varWorksheet = Nothing
                End If
                Marshal.ReleaseComObject(varWorkBook)
                varWorkBook = Nothing
            End If
            If Not obXLApplication Is Nothing Then
                obXLApplication.Quit()
                Marshal.ReleaseComObject(obXLApplication)
                obXLApplication = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same as the four-argument overload, except that blnApplySecurity is passed through to
    ''' BuildPDF.
    ''' </summary>
    Public Sub G_CreatePDFfromExcel( _
        ByVal strPDFFile As String, _
        ByVal strExcelWorkbook As String, _
        ByVal varExcelWorksheet As Object, _
        ByVal strRange As String, _
        ByVal blnApplySecurity As Boolean)

        Dim varWorkBook As Object
        Dim varWorkSheet As Object
        Dim obXLApplication As Object
        Dim strPostScriptFile As String
        Dim ex As Exception

        If System.IO.File.Exists(strExcelWorkbook) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        Try
            obXLApplication = CreateObject("Excel.Application")
            varWorkBook = obXLApplication.Workbooks.Open(strExcelWorkbook)
            obXLApplication.DisplayAlerts = False
            varWorkSheet = varWorkBook.Worksheets(varExcelWorksheet)
            varWorkSheet.PageSetup.PrintGridlines = False

            strPostScriptFile = TempFilePath

            strPostScriptFile = strPostScriptFile & UniqueFileName() & ".ps"
            If System.IO.File.Exists(strPostScriptFile) = True Then Kill(strPostScriptFile)

            If LCase$(strRange) = "used_range" Then
                varWorkSheet.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPostScriptFile, ActivePrinter:=PRINT_DRIVER)
            Else
                varWorkSheet.Range(strRange).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPostScriptFile, ActivePrinter:=PRINT_DRIVER)
            End If
            WaitForFileCreation(strPostScriptFile)

            obXLApplication.DisplayAlerts = True
            Marshal.ReleaseComObject(varWorkSheet)
            varWorkSheet = Nothing
            varWorkBook.Close(False)
            Marshal.ReleaseComObject(varWorkBook)
            varWorkBook = Nothing
            obXLApplication.Quit()
            Marshal.ReleaseComObject(obXLApplication)
            obXLApplication = Nothing
            ' Only the security flag varies; job options stay empty and spooling stays False.
            BuildPDF(strPostScriptFile, strPDFFile, "", blnApplySecurity, False, False)

        Catch ex
            Throw New Exception(ex.ToString, ex)
        Finally
            If Not varWorkBook Is Nothing Then
                varWorkBook.Close(False)
                If Not varWorksheet Is Nothing Then
                    Marshal.ReleaseComObject(varWorksheet)
                    varWorksheet = Nothing
                End If
                Marshal.ReleaseComObject(varWorkBook)
                varWorkBook = Nothing
            End If
            If Not obXLApplication Is Nothing Then
                obXLApplication.Quit()
                Marshal.ReleaseComObject(obXLApplication)
                obXLApplication = Nothing
            End If
        End Try

    End Sub

#End Region

End Class
