' Opens an Excel workbook by late-bound COM automation and prints each requested worksheet, either
' its used range or a given range address, to its own PostScript file through a PostScript printer
' driver. The list of PostScript files is then handed to CreatePDFfromMultiPS to merge into one
' PDF, after which the PostScript files are deleted. The two overloads differ only in whether a
' write-reservation password is passed when the workbook is opened. Excel objects are released on
' the normal path, and the Finally block releases any that are still set. Option Strict Off is
' what lets the calls on Object variables bind at run time.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class CreatePDF
    Inherits System.Object
#Region "Declares"
#End Region

#Region "Excel"

    ''' <summary>
    ''' varExcelWorksheets and varRanges are paired by index, so varRanges needs an entry for every
    ''' index in the worksheet array. A range entry of "used_range", in any letter case, prints the
    ''' sheet's used range; any other entry is passed to Worksheet.Range as an address.
    ''' </summary>
    Public Sub G_CreatePDFfromMultiExcel(ByVal strPDFFile As String, ByVal strExcelWorkbook As String, _
                                         ByVal varExcelWorksheets As Array, _
                                         ByVal varRanges As Array, _
                                         ByVal blnApplySecurity As Boolean, _
                                         ByVal strPrinter As String, _
                                         ByVal strPassword As String)


        ' The check runs before Excel is started, so a missing workbook raises APP_ERROR without
        ' any COM object to clean up.
        If File.Exists(strExcelWorkbook) = False Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly().GetName().Name, _
                      "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        Dim i As Short
        Dim objAppXL As Object
        Dim objWb As Object
        Dim objWS As Object


        Dim strPSFiles() As String
        Dim strPSFileName As String

        Dim viFirstPageNo() As Integer

        Try
            objAppXL = CreateObject("Excel.Application")

            objWb = objAppXL.Workbooks.Open(strExcelWorkbook, Password:=strPassword)

            ' Alerts are switched off only after the workbook is open, so the printouts run
            ' without Excel prompts; they are switched back on once printing is done.
            objAppXL.DisplayAlerts = False


            ' The array takes its upper bound from the worksheet array, and every entry is set to
            ' 1. For example, worksheets indexed 0 to 2 give three entries of 1, so each sheet's
            ' printout starts its page numbering at 1.
            ReDim viFirstPageNo(UBound(varExcelWorksheets))
            For i = LBound(viFirstPageNo) To UBound(viFirstPageNo)
                Application.DoEvents()
                viFirstPageNo(i) = 1
            Next i

            ' Trim makes a whitespace-only printer name count as blank.
            If Trim$(strPrinter) = "" Then strPrinter = PRINT_DRIVER ' "Generic PostScript Printer"

            For i = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                Application.DoEvents()

                objWS = objWb.Worksheets(varExcelWorksheets(i))

                objWS.PageSetup.PrintGridlines = False
                objWS.PageSetup.FirstPageNumber = viFirstPageNo(i) ' 1

                ' Val reads the leading number of the version string, so "8.0" gives 8, which is
                ' greater than 7, and the distiller path is used. An unparsable string gives 0,
                ' which selects the temp path. The folder is joined directly to the file name, so
                ' it must already end with a separator.
                If Val(AcrobatVersion) > 7 Then
                    strPSFileName = m_strDistillerPath
                Else
                    strPSFileName = TempFilePath
                End If

                strPSFileName = strPSFileName & UniqueFileName() & ".ps"

                ' Removing any existing file at this path means a file found here afterwards can
                ' only come from this printout.
                If File.Exists(strPSFileName) Then Kill(strPSFileName)

                ' ReDim Preserve grows the array to index i while keeping the paths already
                ' stored, so path i always belongs to sheet i.
                ReDim Preserve strPSFiles(i)
                strPSFiles(i) = strPSFileName

                ' LCase makes the "used_range" keyword match regardless of letter case.
                Select Case LCase(varRanges(i))
                    Case "used_range"
                        objWS.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, _
                                                 PrToFilename:=strPSFileName, ActivePrinter:=strPrinter)

                    Case Else
                        objWS.Range(varRanges(i)).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, _
                                                           Collate:=True, PrToFilename:=strPSFileName, _
                                                           ActivePrinter:=strPrinter)

                End Select

                ' Each PostScript file is waited for before the next sheet prints and before Excel
                ' is closed.
                WaitForFileCreation(strPSFileName)

            Next i

            objAppXL.DisplayAlerts = True

            If Not (objWS Is Nothing) Then Marshal.ReleaseComObject(objWS)
            objWS = Nothing

            ' Closing without saving keeps the PageSetup changes, gridlines and first page number,
            ' out of the workbook on disk.
            objWb.Close(False)
            Marshal.ReleaseComObject(objWb)
            objWb = Nothing
            objAppXL.Quit()

            Marshal.ReleaseComObject(objAppXL)
            objAppXL = Nothing

            ' The merge runs only after Excel has quit, with empty strings and False for the
            ' remaining options.
            Call CreatePDFfromMultiPS(strPDFFile, strPSFiles, "", blnApplySecurity, "", False)

            ' This loop reuses the worksheet bounds, which match the indexes filled in strPSFiles.
            For i = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                Application.DoEvents()
                Kill(strPSFiles(i))
            Next i


        Catch exp As Exception
            ' The new exception's message is the full text of the original exception, and the
            ' original is kept as its inner exception.
            Throw New Exception(exp.ToString, exp)
        Finally
            'Close objects.
            If Not (objWb Is Nothing) Then
                ' This branch runs only when the Try block did not reach its own cleanup, for
                ' example after a failed printout. It closes without saving and releases the
                ' worksheet and workbook.
                objWb.Close(False)
                If Not (objWS Is Nothing) Then
                    Marshal.ReleaseComObject(objWS)
                End If
                objWS = Nothing
                Marshal.ReleaseComObject(objWb)
                objWb = Nothing
            End If
            If Not (objAppXL Is Nothing) Then
                objAppXL.Quit()
                Marshal.ReleaseComObject(objAppXL)
                objAppXL = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as the overload above, plus a write-reservation password for workbooks that
    ''' require one to open for writing.
    ''' </summary>
    Public Sub G_CreatePDFfromMultiExcel(ByVal strPDFFile As String, ByVal strExcelWorkbook As String, _
                     ByVal varExcelWorksheets As Array, _
                     ByVal varRanges As Array, _
                     ByVal blnApplySecurity As Boolean, _
                     ByVal strPrinter As String, _
                     ByVal strPassword As String, _
                     ByVal strWriteResPassword As String)

        If File.Exists(strExcelWorkbook) = False Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly().GetName().Name, _
                      "File " & strExcelWorkbook & " does not exist.")
            Exit Sub
        End If

        Dim i As Short
        Dim objAppXL As Object
        Dim objWb As Object
        Dim objWS As Object


        Dim strPSFiles() As String
        Dim strPSFileName As String

        Dim viFirstPageNo() As Integer

        Try
            objAppXL = CreateObject("Excel.Application")

            ' Both passwords go to Workbooks.Open as named arguments.
            objWb = objAppXL.Workbooks.Open(strExcelWorkbook, Password:=strPassword, WriteResPassword:=strWriteResPassword)

            objAppXL.DisplayAlerts = False


            ReDim viFirstPageNo(UBound(varExcelWorksheets))
            For i = LBound(viFirstPageNo) To UBound(viFirstPageNo)
                Application.DoEvents()
                viFirstPageNo(i) = 1
            Next i

            If Trim$(strPrinter) = "" Then strPrinter = PRINT_DRIVER ' "Generic PostScript Printer"

            For i = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                Application.DoEvents()

                objWS = objWb.Worksheets(varExcelWorksheets(i))

                objWS.PageSetup.PrintGridlines = False
                objWS.PageSetup.FirstPageNumber = viFirstPageNo(i) ' 1

                If Val(AcrobatVersion) > 7 Then
                    strPSFileName = m_strDistillerPath
                Else
                    strPSFileName = TempFilePath
                End If

                strPSFileName = strPSFileName & UniqueFileName() & ".ps"

                If File.Exists(strPSFileName) Then Kill(strPSFileName)

                ReDim Preserve strPSFiles(i)
                strPSFiles(i) = strPSFileName

                ' Range selection follows the same rule as the first overload.
                Select Case LCase(varRanges(i))
                    Case "used_range"
                        objWS.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, _
                                                 PrToFilename:=strPSFileName, ActivePrinter:=strPrinter)

                    Case Else
                        objWS.Range(varRanges(i)).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, _
                                                           Collate:=True, PrToFilename:=strPSFileName, _
                                                           ActivePrinter:=strPrinter)

                End Select

                WaitForFileCreation(strPSFileName)

            Next i

            objAppXL.DisplayAlerts = True

            If Not (objWS Is Nothing) Then Marshal.ReleaseComObject(objWS)
            objWS = Nothing

            objWb.Close(False)
            Marshal.ReleaseComObject(objWb)
            objWb = Nothing
            objAppXL.Quit()

            Marshal.ReleaseComObject(objAppXL)
            objAppXL = Nothing

            ' The PostScript files are merged into strPDFFile, with security applied when
            ' blnApplySecurity is True.
            Call CreatePDFfromMultiPS(strPDFFile, strPSFiles, "", blnApplySecurity, "", False)

            For i = LBound(varExcelWorksheets) To UBound(varExcelWorksheets)
                Application.DoEvents()
                Kill(strPSFiles(i))
            Next i


        Catch exp As Exception
            ' Any failure, including the missing-workbook error raised at the start, is rethrown
            ' here with the original as its inner exception.
            Throw New Exception(exp.ToString, exp)
        Finally
            'Close objects.
            If Not (objWb Is Nothing) Then
                objWb.Close(False)
                If Not (objWS Is Nothing) Then
                    Marshal.ReleaseComObject(objWS)
                End If
                objWS = Nothing
                Marshal.ReleaseComObject(objWb)
                objWb = Nothing
            End If
            If Not (objAppXL Is Nothing) Then
                objAppXL.Quit()
                Marshal.ReleaseComObject(objAppXL)
                objAppXL = Nothing
            End If
        End Try

    End Sub

#End Region

End Class
