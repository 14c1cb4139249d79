' Moves data between Office or XML sources and arrays or recordsets, and works on a Word document
' held by the instance. ExcelToTwoDArray attaches to a running Excel or starts one, opens the
' workbook, picks a worksheet by name or index, copies a cell rectangle into a zero-based 2D
' array, then closes the workbook and quits Excel. The XML functions bind an ADO recordset to the
' MSDAOSP provider, trying three data source names in turn, and open the file through it.
' TextToTable appends to m_objDoc, and Close releases that document, quits the shared Word only
' for the last open instance and deletes the file at m_strName.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Partial Public Class NewDocument

    ''' <summary>
    ''' Returns -1 if Excel cannot be obtained, -2 if the workbook does not open, -3 if the
    ''' worksheet is invalid, missing or cannot be copied, and 1 on success. For example, rows 2 to 5 and columns 1 to
    ''' 3 give a 4 by 3 array with bounds (3, 2).
    ''' </summary>
    Public Function ExcelToTwoDArray(ByVal strWorkbook As String, ByVal objWorksheet As Object, ByVal intStartRow As Integer, ByVal intStartCol As Integer, ByVal intEndRow As Integer, ByVal intEndCol As Integer, ByRef objArray As Object, Optional ByVal blnCellValue As Boolean = False, Optional ByVal strPassword As String = "", Optional ByVal strWriteResPassword As String = "") As Short

        ' Failures fall through to the next line, so only the Err.Number checks below turn them
        ' into return codes; errors while sizing or filling the array return -3.
        On Error Resume Next

        ' Get a Excel application object, either opens a running instance of Excel or creates a new instance of Excel
        Dim blnWorksheetValid As Boolean
        Dim intCol As Short
        Dim lngArrRow As Integer
        Dim intArrCol As Short
        Dim lngRow As Integer
        ' With no path, GetObject raises an error if Excel is not running, and objExcel stays
        ' Nothing.
        Dim objExcel As Object = GetObject(, "Excel.Application")
        If objExcel Is Nothing Then
            ' Clearing here keeps the GetObject error from being read as a CreateObject failure
            ' below.
            Err.Clear()
            objExcel = CreateObject("Excel.Application")
            If Err.Number <> 0 Then
                ExcelToTwoDArray = -1
                Exit Function
            End If
        End If

        ' Open the workbook, strWorkbook is the path to the workbook
        Dim objWBK As Object = objExcel.Workbooks.Open(strWorkbook, Password:=strPassword, WriteResPassword:=strWriteResPassword)

        ' Error checking to get sure that we have got the workbook opened
        ' Duplicate opening of a workbook brings up the recovery dialog (err #1004)
        If Err.Number <> 0 Then
            objExcel.Quit()
            objExcel = Nothing
            ExcelToTwoDArray = -2
            Exit Function
        End If

        ' Now extract the desired worksheet
        Dim objWks As Object
        ' VarType 8 is a string and 3 a 32-bit Integer; an empty name or an index of zero or less
        ' is rejected, and other types such as Short or Double go to Case Else, all returning -3.
        Select Case VarType(objWorksheet)
            Case 8
                If Len(objWorksheet) > 0 Then
                    blnWorksheetValid = True
                Else
                    blnWorksheetValid = False
                End If
            Case 3
                If objWorksheet > 0 Then
                    blnWorksheetValid = True
                Else
                    blnWorksheetValid = False
                End If
            Case Else
                blnWorksheetValid = False
        End Select

        If blnWorksheetValid Then
            objWks = objWBK.Worksheets(objWorksheet)

            ' Error checking to get sure that we have got the worksheet selected
            If Err.Number <> 0 Then
                objWBK.Close()
                objWBK = Nothing
                objExcel.Quit()
                objExcel = Nothing
                ExcelToTwoDArray = -3
                Exit Function
            Else
                objWks.Activate()
            End If
        Else
            objWBK.Close()
            objWBK = Nothing
            objExcel.Quit()
            objExcel = Nothing
            ExcelToTwoDArray = -3
            Exit Function
        End If

        ' Upper bounds are the row and column spans, so array index (0, 0) holds cell
        ' (intStartRow, intStartCol).
        Err.Clear()
        ReDim objArray(intEndRow - intStartRow, intEndCol - intStartCol)

        ' Copy values from the required worksheet to the array
        For lngRow = intStartRow To intEndRow
            ' The column index restarts for each row, while lngArrRow starts at 0 and advances
            ' once per sheet row.
            intArrCol = 0
            For intCol = intStartCol To intEndCol
                If blnCellValue Then
                    ' Value gives the cell's typed value; Text gives the string as displayed with
                    ' its number format.
                    objArray(lngArrRow, intArrCol) = objWks.Cells(lngRow, intCol).Value()
                Else
                    objArray(lngArrRow, intArrCol) = objWks.Cells(lngRow, intCol).Text()
                End If
                intArrCol = intArrCol + 1
            Next
            lngArrRow = lngArrRow + 1
        Next

        If Err.Number <> 0 Then
            objWBK.Close()
            objWBK = Nothing
            objExcel.Quit()
            objExcel = Nothing
            ExcelToTwoDArray = -3
            Exit Function
        End If

        ' Close the workbook and quit excel
        objWBK.Close()
        objWBK = Nothing
        objExcel.Quit()
        objExcel = Nothing

        ExcelToTwoDArray = 1

    End Function

    ''' <summary>
    ''' Returns -1 if no XML provider is accepted, -2 if the file cannot be opened, -3 on any later
    ''' error, and 1 on success.
    ''' </summary>
    Public Function XMLFileToArray(ByVal strXMLFile As String, ByRef objArray As Object, Optional ByVal blnIncludeHeadings As Boolean = False) As Short

        On Error Resume Next

        ' Create a recordset object
        Dim objRecd As Object = CreateObject("ADODB.Recordset")

        ' Each data source name is tried in order and the first one accepted is kept; Err.Clear
        ' before each retry stops the earlier failure from tripping the next check.
        objRecd.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl;"
        If Err.Number <> 0 Then
            Err.Clear()
            objRecd.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl.2.6;"
            If Err.Number <> 0 Then
                Err.Clear()
                objRecd.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl.3.0;"
                If Err.Number <> 0 Then
                    Err.Clear()
                    XMLFileToArray = -1
                    Exit Function
                End If
            End If
        End If

        objRecd.Open(strXMLFile)
        If Err.Number <> 0 Then
            objRecd = Nothing
            XMLFileToArray = -2
            Exit Function
        End If

        ' From here errors jump to FunctionError and give -3.
        On Error GoTo FunctionError

        ' Expand the array to cater for the XML file entries
        objArray = New Object(objRecd.RecordCount - IIf(blnIncludeHeadings, 0, 1), objRecd.Fields.Count - 2) {}

        ' The array was sized just above: with RecordCount 10, Fields.Count 4 and headings
        ' included, New Object(10, 2) gives 11 rows by 3 columns; without headings it is New
        ' Object(9, 2), 10 rows.
        printtbl(objRecd, 0, blnIncludeHeadings, objArray)

        ' Free up the memory taken up the recordset
        objRecd = Nothing

        XMLFileToArray = 1
        Exit Function

FunctionError:

        objRecd = Nothing
        XMLFileToArray = -3
        Exit Function

    End Function

    ''' <summary>
    ''' The caller supplies and keeps the recordset; it is not released here on failure.
    ''' </summary>
    Public Function XMLFileToADORecordset(ByVal strXMLFile As String, ByRef objRecd As Object) As Short

        ' Function purpose: Transfers the data from an XML file into an ADO Recordset
        ' Function returns: -1 if the XML provider cannot be set, -2 if the XML file cannot be opened, otherwise 1
        ' Arguments:        strXMLFile - required - string specifying the XML file path
        '                   objRecd - required - specifies a valid recordset that is populated with the data from the XML file

        On Error Resume Next

        objRecd.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl;"
        If Err.Number <> 0 Then
            Err.Clear()
            objRecd.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl.2.6;"
            If Err.Number <> 0 Then
                Err.Clear()
                objRecd.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl.3.0;"
                If Err.Number <> 0 Then
                    Err.Clear()
                    XMLFileToADORecordset = -1
                    Exit Function
                End If
            End If
        End If

        objRecd.Open(strXMLFile)
        If Err.Number <> 0 Then
            XMLFileToADORecordset = -2
            Exit Function
        End If

        XMLFileToADORecordset = 1

    End Function

    ''' <summary>
    ''' strText is tab separated, each tab marking a cell; errors jump to FunctionError and are not
    ''' reported to the caller.
    ''' </summary>
    Public Sub TextToTable(ByVal strText As String, ByVal lngTableType As TableType, ByVal blnBold As Boolean, ByVal strFont As String, ByVal intSize As Integer, ByVal intSpaceAfter As Integer, ByVal lngParagraphAlign As ParagraphAlignType, ByVal intColumnWidth As Integer, ByVal blnBorders As Boolean, ByVal blnShading As Boolean, ByVal blnFont As Boolean, ByVal blnColor As Boolean, ByVal blnHeadingRows As Boolean, ByVal blnLastRow As Boolean, ByVal blnFirstColumn As Boolean, ByVal blnLastColumn As Boolean, ByVal blnAutoFit As Boolean)

        On Error GoTo FunctionError

        Dim objPara, objRange As Object

        ' Insert the text at the end of the document
        objRange = m_objDoc.Bookmarks("\EndOfDoc").Range
        ' The end-of-document range is captured before the paragraph is added, and setting its
        ' Text expands it over the new text, so the font settings apply to the inserted text.
        objPara = m_objDoc.Content.Paragraphs.Add
        objPara.Alignment = lngParagraphAlign
        objPara.Format.SpaceAfter = 0
        objRange.Text = strText
        objRange.Font.Name = strFont
        objRange.Font.Size = intSize
        objRange.Font.Bold = blnBold
        objPara.Format.SpaceAfter = intSpaceAfter

        ' Convert the tab separated text to a table
        objRange.ConvertToTable(vbTab, , , intColumnWidth, lngTableType, blnBorders, blnShading, blnFont, blnColor, blnHeadingRows, blnLastRow, blnFirstColumn, blnLastColumn, blnAutoFit)

        ' Reset the paragraph formatting
        objPara.Reset()
        objPara.Format.Reset()
        objPara.Range.Font.Reset()

        ' No Exit Sub follows, so the success path also runs the lines after FunctionError.
        objPara = Nothing
        objRange = Nothing

FunctionError:

        objPara = Nothing
        objRange = Nothing

    End Sub

    ''' <summary>
    ''' Every step is attempted even if an earlier one fails.
    ''' </summary>
    Public Sub Close()

        On Error Resume Next

        ' The guard makes repeat calls do nothing, so InstanceCount is lowered only once per
        ' document.
        If Not m_objDoc Is Nothing Then
            ' False closes the document without saving changes.
            m_objDoc.close(False)
            Marshal.ReleaseComObject(m_objDoc)
            m_objDoc = Nothing

            ' Quit Word when the last document is closed
            If InstanceCount = 1 Then
                ' A count of 1 means this is the last open document.
                m_objWord.quit(False)
                Marshal.ReleaseComObject(m_objWord)
                m_objWord = Nothing
            End If

            If System.IO.File.Exists(m_strName) Then
                System.IO.File.Delete(m_strName)
            End If

            m_isOpen = False
            ' Decremented after the Word check, so the check sees this document still counted.
            InstanceCount = InstanceCount - 1
        End If

    End Sub

End Class
