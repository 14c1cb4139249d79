Imports System.Drawing.Printing
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public NotInheritable Class CreatePDF

#Region "Microsoft Excel"

    ''' <summary>
    ''' 使用 Microsoft Excel 將一或多個工作表轉成 PDF 檔案
    ''' </summary>
    ''' <param name="strPDFFile">PDF檔案路徑及檔名</param>
    ''' <param name="strExcelWorkbook">Excel活頁簿檔案路徑及檔名</param>
    ''' <param name="varExcelWorksheets">Excel工作表名,字串陣列</param>
    ''' <param name="varRanges">列印範圍,字串陣列</param>
    ''' <param name="strPassword">文件密碼</param>
    ''' <version>
    ''' CreatePDF 1.2
    ''' </version>
    Public Sub CreatePDFfromMultiExcel(ByVal strPDFFile As String, _
                                       ByVal strExcelWorkbook As String, _
                                       ByVal varExcelWorksheets As System.Array, _
                                       ByVal varRanges As System.Array, ByVal strPassword As String)


        Dim i As Short
        Dim SB As Object
        Dim WB As Object
        Dim Excel As Object
        Dim strPSFiles() As String
        Dim strPSFile As String
        Dim Ex As Exception
        Dim iPrintSerial() As Integer
        Dim strCurrentPrinterName As String

        ' Checked before Excel is started, so a missing workbook never leaves an Excel process
        ' behind.
        If Not File.Exists(strExcelWorkbook) Then
            Err.Raise(-2147467008, Assembly.GetExecutingAssembly.GetName.Name, BduSX.TextCodec.DecodeBase64Unicode("RgBpAGwAZQAgAA==") + strExcelWorkbook + BduSX.TextCodec.DecodeBase64Unicode("IABkAG8AZQBzACAAbgBvAHQAIABlAHgAaQBzAHQALgA="))
            Exit Sub
        End If

        Try
            Excel = CreateObject(BduSX.TextCodec.DecodeBase64Unicode("RQB4AGMAZQBsAC4AQQBwAHAAbABpAGMAYQB0AGkAbwBuAA=="), "")
            WB = Excel.Workbooks.Open(strExcelWorkbook, Password:=strPassword)

            ' Suppresses Excel prompts so unattended printing cannot block on a dialog.
            Excel.DisplayAlerts = False

            ' One entry per worksheet, all set to 1, so each printed file starts its page
            ' numbering at 1.
            ReDim iPrintSerial(UBound(varExcelWorksheets))
            For i = LBound(iPrintSerial) To UBound(iPrintSerial)
                Application.DoEvents()
                iPrintSerial(i) = 1
            Next i

            strCurrentPrinterName = PrinterName()

            For i = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                Application.DoEvents()
                SB = WB.Worksheets(varExcelWorksheets(i))
                SB.PageSetup.PrintGridlines = False
                SB.PageSetup.FirstPageNumber = iPrintSerial(i)
                strPSFile = TempFilePath
                strPSFile = strPSFile & RandomString() & BduSX.TextCodec.DecodeBase64Unicode("LgBwAHMA")
                If File.Exists(strPSFile) Then Kill(strPSFile)
                ' Grown by index so each file's index matches its worksheet index; the cleanup
                ' loop relies on this.
                ReDim Preserve strPSFiles(i)
                strPSFiles(i) = strPSFile
                ' varRanges is read with the same index, so it needs at least as many entries as
                ' varExcelWorksheets. The case-insensitive keyword selects the used range; any
                ' other value is passed to Range as an address.
                Select Case LCase(varRanges(i))
                    Case BduSX.TextCodec.DecodeBase64Unicode("dQBzAGUAZABfAHIAYQBuAGcAZQA=")
                        SB.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPSFile, ActivePrinter:=strCurrentPrinterName)
                    Case Else
                        SB.Range(varRanges(i)).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPSFile, ActivePrinter:=strCurrentPrinterName)
                End Select

                PrintPSs(strPSFile)

            Next i

            Excel.DisplayAlerts = True
            ' Closing without saving discards the PageSetup changes made above.
            WB.Close(False)
            Marshal.ReleaseComObject(WB)
            ' Clearing these references stops the Finally block from closing and quitting a second
            ' time.
            WB = Nothing
            Excel.Quit()
            Marshal.ReleaseComObject(Excel)
            Excel = Nothing
            CreatePDFfromMultiPS(strPDFFile, strPSFiles)
            '暫存檔移除
            For i = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                Application.DoEvents()
                Kill(strPSFiles(i))
            Next i

        Catch Ex
            ' The original exception is kept as the inner exception.
            Throw New Exception(Ex.ToString, Ex)

        Finally
            If WB IsNot Nothing Then
                WB.Close(False)
                If SB IsNot Nothing Then
                    Marshal.ReleaseComObject(SB)
                End If
                SB = Nothing

                Marshal.ReleaseComObject(WB)
                WB = Nothing

            End If

            If Excel IsNot Nothing Then

                Excel.Quit()
                Marshal.ReleaseComObject(Excel)
                Excel = Nothing
            End If

        End Try

    End Sub
#End Region

End Class
