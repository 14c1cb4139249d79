' Converts an Excel worksheet, or a range within it, to PDF in two stages. First a late-bound
' Excel instance opens the workbook and prints the chosen area to a temporary .ps file through a
' printer. Then, once Excel has quit, that file is handed to BuildPDF. The three
' CreatePDFfromExcel overloads follow the same path. The second also passes a write-reservation
' password, and the third lets the caller name the printer. In each one, the references released
' inside Try are set to Nothing, so the Finally block only closes what is still held after a
' failure.
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class CreatePDF

#Region "Create PDF from Excel."

    ''' <summary>
    ''' Create a PDF from a password protected Excel Workbook.
    ''' </summary>
    ''' <param name="strPDFFile">PDF file to create.</param>
    ''' <param name="strExcelWorkbook">Excel Workbook to print.</param>
    ''' <param name="varExcelWorksheet">Worksheet to print (Sheet name, index or object).</param>
    ''' <param name="strRange">Excel range to print, or "used_range" for the used range of the worksheet.</param>
    ''' <param name="strPassword">Password to open Excel Workbook (if used).</param>
    Public Sub CreatePDFfromExcel( _
     ByVal strPDFFile As String, _
     ByVal strExcelWorkbook As String, _
     ByVal varExcelWorksheet As Object, _
     ByVal strRange As String, _
     ByVal strPassword As String _
    )

        ' This uses late-binding to Excel.

        If (Not File.Exists(strExcelWorkbook)) Then
            ' The existence check runs before Excel is created, so a bad path never starts an
            ' Excel process; Err.Raise throws here, leaving the sub.
            Err.Raise(APP_ERROR, _
                System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        ' Late-binding
        Dim objXL As Object
        ' Declared outside Try so the Finally block can see whichever of these objects were
        ' actually created before a failure.
        Dim objWB As Object
        Dim objWS As Object

        Dim strPrinter As String
        Dim strPostscriptFile As String

        ' Every COM object created in this block is released either on the success path below or
        ' in Finally, so no Excel process is left running.
        Try
            ' --------------------------------------------------------------------
            ' Printing from an Excel sheet with.
            ' --------------------------------------------------------------------

            objXL = CreateObject("Excel.Application")

            ' Password is passed by name; the other Workbooks.Open arguments keep Excel's
            ' defaults.
            objWB = objXL.Workbooks.Open(strExcelWorkbook,
                            Password:=strPassword)

            ' Turning alerts off keeps any Excel dialog from blocking the automated print; they
            ' are switched back on before quitting.
            objXL.DisplayAlerts = False ' will otherwise hang at formatting

            ' Worksheets accepts a sheet name or a 1-based index, which is why the parameter is
            ' typed Object and resolved at run time.
            objWS = objWB.Worksheets(varExcelWorksheet)

            'No gridlines will be printed by settings this to False.
            objWS.PageSetup.PrintGridlines = False

            ' Whatever PrinterName returns is passed to Excel as ActivePrinter for the
            ' print-to-file call.
            strPrinter = PrinterName()

            strPostscriptFile = TempFilePath

            ' The temporary folder path plus a unique name with a .ps extension gives the file the
            ' printer output goes to.
            strPostscriptFile &= UniqueFileName() & ".ps"

            ' Removing a leftover file of the same name means the file that WaitForFileCreation
            ' later sees is the one written by this print run.
            If (File.Exists(strPostscriptFile)) Then _
                Kill(strPostscriptFile)

            ' Only the comparison is case-folded: "Used_Range" becomes "used_range" and prints the
            ' sheet's used range, while "A1:D20" falls through and is passed unchanged to Range.
            If (VB.LCase(strRange) = "used_range") Then

                ' PrintToFile with PrToFilename sends the printer output into the .ps file instead
                ' of to a device; one collated copy, no preview.
                objWS.UsedRange.PrintOut(Copies:=1,
                    Preview:=False,
                    PrintToFile:=True,
                    Collate:=True,
                    PrToFilename:=strPostscriptFile,
                    ActivePrinter:=strPrinter)

            Else

                ' An invalid range string makes this late-bound call throw, which goes to the
                ' Catch and then the Finally cleanup.
                objWS.Range(strRange).PrintOut(Copies:=1,
                    Preview:=False,
                    PrintToFile:=True,
                    Collate:=True,
                    PrToFilename:=strPostscriptFile,
                    ActivePrinter:=strPrinter)
            End If

            ' Wait for file to be generated.
            WaitForFileCreation(strPostscriptFile)

            ' Alerts are restored before the workbook is closed and Excel quits.
            objXL.DisplayAlerts = True ' Otherwise pops-up.

            ' Release objects from memory.
            Marshal.ReleaseComObject(objWS)
            ' Setting each reference to Nothing after release stops the Finally block from closing
            ' or releasing the same object a second time.
            objWS = Nothing

            ' Closing with False discards the changes made here, such as PrintGridlines, so the
            ' source workbook is never saved.
            objWB.Close(False)
            Marshal.ReleaseComObject(objWB)
            objWB = Nothing

            ' Excel is shut down before BuildPDF starts, so the PDF stage runs without this Excel
            ' instance still open.
            objXL.Quit()
            Marshal.ReleaseComObject(objXL)
            objXL = Nothing

            ' --------------------------------------------------------------------
            ' Starts the generation of the PDF file.
            ' --------------------------------------------------------------------

            BuildPDF(strPostscriptFile, strPDFFile, "", False, False, False)

        Catch ex As Exception
            ' Wraps the failure with its full text, stack trace included, as the message and keeps
            ' the original as InnerException; Finally still runs before the new exception leaves.
            Throw New Exception(ex.ToString, ex)

        Finally

            ' Only reached with a live workbook when the Try block failed before its own release;
            ' the sheet reference is released only if it was obtained.
            If Not objWB Is Nothing Then
                objWB.Close(False)
                If Not objWS Is Nothing Then
                    Marshal.ReleaseComObject(objWS)
                End If
                objWS = Nothing
                Marshal.ReleaseComObject(objWB)
                objWB = Nothing
            End If

            ' Excel is quit separately, so an instance whose workbook never opened is still shut
            ' down.
            If Not objXL Is Nothing Then
                objXL.Quit()
                Marshal.ReleaseComObject(objXL)
                objXL = Nothing
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Same flow as the first overload, with a write-reservation password also passed to
    ''' Workbooks.Open for workbooks that require one.
    ''' </summary>
    Public Sub CreatePDFfromExcel( _
     ByVal strPDFFile As String, _
     ByVal strExcelWorkbook As String, _
     ByVal varExcelWorksheet As Object, _
     ByVal strRange As String, _
     ByVal strPassword As String, _
     ByVal strWriteResPassword As String _
    )

        ' This uses late-binding to Excel.

        If (Not File.Exists(strExcelWorkbook)) Then
            Err.Raise(APP_ERROR, _
                System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        ' Late-binding
        Dim objXL As Object
        Dim objWB As Object
        Dim objWS As Object

        Dim strPrinter As String
        Dim strPostscriptFile As String

        Try
            ' --------------------------------------------------------------------
            ' Printing from an Excel sheet with.
            ' --------------------------------------------------------------------

            objXL = CreateObject("Excel.Application")

            ' Both passwords are passed by name; Password opens the file and WriteResPassword
            ' satisfies write reservation.
            objWB = objXL.Workbooks.Open(strExcelWorkbook,
                            Password:=strPassword, WriteResPassword:=strWriteResPassword)

            objXL.DisplayAlerts = False ' will otherwise hang at formatting

            objWS = objWB.Worksheets(varExcelWorksheet)

            'No gridlines will be printed by settings this to False.
            objWS.PageSetup.PrintGridlines = False

            ' The printer name is chosen the same way as in the first overload.
            strPrinter = PrinterName()

            strPostscriptFile = TempFilePath

            strPostscriptFile &= UniqueFileName() & ".ps"

            If (File.Exists(strPostscriptFile)) Then _
                Kill(strPostscriptFile)

            If (VB.LCase(strRange) = "used_range") Then

                objWS.UsedRange.PrintOut(Copies:=1,
                    Preview:=False,
                    PrintToFile:=True,
                    Collate:=True,
                    PrToFilename:=strPostscriptFile,
                    ActivePrinter:=strPrinter)

            Else

                objWS.Range(strRange).PrintOut(Copies:=1,
                    Preview:=False,
                    PrintToFile:=True,
                    Collate:=True,
                    PrToFilename:=strPostscriptFile,
                    ActivePrinter:=strPrinter)
            End If

            ' Wait for file to be generated.
            WaitForFileCreation(strPostscriptFile)

            objXL.DisplayAlerts = True ' Otherwise pops-up.

            ' Release objects from memory.
            Marshal.ReleaseComObject(objWS)
            objWS = Nothing

            objWB.Close(False)
            Marshal.ReleaseComObject(objWB)
            objWB = Nothing

            objXL.Quit()
            Marshal.ReleaseComObject(objXL)
            objXL = Nothing

            ' --------------------------------------------------------------------
            ' Starts the generation of the PDF file.
            ' --------------------------------------------------------------------

            BuildPDF(strPostscriptFile, strPDFFile, "", False, False, False)

        Catch ex As Exception
            ' Failures are wrapped the same way as in the first overload, and Finally releases
            ' whatever is still held.
            Throw New Exception(ex.ToString, ex)

        Finally

            If Not objWB Is Nothing Then
                objWB.Close(False)
                If Not objWS Is Nothing Then
                    Marshal.ReleaseComObject(objWS)
                End If
                objWS = Nothing
                Marshal.ReleaseComObject(objWB)
                objWB = Nothing
            End If

            If Not objXL Is Nothing Then
                objXL.Quit()
                Marshal.ReleaseComObject(objXL)
                objXL = Nothing
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Same flow again, with the caller choosing the printer through strDistiller; the other steps
    ''' match the second overload.
    ''' </summary>
    Public Sub CreatePDFfromExcel( _
     ByVal strPDFFile As String, _
     ByVal strExcelWorkbook As String, _
     ByVal varExcelWorksheet As Object, _
     ByVal strRange As String, _
     ByVal strPassword As String, _
     ByVal strWriteResPassword As String, _
     ByVal strDistiller As String _
    )

        ' This uses late-binding to Excel.

        If (Not File.Exists(strExcelWorkbook)) Then
            Err.Raise(APP_ERROR, _
                System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        ' Late-binding
        Dim objXL As Object
        Dim objWB As Object
        Dim objWS As Object

        Dim strPostscriptFile As String

        Try
            ' --------------------------------------------------------------------
            ' Printing from an Excel sheet with.
            ' --------------------------------------------------------------------

            objXL = CreateObject("Excel.Application")

            objWB = objXL.Workbooks.Open(strExcelWorkbook,
                            Password:=strPassword, WriteResPassword:=strWriteResPassword)

            objXL.DisplayAlerts = False ' will otherwise hang at formatting

            objWS = objWB.Worksheets(varExcelWorksheet)

            'No gridlines will be printed by settings this to False.
            objWS.PageSetup.PrintGridlines = False

            ' Trim makes a blank or all-space name count as empty: "  " becomes "" and falls back
            ' to PrinterName(), while any other value is used as given.
            If Trim(strDistiller) = "" Then
                strDistiller = PrinterName()
            End If

            strPostscriptFile = TempFilePath

            strPostscriptFile &= UniqueFileName() & ".ps"

            If (File.Exists(strPostscriptFile)) Then _
                Kill(strPostscriptFile)

            ' The used-range test and the range fallback behave as in the other overloads, but
            ' print to strDistiller.
            If (VB.LCase(strRange) = "used_range") Then

                objWS.UsedRange.PrintOut(Copies:=1,
                    Preview:=False,
                    PrintToFile:=True,
                    Collate:=True,
                    PrToFilename:=strPostscriptFile,
                    ActivePrinter:=strDistiller)

            Else

                ' The caller's printer name goes straight to ActivePrinter; a name Excel does not
                ' accept makes this call throw.
                objWS.Range(strRange).PrintOut(Copies:=1,
                    Preview:=False,
                    PrintToFile:=True,
                    Collate:=True,
                    PrToFilename:=strPostscriptFile,
                    ActivePrinter:=strDistiller)
            End If

            ' Wait for file to be generated.
            WaitForFileCreation(strPostscriptFile)

            objXL.DisplayAlerts = True ' Otherwise pops-up.

            ' Release objects from memory.
            Marshal.ReleaseComObject(objWS)
            objWS = Nothing

            objWB.Close(False)
            Marshal.ReleaseComObject(objWB)
            objWB = Nothing

            objXL.Quit()
            Marshal.ReleaseComObject(objXL)
            objXL = Nothing

            ' --------------------------------------------------------------------
            ' Starts the generation of the PDF file.
            ' --------------------------------------------------------------------

            BuildPDF(strPostscriptFile, strPDFFile, "", False, False, False)

        Catch ex As Exception
            ' Any failure, including a rejected printer name, is wrapped here with the original
            ' kept as InnerException.
            Throw New Exception(ex.ToString, ex)

        Finally

            ' Cleanup matches the other overloads: close without saving, release the sheet if
            ' held, then the workbook, then quit Excel.
            If Not objWB Is Nothing Then
                objWB.Close(False)
                If Not objWS Is Nothing Then
                    Marshal.ReleaseComObject(objWS)
                End If
                objWS = Nothing
                Marshal.ReleaseComObject(objWB)
                objWB = Nothing
            End If

            If Not objXL Is Nothing Then
                objXL.Quit()
                Marshal.ReleaseComObject(objXL)
                objXL = Nothing
            End If

        End Try

    End Sub

#End Region

End Class
