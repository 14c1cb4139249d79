' Builds PostScript files through late-bound COM automation: Excel prints a worksheet range, and
' Word prints any other document it can open. Each public method first raises an error if the
' source file is missing. It then starts a new application instance, opens the file, deletes any
' old output file, prints to that file and calls WaitForFileCreation. A Finally block then closes
' without saving, releases the COM objects and quits the application. The methods differ mainly in
' how they choose the printer, and any failure is rethrown wrapped in a new Exception.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Environment
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class CreatePDF

#Region " VB6 CreatePDF "

    ''' <summary>
    ''' Error number passed to Err.Raise when the source file is missing; Err.Raise throws it as an
    ''' exception to the caller.
    ''' </summary>

    ''' <summary>
    ''' varExcelWorksheet is Object so that either a sheet index or a sheet name can be passed to
    ''' Worksheets(). A blank or whitespace-only strDistiller is replaced by PrinterName().
    ''' </summary>
    Public Sub CreatePSfromExcel(ByVal strPSFile As String, ByVal strExcelWorkbook As String, ByVal varExcelWorksheet As Object, ByVal strRange As String, Optional ByVal strPassword As String = "", Optional ByVal strWriteResPassword As String = "", Optional ByVal strDistiller As String = "", Optional ByVal blnSpoolJobs As Boolean = False)
        If Not System.IO.File.Exists(strExcelWorkbook) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        ' Declared before Try so that Finally can see them; any object not created before a
        ' failure stays Nothing and is skipped there.
        Dim objWorkbook, objWorksheet, objExcelApp As Object
        Try
            objExcelApp = CreateObject("Excel.Application")
            objWorkbook = objExcelApp.Workbooks.Open(strExcelWorkbook, Password:=strPassword, WriteResPassword:=strWriteResPassword)
            objExcelApp.DisplayAlerts = False 'No confirmations, just overwrite pdf if exists
            objWorksheet = objWorkbook.Worksheets(varExcelWorksheet)
            ' Len(Trim(Nothing)) is also 0, so a Nothing argument falls back to PrinterName() as
            ' well.
            If Len(Trim(strDistiller)) = 0 Then strDistiller = PrinterName() 'Nov28,2006

            ' Removes a stale file so that a file found after printing can only come from this
            ' print job.
            If File.Exists(strPSFile) Then Kill(strPSFile)
            ' LCase makes the keyword case-insensitive, so "Used_Range" also matches. Any other
            ' text, such as "A1:D20", is used as a range address.
            If LCase(strRange) = "used_range" Then
                objWorksheet.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPSFile, ActivePrinter:=strDistiller)
            Else
                objWorksheet.Range(strRange).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPSFile, ActivePrinter:=strDistiller)
            End If

            ' Runs before Finally closes the workbook and quits Excel, so the output is written
            ' before the application goes away.
            Call WaitForFileCreation(strPSFile)
            objExcelApp.DisplayAlerts = True
        Catch ex As Exception
            ' The message holds ex.ToString, which includes the stack trace, and the original
            ' exception stays available as InnerException.
            Throw New Exception(ex.ToString, ex)
        Finally
            ' Close(False) discards changes, and the worksheet and workbook are released before
            ' Excel quits and the application object is released.
            If Not objWorkbook Is Nothing Then
                objWorkbook.Close(False)
                If Not objWorksheet Is Nothing Then Marshal.ReleaseComObject(objWorksheet)
                objWorksheet = Nothing
                Marshal.ReleaseComObject(objWorkbook) : objWorkbook = Nothing
            End If
            If Not objExcelApp Is Nothing Then
                objExcelApp.Quit()
                Marshal.ReleaseComObject(objExcelApp) : objExcelApp = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Overload without passwords or printer choice; it always prints to PRINT_DRIVER and never
    ''' calls PrinterName().
    ''' </summary>
    Public Sub G_CreatePSfromExcel(ByVal strPSFile As String, ByVal strExcelWorkbook As String, ByVal varExcelWorksheet As Object, ByVal strRange As String) 'Nov28,2006
        If Not System.IO.File.Exists(strExcelWorkbook) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        Dim objWorkbook, objWorksheet, objExcelApp As Object
        Try
            objExcelApp = CreateObject("Excel.Application")
            objWorkbook = objExcelApp.Workbooks.Open(strExcelWorkbook)
            objExcelApp.DisplayAlerts = False 'No confirmations, just overwrite pdf if exists
            objWorksheet = objWorkbook.Worksheets(varExcelWorksheet)

            ' Fixed driver, so the result does not depend on what PrinterName() returns.
            Dim strDistiller As String = PRINT_DRIVER 'ignore centralized distiller()

            If File.Exists(strPSFile) Then Kill(strPSFile)
            If LCase(strRange) = "used_range" Then
                objWorksheet.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPSFile, ActivePrinter:=strDistiller)
            Else
                objWorksheet.Range(strRange).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPSFile, ActivePrinter:=strDistiller)
            End If

            Call WaitForFileCreation(strPSFile)
            objExcelApp.DisplayAlerts = True
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            If Not objWorkbook Is Nothing Then
                objWorkbook.Close(False)
                If Not objWorksheet Is Nothing Then Marshal.ReleaseComObject(objWorksheet)
                objWorksheet = Nothing
                Marshal.ReleaseComObject(objWorkbook) : objWorkbook = Nothing
            End If
            If Not objExcelApp Is Nothing Then
                objExcelApp.Quit()
                Marshal.ReleaseComObject(objExcelApp) : objExcelApp = Nothing
            End If
        End Try
    End Sub

    'Nov 26,2006
    Public Sub G_CreatePSfromExcel(ByVal strPSFile As String, ByVal strExcelWorkbook As String, ByVal varExcelWorksheet As Object, ByVal strRange As String, ByVal strPassword As String, ByVal strWriteResPassword As String, ByVal strPrinter As String, ByVal blnSpoolJobs As Boolean) 'Nov28,2006 prtr
        ' Unlike the first Excel method, a blank strPrinter falls back to PRINT_DRIVER and not to
        ' PrinterName().
        If Not System.IO.File.Exists(strExcelWorkbook) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        Dim objWorkbook, objWorksheet, objExcelApp As Object
        Try
            objExcelApp = CreateObject("Excel.Application")
            objWorkbook = objExcelApp.Workbooks.Open(strExcelWorkbook, Password:=strPassword, WriteResPassword:=strWriteResPassword)
            objExcelApp.DisplayAlerts = False 'No confirmations, just overwrite pdf if exists
            objWorksheet = objWorkbook.Worksheets(varExcelWorksheet)
            ' In VB a Nothing string compares equal to "", so Nothing also falls back to
            ' PRINT_DRIVER.
            If Trim(strPrinter) = "" Then strPrinter = PRINT_DRIVER 'ignore centralized distiller()

            If File.Exists(strPSFile) Then Kill(strPSFile)
            If LCase(strRange) = "used_range" Then
                objWorksheet.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPSFile, ActivePrinter:=strPrinter)
            Else
                objWorksheet.Range(strRange).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPSFile, ActivePrinter:=strPrinter)
            End If

            Call WaitForFileCreation(strPSFile)
            objExcelApp.DisplayAlerts = True
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            If Not objWorkbook Is Nothing Then
                objWorkbook.Close(False)
                If Not objWorksheet Is Nothing Then Marshal.ReleaseComObject(objWorksheet)
                objWorksheet = Nothing
                Marshal.ReleaseComObject(objWorkbook) : objWorkbook = Nothing
            End If
            If Not objExcelApp Is Nothing Then
                objExcelApp.Quit()
                Marshal.ReleaseComObject(objExcelApp) : objExcelApp = Nothing
            End If
        End Try
    End Sub

