' Converts tabular data for callers that check a Short status code, where 1 means success and each
' negative value marks the stage that failed. DataTableToArray replaces the caller's variable with
' a new two-dimensional array of the table's cells, with an optional row of column names first.
' DataTableToTextFile builds each line in one reused StringBuilder and writes it through a VB file
' number. ExcelToOneDArray attaches to or starts Excel, opens a workbook and sheet, reads a
' rectangle of cells into a growing one-dimensional array, then closes the workbook and quits
' Excel.
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class NewDocument

	Public Function DataTableToArray(ByVal objDataTable As Object, ByRef objArray As Object, ByVal blnIncludeHeadings As Boolean) As Short

		'***VARIABLE DECLARATIONS***
		Dim idx As Short
		Dim dr As System.Data.DataRow
		Dim rowidx As Integer
		Dim maxrow As Integer
		Dim maxcol As Short
		'***END VARIABLE DECLARATIONS***

		On Error Resume Next

		' The caller's variable must report the VarType name Object, or -1 is returned before the
		' table is read; on success it is replaced by a new array, so its earlier contents are
		' lost.
		If VarType(objArray).ToString <> "Object" Then
			Return -1
		End If

		'Get the maximum number of rows and columns in the source data table array
		'We will loop through each row and column in the data table to put into
		'the destination array objArray
		maxrow = objDataTable.Rows.Count - 1
		' Resume Next is still active here, so a failure reading either count is ignored and the
		' variable keeps its previous value.
		maxcol = objDataTable.Columns.Count - 1

		On Error GoTo ErrHandler

		If blnIncludeHeadings = True Then
			'***INCLUDE HEADINGS IN FIRST ROW OF OBJECT ARRAY***

			objArray = New Object(maxrow + 1, maxcol) {}

			For idx = 0 To maxcol
				objArray(0, idx) = objDataTable.Columns(idx).ColumnName
			Next idx

			'***LOOP THROUGH EACH ROW IN THE DATA TABLE***
			For rowidx = 0 To maxrow

				'SET DATAROW TO CURRENT ROW
				dr = CType(objDataTable.Rows(rowidx), DataRow)

				'***LOOP THROUGH EACH COLUMN FOR CURRENT ROW IN DATA TABLE***
				For idx = 0 To maxcol

					'COPY DATA FROM DATA TABLE TO OBJECT ARRAY
					objArray(rowidx + 1, idx) = dr.Item(idx)

				Next idx

				'***END LOOP***
			Next rowidx
		Else
			'***DON'T INCLUDE HEADINGS IN FIRST ROW OF OBJECT ARRAY***

			objArray = New Object(maxrow, maxcol) {}

			'***LOOP THROUGH EACH ROW IN THE DATA TABLE***
			For rowidx = 0 To maxrow

				'SET DATAROW TO CURRENT ROW
				dr = CType(objDataTable.Rows(rowidx), DataRow)

				'***LOOP THROUGH EACH COLUMN FOR CURRENT ROW IN DATA TABLE***
				For idx = 0 To maxcol

					'COPY DATA FROM DATA TABLE TO OBJECT ARRAY
					objArray(rowidx, idx) = dr.Item(idx)

				Next idx
			Next rowidx
		End If


		'***SET RETURN CODE***
		Return 1 '1 = SUCCESS
		'***END SET RETURN CODE***

		'***ERROR HANDLER***
