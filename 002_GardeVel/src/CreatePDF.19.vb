' Prints chosen ranges from worksheets of an Excel workbook by driving Excel through late-bound
' COM, writing one PostScript file per selection. It then hands the list of files to
' CreatePDFfromMultiPS and deletes them. Both public methods follow the same order: check that the
' workbook exists, start Excel, open the book, print each selection to a uniquely named .ps file
' and wait for it, close and release Excel, build the PDF, and delete the files.
' varExcelWorksheets and varRanges are parallel arrays read at the same index.
Imports Microsoft.Win32
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Windows.Forms

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Full-option variant: opens the workbook with the given open and write-reservation passwords,
    ''' prints through strDistiller (or PrinterName() when it is blank), and forwards
    ''' blnApplySecurity and blnSpoolJobs to CreatePDFfromMultiPS. varRanges must hold an entry for
    ''' every index of varExcelWorksheets; each entry is an Excel range address or the text
    ''' used_range in any letter case.
    ''' </summary>
    Public Sub CreatePDFfromMultiExcel(ByVal strPDFFile As String, _
                               ByVal strExcelWorkbook As String, _
                               ByVal varExcelWorksheets As Array, _
                               ByVal varRanges As Array, _
                               ByVal strPassword As String, _
                               ByVal strWriteResPassword As String, _
                               ByVal strDistiller As String, _
                               ByVal blnSpoolJobs As Boolean, _
                               ByVal blnApplySecurity As Boolean)

        'Create PDF file from Multiple Excel worksheets

        Dim objExcelSheet As Object, objExcelBook As Object, objExcelApp As Object
        ' Grows by one slot per worksheet as the print loop runs, so its indexes match
        ' varExcelWorksheets; the delete loop at the end reads it by the same indexes.
        Dim strPSFiles() As String
        Dim strTempFile As String
        ' A Short counter caps the worksheet index at 32767.
        Dim i As Short

        ' Raised outside the Try, so a missing file ends the call before any Excel instance exists
        ' and the Finally cleanup never runs.
        If Not File.Exists(strExcelWorkbook) Then Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strExcelWorkbook & " does not exist.")

        Try
            'create Excel object
            objExcelApp = CreateObject("Excel.Application")

            'open workbook
            objExcelBook = objExcelApp.Workbooks.Open(strExcelWorkbook, _
                                                      Password:=strPassword, _
                                                      WriteResPassword:=strWriteResPassword)


            'suppress display alerts
            objExcelApp.DisplayAlerts = False

            'create print count tracking variable to restart page numbering for each selection
            Dim intStart(UBound(varExcelWorksheets)) As Integer

            'set starting page number to 1
            For i = LBound(intStart) To UBound(intStart)
                ' Keeps the Windows Forms message loop running while the COM work blocks this
                ' thread.
                Application.DoEvents()
                ' Every selection starts at 1, so with three worksheets each printout numbers its
                ' own pages 1, 2, ... rather than continuing from the previous sheet's count.
                intStart(i) = 1
            Next

            'if no distiller is specified, then use "Generic PostScript Printer" 
            '(due to corrupt adobe install or no adobe installed, etc)
            If Trim(strDistiller) = "" Then strDistiller = PrinterName()

            'print ranges on each worksheet
            'generate PS files
            For i = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)

                Application.DoEvents()

                ' varExcelWorksheets(i) may be a sheet name or a sheet index, since Excel's
                ' Worksheets collection accepts either.
                objExcelSheet = objExcelBook.Worksheets(varExcelWorksheets(i))

                'turn off gridlines
                objExcelSheet.PageSetup.PrintGridlines = False

                'sets starting page number for Excel generated page numbers - &P - to start at 1 for each selection in MultiPS
                objExcelSheet.PageSetup.FirstPageNumber = intStart(i)

                'delete temp file if exists and create new file path
                If Val(AcrobatVersion()) > 7 Then
                    ' Val reads the leading number of the version text: 8.1 gives 8.1 and takes
                    ' this branch, while 7.0 gives 7 and empty or non-numeric text gives 0, and
                    ' both of those use TempFilePath instead.
                    strTempFile = m_strDistillerPath
                Else
                    strTempFile = TempFilePath
                End If

                'create proper file path
                strTempFile = strTempFile & UniqueFileName() & ".ps"

                'no need to check for file existence since a unique file is created
                If File.Exists(strTempFile) Then Kill(strTempFile)

                'add file path to array of temp PS files for deleting after PDF is made
                ReDim Preserve strPSFiles(i)
                strPSFiles(i) = strTempFile

                'print 
                'export a single page from worksheet
                If LCase(varRanges(i)) = "used_range" Then
                    ' PrintToFile with PrToFilename makes Excel write the driver's output into
                    ' strTempFile instead of sending it to a device; used_range prints the sheet's
                    ' UsedRange, and any other text is passed to Range as an address such as
                    ' A1:H40.
                    objExcelSheet.UsedRange.PrintOut(Copies:=1, _
                                         Preview:=False, _
                                         PrintToFile:=True, _
                                         Collate:=True, _
                                         PrToFilename:=strTempFile, _
                                         ActivePrinter:=strDistiller)
                Else
                    objExcelSheet.Range(varRanges(i)).PrintOut(Copies:=1, _
                                         Preview:=False, _
                                         PrintToFile:=True, _
                                         Collate:=True, _
                                         PrToFilename:=strTempFile, _
                                         ActivePrinter:=strDistiller)
                End If

                'make sure PS file is created - wait if need be
                WaitForFileCreation((strTempFile))

                Marshal.ReleaseComObject(objExcelSheet)
                objExcelSheet = Nothing

            Next

            'close and release Excel objects
            objExcelApp.DisplayAlerts = True
            ' Close(False) discards changes, including the gridline and page number settings made
            ' above, so the workbook on disk is left as it was.
            objExcelBook.Close(False)
            ' Releasing each reference and then setting it to Nothing lets the Finally block see
            ' that Excel is already shut down and skip its own cleanup.
            Marshal.ReleaseComObject(objExcelBook)
            objExcelBook = Nothing
            objExcelApp.Quit()
            'release com objects
            Marshal.ReleaseComObject(objExcelApp)
            ' Excel has quit before CreatePDFfromMultiPS runs, so PDF creation does not hold the
            ' workbook open.
            objExcelApp = Nothing

            'Create the PDF

            Call CreatePDFfromMultiPS(strPDFFile, strPSFiles, strDistiller, blnApplySecurity, "", blnSpoolJobs)

            'delete each PS file
            For i = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)

                Application.DoEvents()

                ' Runs only after CreatePDFfromMultiPS has returned; each path comes from
                ' strPSFiles at the same index it was stored under.
                Kill(strPSFiles(i))

            Next

        Catch ex As Exception

            ' The new exception's message is the whole text of the original, stack trace included,
            ' and the original is kept as InnerException.
            Throw New Exception(ex.ToString, ex)

        Finally

            ' Objects are still live here only when an exception was thrown before the normal
            ' close; the workbook is closed without saving and each COM reference is released so
            ' the Excel process can exit.
            If Not objExcelBook Is Nothing Then
                objExcelBook.Close(False)
                If Not objExcelSheet Is Nothing Then Marshal.ReleaseComObject(objExcelSheet)
                objExcelSheet = Nothing
                Marshal.ReleaseComObject(objExcelBook)
                objExcelBook = Nothing
            End If

            ' Quit is called before ReleaseComObject because the call needs the live reference.
            If Not objExcelApp Is Nothing Then
                objExcelApp.Quit()
                Marshal.ReleaseComObject(objExcelApp)
                objExcelApp = Nothing
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Simpler variant: opens the workbook without passwords, prints every selection through
    ''' PRINT_DRIVER, and calls CreatePDFfromMultiPS with an empty distiller name and with security
    ''' and spooling turned off. Its rules on the parallel worksheet and range arrays match the full
    ''' variant.
    ''' </summary>
    Public Sub G_CreatePDFfromMultiExcel(ByVal strPDFFile As String, _
                               ByVal strExcelWorkbook As String, _
                               ByVal varExcelWorksheets As Array, _
                               ByVal varRanges As Array)
        'Create PDF file from Multiple Excel worksheets

        Dim objExcelSheet As Object, objExcelBook As Object, objExcelApp As Object
        Dim strPSFiles() As String
        Dim strTempFile As String
        Dim i As Short

        If Not File.Exists(strExcelWorkbook) Then Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strExcelWorkbook & " does not exist.")

        Try

            'create Excel object
            objExcelApp = CreateObject("Excel.Application")

            'open workbook
            objExcelBook = objExcelApp.Workbooks.Open(strExcelWorkbook)

            'suppress display alerts
            objExcelApp.DisplayAlerts = False

            'create print count tracking variable to restart page numbering for each selection
            Dim intStart(UBound(varExcelWorksheets)) As Integer

            'set starting page number to 1
            For i = LBound(intStart) To UBound(intStart)
                ' Keeps the form responsive while the start page array is filled.
                Application.DoEvents()
                ' As in the full variant, each selection's page numbers restart at 1.
                intStart(i) = 1
            Next

            'print ranges on each worksheet
            'generate PS files
            For i = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)

                Application.DoEvents()

                objExcelSheet = objExcelBook.Worksheets(varExcelWorksheets(i))

                'turn off gridlines
                objExcelSheet.PageSetup.PrintGridlines = False

                'sets starting page number for Excel generated page numbers - &P - to start at 1 for each selection in MultiPS
                objExcelSheet.PageSetup.FirstPageNumber = intStart(i)

                'delete temp file if exists and create new file path
                If Val(AcrobatVersion()) > 7 Then
                    ' The same Val test on AcrobatVersion() as in the full variant chooses the
                    ' folder for the .ps file.
                    strTempFile = m_strDistillerPath
                Else
                    strTempFile = TempFilePath
                End If

                'create proper file path
                strTempFile = strTempFile & UniqueFileName() & ".ps"

                'no need to check for file existence since a unique file is created
                If File.Exists(strTempFile) Then Kill(strTempFile)

                'add file path to array of temp PS files for deleting after PDF is made
                ReDim Preserve strPSFiles(i)
                ' The index matches varExcelWorksheets, so the later delete loop finds each file.
                strPSFiles(i) = strTempFile

                'print 
                'export a single page from worksheet
                If LCase(varRanges(i)) = "used_range" Then
                    objExcelSheet.UsedRange.PrintOut(Copies:=1, _
                                         Preview:=False, _
                                         PrintToFile:=True, _
                                         Collate:=True, _
                                         PrToFilename:=strTempFile, _
                                         ActivePrinter:=PRINT_DRIVER)
                Else
                    ' Prints through PRINT_DRIVER whatever printer is currently active, and uses
                    ' the same used_range test as the full variant.
                    objExcelSheet.Range(varRanges(i)).PrintOut(Copies:=1, _
                                         Preview:=False, _
                                         PrintToFile:=True, _
                                         Collate:=True, _
                                         PrToFilename:=strTempFile, _
                                         ActivePrinter:=PRINT_DRIVER)
                End If

                'make sure PS file is created - wait if need be
                WaitForFileCreation((strTempFile))

                Marshal.ReleaseComObject(objExcelSheet)
                objExcelSheet = Nothing

            Next

            'close and release Excel objects
            objExcelApp.DisplayAlerts = True
            ' Discards the page setup changes so the workbook file is left unchanged.
            objExcelBook.Close(False)
            Marshal.ReleaseComObject(objExcelBook)
            objExcelBook = Nothing
            objExcelApp.Quit()
            'release com objects
            Marshal.ReleaseComObject(objExcelApp)
            ' Cleared so the Finally block skips a second Quit.
            objExcelApp = Nothing

            'Create the PDF

            Call CreatePDFfromMultiPS(strPDFFile, strPSFiles, "", False, "", False)

            'delete each PS file
            For i = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)

                Application.DoEvents()

                ' Deletes each temporary file once the PDF has been built.
                Kill(strPSFiles(i))

            Next

        Catch ex As Exception

            ' Wraps the error in the same way as the full variant, keeping the original as
            ' InnerException.
            Throw New Exception(ex.ToString, ex)

        Finally

            ' Reached with live objects only after an exception; closes without saving and
            ' releases the sheet, the workbook, then the application.
            If Not objExcelBook Is Nothing Then
                objExcelBook.Close(False)
                If Not objExcelSheet Is Nothing Then Marshal.ReleaseComObject(objExcelSheet)
                objExcelSheet = Nothing
                Marshal.ReleaseComObject(objExcelBook)
                objExcelBook = Nothing
            End If

            If Not objExcelApp Is Nothing Then
                objExcelApp.Quit()
                Marshal.ReleaseComObject(objExcelApp)
                objExcelApp = Nothing
            End If

        End Try

    End Sub

End Class
