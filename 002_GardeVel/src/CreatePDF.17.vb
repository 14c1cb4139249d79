' Prints chosen worksheets or cell ranges of a password-protected workbook to PostScript files
' through Excel automation, then hands the files on to become one PDF. Both overloads do the same
' work; the second also passes a write-reservation password when opening the workbook. Excel opens
' the workbook once with alerts turned off. For each sheet, one uniquely named .ps file is printed
' with the printer from PrinterName, and its path is stored in order. Excel is then closed, the
' ordered path list goes to CreatePDFfromMultiPS, and every .ps file is deleted afterwards.
Imports ADODB
Imports System.Windows.Forms
Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Error number used by both overloads when the workbook file is missing.
    ''' </summary>

    ''' <summary>
    ''' Overload for workbooks that need only a read password; varRanges must have an entry at each
    ''' index used in varExcelWorksheets.
    ''' </summary>
    Public Sub CreatePDFfromMultiExcel(ByVal strPDFFile As String, ByVal strExcelWorkbook As String, ByVal varExcelWorksheets As Array, ByVal varRanges As Array, _
                    ByVal strPassword As String)
        ' The file is checked before Excel is started, so a missing workbook never launches an
        ' Excel process.
        If Not System.IO.File.Exists(strExcelWorkbook) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
            "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If
        Dim rngItem As Object
        Dim wks As Object
        Dim objXL As Object
        Dim istr As Short
        Dim strPSFiles() As String
        Dim strPSFile As String
        Dim intArrStart() As Integer
        Dim strPrinterName As String
        Try
            objXL = CreateObject("Excel.Application")
            ' Despite its name, wks holds the opened Workbook, and rngItem below holds each
            ' Worksheet taken from it.
            wks = objXL.Workbooks.Open(strExcelWorkbook, Password:=strPassword)
            ' Alerts stay off during printing so Excel dialogs do not stop the automation; they
            ' are turned back on just before closing.
            objXL.DisplayAlerts = False

            ' Every sheet gets a starting page number of 1, so with three sheets, indices 0 to 2
            ' all hold 1 and each file numbers its pages from 1.
            ReDim intArrStart(UBound(varExcelWorksheets))
            For istr = LBound(intArrStart) To UBound(intArrStart)
                Application.DoEvents()
                intArrStart(istr) = 1
            Next

            ' The printer name is looked up once and given to every PrintOut call.
            strPrinterName = PrinterName()

            For istr = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                Application.DoEvents()
                rngItem = wks.Worksheets(varExcelWorksheets(istr))
                rngItem.PageSetup.PrintGridlines = False
                ' This change and the gridline setting apply to the open copy only, because the
                ' workbook is later closed without saving.
                rngItem.PageSetup.FirstPageNumber = intArrStart(istr)

                ' Val reads the leading number, so "8.1" gives 8.1 and uses the Distiller folder,
                ' while "7.0" gives 7 and uses the temp folder.
                If Val(AcrobatVersion) > 7 Then
                    strPSFile = m_strDistillerPath & (UniqueFileName() & ".ps")
                Else
                    strPSFile = TempFilePath & (UniqueFileName() & ".ps")
                End If
                ' Removes any file already at this path, so the print writes a new file.
                If System.IO.File.Exists(strPSFile) Then Kill(strPSFile)

                'Assign name to PSFile.
                ReDim Preserve strPSFiles(istr)
                ' The array grows by one slot per sheet and keeps earlier paths, so the file order
                ' matches the sheet order.
                strPSFiles(istr) = strPSFile

                ' The match ignores case, so "Used_Range" also prints only the cells in use; any
                ' other value is passed to Range as an address such as "A1:D20".
                Select Case LCase(varRanges(istr))
                    Case "used_range"
                        rngItem.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPSFile, ActivePrinter:=strPrinterName)
                    Case Else
                        rngItem.Range(varRanges(istr)).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPSFile, ActivePrinter:=strPrinterName)
                End Select

                ' Called after each print and before the next sheet is handled.
                WaitForFileCreation(strPSFile)
                Marshal.ReleaseComObject(rngItem)
                rngItem = Nothing
            Next

            objXL.DisplayAlerts = True
            ' Closing with False discards the page setup changes made above.
            wks.Close(False)
            Marshal.ReleaseComObject(wks)
            wks = Nothing
            objXL.Quit()
            Marshal.ReleaseComObject(objXL)
            objXL = Nothing

            ' The PostScript files are combined only after Excel has quit and all files have been
            ' printed.
            CreatePDFfromMultiPS(strPDFFile, strPSFiles)
            ' The .ps files are removed only after CreatePDFfromMultiPS returns; an exception
            ' there skips this loop.
            For istr = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                Application.DoEvents()
                Kill(strPSFiles(istr))
            Next
        Catch ex As Exception
            ' The new message holds the full text of the original exception, including its stack
            ' trace, and the original is kept as the inner exception.
            Throw New Exception(ex.ToString, ex)
        Finally
            ' On success, wks and objXL are already Nothing, so this cleanup runs only when an
            ' exception left Excel open.
            If Not wks Is Nothing Then
                wks.Close(False)
                If Not rngItem Is Nothing Then
                    Marshal.ReleaseComObject(rngItem)
                End If
                rngItem = Nothing
                Marshal.ReleaseComObject(wks)
                wks = Nothing
            End If
            If Not objXL Is Nothing Then
                objXL.Quit()
                Marshal.ReleaseComObject(objXL)
                objXL = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    '''To protect the whole document for having the write permissions.
    '''Obligatory to introduce Password.
    ''' 
    '''Create a PDF from selected Excel worksheets and ranges.
    ''' We create a postscript file for each worksheet & range to 
    ''' be printed. These postscript files are then converted to an 
    ''' Acrobat PDF file using the Acrobat Distiller API set.
    ''' </summary>
    ''' <param name="strPDFFile">The name to call the PDF, including path.</param>
    ''' <param name="strExcelWorkbook">The name of the workbook that
    ''' contains the Excel worksheets that you want to print to PDF.
    ''' </param>
    ''' <param name="varExcelWorksheets">An array containing the names(tabs) of 
    ''' the worksheets you want to print to PDF.
    ''' </param>
    ''' <param name="varRanges">An array containing the corresponding
    ''' ranges that you want to print. If 
    ''' you put in "used_range", it will use all cells that contain data.
    ''' </param>
    ''' <param name="strPassword">The Read Password used to open the workbook.</param>
    Public Sub CreatePDFfromMultiExcel(ByVal strPDFFile As String, ByVal strExcelWorkbook As String, ByVal varExcelWorksheets As Array, ByVal varRanges As Array, _
                ByVal strPassword As String, ByVal strWriteResPassword As String)
        If Not System.IO.File.Exists(strExcelWorkbook) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
            "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        Dim rngItem As Object
        Dim wks As Object
        Dim objXL As Object
        Dim istr As Short
        Dim strPSFiles() As String
        Dim strPSFile As String
        Dim intArrStart() As Integer
        Dim strPrinterName As String

        Try
            objXL = CreateObject("Excel.Application")
            ' Same as the first overload, except that WriteResPassword also goes to
            ' Workbooks.Open.
            wks = objXL.Workbooks.Open(strExcelWorkbook, Password:=strPassword, WriteResPassword:=strWriteResPassword)
            objXL.DisplayAlerts = False

            ReDim intArrStart(UBound(varExcelWorksheets))
            For istr = LBound(intArrStart) To UBound(intArrStart)
                Application.DoEvents()
                intArrStart(istr) = 1
            Next

            strPrinterName = PrinterName()

            For istr = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                Application.DoEvents()
                rngItem = wks.Worksheets(varExcelWorksheets(istr))
                rngItem.PageSetup.PrintGridlines = False
                rngItem.PageSetup.FirstPageNumber = intArrStart(istr)

                If Val(AcrobatVersion) > 7 Then
                    strPSFile = m_strDistillerPath & (UniqueFileName() & ".ps")
                Else
                    strPSFile = TempFilePath & (UniqueFileName() & ".ps")
                End If
                If System.IO.File.Exists(strPSFile) Then Kill(strPSFile)

                'Assign name to PSFile.
                ReDim Preserve strPSFiles(istr)
                strPSFiles(istr) = strPSFile

                ' Same range choice as in the first overload: "used_range" in any case, or a range
                ' address.
                Select Case LCase(varRanges(istr))
                    Case "used_range"
                        rngItem.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPSFile, ActivePrinter:=strPrinterName)
                    Case Else
                        rngItem.Range(varRanges(istr)).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPSFile, ActivePrinter:=strPrinterName)
                End Select

                WaitForFileCreation(strPSFile)
                Marshal.ReleaseComObject(rngItem)
                rngItem = Nothing
            Next

            objXL.DisplayAlerts = True
            wks.Close(False)
            Marshal.ReleaseComObject(wks)
            wks = Nothing
            objXL.Quit()
            Marshal.ReleaseComObject(objXL)
            objXL = Nothing

            ' As in the first overload, the PDF is built from the paths in sheet order after Excel
            ' has quit.
            CreatePDFfromMultiPS(strPDFFile, strPSFiles)
            For istr = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                Application.DoEvents()
                Kill(strPSFiles(istr))
            Next
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            ' Runs only when an exception left the workbook or Excel open, since the success path
            ' already set both to Nothing.
            If Not wks Is Nothing Then
                wks.Close(False)
                If Not rngItem Is Nothing Then
                    Marshal.ReleaseComObject(rngItem)
                End If
                rngItem = Nothing
                Marshal.ReleaseComObject(wks)
                wks = Nothing
            End If
            If Not objXL Is Nothing Then
                objXL.Quit()
                Marshal.ReleaseComObject(objXL)
                objXL = Nothing
            End If
        End Try
    End Sub

End Class
