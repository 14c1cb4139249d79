' Builds Word document content through late-bound automation against the document held in
' m_objDoc, with each public method returning 1 on success or a negative code on failure instead
' of raising errors. Tabular data moves as a two-dimensional array. AddXMLFileTable opens an XML
' row file as an ADO recordset, fills an array through printtbl, and passes it to
' AddTwoDArrayTable. AddTwoDArrayTable writes the cells as text at the end of the document and
' converts that text into a formatted table. ADORecordsetToArray copies a recordset into the same
' array shape, and DataSetToXMLFile saves a DataSet as XML.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class NewDocument
	'local variable(s) to hold property value(s)

	Public Function AddTwoDArrayTable(ByVal objArray As Object, Optional ByVal lngTableType As TableType = TableType.pdoTableFormatProfessional, Optional ByVal blnBold As Boolean = False, Optional ByVal strFont As String = "Times New Roman", Optional ByVal intSize As Integer = 12, Optional ByVal intSpaceAfter As Integer = 10, Optional ByVal lngParagraphAlign As ParagraphAlignType = ParagraphAlignType.pdoAlignParagraphLeft, Optional ByVal intColumnWidth As Integer = 0, Optional ByVal blnBorders As Boolean = False, Optional ByVal blnShading As Boolean = False, Optional ByVal blnFont As Boolean = False, Optional ByVal blnColor As Boolean = False, Optional ByVal blnHeadingRows As Boolean = False, Optional ByVal blnLastRow As Boolean = False, Optional ByVal blnFirstColumn As Boolean = False, Optional ByVal blnLastColumn As Boolean = False, Optional ByVal blnAutoFit As Boolean = False) As Short
		Dim i As Integer
		Dim j As Integer
		Dim strDataRow As String
		Dim objParagraph As Object
		Dim objWordRange As Object

		'********************************************************************************************************
		' Purpose:  Used to export a two-dimensional array to a table in a Word document.
		'********************************************************************************************************
		On Error GoTo ErrHandler


		' Anything that is not an array is rejected with -1 before the document is touched.
		If Not IsArray(objArray) Then
			AddTwoDArrayTable = - 1
			Exit Function
		End If

		' Flattens the array row by row into text that ConvertToTable can parse. Cells are
		' separated by tabs, and each row ends with CRLF, so a 2x2 array of A, B, C, D becomes
		' "A<tab>B<CRLF>C<tab>D<CRLF>". A cell value that itself contains a tab or a line break
		' changes the resulting table's shape.
		For i = LBound(objArray, 1) To UBound(objArray, 1)
			For j = LBound(objArray, 2) To UBound(objArray, 2)
				strDataRow = strDataRow & CStr(objArray(i, j))

				strDataRow = strDataRow & IIf(j = UBound(objArray, 2), vbCrLf, vbTab)
			Next
		Next

		' The end-of-document bookmark's range places the table after any existing content.
		objWordRange = m_objDoc.Bookmarks("\EndOfDoc").Range
		' SpaceAfter is zero while the text is inserted. It is set to intSpaceAfter only after the
		' font has been applied.
		objParagraph = m_objDoc.Content.Paragraphs.Add
		objParagraph.Format.SpaceAfter = 0
		objParagraph.Alignment = lngParagraphAlign

		' Assigning Text replaces the range's contents with the flattened rows, and this is the
		' range later converted to a table.
		objWordRange.Text = strDataRow

		' Set the Font properties.

		objWordRange.Font.Name = strFont
		objWordRange.Font.Size = intSize
		objWordRange.Font.Bold = blnBold
		objParagraph.Format.SpaceAfter = intSpaceAfter

		' Convert text to table.

		objWordRange.ConvertToTable(vbTab,  ,  , intColumnWidth, lngTableType, blnBorders, blnShading, blnFont, blnColor, blnHeadingRows, blnLastRow, blnFirstColumn, blnLastColumn, blnAutoFit)

		'*********************************************************************************

		objParagraph.Reset()
		' Paragraph, format and font are reset after the conversion so that later content does not
		' inherit this table's formatting.
		objParagraph.Format.Reset()
		objParagraph.Range.Font.Reset()

		strDataRow = vbNullString


		objParagraph = Nothing
		objWordRange = Nothing

		AddTwoDArrayTable = 1
		Exit Function

