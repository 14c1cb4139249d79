' Converts one worksheet range of an Excel workbook to PDF by driving Excel through late-bound
' COM, so Option Strict must stay Off for the Object member calls to compile. Each of the three
' overloads runs the same steps: check the file, open it in a new Excel instance, print the range
' to a uniquely named PostScript file, wait for that file, then release the worksheet, workbook
' and application before handing the file to BuildPDF. The overloads differ only in which
' passwords reach Workbooks.Open. The Finally block shuts down whatever the Try path did not
' already release.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Management
Imports System.IO
Imports System.Reflection

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Error number passed to Err.Raise by every overload when the workbook path does not exist.
    ''' </summary>

#Region " ************ Printing from another document. ************ "

    ''' <summary>
    ''' Variant for workbooks that need no password. varExcelWorksheet is an Object so it can carry
    ''' either a sheet name or an index into Worksheets.
    ''' </summary>
    Public Sub G_CreatePDFfromExcel(ByVal strPDFFile As String,
            ByVal strExcelWorkbook As String, ByVal varExcelWorksheet As Object,
            ByVal strRange As String, ByVal blnApplySecurity As Boolean,
            ByVal strPrinter As String)

        ' Checked before CreateObject, so a missing file never starts an Excel process.
        If System.IO.File.Exists(strExcelWorkbook) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        ' Declared outside Try so Finally can see them. They stay Nothing until assigned, which
        ' lets Finally skip any object that was never created.
        Dim objDocument As Object, objExcelWS As Object, objExcelApp As Object
        Dim strTempFile As String
        Try
            'Shell out to Excel and open the file.
            objExcelApp = CreateObject("Excel.Application")
            objDocument = objExcelApp.Workbooks.Open(strExcelWorkbook)
            ' Silences Excel prompts during printing and closing. It is set back to True before
            ' the workbook is closed.
            objExcelApp.DisplayAlerts = False
            objExcelWS = objDocument.Worksheets(varExcelWorksheet)

            'Turn off gridlines.
            objExcelWS.PageSetup.PrintGridlines = False

            ' Joined to the file name with no separator added, so TempFilePath must end with one,
            ' for example "C:\Temp\" plus name plus ".ps".
            strTempFile = Me.TempFilePath

            strTempFile = strTempFile & UniqueFileName() & ".ps"
            ' Removes any earlier file at this path, so a file found there later can only come
            ' from this print job.
            If System.IO.File.Exists(strTempFile) Then FileSystem.Kill(strTempFile)

            'Use generic postscript printer to print to file, the "ActivePrinter" should
            '        only be set to one of the postscript printers (as printed above)
            If Trim(strPrinter) = "" Then strPrinter = PRINT_DRIVER

            ' Case-insensitive match, so "Used_Range" or "USED_RANGE" also print the sheet's used
            ' range. Any other text goes to Range as an address or name, such as "A1:D20".
            If LCase(strRange) = "used_range" Then
                ' PrintToFile with PrToFilename sends the printer driver's output to strTempFile
                ' instead of to a device.
                objExcelWS.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strTempFile, ActivePrinter:=strPrinter)
            Else
                objExcelWS.Range(strRange).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strTempFile, ActivePrinter:=strPrinter)
            End If
            'NOTE: When there are are a lot of sheets to be printed to PDF, the app
            '       can throw this error: "RPC server is unavailable (Exception from 
            '       HRESULT: 0x800706BA)". The solution is to use Application.indirect
            '       on the sheets collection. Say you initiated the Object varExcelWS
            '       as "Sheets" then name range it assigned a name to the object as
            '       Set Sheets = objDocument.Sheets. Then substitute varExcelWS for
            '       objDocument.Sheets.
            WaitForFileCreation(strTempFile)

            'Release the Excel object.
            objExcelApp.DisplayAlerts = True
            ' Release order is worksheet, workbook, then application. Each variable is set to
            ' Nothing so the Finally block, which also runs on success, does not close or quit a
            ' second time.
            Marshal.ReleaseComObject(objExcelWS)
            objExcelWS = Nothing

            'Release the Document object.
            objDocument.Close(False)
            ' Close(False) discards changes such as the gridline setting, so the source workbook
            ' is left unchanged on disk.
            Marshal.ReleaseComObject(objDocument)
            objDocument = Nothing

            'Release the Application object.
            objExcelApp.Quit()
            ' Quit comes before the release so the Excel process can end before BuildPDF runs.
            Marshal.ReleaseComObject(objExcelApp)
            objExcelApp = Nothing

            ' Create the PDF.
            Me.BuildPDF(strTempFile, strPDFFile, "", blnApplySecurity, False, False)
        Catch errX As Exception
            ' The new message is the full ToString of the original, stack trace included, and the
            ' original is kept as the inner exception.
            Throw New System.Exception(errX.ToString, errX)
        Finally
            ' After a normal run every variable is already Nothing, so this branch only does work
            ' after a failure between Open and the release steps.
            If Not objDocument Is Nothing Then
                'Release the Document object.
                objDocument.Close(False)
                ' The worksheet may still be Nothing if the failure came from Open or from the
                ' Worksheets lookup.
                If Not objExcelWS Is Nothing Then
                    Marshal.ReleaseComObject(objExcelWS)
                    objExcelWS = Nothing
                End If
                Marshal.ReleaseComObject(objDocument)
                objDocument = Nothing
            End If
            ' Quitting here keeps a failed conversion from leaving a hidden Excel process running.
            If Not objExcelApp Is Nothing Then
                'Release the Application object.
                objExcelApp.Quit()
                Marshal.ReleaseComObject(objExcelApp)
                objExcelApp = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as the first overload, but strPassword is passed as the workbook's open password.
    ''' </summary>
    Public Sub G_CreatePDFfromExcel(ByVal strPDFFile As String,
        ByVal strExcelWorkbook As String, ByVal varExcelWorksheet As Object,
        ByVal strRange As String, ByVal blnApplySecurity As Boolean,
        ByVal strPrinter As String, ByVal strPassword As String)

        If System.IO.File.Exists(strExcelWorkbook) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        Dim objDocument As Object, objExcelWS As Object, objExcelApp As Object
        Dim strTempFile As String
        Try
            'Shell out to Excel and open the file.
            objExcelApp = CreateObject("Excel.Application")
            ' The Password argument opens a workbook protected by a password to open. A wrong
            ' password makes Open throw, and Finally then quits Excel.
            objDocument = objExcelApp.Workbooks.Open(strExcelWorkbook, _
                                            Password:=strPassword)
            objExcelApp.DisplayAlerts = False
            objExcelWS = objDocument.Worksheets(varExcelWorksheet)

            'Turn off gridlines.
            objExcelWS.PageSetup.PrintGridlines = False

            ' The path must already end with a separator, because the name is appended directly.
            strTempFile = Me.TempFilePath

            strTempFile = strTempFile & UniqueFileName() & ".ps"
            If System.IO.File.Exists(strTempFile) Then FileSystem.Kill(strTempFile)

            'Use generic postscript printer to print to file, the "ActivePrinter" should
            '        only be set to one of the postscript printers (as printed above)
            If Trim(strPrinter) = "" Then strPrinter = PRINT_DRIVER

            ' The "used_range" keyword is matched case-insensitively here as well. Any other value
            ' is resolved by the worksheet's Range.
            If LCase(strRange) = "used_range" Then
                objExcelWS.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strTempFile, ActivePrinter:=strPrinter)
            Else
                objExcelWS.Range(strRange).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strTempFile, ActivePrinter:=strPrinter)
            End If
            'NOTE: When there are are a lot of sheets to be printed to PDF, the app
            '       can throw this error: "RPC server is unavailable (Exception from 
            '       HRESULT: 0x800706BA)". The solution is to use Application.indirect
            '       on the sheets collection. Say you initiated the Object varExcelWS
            '       as "Sheets" then name range it assigned a name to the object as
            '       Set Sheets = objDocument.Sheets. Then substitute varExcelWS for
            '       objDocument.Sheets.
            WaitForFileCreation(strTempFile)

            'Release the Excel object.
            objExcelApp.DisplayAlerts = True
            ' Set to Nothing after release so Finally treats the worksheet as already handled.
            Marshal.ReleaseComObject(objExcelWS)
            objExcelWS = Nothing

            'Release the Document object.
            objDocument.Close(False)
            Marshal.ReleaseComObject(objDocument)
            objDocument = Nothing

            'Release the Application object.
            objExcelApp.Quit()
            Marshal.ReleaseComObject(objExcelApp)
            objExcelApp = Nothing

            ' Create the PDF.
            Me.BuildPDF(strTempFile, strPDFFile, "", blnApplySecurity, False, False)
        Catch errX As Exception
            ' Callers see a plain Exception whose message holds the full text of the original
            ' error.
            Throw New System.Exception(errX.ToString, errX)
        Finally
            ' Does work only when the Try path stopped before the workbook was released.
            If Not objDocument Is Nothing Then
                'Release the Document object.
                objDocument.Close(False)
                If Not objExcelWS Is Nothing Then
                    Marshal.ReleaseComObject(objExcelWS)
                    objExcelWS = Nothing
                End If
                Marshal.ReleaseComObject(objDocument)
                objDocument = Nothing
            End If
            ' Ensures the Excel instance started by CreateObject is quit even after a failure.
            If Not objExcelApp Is Nothing Then
                'Release the Application object.
                objExcelApp.Quit()
                Marshal.ReleaseComObject(objExcelApp)
                objExcelApp = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds strWriteResPassword, passed as WriteResPassword so that a write-reserved workbook opens
    ''' without a prompt. Every other step matches the earlier overloads.
    ''' </summary>
    Public Sub G_CreatePDFfromExcel(ByVal strPDFFile As String,
    ByVal strExcelWorkbook As String, ByVal varExcelWorksheet As Object,
    ByVal strRange As String, ByVal blnApplySecurity As Boolean,
    ByVal strPrinter As String, ByVal strPassword As String,
    ByVal strWriteResPassword As String)

        ' Raising here happens before any COM object exists, so nothing needs cleanup.
        If System.IO.File.Exists(strExcelWorkbook) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If
        Dim objDocument As Object, objExcelWS As Object, objExcelApp As Object
        Dim strTempFile As String
        Try
            'Shell out to Excel and open the file.
            objExcelApp = CreateObject("Excel.Application")
            ' Both passwords are named arguments, so the optional Open parameters between them
            ' keep their defaults.
            objDocument = objExcelApp.Workbooks.Open(strExcelWorkbook, Password:=strPassword, _
                        WriteResPassword:=strWriteResPassword)
            objExcelApp.DisplayAlerts = False
            objExcelWS = objDocument.Worksheets(varExcelWorksheet)

            'Turn off gridlines.
            objExcelWS.PageSetup.PrintGridlines = False

            ' A fresh name from UniqueFileName keeps separate calls from writing to the same temp
            ' file.
            strTempFile = Me.TempFilePath

            strTempFile = strTempFile & UniqueFileName() & ".ps"
            If System.IO.File.Exists(strTempFile) Then FileSystem.Kill(strTempFile)

            'Use generic postscript printer to print to file, the "ActivePrinter" should
            '        only be set to one of the postscript printers (as printed above)
            If Trim(strPrinter) = "" Then strPrinter = PRINT_DRIVER

            ' Picks between the sheet's used range and the range named by strRange, as in the
            ' other overloads.
            If LCase(strRange) = "used_range" Then
                objExcelWS.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strTempFile, ActivePrinter:=strPrinter)
            Else
                objExcelWS.Range(strRange).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strTempFile, ActivePrinter:=strPrinter)
            End If
            'NOTE: When there are are a lot of sheets to be printed to PDF, the app
            '       can throw this error: "RPC server is unavailable (Exception from 
            '       HRESULT: 0x800706BA)". The solution is to use Application.indirect
            '       on the sheets collection. Say you initiated the Object varExcelWS
            '       as "Sheets" then name range it assigned a name to the object as
            '       Set Sheets = objDocument.Sheets. Then substitute varExcelWS for
            '       objDocument.Sheets.
            WaitForFileCreation(strTempFile)

            'Release the Excel object.
            objExcelApp.DisplayAlerts = True
            ' The worksheet must be released before the workbook that owns it.
            Marshal.ReleaseComObject(objExcelWS)
            objExcelWS = Nothing

            'Release the Document object.
            objDocument.Close(False)
            Marshal.ReleaseComObject(objDocument)
            objDocument = Nothing

            'Release the Application object.
            objExcelApp.Quit()
            Marshal.ReleaseComObject(objExcelApp)
            objExcelApp = Nothing

            ' Create the PDF.
            Me.BuildPDF(strTempFile, strPDFFile, "", blnApplySecurity, False, False)
        Catch errX As Exception
            ' Wraps the error with its full text and keeps the original as the inner exception.
            Throw New System.Exception(errX.ToString, errX)
        Finally
            ' The workbook is closed without saving before its reference is released.
            If Not objDocument Is Nothing Then
                'Release the Document object.
                objDocument.Close(False)
                If Not objExcelWS Is Nothing Then
                    Marshal.ReleaseComObject(objExcelWS)
                    objExcelWS = Nothing
                End If
                Marshal.ReleaseComObject(objDocument)
                objDocument = Nothing
            End If
            ' Quitting and releasing the application here ends the Excel process that CreateObject
            ' started.
            If Not objExcelApp Is Nothing Then
                'Release the Application object.
                objExcelApp.Quit()
                Marshal.ReleaseComObject(objExcelApp)
                objExcelApp = Nothing
            End If
        End Try
    End Sub

#End Region

End Class
