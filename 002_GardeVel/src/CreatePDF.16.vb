' Opens a workbook in a new late-bound Excel instance, prints worksheet ranges to PostScript files
' through a printer driver, closes Excel, then passes the PostScript on for PDF building.
' G_CreatePDFfromExcel prints one range of one sheet and hands the single file to BuildPDF with
' the security and spooling flags. CreatePDFfromMultiExcel prints one range per listed sheet into
' separate files, combines them through CreatePDFfromMultiPS, then deletes them. Both release
' worksheet, workbook and application in that order, and each Finally repeats the cleanup for any
' reference still set after an error. Option Strict Off is needed because every Excel call goes
' through Object variables.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Error number raised when the workbook path does not exist.
    ''' </summary>

    ''--Method            :  G_CreatePDFfromExcel
    ''--Type              :  SUB
    ''--Description       :  Generic Method to create PDF from Excel Sheet
    ''--Returns           :  VOID.  Raises Error Condition.
    ''--Parameters        :  strPDFFile            --(str)--> Location of PDF File to be generated. STRING
    ''                       strExcelWorkbook      --(str)--> Excel Workbook File Path. STRING
    ''                       varExcelWorksheet     --(var)--> Sheet to be printed. Either name or index. VARIANT
    ''                       strRange              --(str)--> What portion of the Excel sheet to print. STRING
    ''                       blnApplySecurity      --(bln)--> To apply security or NOT. TRUE: will use the IDSecurity settings. FALSE: will not apply security. BOOLEAN
    ''                       strPrinter            --(str)--> Name of printer driver to use for PDF Creation. If empty, then use “Generic PostScript Printer” STRING
    ''                       strPassword           --(str)--> Password for opening the protected Excel file. STRING
    ''                       strWriteResPassword   --(str)--> Password for modifying the protected Excel file. STRING
    ''                       strJobOptionsFile     --(str)--> Distiller Job Options file to use.
    ''--Assumptions       :  None
    ''--Effects           :  One new PDF File.
    ''--Anticipated Usage :  To create PDF from one or more worksheets
    '' ---------------------------------------------------------------------------------------------------------
    Public Sub G_CreatePDFfromExcel(ByVal strPDFFile As String, ByVal strExcelWorkbook As String, _
                                    ByVal varExcelWorksheet As Object, ByVal strRange As String, _
                                    ByVal blnApplySecurity As Boolean, ByVal strPrinter As String, _
                                    ByVal strPassword As String, ByVal strWriteResPassword As String, _
                                    ByVal blnSpoolJobs As Boolean, ByVal strJobOptionsFile As String)
        ' objWorkbooks holds the single Workbook returned by Open, not the Workbooks collection.
        Dim objWorkbooks As Object
        Dim objExcelApp As Object
        Dim objWorkSheet As Object
        Dim strPSFile As String
        ' The Catch clause below assigns to this variable instead of declaring its own.
        Dim ex As Exception

        'raise error
        '//check for invalid excel file
        If Not System.IO.File.Exists(strExcelWorkbook) Then
            ' The check is raised before the Try, so a missing file never starts Excel and never
            ' reaches the cleanup in Finally.
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        ' Every failure from here on, BuildPDF included, is rethrown wrapped, while Finally closes
        ' whatever Excel objects are still set.
        Try

            '----->Create all of the neccesary objects to print from Excel

                '//Create a new Excel Application Object
                objExcelApp = CreateObject("Excel.Application")

                '//Open the specified excel file
                objWorkbooks = objExcelApp.Workbooks.Open(strExcelWorkbook, Password:=strPassword, WriteResPassword:=strWriteResPassword)

                '//Set the DisplayAlerts property to false
                objExcelApp.DisplayAlerts = False

                '//Set the W/S to be printed
                objWorkSheet = objWorkbooks.Worksheets(varExcelWorksheet)

                '//set option to hide gridlines before printing to PDF
                objWorkSheet.PageSetup.PrintGridlines = False

            '----->For PDF Creation
            '----->use postscript printer to create PDF
            strPSFile = TempFilePath
            ' The PostScript file lives in the temp path under a unique name plus ".ps".
            strPSFile = strPSFile & UniqueFileName() & ".ps"
                ' A leftover file at the same path is removed so the printout below writes a fresh
                ' one.
                If System.IO.File.Exists(strPSFile) Then Kill(strPSFile)

            '----->printer
            If Trim$(strPrinter) = "" Then
                ' A blank or all-space printer name falls back to the default driver. A strRange
                ' of "used_range" in any letter case prints the sheet's UsedRange; any other value
                ' is passed to Range as an address.
                strPrinter = PRINT_DRIVER
            End If

                '//If the Used_Range property is specified then print
                If LCase$(strRange) = "used_range" Then
                    '//Print the used range of the worksheet based on the specified parameters
                    objWorkSheet.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPSFile, ActivePrinter:=strPrinter)
                Else
                    '//Print the specified range of cells based on the specified parameters
                    objWorkSheet.Range(strRange).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPSFile, ActivePrinter:=strPrinter)
                End If
            ' Excel is only closed after this call returns for the PostScript file, so the
            ' printout is not cut short by Quit.
            WaitForFileCreation(strPSFile)

            ' Alerts are turned back on before the workbook is closed.
            objExcelApp.DisplayAlerts = True

            '//Release the Active Sheet
            Marshal.ReleaseComObject((objWorkSheet))

            ' Clearing each reference after release matters because Finally tests Is Nothing; a
            ' reference left set would be closed and released a second time.
            objWorkSheet = Nothing

            '//Close the Active Workbook
            objWorkbooks.Close(False)
            Marshal.ReleaseComObject((objWorkbooks))

            ' Once this is Nothing, the whole workbook branch of Finally is skipped, worksheet
            ' included.
            objWorkbooks = Nothing

            '//Quit Microsoft Excel
            objExcelApp.Quit()
            Marshal.ReleaseComObject((objExcelApp))

            ' Excel is fully released before BuildPDF runs, so the PDF step does not hold an Excel
            ' instance.
            objExcelApp = Nothing

            '------->convert PS to PDF & apply security
            '------->PS file is converted to PDF and deleted
            '------->ID Security is applied by PDFIDGardeVel App. if blnApplySecurity = True

            BuildPDF(strPSFile, strPDFFile, strJobOptionsFile, blnApplySecurity, False, blnSpoolJobs)

            ' Exit Sub inside Try still runs Finally, which finds every reference Nothing and does
            ' nothing.
            Exit Sub

        'error handler
        Catch ex
            ' ex.ToString, stack trace included, becomes the new message, and the original is kept
            ' as the inner exception.
            Throw New Exception(ex.ToString, ex)

        Finally

            '//Regardless if there are any sort run-time errors we need to kill any left over instances of Excel

            If Not objWorkbooks Is Nothing Then
                '//Release the Active Sheet
                objWorkbooks.Close(False)
                ' The worksheet is only released inside the workbook branch, since the sheet can
                ' only exist once the workbook has opened.
                If Not objWorkSheet Is Nothing Then
                    Marshal.ReleaseComObject(objWorkSheet)
                End If

                objWorkSheet = Nothing

                '//Release the Workbooks object
                Marshal.ReleaseComObject(objWorkbooks)

                objWorkbooks = Nothing
            End If

            '/Release the Application object
            If Not (objExcelApp Is Nothing) Then
                ' Quit runs even when Open failed, so an Excel started by CreateObject is not left
                ' running.
                objExcelApp.Quit()
                Marshal.ReleaseComObject(objExcelApp)
                objExcelApp = Nothing
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Looks through all processes for one whose main window handle, compared as text, equals
    ''' o.Hwnd. It kills that process only if it is still running and its handle reads as "0",
    ''' returning True only after a kill.
    ''' </summary>
    Private Function KillProcess(ByVal o As Object) As Boolean
        '--Method     :   KillProcess()
        '--Type       :   FUNCTION
        '--Description:   Kills a Instance of Microsoft Excel. This is used as a last resort to
        '                   close up all MS Excel processes
        '--Returns    :   BOOLEAN    -Successful kill
        '--Parameters :   o  Any Object that contains a Window handle
        '--Assumptions:   a Window Handle is provided
        Dim i As Integer
        ' bln records whether the loop found a match.
        Dim bln As Boolean
        Dim arrProcess() As Process

        'get a list of all process
        arrProcess = Process.GetProcesses

        ' Exit For leaves i at the matching index, which the kill step below reuses.
        For i = 0 To arrProcess.GetUpperBound(0)
            If arrProcess(i).MainWindowHandle.ToString = o.Hwnd.ToString Then
                bln = True
                Exit For
            End If
        Next i

        ' Without a match, i ends one past the last index, so bln guards the array access.
        If bln Then
            If arrProcess(i).HasExited = False Then
                If arrProcess(i).MainWindowHandle.ToString = "0" Then
                    arrProcess(i).Kill()
                    Return True
                End If
            End If
        End If

        ' Reached when nothing matched, the process had exited, or its handle was not "0".
        Return False

    End Function

    ''' <summary>
    ''' Prints varRanges(i) of sheet varExcelWorksheets(i) for each index, so both arrays must share
    ''' bounds. There is no "used_range" case, no password and no security flag here.
    ''' </summary>
    Public Sub CreatePDFfromMultiExcel(ByVal strPDFFile As String, ByVal strExcelWorkbook As String, ByVal varExcelWorksheets As System.Array, ByVal varRanges As Object)
        Dim objWorkbooks As Object
        Dim objExcelApp As Object
        Dim objWorkSheet As Object
        Dim strPrinters() As String

        ' The same printer name is used for every printout and is passed on to
        ' CreatePDFfromMultiPS.
        Dim strPrinterName As String = PrinterName()
        Dim strPSFile As String
        ' intCounter is sized from the sheet array's upper bound. It lines up with the sheets only
        ' when that array starts at 0.
        Dim intCounter() As Integer
        ' A Short index limits the loops to 32767 sheets.
        Dim i As Short

        'raise error
        '//check to see if the excel file exists
        If Not System.IO.File.Exists(strExcelWorkbook) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        Try

            '------->Create all of the neccesary objects to print from Excel

            '//Create a new Excel Application Object
            objExcelApp = CreateObject("Excel.Application")

            '//Open the specified excel file
            objWorkbooks = objExcelApp.Workbooks.Open(strExcelWorkbook)

            '//Set the DisplayAlerts property to false
            objExcelApp.DisplayAlerts = False

            '//Redim the intCounter array based on the Excel Worksheets array
            ReDim intCounter(0 To UBound(varExcelWorksheets))

            '//Initialize intCounter to 1
            For i = LBound(intCounter) To UBound(intCounter)
                ' DoEvents keeps the Windows Forms message loop running during the long
                ' automation.
                System.Windows.Forms.Application.DoEvents()
                ' Every entry is 1, so each sheet's page numbering restarts at 1.
                intCounter(i) = 1
            Next i

            For i = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)

                System.Windows.Forms.Application.DoEvents()

                '//Get the Active Sheet from the Workbook to be printed
                objWorkSheet = objWorkbooks.Worksheets(varExcelWorksheets(i))

                '//set option to hide gridlines before printing to PDF
                objWorkSheet.PageSetup.PrintGridlines = False

                '//Set the first page number
                objWorkSheet.PageSetup.FirstPageNumber = intCounter(i)

                '//Where do we get the storage area for the PostScript interim file?
                If Val(AcrobatVersion()) > 7 Then
                    ' Val reads the leading number of the version string, so "8.0" gives 8 and
                    ' uses the Distiller path, while a non-numeric string gives 0 and falls back
                    ' to the temp path.
                    strPSFile = m_strDistillerPath
                Else
                    strPSFile = TempFilePath
                End If

                strPSFile = strPSFile & UniqueFileName() & ".ps"
                If System.IO.File.Exists(strPSFile) Then Kill(strPSFile)
                ' The array grows by one each pass, so for three sheets at 0, 1 and 2 it ends with
                ' three PostScript paths in print order.
                ReDim Preserve strPrinters(0 To i)
                strPrinters(i) = strPSFile

                '//Print the specified range of cells or the active page of the worksheet based on the specified parameters
                objWorkSheet.Range(varRanges(i)).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strPSFile, ActivePrinter:=strPrinterName)

                '//We need to check if the Postscript file exists. If not exit loop and wait for file creation
                WaitForFileCreation(strPSFile)

                '//Release the Active Sheet
                Marshal.ReleaseComObject(objWorkSheet)
                objWorkSheet = Nothing

            Next i

            ' Excel is released before the PostScript files are combined, as in the single-sheet
            ' routine.
            objExcelApp.DisplayAlerts = True

            '//Close the Active Workbook
            objWorkbooks.Close(False)
            Marshal.ReleaseComObject((objWorkbooks))

            objWorkbooks = Nothing

            '//Quit Microsoft Excel
            objExcelApp.Quit()
            Marshal.ReleaseComObject((objExcelApp))

            objExcelApp = Nothing

            'Never relevant if multi pages from 1 File.
            CreatePDFfromMultiPS(strPDFFile, strPrinters, strPrinterName)

            ' The PostScript files are deleted only after combining succeeds; if
            ' CreatePDFfromMultiPS throws, they stay on disk.
            For i = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                System.Windows.Forms.Application.DoEvents()

                '//Kill the Postscript file
                Kill(strPrinters(i))
            Next i

            ' Finally still runs but finds every reference cleared.
            Exit Sub

            'error handler
        Catch ex As Exception
            ' The failure is wrapped the same way as in G_CreatePDFfromExcel.
            Throw New Exception(ex.ToString, ex)

        Finally

            '//Regardless if there are any sort run-time errors we need to kill any left over instances of Excel

            If Not objWorkbooks Is Nothing Then
                '//Release the Active Sheet
                objWorkbooks.Close(False)
                ' Only a worksheet still held when a pass failed is released here; each finished
                ' pass releases its own sheet in the loop.
                If Not objWorkSheet Is Nothing Then
                    Marshal.ReleaseComObject(objWorkSheet)
                End If
                ' Cleared so a later check cannot release the worksheet again.
                objWorkSheet = Nothing

                '//Release the Workbooks object
                Marshal.ReleaseComObject(objWorkbooks)
                ' Cleared so the application branch below runs on its own.
                objWorkbooks = Nothing
            End If

            '/Release the Application object
            If Not (objExcelApp Is Nothing) Then
                ' Quitting here covers failures that happen before the normal Quit call is
                ' reached.
                objExcelApp.Quit()
                Marshal.ReleaseComObject(objExcelApp)
                objExcelApp = Nothing
            End If

        End Try

    End Sub

End Class
