' Prints one worksheet's named range, or its used range, to a temporary PostScript file through a
' distiller printer, using Excel automation, then passes that file to BuildPDF to make the target
' PDF. Option Strict Off is what lets the late-bound calls on the Object-typed Excel references
' compile. Each overload runs the same steps in order: check the workbook exists, open it, print,
' wait for the file, release Excel, and only then call BuildPDF. On the success path every
' reference is set to Nothing, so the Finally block only cleans up after a failure.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.IO
Imports System.Reflection
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32.SafeHandles
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Runtime.CompilerServices

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Error number raised when the workbook path does not exist.
    ''' </summary>

#Region "Excel"

    ''' <summary>
    ''' Lets the caller pass open and write-reservation passwords and a printer name, and sets
    ''' spooling; a blank or whitespace-only printer name falls back to PrinterName().
    ''' </summary>
    Sub CreatePDFfromExcel(ByVal strPDFFile As String, _
        ByVal strExcelWorkbook As String, _
        ByVal varExcelWorksheet As Object, _
        ByVal strRange As String, _
        ByVal strPassword As String, _
        ByVal strWriteResPassword As String, _
        ByVal strDistiller As String, _
        ByVal blnSpoolJobs As Boolean)

        ' The check runs before Excel is started, so a missing workbook raises an error without
        ' ever launching an Excel process.
        If File.Exists(strExcelWorkbook) = False = True Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        ' Declared outside the Try so that the Finally block can see them; any left unassigned are
        ' Nothing there.
        Dim xlApp As Object
        Dim xlWorkbook As Object
        Dim xlWorksheet As Object
        Dim strOutputFileName As String

        Try

            xlApp = CreateObject("Excel.Application")
            ' Both passwords go to Workbooks.Open as named arguments.
            xlWorkbook = xlApp.Workbooks.Open(strExcelWorkbook, Password:=strPassword, WriteResPassword:=strWriteResPassword)
            ' Alerts are turned off only after the open succeeds, so prompts raised during
            ' printing and closing are suppressed; the success path turns them back on before
            ' quitting.
            xlApp.DisplayAlerts = False
            ' Worksheets accepts either an index or a sheet name, which is why the parameter is
            ' typed Object, for example 1 or "Sheet1".
            xlWorksheet = xlWorkbook.Worksheets(varExcelWorksheet)

            ' Gridlines are turned off on this sheet's page setup before printing; the workbook is
            ' later closed without saving, so the change is not kept.
            xlWorksheet.PageSetup.PrintGridlines = False

            'Distiller
            If Trim(strDistiller) = "" Then strDistiller = PrinterName()

            ' The PostScript path is TempFilePath followed directly by UniqueFileName() and ".ps";
            ' any file already at that path is deleted so the file that appears afterwards comes
            ' from this print.
            strOutputFileName = TempFilePath
            strOutputFileName = strOutputFileName & UniqueFileName() & ".ps"

            'Kill file if it exists
            If File.Exists(strOutputFileName) Then Kill(strOutputFileName)

            'Print
            If LCase(strRange) = "used_range" Then
                ' The match ignores case, so "Used_Range" or "USED_RANGE" prints the UsedRange,
                ' while something like "B2:F40" goes to Range("B2:F40") instead. PrintToFile with
                ' PrToFilename sends the printer output to the .ps file rather than a device.
                xlWorksheet.UsedRange.PrintOut(Copies:=1, _
                                Preview:=False, _
                                PrintToFile:=True, _
                                Collate:=True, _
                                PrToFilename:=strOutputFileName, _
                                ActivePrinter:=strDistiller)
            Else
                xlWorksheet.Range(strRange).PrintOut(Copies:=1, _
                                Preview:=False, _
                                PrintToFile:=True, _
                                Collate:=True, _
                                PrToFilename:=strOutputFileName, _
                                ActivePrinter:=strDistiller)

            End If

            ' Excel is not closed until this call returns, so the print job finishes writing the
            ' file while Excel is still open.
            WaitForFileCreation(strOutputFileName)

            ' Clean up Excel and close file 
            xlApp.DisplayAlerts = True
            ' Release order is worksheet, then the workbook closed with False (no save), then the
            ' application quit. Each variable is set to Nothing so Finally does not close or
            ' release it a second time.
            Marshal.ReleaseComObject(xlWorksheet)
            xlWorksheet = Nothing
            xlWorkbook.Close(False)
            Marshal.ReleaseComObject(xlWorkbook)
            xlWorkbook = Nothing
            xlApp.Quit()
            Marshal.ReleaseComObject(xlApp)
            xlApp = Nothing

            ' Called only after Excel is fully released. This overload passes an empty job-options
            ' string and False for the two flags after it.
            BuildPDF(strOutputFileName, strPDFFile, "", False, False, blnSpoolJobs)

        Catch ex As Exception
            ' The new exception's message is the whole ToString of the original, stack trace
            ' included, and the original is kept as the inner exception.
            Throw New Exception(ex.ToString, ex)
        Finally

            ' Reached with a live workbook only when something failed between opening and the
            ' normal cleanup; the workbook is closed unsaved before its references are released.
            If xlWorkbook Is Nothing = False Then
                ' Clean up Excel and close file 
                xlWorkbook.Close(False)
                If xlWorksheet Is Nothing = False Then Marshal.ReleaseComObject(xlWorksheet)
                xlWorksheet = Nothing
                Marshal.ReleaseComObject(xlWorkbook)
                xlWorkbook = Nothing
            End If

            ' Quits and releases the Excel process that was left running after a failure, whether
            ' or not the workbook was opened.
            If xlApp Is Nothing = False Then
                ' Clean up Excel and close file 
                xlApp.Quit()
                Marshal.ReleaseComObject(xlApp)
                xlApp = Nothing
            End If


        End Try

    End Sub

    ''' <summary>
    ''' Opens the workbook without passwords and always prints to PrinterName(), with no
    ''' caller-supplied printer.
    ''' </summary>
    Sub CreatePDFfromExcel(ByVal strPDFFile As String, _
    ByVal strExcelWorkbook As String, _
    ByVal varExcelWorksheet As Object, _
    ByVal strRange As String, _
    ByVal blnApplySecurity As Boolean)

        If File.Exists(strExcelWorkbook) = False = True Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        Dim xlApp As Object
        Dim xlWorkbook As Object
        Dim xlWorksheet As Object
        Dim strOutputFileName, strPrinter As String

        Try

            xlApp = CreateObject("Excel.Application")
            ' No password arguments are given here, unlike the other two overloads.
            xlWorkbook = xlApp.Workbooks.Open(strExcelWorkbook)
            xlApp.DisplayAlerts = False
            xlWorksheet = xlWorkbook.Worksheets(varExcelWorksheet)

            xlWorksheet.PageSetup.PrintGridlines = False

            'Distiller
            strPrinter = PrinterName()

            strOutputFileName = TempFilePath
            strOutputFileName = strOutputFileName & UniqueFileName() & ".ps"

            'Kill file if it exists
            If File.Exists(strOutputFileName) Then Kill(strOutputFileName)

            'Print
            If LCase(strRange) = "used_range" Then
                xlWorksheet.UsedRange.PrintOut(Copies:=1, _
                                Preview:=False, _
                                PrintToFile:=True, _
                                Collate:=True, _
                                PrToFilename:=strOutputFileName, _
                                ActivePrinter:=strPrinter)
            Else
                xlWorksheet.Range(strRange).PrintOut(Copies:=1, _
                                Preview:=False, _
                                PrintToFile:=True, _
                                Collate:=True, _
                                PrToFilename:=strOutputFileName, _
                                ActivePrinter:=strPrinter)

            End If

            WaitForFileCreation(strOutputFileName)

            ' Clean up Excel and close file 
            xlApp.DisplayAlerts = True
            Marshal.ReleaseComObject(xlWorksheet)
            xlWorksheet = Nothing
            xlWorkbook.Close(False)
            Marshal.ReleaseComObject(xlWorkbook)
            xlWorkbook = Nothing
            xlApp.Quit()
            Marshal.ReleaseComObject(xlApp)
            xlApp = Nothing

            ' blnApplySecurity goes in the fourth argument, where the other overloads pass False,
            ' and spooling is always False here.
            BuildPDF(strOutputFileName, strPDFFile, "", blnApplySecurity, False, False)

        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally

            ' Same failure cleanup as the other overloads: close the workbook unsaved, then
            ' release the sheet and the workbook.
            If xlWorkbook Is Nothing = False Then
                ' Clean up Excel and close file 
                xlWorkbook.Close(False)
                If xlWorksheet Is Nothing = False Then Marshal.ReleaseComObject(xlWorksheet)
                xlWorksheet = Nothing
                Marshal.ReleaseComObject(xlWorkbook)
                xlWorkbook = Nothing
            End If

            ' Quits and releases Excel if the success path did not get that far.
            If xlApp Is Nothing = False Then
                ' Clean up Excel and close file 
                xlApp.Quit()
                Marshal.ReleaseComObject(xlApp)
                xlApp = Nothing
            End If


        End Try

    End Sub

#End Region

End Class