ErrHandler:

		'***SET RETURN CODE***
		Return -2 '-2 = ERROR SETTING ARRAY VALUES
		'***END SET RETURN CODE***

		'***END ERROR HANDLER***

	End Function

	Public Function DataTableToTextFile(ByVal objDataTable As Object, ByVal strTextFile As String, Optional ByVal blnIncludeHeadings As Boolean = False, Optional ByVal strDelimiter As String = "", Optional ByVal blnQuotes As Boolean = False) As Short

		'***VARIABLE DECLARATIONS***
		Dim colidx As Integer, rowidx As Integer, outidx As Integer
		Dim dr As System.Data.DataRow
		Dim maxcol As Integer, maxrow As Integer
		Dim stringbuilder As New System.Text.StringBuilder
		'***END VARIABLE DECLARATIONS***

		On Error GoTo ErrHandler

		maxrow = objDataTable.Rows.Count - 1
		maxcol = objDataTable.Columns.Count - 1

		outidx = FreeFile()

		' Output mode creates the file or overwrites an existing one.
		FileOpen(outidx, strTextFile, OpenMode.Output)

		If blnIncludeHeadings = True Then

			' Every column but the last gets a trailing delimiter. When the loop ends, colidx
			' equals maxcol, so the lines after it write the last column without one: with 3
			' columns the loop covers 0 and 1 and leaves colidx at 2. With no columns colidx stays
			' 0, and reading that missing column sends control to ErrHandler.
			For colidx = 0 To maxcol - 1
				If blnQuotes = True Then
					stringbuilder.Append(Chr(34))
					stringbuilder.Append(objDataTable.Columns(colidx).ColumnName)
					stringbuilder.Append(Chr(34))
					stringbuilder.Append(strDelimiter)
				Else
					stringbuilder.Append(objDataTable.Columns(colidx).ColumnName)
					stringbuilder.Append(strDelimiter)
				End If
			Next colidx

			If blnQuotes = True Then
				stringbuilder.Append(Chr(34))
				stringbuilder.Append(objDataTable.Columns(colidx).ColumnName)
				stringbuilder.Append(Chr(34))
			Else
				stringbuilder.Append(objDataTable.Columns(colidx).ColumnName)
			End If

			PrintLine(outidx, stringbuilder.ToString())
			' Clearing the builder keeps the heading text out of the first data line.
			stringbuilder.Length = 0

		End If

		'***LOOP THROUGH EACH ROW IN THE DATA TABLE***
		For rowidx = 0 To maxrow

			'SET DATAROW TO CURRENT ROW IN DATA TABLE
			dr = CType(objDataTable.Rows(rowidx), DataRow)

			'***LOOP THROUGH EACH COLUMN FOR CURRENT ROW IN DATA TABLE***
			For colidx = 0 To maxcol - 1

				'UNLIKE THE DATA TABLE TO OBJECT ARRAY CONVERSION, HERE WE
				'ACTUALLY COLLECT THE COMPLETED ROW IN A STRING BEFORE
				'OUTPUTTING TO FILE - BETTER SPEED

				If blnQuotes = True Then
					stringbuilder.Append(Chr(34))
					stringbuilder.Append(CStr(IIf(IsDBNull(dr(colidx)), "", dr(colidx))))
					stringbuilder.Append(Chr(34))
					stringbuilder.Append(strDelimiter)
				Else
					stringbuilder.Append(CStr(IIf(IsDBNull(dr(colidx)), "", dr(colidx))))
					stringbuilder.Append(strDelimiter)
				End If

			Next colidx

			' As with the heading, colidx holds maxcol here, so this appends the final field with
			' no delimiter.
			If blnQuotes = True Then
				stringbuilder.Append(Chr(34))
				stringbuilder.Append(CStr(IIf(IsDBNull(dr(colidx)), "", dr(colidx))))
				stringbuilder.Append(Chr(34))
			Else
				stringbuilder.Append(CStr(IIf(IsDBNull(dr(colidx)), "", dr(colidx))))
			End If


			'***APPEND ROW TO TEXT FILE***
			PrintLine(outidx, stringbuilder.ToString())
			stringbuilder.Length = 0

		Next rowidx
		'***END LOOP***

		FileClose(outidx)

		stringbuilder = Nothing

		Return 1