#Region " PS from non-Excel: Txt, Doc, etc "
    ''' <summary>
    ''' Uses Word, so it handles any file type Word can open; the printer always comes from
    ''' PrinterName().
    ''' </summary>
    Public Sub CreatePSfromMiscFile(ByVal strPSFile As String, ByVal strMiscFile As String)
        If Not System.IO.File.Exists(strMiscFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strMiscFile & " does not exist.")
            Exit Sub
        End If

        Dim objDocument, objWord As Object
        Try
            objWord = CreateObject("Word.Application")

            ' Word's current printer is saved here so it can be set back after the print job.
            Dim OldPrinter As String = objWord.ActivePrinter

            objDocument = objWord.Documents.Open(strMiscFile)
            objWord.DisplayAlerts = 0 'wdAlertsNone

            ' Unlike Excel's PrintOut, Word's PrintOut takes no printer argument, so the printer
            ' is set on the application first.
            Dim strDistiller As String = PrinterName()

            objWord.ActivePrinter = strDistiller
            If File.Exists(strPSFile) Then Kill(strPSFile)
            ' Background:=False makes PrintOut return only after the job is handed off, so the
            ' later Close and Quit do not cut printing short.
            objDocument.PrintOut(Outputfilename:=strPSFile, Background:=False, PrintToFile:=True)
            Call WaitForFileCreation(strPSFile)

            objWord.ActivePrinter = OldPrinter
            objWord.DisplayAlerts = -1 'wdAlertsAll
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            ' Close(False) discards any changes made while the document was open, and the document
            ' is released before Word quits.
            If Not objDocument Is Nothing Then
                objDocument.Close(False)
                Marshal.ReleaseComObject(objDocument) : objDocument = Nothing
            End If
            If Not objWord Is Nothing Then
                objWord.Quit()
                Marshal.ReleaseComObject(objWord) : objWord = Nothing
            End If
        End Try
    End Sub
#End Region 'PS from non-Excel: Txt, Doc, etc

#End Region 'VB6

End Class
