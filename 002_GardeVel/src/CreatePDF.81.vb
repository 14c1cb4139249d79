Option Explicit On

Imports System.Runtime.InteropServices
Imports System.IO

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Overload for protected workbooks and a chosen distiller. A blank or whitespace-only
    ''' strDistiller falls back to PrinterName(), and strJobOptionsFile and blnSpoolJobs are passed
    ''' on to RedistillAndEncrypt.
    ''' </summary>
    Public Sub CreatePDFfromExcel(ByVal strPDFFile As String, ByVal strExcelWorkbook As String, ByVal varExcelWorksheet As Object, ByVal strRange As String, ByVal strPassword As String, ByVal strWriteResPassword As String, ByVal strDistiller As String, ByVal blnSpoolJobs As Boolean, ByVal strJobOptionsFile As String)

        ' The file is checked before Excel is started, so a bad path raises an error without
        ' launching a process.
        If Not System.IO.File.Exists(strExcelWorkbook) Then
            Err.Raise(-2147467008, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, BduSX.TextCodec.DecodeBase64Unicode("RgBpAGwAZQAgAA==") & strExcelWorkbook & BduSX.TextCodec.DecodeBase64Unicode("IABkAG8AZQBzACAAbgBvAHQAIABlAHgAaQBzAHQALgA="))
            Exit Sub

        End If

        Dim objExcelApp As Object
        Dim objExcelWorkbook As Object
        Dim objExcelWorksheet As Object
        Dim strTempFile As String

        Try
            'Create the Excel object
            objExcelApp = CreateObject(BduSX.TextCodec.DecodeBase64Unicode("RQB4AGMAZQBsAC4AQQBwAHAAbABpAGMAYQB0AGkAbwBuAA=="))

            'Open the Excel file
            objExcelWorkbook = objExcelApp.Workbooks.Open(strExcelWorkbook, Password:=strPassword, WriteResPassword:=strWriteResPassword)

            'Turn of all alerts
            objExcelApp.DisplayAlerts = False

            'Set the active worksheet
            objExcelWorksheet = objExcelWorkbook.Worksheets(varExcelWorksheet)

            'Need to turn off page gridlines in Excel otherwise GhostScript will generate
            'errors in the file and not render the page correctly.
            objExcelWorksheet.PageSetup.PrintGridlines = False

            If Trim(strDistiller) = "" Then
                strDistiller = PrinterName()
            End If

            'Create the temp file name
            strTempFile = TempFilePath
            strTempFile = strTempFile & UniqueFileName() & BduSX.TextCodec.DecodeBase64Unicode("LgBwAHMA")

            ' Removes any file already at this path, so a leftover from an earlier run cannot be
            ' taken as this job's output.
            If System.IO.File.Exists(strTempFile) Then Kill(strTempFile)

            'Print to the PS file
            If LCase(strRange) = BduSX.TextCodec.DecodeBase64Unicode("dQBzAGUAZABfAHIAYQBuAGcAZQA=") Then
                ' PrintToFile with ActivePrinter sends the distiller's output to strTempFile
                ' instead of a device, one copy only.
                objExcelWorksheet.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strTempFile, ActivePrinter:=strDistiller)
            Else
                objExcelWorksheet.Range(strRange).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strTempFile, ActivePrinter:=strDistiller)
            End If

            'Wait for spooler
            WaitForFileCreation(strTempFile)

            ' Alerts are switched back on before release, so this Excel instance is left as it was
            ' found.
            objExcelApp.DisplayAlerts = True
            Marshal.ReleaseComObject(objExcelWorksheet)
            objExcelWorksheet = Nothing

            ' Closing without saving discards the gridline change, so the workbook on disk keeps
            ' its own page setup.
            objExcelWorkbook.Close(False)
            Marshal.ReleaseComObject(objExcelWorkbook)
            ' Each object is set to Nothing once released, so the Finally block skips it and does
            ' not close or release it a second time.
            objExcelWorkbook = Nothing

            objExcelApp.Quit()
            Marshal.ReleaseComObject(objExcelApp)
            objExcelApp = Nothing

            'Redistill and encrypt
            'Return the redistilled and/or encrypted file
            BuildPDF(strTempFile, strPDFFile, strJobOptionsFile, False, False, blnSpoolJobs)

        Catch ex As Exception
            ' The new message carries the full text of the original exception, including its stack
            ' trace. The Finally block still runs afterwards.
            Throw New Exception(ex.ToString(), ex)

        Finally
            ' This only has work to do when a step failed before the normal release above.
            If Not objExcelWorkbook Is Nothing Then
                Try
                    objExcelWorkbook.Close(False)
                Catch
                End Try
                If Not objExcelWorksheet Is Nothing Then
                    Marshal.ReleaseComObject(objExcelWorksheet)
                End If
                objExcelWorksheet = Nothing
                Marshal.ReleaseComObject(objExcelWorkbook)
                objExcelWorkbook = Nothing
            End If

            If Not objExcelApp Is Nothing Then
                ' Quit is called on every path once Excel was created, so a failure does not leave
                ' an Excel process running.
                objExcelApp.Quit()
                Marshal.ReleaseComObject(objExcelApp)
                objExcelApp = Nothing
            End If

        End Try

    End Sub

End Class