ErrHandler:

		If outidx > 0 Then FileClose(outidx)
		stringbuilder = Nothing
		Return -1

	End Function

	Public Function ExcelToOneDArray(ByVal strWorkbook As String, ByVal objWorksheet As Object, ByVal intStartRow As Integer, ByVal intStartCol As Integer, ByVal intEndRow As Integer, ByVal intEndCol As Integer, ByRef objArray As Object, Optional ByVal blnCellValue As Boolean = False, Optional ByVal strPassword As String = "", Optional ByVal strWriteResPassword As String = "") As Short

		'***VARIABLE DECLARATIONS***
		Dim objXLS As Object, objWS As Object, objWB As Object
		Dim blnIsWS As Boolean
		Dim vtype As Short
		Dim row As Integer, col As Short, y As Integer
		'***END VARIABLE DECLARATIONS***

		On Error Resume Next

		'***GET EXISTING OBJECT***
		objXLS = GetObject(, "Excel.Application")

		'***CHECK FOR GETOBJECT ERROR***
		If objXLS Is Nothing Then
			' A failed GetObject leaves an error set when no Excel is running. Clearing it makes
			' the check below reflect only CreateObject.
			Err.Clear()

			'***CREATE A NEW OBJECT IF GETOBJECT FAILED***
			objXLS = CreateObject("Excel.Application")

			'***CHECK FOR CREATEOBJECT ERROR***
			If Err.Number Then
				Return -1
			End If
		End If

		'***OPEN EXCEL WORKBOOK***
		objWB = objXLS.Workbooks.Open(strWorkbook, Password:=strPassword, WriteResPassword:=strWriteResPassword)

		'***CHECK FOR WORKBOOKS.OPEN ERROR***
		If Err.Number Then

			'***CLEAN UP***
			objXLS.Quit()
			objXLS = Nothing
			'***END CLEAN UP***

			'***SET RETURN CODE***
			Return -2  '-2 = ERROR OPENING WORKBOOK
			'***END SET RETURN CODE***
		End If

		'***DETERMINE IF SHEET NAME OR INDEX NUMBER WAS SUPPLIED***
		vtype = VarType(objWorksheet)

		' A non-empty name or a positive index selects a sheet. An empty name, a zero or negative
		' index, or another type such as Nothing returns -3 after the workbook is closed and Excel
		' quits.
		Select Case vtype
			Case vbString 'User supplied sheet name
				If Len(objWorksheet) > 0 Then
					blnIsWS = True
				Else
					blnIsWS = False
				End If
			Case vbInteger 'User supplied index number
				If objWorksheet > 0 Then
					blnIsWS = True
				Else
					blnIsWS = False
				End If
			Case Else 'Sheet name or index number not supplied
				blnIsWS = False
		End Select

		If blnIsWS = True Then

			'***OPEN USER SUPPLIED WORKSHEET***
			objWS = objWB.Worksheets(objWorksheet)

			'***CHECK FOR WORKSHEET OPEN ERROR***
			If Err.Number Then

				'***CLEAN UP***
				objWB.Close()
				objWB = Nothing
				objXLS.Quit()
				objXLS = Nothing

				'***SET RETURN CODE***
				Return -3  '-3 = ERROR OPENING WORKSHEET
				'***END SET RETURN CODE***
			End If

			'***OPEN USER SPECIFIED WORKSHEET***
			objWS.Activate()

		Else

			'***CLEAN UP***
			objWB.Close()
			objWB = Nothing
			objXLS.Quit()
			objXLS = Nothing

			'*** SET RETURN CODE ***
			Return -3  '-3 = ERROR OPENING WORKSHEET
			'*** END SET RETURN CODE ***
		End If

		'***CONVERT CELL CONTENTS TO ARRAY***
		On Error GoTo ErrHandler

		' Cells are read row by row, left to right, with y counting from 0. Rows 2 to 3 and
		' columns 1 to 3 fill indexes 0 to 5, and cell (3, 2) lands at 4. If a start exceeds its
		' end, nothing is read, objArray stays as passed, and 1 is returned.
		For row = intStartRow To intEndRow

			For col = intStartCol To intEndCol

				'***GROW THE ARRAY BY ONE ELEMENT***
				ReDim Preserve objArray(y)

				' Value gives the stored cell value and Text the displayed, formatted string; both
				' are trimmed.
				If blnCellValue = True Then
					objArray(y) = Trim(objWS.Cells(row, col).Value)
				Else
					objArray(y) = Trim(objWS.Cells(row, col).Text)
				End If

				y = y + 1

			Next col

		Next row

		'***CLEAN UP***
		objWB.Close(False)
		objWB = Nothing
		objXLS.Quit()
		objXLS = Nothing
		'***END CLEAN UP***

		'***SET RETURN CODE***
		Return 1 '1 = SUCCESS
		'***END SET RETURN CODE***

		'***END MAIN PROCESSING BLOCK***

ErrHandler:

		' This mirrors the success cleanup, so Excel is closed even when a cell read fails.
		objWB.Close(False)
		objWB = Nothing
		objXLS.Quit()
		objXLS = Nothing

		'***SET RETURN CODE***
		Return -4  '-4 = ERROR POPULATING ARRAY
		'***END SET RETURN CODE***

	End Function

End Class