' Any automation failure ends here. The paragraph is reset only if it was created, and the method
' returns -2.
ErrHandler: 
		strDataRow = vbNullString
		objWordRange = Nothing

		If Not objParagraph Is Nothing Then
			objParagraph.Reset()
			objParagraph.Format.Reset()
			objParagraph.Range.Font.Reset()
			objParagraph = Nothing
		End If

		AddTwoDArrayTable = - 2
	End Function
	Public Function AddXMLFileTable(ByVal strXMLFile As String, Optional ByVal blnIncludeHeadings As Boolean = False, Optional ByVal lngTableType As TableType = TableType.pdoTableFormatProfessional, Optional ByVal blnBold As Boolean = False, Optional ByVal strFont As String = "Times New Roman", Optional ByVal intSize As Integer = 12, Optional ByVal intSpaceAfter As Integer = 10, Optional ByVal lngParagraphAlign As ParagraphAlignType = ParagraphAlignType.pdoAlignParagraphLeft, Optional ByVal intColumnWidth As Integer = 0, Optional ByVal blnBorders As Boolean = False, Optional ByVal blnShading As Boolean = False, Optional ByVal blnFont As Boolean = False, Optional ByVal blnColor As Boolean = False, Optional ByVal blnHeadingRows As Boolean = False, Optional ByVal blnLastRow As Boolean = False, Optional ByVal blnFirstColumn As Boolean = False, Optional ByVal blnLastColumn As Boolean = False, Optional ByVal blnAutoFit As Boolean = False) As Short
		Dim objRecordset As Object
		Dim varXMLTable(,) As Object
		Dim intResult As Short


		'********************************************************************************************************
		'   Purpose:    To export data from an XML file to a table in the Word document or
		'   ASSUMES:    An XML is in the proper format, i.e., series of <ROW> and </ROW> tags,
		'   with the information between the tags taking the form <COL>Table1</COL>, etc
		'********************************************************************************************************
		On Error Resume Next

		' Resume Next lets each connection attempt be tested through Err.Number and then cleared.
		objRecordset = VB.CreateObject("ADODB.Recordset")
		' Tries the XML data source object unversioned, then as version 2.6, then as 3.0. If all
		' three fail, the method returns -1.
		objRecordset.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl;"
		If Err.Number <> 0 Then
			Err.Clear()
			objRecordset.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl.2.6;"
			If Err.Number <> 0 Then
				Err.Clear()
				objRecordset.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl.3.0;"
				If Err.Number <> 0 Then
					Err.Clear()
					AddXMLFileTable = - 1
					Exit Function
				End If

			End If
		End If
		' A file that cannot be opened or parsed as rows returns -2.
		objRecordset.Open(strXMLFile)
		If (Err.Number <> 0) Then
			objRecordset = Nothing
			AddXMLFileTable = - 2
			Exit Function
		End If

		On Error GoTo ErrHandler

		' Upper bounds give RecordCount+1 rows with headings, leaving room for a heading row, and
		' RecordCount rows without them. Columns number Fields.Count-1. For 5 records and 3 fields
		' with headings, the array is 6 rows by 2 columns.
		ReDim varXMLTable(objRecordset.RecordCount - VB.IIf(blnIncludeHeadings, 0, 1), objRecordset.Fields.Count - 2)

		printtbl(objRecordset, 0, blnIncludeHeadings, varXMLTable)
		intResult = Me.AddTwoDArrayTable(varXMLTable, lngTableType, blnBold, strFont, intSize, intSpaceAfter, lngParagraphAlign, intColumnWidth, blnBorders, blnShading, blnFont, blnColor, blnHeadingRows, blnLastRow, blnFirstColumn, blnLastColumn, blnAutoFit)

		objRecordset.Close()
		objRecordset = Nothing

		' Any failure code from AddTwoDArrayTable, whether -1 or -2, is reported as -3, the same
		' value as an error in this method.
		If (intResult = 1) Then
			AddXMLFileTable = 1
		Else
			AddXMLFileTable = - 3
		End If

		Exit Function

ErrHandler: 
		If objRecordset.State <> 0 Then objRecordset.Close()
		objRecordset = Nothing

		AddXMLFileTable = - 3

	End Function
	Public Function DataSetToXMLFile(ByVal objDataSet As Object, ByVal strXMLFile As String, Optional ByVal blnIncudeSchema As Boolean = False) As Short
		'********************************************************************************************************
		' Purpose:  Used to save a DataSet object to an XML file.
		'********************************************************************************************************
        On Error GoTo ErrHandler
		' WriteXml is called late-bound. The flag chooses whether an inline schema precedes the
		' data.
		If blnIncudeSchema Then
			objDataSet.WriteXml(strXMLFile, Data.XmlWriteMode.WriteSchema)
		Else
			objDataSet.WriteXml(strXMLFile, Data.XmlWriteMode.IgnoreSchema)
		End If

		DataSetToXMLFile = 1
		Exit Function

ErrHandler: 
		DataSetToXMLFile = - 1
	End Function
	''' <summary>
	''' objArray is ByRef and is replaced by a new array sized from RecordCount and the field count.
	''' </summary>
	Public Function ADORecordsetToArray(ByVal objRecd As Object, ByRef objArray As Object, Optional ByVal blnIncludeHeadings As Boolean = False) As Short
        '********************************************************************************************************
        ' Purpose:  Used to convert an ADO Recordset into a two-dimensional array.
        '********************************************************************************************************
        On Error GoTo ErrHandler

        objRecd.MoveFirst()

        Dim intDestinationRow As Integer
        Dim I As Short
        Dim j As Short

        ' With headings, row 0 holds the field names and data starts at row 1, so the upper bound
        ' is RecordCount rather than RecordCount-1. If RecordCount is -1, as ADO reports when it
        ' cannot count rows, sizing or the first write fails and the method returns -1.
        If blnIncludeHeadings Then
            intDestinationRow = 1
            ReDim objArray(objRecd.RecordCount, objRecd.Fields.Count - 1)

            For I = 0 To objRecd.Fields.Count - 1
                objArray(0, I) = objRecd(I).Name
            Next
        Else
            intDestinationRow = 0
            ReDim objArray(objRecd.RecordCount - 1, objRecd.Fields.Count - 1)
        End If

        Do While Not objRecd.EOF
            For I = 0 To objRecd.Fields.Count - 1
                objArray(intDestinationRow, I) = objRecd(I).Value
            Next

            intDestinationRow = intDestinationRow + 1

            objRecd.MoveNext()
        Loop

        ' The recordset is rewound so the caller gets it back positioned at the first row.
        objRecd.MoveFirst()

        ADORecordsetToArray = 1

        Exit Function

' The recordset is also rewound on failure before -1 is returned.
ErrHandler:
        objRecd.MoveFirst()
        ADORecordsetToArray = - 1
    End Function
End Class
