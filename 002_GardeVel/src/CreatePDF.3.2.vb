Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.IO
Imports System.Management
Imports System.Reflection

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Prints each listed sheet or range to its own temporary PostScript file, then merges them
    ''' into strPDFFile. varRanges is read with the same index as varExcelWorksheets, so it must
    ''' cover every index.
    ''' </summary>
    Public Sub G_CreatePDFfromMultiExcel(ByVal strPDFFile As String, ByVal strExcelWorkbook As String, ByVal varExcelWorksheets As System.Array, ByVal varRanges As System.Array, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String, ByVal strPassword As String, ByVal strWriteResPassword As String)

        If Not File.Exists(strExcelWorkbook) Then
            Err.Raise(vbObjectError, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, BduSX.TextCodec.DecodeBase64Unicode("RgBpAGwAZQAgAA==") & strExcelWorkbook & BduSX.TextCodec.DecodeBase64Unicode("IABkAG8AZQBzACAAbgBvAHQAIABlAHgAaQBzAHQALgA="))
            Exit Sub
        End If

        'Example to create a PDF from specific worksheets and ranges in a workbook
        Dim xlApp As Object
        Dim xlBook As Object
        Dim xlSheets As Object
        Dim strTempPDFFile As String
        Dim strTempPDFFiles() As String
        Dim lngNumofPages() As Integer
        Dim i As Short

        Try
            xlApp = CreateObject(BduSX.TextCodec.DecodeBase64Unicode("RQB4AGMAZQBsAC4AQQBwAHAAbABpAGMAYQB0AGkAbwBuAA=="), "")
            xlBook = xlApp.Workbooks.Open(strExcelWorkbook, Password:=strPassword, WriteResPassword:=strWriteResPassword)

            'turn off alerts
            xlApp.DisplayAlerts = False

            ' Every entry is 1, so each sheet's page numbering starts at 1.
            ReDim lngNumofPages(UBound(varExcelWorksheets))
            For i = LBound(lngNumofPages) To UBound(lngNumofPages)
                System.Windows.Forms.Application.DoEvents()
                lngNumofPages(i) = 1
            Next i

            ' A blank or whitespace-only printer name falls back to a fixed default printer.
            If Trim(strPrinter) = "" Then
                strPrinter = BduSX.TextCodec.DecodeBase64Unicode("RwBlAG4AZQByAGkAYwAgAFAAbwBzAHQAUwBjAHIAaQBwAHQAIABQAHIAaQBuAHQAZQByAA==")
            End If

            'loop through worksheets, updating ranges and generating temp PDF files
            For i = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                System.Windows.Forms.Application.DoEvents()

                xlSheets = xlBook.Worksheets(varExcelWorksheets(i))

                'turn off the gridlines
                xlSheets.PageSetup.PrintGridlines = False

                'change page number
                xlSheets.PageSetup.FirstPageNumber = lngNumofPages(i)

                'generate temp PDF and print pages
                strTempPDFFile = TempFilePath
                ' Any file already at the new temp path is deleted so the print job writes fresh
                ' output.
                strTempPDFFile = strTempPDFFile & EneZp() & BduSX.TextCodec.DecodeBase64Unicode("LgBwAHMA")
                If File.Exists(strTempPDFFile) Then Kill(strTempPDFFile)
                ' Preserve keeps earlier paths, giving one file per sheet index for the merge and
                ' cleanup loops.
                ReDim Preserve strTempPDFFiles(i)
                strTempPDFFiles(i) = strTempPDFFile

                ' A case-insensitive match with a fixed keyword prints the used range. Any other
                ' text is taken as a range address.
                If LCase(varRanges(i)) = BduSX.TextCodec.DecodeBase64Unicode("dQBzAGUAZABfAHIAYQBuAGcAZQA=") Then
                    xlSheets.UsedRange.PrintOut _
                        (Copies:=1, _
                        Preview:=False, _
                        PrintToFile:=True, _
                        Collate:=True, _
                        PrToFileName:=strTempPDFFile, _
                        ActivePrinter:=strPrinter)
                Else
                    xlSheets.Range(varRanges(i)).PrintOut _
                        (Copies:=1, _
                        Preview:=False, _
                        PrintToFile:=True, _
                        Collate:=True, _
                        PrToFileName:=strTempPDFFile, _
                        ActivePrinter:=strPrinter)
                End If

                'Check the created temp file
                Call IsSaveAsPDF(strTempPDFFile)
                Marshal.ReleaseComObject(xlSheets)
                xlSheets = Nothing
            Next i

            xlApp.DisplayAlerts = True

            ' Setting these to Nothing stops the Finally block from closing them a second time.
            xlBook.Close(False)
            Marshal.ReleaseComObject(xlBook)
            xlBook = Nothing
            xlApp.Quit()
            Marshal.ReleaseComObject(xlApp)
            xlApp = Nothing

            ' Temp files are deleted only after the merge returns. If it throws, they are left
            ' behind.
            CreatePDFfromMultiPS(strPDFFile, strTempPDFFiles, "", blnApplySecurity, "", False)

            'remove temp files
            For i = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                System.Windows.Forms.Application.DoEvents()
                Kill(strTempPDFFiles(i))
            Next

        Catch ex As Exception
            ' The message carries the full exception text including the stack trace. The original
            ' is kept as the inner exception.
            Throw New System.Exception(ex.ToString(), ex)
        Finally
            If xlBook IsNot Nothing Then
                xlBook.Close(False)
                If xlSheets IsNot Nothing Then
                    Marshal.ReleaseComObject(xlSheets)
                End If
                xlSheets = Nothing
                Marshal.ReleaseComObject(xlBook)
                xlBook = Nothing
            End If
            If xlApp IsNot Nothing Then
                xlApp.Quit()
                Marshal.ReleaseComObject(xlApp)
                xlApp = Nothing
            End If
        End Try

    End Sub

End Class
