' Writes tabular data out in two ways: as delimited text lines in a file, one line per record or
' array row, or as a Word table appended at the end of the document held in m_objDoc. Both
' text-file exporters write every field but the last followed by the delimiter, then the last
' field alone, so no line ends in a delimiter. printtbl copies recordset rows into a
' two-dimensional array that the caller supplies. The exporting functions report results through
' Short return codes rather than exceptions.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class NewDocument

	Public Function ADORecordsetToTextFile(ByVal objRecd As Object, ByVal strTextFile As String, Optional ByVal blnIncludeHeadings As Boolean = False, Optional ByVal strDelimiter As String = "", Optional ByVal blnQuotes As Boolean = False) As Short
		'Exports an ADO recordset to a text file.

		'Returns 1 on success; -1 on error.

		Dim sb As New System.Text.StringBuilder 'For speed improvement
		Dim i As Integer
		On Error GoTo Err_ADORec

		Dim intFF As Integer

		intFF = FreeFile
		' Output mode creates strTextFile or overwrites it, using the unused file number from
		' FreeFile.
		FileOpen(intFF, strTextFile, OpenMode.Output)

		' Rewinding means the export starts from the first record, whatever the caller's current
		' position.
		objRecd.MoveFirst()

		'If heading row required write the field names
		If blnIncludeHeadings Then
			' The loop stops one short of the last field so each name gets a delimiter; after
			' Next, i equals Fields.Count - 1 for the final name. With 3 fields, i runs 0 and 1,
			' then field 2 is written alone. An empty strDelimiter is not replaced here, so fields
			' run together.
			For i = 0 To objRecd.Fields.Count - 2

				If blnQuotes Then
					sb.Append("""")
					sb.Append(objRecd(i).Name)
					sb.Append("""")
					sb.Append(strDelimiter)
				Else
					sb.Append(objRecd(i).Name)
					sb.Append(strDelimiter)
				End If

			Next i

			If blnQuotes Then
				sb.Append("""")
				sb.Append(objRecd(i).Name)
				sb.Append("""")
			Else
				sb.Append(objRecd(i).Name)
			End If

			PrintLine(intFF, sb.ToString()) 'Data line
			sb.Length = 0

		End If

		Do While Not objRecd.EOF
			' Same split as the heading row: all fields but the last carry the delimiter, and i is
			' left at the last field index.
			For i = 0 To objRecd.Fields.Count - 2

				If blnQuotes Then
					sb.Append("""")
					sb.Append(If(IsDBNull(objRecd(i).Value), "", CStr(objRecd(i).Value)))
					sb.Append("""")
					sb.Append(strDelimiter)
				Else
					sb.Append(If(IsDBNull(objRecd(i).Value), "", CStr(objRecd(i).Value)))
					sb.Append(strDelimiter)
				End If
			Next i

			If blnQuotes Then
				sb.Append("""")
				sb.Append(If(IsDBNull(objRecd(i).Value), "", CStr(objRecd(i).Value)))
				sb.Append("""")
			Else
				sb.Append(If(IsDBNull(objRecd(i).Value), "", CStr(objRecd(i).Value)))
			End If

			PrintLine(intFF, sb.ToString()) 'Data line
			sb.Length = 0

			objRecd.MoveNext()
		Loop
		FileClose(intFF)
		' Leaves the recordset at its first record for the caller.
		objRecd.MoveFirst()
		sb = Nothing
		ADORecordsetToTextFile = 1
		Exit Function

	' Any runtime error lands here and returns -1 after rewinding the recordset.
	Err_ADORec: 

		If intFF <> 0 Then FileClose(intFF)
		sb = Nothing
		objRecd.MoveFirst()
		ADORecordsetToTextFile = -1

	End Function

	''' <summary>
	''' Copies rows from rs's current position to EOF into arr, one row per record, skipping fields
	''' named $Text and, in data rows, chapter fields. When headings is true, row 0 takes the field
	''' names and data starts at row 1. On Error Resume Next skips any failing step, such as an
	''' index beyond arr's bounds.
	''' </summary>
	Private Sub printtbl(ByVal rs As Object, ByVal indent As Object, ByVal headings As Object, ByRef arr As Object)
		Dim i As Short
		Dim field As Object
		Dim k As Integer
		Dim firstfield As Short

		On Error Resume Next

		If headings Then
			k = 0
			For i = 0 To rs.Fields.Count - 1
				If rs(i).Name <> "$Text" Then
					arr(k, firstfield) = rs(i).Name
					firstfield = firstfield + 1
				End If
			Next 
			k = k + 1
		End If

		While rs.EOF <> True
			' Column counter, reset per record; for the heading row it is 0 because it has not yet
			' been assigned.
			firstfield = 0

			For	Each field In rs.Fields
				If field.Name <> "$Text" Then
					If field.Type <> ADODB.DataTypeEnum.adChapter Then
						arr(k, firstfield) = field.Value
						firstfield = firstfield + 1
					End If
				End If
			Next field

			k = k + 1
			rs.MoveNext()
		End While

	End Sub

	Public Function TwoDArrayToTextFile(ByVal objArray As Object, ByVal strTextFile As String, Optional ByVal strDelimiter As String = "", Optional ByVal blnQuotes As Boolean = False) As Short

		On Error GoTo Err_Handler

		Dim intFileNum As Integer
		Dim intRow As Integer
		Dim intCol As Integer
		Dim intLastCol As Integer
		Dim intFirstCol As Integer
		Dim intFirstRow As Integer
		Dim intLastRow As Integer
		Dim strTemp As String

		'Make sure we have an array to process
		If Not IsArray(objArray) Then
			TwoDArrayToTextFile = -1
			Exit Function
		End If

		'Delimiter does not have to be specified but let's make sure there is one
		If Len(strDelimiter) = 0 Then strDelimiter = ","

		'Establish the array dimensions
		intFirstCol = LBound(objArray, 2)
		intFirstRow = LBound(objArray, 1)
		intLastRow = UBound(objArray)
		intLastCol = UBound(objArray, 2) - 1

		intFileNum = FreeFile

		FileOpen(intFileNum, strTextFile, OpenMode.Output)

		For intRow = intFirstRow To intLastRow
			strTemp = ""
			For intCol = intFirstCol To intLastCol
				If blnQuotes Then
					strTemp = strTemp & """" & objArray(intRow, intCol) & """" & strDelimiter
				Else
					strTemp = strTemp & objArray(intRow, intCol) & strDelimiter
				End If
			Next intCol
			If blnQuotes Then
				strTemp = strTemp & """" & objArray(intRow, intCol) & """"
			Else
				strTemp = strTemp & objArray(intRow, intCol)
			End If
			PrintLine(intFileNum, strTemp)
		Next intRow
		FileClose(intFileNum)

		'If we get here we succeeded
		TwoDArrayToTextFile = 1
		Exit Function

Err_Handler: 
		'Return -2 if function failed
		If intFileNum <> 0 Then FileClose(intFileNum)
		TwoDArrayToTextFile = -2

	End Function

	Public Sub TwoDArrayToTable(ByVal arrArray As System.Array, ByVal intTableType As TableType, ByVal blnBold As Boolean, ByVal strFont As String, ByVal intSize As Integer, ByVal intSpaceAfter As Integer, ByVal intParagraphAlign As ParagraphAlignType, ByVal intColumnWidth As Integer, ByVal blnBorders As Boolean, ByVal blnShading As Boolean, ByVal blnFont As Boolean, ByVal blnColor As Boolean, ByVal blnHeadingRows As Boolean, ByVal blnLastRow As Boolean, ByVal blnFirstColumn As Boolean, ByVal blnLastColumn As Boolean, ByVal blnAutoFit As Boolean)

		On Error GoTo Err_Handler

		Dim strContent As String
		Dim i, j As Integer

		Dim objDoc As Object
		Dim objTextRange As Object

		' Builds tab-separated text, ending each row with CrLf instead of a tab, so a 2x2 array
		' gives a, tab, b, CrLf, c, tab, d, CrLf. A value containing a tab or line break yields
		' extra cells or rows.
		For i = LBound(arrArray, 1) To UBound(arrArray, 1)
			For j = LBound(arrArray, 2) To UBound(arrArray, 2)
				strContent = strContent & If(IsDBNull(arrArray(i, j)), "", CStr(arrArray(i, j)))
				strContent = strContent & IIf(j = UBound(arrArray, 2), vbCrLf, vbTab)
			Next j
		Next i

		'Select the end of the document for the data to be inserted
		objTextRange = m_objDoc.Bookmarks("\EndOfDoc").Range

		'Set the spacing after
		objDoc = m_objDoc.Content.Paragraphs.Add
		' Spacing is zero while the text goes in and is set to intSpaceAfter afterwards.
		objDoc.Format.SpaceAfter = 0
		objDoc.Alignment = intParagraphAlign


		'Enter the content and convert the text to a table with default values
		objTextRange.Text = strContent
		objTextRange.Font.Name = strFont
		objTextRange.Font.Size = intSize
		objTextRange.Font.Bold = blnBold

		objDoc.Format.SpaceAfter = intSpaceAfter


		' Word splits each line on tabs into cells; the later arguments give, in order, the column
		' width, table format, which format parts to apply, and AutoFit.
		objTextRange.ConvertToTable(vbTab, , , intColumnWidth, intTableType, blnBorders, blnShading, blnFont, blnColor, blnHeadingRows, blnLastRow, blnFirstColumn, blnLastColumn, blnAutoFit)

		'Tidy up
		objDoc.Reset()
		' Returns the paragraph's formatting and font to their defaults once the table is built.
		objDoc.Format.Reset()
		objDoc.Range.Font.Reset()

		'Destroy what we created
		strContent = Nothing
		objDoc = Nothing
		objTextRange = Nothing

		Exit Sub

' A Word automation error is raised again for the caller after the cleanup.
Err_Handler: 
		strContent = Nothing
		objDoc = Nothing
		objTextRange = Nothing
		Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, Err.Description)

	End Sub

End Class
