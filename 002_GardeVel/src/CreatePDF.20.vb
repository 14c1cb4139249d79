' Prints chosen ranges of an Excel workbook to PostScript files through Excel COM automation, then
' merges those files into one PDF and deletes them. Both overloads follow the same path: check
' that the workbook exists, open it in a new Excel instance with alerts off, and print each sheet
' and range pair, in array order, to a uniquely named .ps file. Each file is waited on, Excel is
' shut down, and the ordered list of paths goes to CreatePDFfromMultiPS. The overloads differ only
' in that the second takes a printer name and uses the generic PostScript driver when that name is
' blank.
Imports System.Console
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Environment
Imports System.Reflection
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Timers

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Error number passed to Err.Raise when the workbook path does not exist.
    ''' </summary>

    ''' <summary>
    ''' varExcelWorksheets and varRanges are parallel arrays. Element i of varRanges is the range
    ''' address printed from sheet i, or "used_range" in any letter case to print that sheet's used
    ''' range.
    ''' </summary>
    Public Sub G_CreatePDFfromMultiExcel(ByVal strPDFFile As String, ByVal strExcelWorkbook As String, ByVal varExcelWorksheets As Array, ByVal varRanges As Array, ByVal blnApplySecurity As Boolean)

        ' m holds the workbook, n the current worksheet and o the Excel application. They are
        ' declared outside Try so that Finally can close and release them.
        Dim m As Object, n As Object, o As Object
        Dim intPageNum() As Integer, intIndex As Short, arrPostScripts() As String, strPostScript As String

        If Not File.Exists(strExcelWorkbook) Then
            ' Err.Raise throws here, before Excel is started, so the Exit Sub below is never
            ' reached.
            Err.Raise(APP_ERROR, _
                      Assembly.GetExecutingAssembly().GetName().Name, _
                      "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        Try
            o = CreateObject("Excel.Application")
            m = o.Workbooks.Open(strExcelWorkbook)
            o.DisplayAlerts = False

            ' Makes one slot per worksheet index; for example, sheets at indexes 0 to 2 give an
            ' upper bound of 2 and three slots.
            ReDim intPageNum(UBound(varExcelWorksheets))

            For intIndex = LBound(intPageNum) To UBound(intPageNum)
                Application.DoEvents()
                ' Every sheet starts at page 1, and nothing later changes these values.
                intPageNum(intIndex) = 1
            Next intIndex

            'Set the starting page of worksheet at this point
            For intIndex = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                Application.DoEvents()
                n = m.Worksheets(varExcelWorksheets(intIndex))
                n.PageSetup.PrintGridlines = False
                n.PageSetup.FirstPageNumber = intPageNum(intIndex)

                'Determine distiller version
                If Val(AcrobatVersion()) > 7 Then
                    ' Val reads the leading number of the version, so "8.1" gives 8.1, and the
                    ' file goes in the Distiller folder.
                    strPostScript = m_strDistillerPath
                Else
                    strPostScript = TempFilePath
                End If

                ' The folder and the name are joined directly, so both folder values must end with
                ' a path separator.
                strPostScript = strPostScript & UniqueFileName() & ".ps"

                ' Removes any old file at this path so the wait below cannot find a stale file.
                If File.Exists(strPostScript) Then Kill(strPostScript)

                ' Grows the array by one slot per sheet and keeps the earlier paths; this order
                ' becomes the page order of the merged PDF.
                ReDim Preserve arrPostScripts(intIndex)
                arrPostScripts(intIndex) = strPostScript

                If LCase(varRanges(intIndex)) = "used_range" Then
                    n.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPostScript, ActivePrinter:=PRINT_DRIVER)
                Else
                    n.Range(varRanges(intIndex)).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, _
                                                          PrToFilename:=strPostScript, ActivePrinter:=PRINT_DRIVER)
                End If

                ' Waits for this sheet's PostScript file before the next sheet is printed and
                ' before any merge begins.
                WaitForFileCreation(strPostScript)

            Next intIndex

            o.DisplayAlerts = True
            ' The workbook is closed without saving, so the page setup changes made above are not
            ' kept.
            m.Close(False)
            Marshal.ReleaseComObject(m)
            m = Nothing
            o.Quit()
            Marshal.ReleaseComObject(o)
            o = Nothing

            ' Excel is already shut down here, so only the PostScript files take part in the
            ' merge.
            CreatePDFfromMultiPS(strPDFFile, arrPostScripts, "", blnApplySecurity, "", False)

            For intIndex = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                Application.DoEvents()
                Kill(arrPostScripts(intIndex))
            Next intIndex

        Catch ext As Exception
            ' The full text of the original exception, including its stack trace, becomes the
            ' message, and the original is kept as the inner exception.
            Throw New Exception(ext.ToString, ext)
        Finally
            ' After a successful run m and o are already Nothing, so this cleanup acts only when
            ' an exception left Excel open.
            If m IsNot Nothing Then
                m.Close(False)
                If n IsNot Nothing Then
                    Marshal.ReleaseComObject(n)
                    n = Nothing
                End If
                Marshal.ReleaseComObject(m)
                m = Nothing
            End If
            If o IsNot Nothing Then
                o.Quit()
                Marshal.ReleaseComObject(o)
                o = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as the first overload, except that strPrinter picks the printer driver.
    ''' </summary>
    Public Sub G_CreatePDFfromMultiExcel(ByVal strPDFFile As String, ByVal strExcelWorkbook As String, ByVal varExcelWorksheets As Array, ByVal varRanges As Array, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String)
        Dim m As Object, n As Object, o As Object
        Dim intPageNum() As Integer, intIndex As Short, arrPostScripts() As String, strPostScript As String

        If Not File.Exists(strExcelWorkbook) Then
            Err.Raise(APP_ERROR, _
                      Assembly.GetExecutingAssembly().GetName().Name, _
                      "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        Try
            o = CreateObject("Excel.Application")
            m = o.Workbooks.Open(strExcelWorkbook)
            o.DisplayAlerts = False

            ReDim intPageNum(UBound(varExcelWorksheets))

            For intIndex = LBound(intPageNum) To UBound(intPageNum)
                Application.DoEvents()
                intPageNum(intIndex) = 1
            Next intIndex

            ' A blank or whitespace-only name falls back to the generic PostScript driver.
            If Trim(strPrinter) = "" Then
                strPrinter = PRINT_DRIVER
            End If

            For intIndex = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                Application.DoEvents()
                n = m.Worksheets(varExcelWorksheets(intIndex))
                n.PageSetup.PrintGridlines = False
                n.PageSetup.FirstPageNumber = intPageNum(intIndex)

                'Determine distiller version
                If Val(AcrobatVersion()) > 7 Then
                    strPostScript = m_strDistillerPath
                Else
                    strPostScript = TempFilePath
                End If

                strPostScript = strPostScript & UniqueFileName() & ".ps"

                If File.Exists(strPostScript) Then Kill(strPostScript)

                ReDim Preserve arrPostScripts(intIndex)
                arrPostScripts(intIndex) = strPostScript

                ' The keyword test ignores letter case through LCase.
                If LCase(varRanges(intIndex)) = "used_range" Then
                    n.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPostScript, ActivePrinter:=strPrinter)
                Else
                    n.Range(varRanges(intIndex)).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPostScript, ActivePrinter:=strPrinter)
                End If

                WaitForFileCreation(strPostScript)

            Next intIndex

            o.DisplayAlerts = True
            m.Close(False)
            Marshal.ReleaseComObject(m)
            m = Nothing
            o.Quit()
            Marshal.ReleaseComObject(o)
            o = Nothing

            ' The PostScript paths are passed in sheet order, with the same fixed extra arguments
            ' as the first overload.
            CreatePDFfromMultiPS(strPDFFile, arrPostScripts, "", blnApplySecurity, "", False)

            For intIndex = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                Application.DoEvents()
                Kill(arrPostScripts(intIndex))
            Next intIndex

        Catch ext As Exception
            ' Wraps the exception the same way as the first overload.
            Throw New Exception(ext.ToString, ext)
        Finally
            ' Closes the workbook and quits Excel if the Try block left either of them open.
            If m IsNot Nothing Then
                m.Close(False)
                If n IsNot Nothing Then
                    Marshal.ReleaseComObject(n)
                    n = Nothing
                End If
                Marshal.ReleaseComObject(m)
                m = Nothing
            End If
            If o IsNot Nothing Then
                o.Quit()
                Marshal.ReleaseComObject(o)
                o = Nothing
            End If
        End Try

    End Sub

End Class
