' Prints chosen worksheets or cell ranges of one Excel workbook, through late-bound COM
' automation, to temporary PostScript files, merges them into one PDF with CreatePDFfromMultiPS
' and then deletes them. Both overloads follow the same order: check that the workbook exists,
' start Excel and open the workbook, print each listed sheet in array order, close the workbook
' and quit Excel, merge, and delete. The second overload differs only in passing its blnSpoolJobs
' flag on to the merge instead of False. The output folder depends on AcrobatVersion and on the
' members m_strDistillerPath and TempFilePath. A Finally block closes the workbook and quits Excel
' when any step fails.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.IO

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Error number given to Err.Raise when the workbook path does not exist.
    ''' </summary>

#Region "Public Methods"


#Region "Create PDF from file(s)"

    '*********************************************************************************************
    '*	Creates a PDF file from Multiple EXCEL Files
    '*********************************************************************************************
    ''' <summary>
    ''' Creates a PDF file from Multiple Excel files. Deprecated!
    ''' </summary>
    ''' <param name="strPDFFile">Destination PDF file.</param>
    ''' <param name="strExcelWorkbook">The Excel workbook.</param>
    ''' <param name="varExcelWorksheets">Selects the active worksheet.</param>
    ''' <param name="varRanges">Specifies the print area range. Specifies a cell range in the print area. 
    ''' If not specified, the print area will not change. Setting this argument is equivalent to setting 
    ''' the PrintArea property of the page setup object. This range must be in terms of numbers 
    ''' (variant array of Strings). The range can also be specified as 'used_range'.</param>
    ''' <param name="strPassword">The password to open the workbook.</param>
    ''' <param name="strWriteResPassword">The write reservation password for the workbook. 
    ''' Gives you the ability to read the workbook as read-only.</param>
    ''' <param name="strDistiller">Active printer</param>
    ''' <remarks>The Excel workbook to print is selected in the variable varExcelWorksheets as an array index.</remarks>
    Public Sub CreatePDFfromMultiExcel(ByVal strPDFFile As String, ByVal strExcelWorkbook As String, _
                                 ByVal varExcelWorksheets As System.Array, ByVal varRanges As System.Array, _
                                 ByVal strPassword As String, ByVal strWriteResPassword As String, ByVal strDistiller As String)
        ' The check runs before Excel is started, so a missing workbook never launches an
        ' Excel process, and Err.Raise throws, so nothing below it runs.
        If Not File.Exists(strExcelWorkbook) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If
        ' Being Int16, the index limits the worksheet array to an upper bound of 32767; a
        ' larger bound overflows the loop counter.
        Dim i As Int16
        Dim objXLSheet As Object
        Dim objXlApp As Object     'The EXCEL application
        Dim objXLBook As Object
        ' Grows by one slot for each printed sheet and holds the PostScript paths that are
        ' merged and later deleted.
        Dim strPS() As String
        Dim strKillString As String
        Dim intPageStart() As Int32

        ' All Excel work sits inside Try, so the Finally block can close the workbook and quit
        ' Excel whatever step fails.
        Try
            'Creates instance to EXCEL.
            objXlApp = CreateObject("Excel.Application")
            'Opens the workbook.
            objXLBook = objXlApp.Workbooks.Open( _
                        strExcelWorkbook, _
                        Password:=strPassword, _
                        WriteResPassword:=strWriteResPassword)
            ' Keeps Excel from showing dialogs during printing so an unattended run is not
            ' held up by a prompt; it is set back to True before the workbook is closed.
            objXlApp.DisplayAlerts = False

            ' Sized by the worksheet array's upper bound, so intPageStart(i) exists for every
            ' index the print loop uses; each sheet's footer numbering starts at page 1.
            ReDim intPageStart(UBound(varExcelWorksheets))
            For i = LBound(intPageStart) To UBound(intPageStart)
                ' DoEvents lets the Windows Forms message loop run between steps of these
                ' loops.
                Application.DoEvents()

                ' initialize all starting pages to 1
                intPageStart(i) = 1

            Next

            ' An empty or whitespace-only printer name falls back to PrinterName().
            If Trim(strDistiller) = "" Then
                ' no distiller name passed
                strDistiller = PrinterName()
            End If

            ' varRanges is read with the same index i, so it must have an entry for every
            ' index of varExcelWorksheets.
            For i = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                Application.DoEvents()

                'Gets the selected worksheet of the workbook.
                objXLSheet = objXLBook.Worksheets(varExcelWorksheets(i))

                ' Grid lines are left out of the printed output.
                objXLSheet.PageSetup.PrintGridlines = False

                ' just in case we are trying to print a multi page
                ' worksheet, this will manage the page numbers
                ' in the footer
                objXLSheet.PageSetup.FirstPageNumber = intPageStart(i)
                ' Val takes the leading number of the version string: "8.0" gives 8, so the
                ' file goes to m_strDistillerPath, while "7.0" gives 7 and uses TempFilePath.
                If Val(AcrobatVersion()) > 7 Then
                    strKillString = m_strDistillerPath
                Else
                    strKillString = TempFilePath
                End If
                strKillString = strKillString & UniqueFileName() & ".ps"    'Sets the PostScript output file.

                ' Removing a leftover file with the same name keeps stale output from being
                ' taken for the new print.
                If File.Exists(strKillString) Then
                    Kill(strKillString)
                End If

                ' ReDim Preserve keeps the earlier paths; with a zero-based array of two
                ' sheets, strPS ends with strPS(0) and strPS(1).
                ReDim Preserve strPS(i)
                strPS(i) = strKillString

                ' The match ignores case, so "Used_Range" prints the sheet's UsedRange, and
                ' any other string, such as "A1:F40", goes to Range() as an address.
                If LCase(varRanges(i)) = "used_range" Then
                    objXLSheet.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, _
                    Collate:=True, PrToFilename:=strKillString, ActivePrinter:=strDistiller)
                Else
                    objXLSheet.Range(varRanges(i)).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, _
                    Collate:=True, PrToFilename:=strKillString, ActivePrinter:=strDistiller)
                End If
                WaitForFileCreation(strKillString)   'This is needed or you'll possibly get a trappable error.
                Marshal.ReleaseComObject(objXLSheet)
                objXLSheet = Nothing
            Next i

            ' Close(False) discards the page-setup changes made above, such as PrintGridlines
            ' and FirstPageNumber, so the workbook file is not modified.
            objXlApp.DisplayAlerts = True
            objXLBook.Close(False)     'Close the Excel workbook.
            Marshal.ReleaseComObject(objXLBook)
            ' Setting these to Nothing matters because the Finally block tests them and would
            ' otherwise close or quit objects that were already released.
            objXLBook = Nothing
            objXlApp.Quit()           'Quits the Excel application.
            Marshal.ReleaseComObject(objXlApp)
            objXlApp = Nothing

            ' create the pdf from the PostScript files
            CreatePDFfromMultiPS(strPDFFile, strPS, strDistiller, False, "", False)

            ' Deletes the temporary PostScript files after the merge, walking the same indices
            ' that filled strPS.
            For i = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                Application.DoEvents()

                Kill(strPS(i))
            Next

        Catch ex As Exception
            ' The wrapper keeps the original as InnerException and puts its full text,
            ' including the stack trace, into the new message.
            Throw New Exception(ex.ToString, ex)
        Finally
            ' Runs after success and after failure; after success the book and application are
            ' already Nothing, so they are not closed twice.
            If objXLBook IsNot Nothing Then
                objXLBook.Close(False)
                If objXLSheet IsNot Nothing Then
                    Marshal.ReleaseComObject(objXLSheet)
                End If
                objXLSheet = Nothing
                Marshal.ReleaseComObject(objXLBook)
                objXLBook = Nothing
            End If
            If objXlApp IsNot Nothing Then
                objXlApp.Quit()
                Marshal.ReleaseComObject(objXlApp)
                objXlApp = Nothing
            End If
        End Try
    End Sub

    '*********************************************************************************************
    '*	Creates a PDF file from Multiple EXCEL Files
    '*********************************************************************************************
    ''' <summary>
    ''' Creates a PDF file from Multiple Excel files. Deprecated!
    ''' </summary>
    ''' <param name="strPDFFile">Destination PDF file.</param>
    ''' <param name="strExcelWorkbook">The Excel workbook.</param>
    ''' <param name="varExcelWorksheets">Selects the active worksheet.</param>
    ''' <param name="varRanges">Specifies the print area range. Specifies a cell range in the print area. 
    ''' If not specified, the print area will not change. Setting this argument is equivalent to setting 
    ''' the PrintArea property of the page setup object. This range must be in terms of numbers 
    ''' (variant array of Strings). The range can also be specified as 'used_range'.</param>
    ''' <param name="strPassword">The password to open the workbook.</param>
    ''' <param name="strWriteResPassword">The write reservation password for the workbook. 
    ''' Gives you the ability to read the workbook as read-only.</param>
    ''' <param name="strDistiller">Active printer</param>
    ''' <param name="blnSpoolJobs">If true, will allow for spooling of jobs by preserving the printed ps files.  </param>
    ''' <remarks>The Excel workbook to print is selected in the variable varExcelWorksheets as an array index.</remarks>
    Public Sub CreatePDFfromMultiExcel(ByVal strPDFFile As String, ByVal strExcelWorkbook As String, _
                                 ByVal varExcelWorksheets As System.Array, ByVal varRanges As System.Array, _
                                 ByVal strPassword As String, ByVal strWriteResPassword As String, _
                                ByVal strDistiller As String, ByVal blnSpoolJobs As Boolean)
        ' Same flow as the overload without blnSpoolJobs; only the last argument passed to
        ' CreatePDFfromMultiPS differs.
        If Not File.Exists(strExcelWorkbook) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If
        Dim i As Int16
        Dim objXLSheet As Object
        Dim objXlApp As Object     'The EXCEL application
        Dim objXLBook As Object
        Dim strPS() As String
        Dim strKillString As String
        Dim intPageStart() As Int32

        ' As above, Excel work stays inside Try so the Finally block can shut Excel down after
        ' an error.
        Try
            'Creates instance to EXCEL.
            objXlApp = CreateObject("Excel.Application")
            'Opens the workbook.
            objXLBook = objXlApp.Workbooks.Open( _
                        strExcelWorkbook, _
                        Password:=strPassword, _
                        WriteResPassword:=strWriteResPassword)
            ' Prompts are suppressed for the whole print loop and turned back on before
            ' closing.
            objXlApp.DisplayAlerts = False

            ' One start page per worksheet index, each set to 1 below.
            ReDim intPageStart(UBound(varExcelWorksheets))
            For i = LBound(intPageStart) To UBound(intPageStart)
                Application.DoEvents()

                ' initialize all starting pages to 1
                intPageStart(i) = 1

            Next

            ' A blank printer name is replaced by PrinterName() before any sheet prints.
            If Trim(strDistiller) = "" Then
                ' no distiller name passed
                strDistiller = PrinterName()
            End If

            ' Sheets print in array order, each to its own PostScript file; varRanges must
            ' cover the same indices.
            For i = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                Application.DoEvents()

                'Gets the selected worksheet of the workbook.
                objXLSheet = objXLBook.Worksheets(varExcelWorksheets(i))

                objXLSheet.PageSetup.PrintGridlines = False

                ' just in case we are trying to print a multi page
                ' worksheet, this will manage the page numbers
                ' in the footer
                objXLSheet.PageSetup.FirstPageNumber = intPageStart(i)
                ' Acrobat versions whose leading number is above 7 write to
                ' m_strDistillerPath; all others, including a version of exactly 7, write to
                ' TempFilePath.
                If Val(AcrobatVersion()) > 7 Then
                    strKillString = m_strDistillerPath
                Else
                    strKillString = TempFilePath
                End If
                strKillString = strKillString & UniqueFileName() & ".ps"    'Sets the PostScript output file.

                ' An existing file at the new path is deleted before printing.
                If File.Exists(strKillString) Then
                    Kill(strKillString)
                End If

                ' Records the path before printing so the merge and cleanup steps receive
                ' every file in sheet order.
                ReDim Preserve strPS(i)
                strPS(i) = strKillString

                ' "used_range" in any letter case selects the used cells; any other value is
                ' treated as a range address.
                If LCase(varRanges(i)) = "used_range" Then
                    objXLSheet.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, _
                    Collate:=True, PrToFilename:=strKillString, ActivePrinter:=strDistiller)
                Else
                    objXLSheet.Range(varRanges(i)).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, _
                    Collate:=True, PrToFilename:=strKillString, ActivePrinter:=strDistiller)
                End If
                WaitForFileCreation(strKillString)   'This is needed or you'll possibly get a trappable error.
                Marshal.ReleaseComObject(objXLSheet)
                objXLSheet = Nothing
            Next i

            objXlApp.DisplayAlerts = True
            ' The workbook is closed without saving, so the page-setup changes never reach the
            ' file.
            objXLBook.Close(False)     'Close the Excel workbook.
            Marshal.ReleaseComObject(objXLBook)
            ' Cleared so the Finally block skips closing an already released workbook.
            objXLBook = Nothing
            objXlApp.Quit()           'Quits the Excel application.
            Marshal.ReleaseComObject(objXlApp)
            ' Cleared so the Finally block does not call Quit a second time.
            objXlApp = Nothing

            ' create the pdf from the PostScript files
            CreatePDFfromMultiPS(strPDFFile, strPS, strDistiller, False, "", blnSpoolJobs)

            ' Deletes each temporary PostScript file after the merge has run, using the
            ' indices that filled strPS.
            For i = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                Application.DoEvents()

                Kill(strPS(i))
            Next

        Catch ex As Exception
            ' The original exception stays reachable as InnerException.
            Throw New Exception(ex.ToString, ex)
        Finally
            ' On failure, closes the workbook without saving and quits Excel so no Excel
            ' process is left running.
            If objXLBook IsNot Nothing Then
                objXLBook.Close(False)
                If objXLSheet IsNot Nothing Then
                    Marshal.ReleaseComObject(objXLSheet)
                End If
                objXLSheet = Nothing
                Marshal.ReleaseComObject(objXLBook)
                objXLBook = Nothing
            End If
            If objXlApp IsNot Nothing Then
                objXlApp.Quit()
                Marshal.ReleaseComObject(objXlApp)
                objXlApp = Nothing
            End If
        End Try
    End Sub


#End Region

#End Region

End Class 'CreatePDF
