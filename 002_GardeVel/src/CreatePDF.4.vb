' Moves tabular data between delimited text files, two-dimensional arrays, delimited strings and
' Excel worksheet cells. TextFileToArray reads its file twice: the first pass sizes a
' rows-by-columns array and the second pass fills it. TwoDArrayToTextFile and TwoDArrayToText walk
' a two-dimensional array row by row and join its fields with a delimiter. ExcelToOneDArray
' attaches to or starts Excel, opens a workbook, picks a sheet and flattens a block of cells into
' a one-dimensional array. Each routine returns 1 on success and a negative code on failure, and
' the late-bound calls on Object values depend on Option Strict Off.
Option Strict Off
Option Explicit On

Imports System.Text
Imports Microsoft.VisualBasic.Compatibility
Partial Public NotInheritable Class CreatePDF
	
	''' <summary>
	''' Returns -1 when the file cannot be opened, -2 when VarType of varArray does not name Object
	''' (for example, an unset Object variable does), and -3 on any later error.
	''' </summary>
	Public Function TextFileToArray(ByVal strTextFile As String, ByRef varArray As Object, Optional ByVal strDelimiter As String = "", Optional ByVal blnRemoveQuotes As Boolean = False) As Short
		
		'---turn text in a text file into an array by parsing each record using the delimiter---
		
		Dim strChar As String
		Dim shtFile As Short
		Dim shtCols As Short
		Dim strTemp As String
		Dim strField As String
		Dim j As Integer
		Dim shtCount As Short
		Dim lngRows As Integer
		Dim sb As New System.Text.StringBuilder
		
		On Error Resume Next
		
		'---get a free file handle---
		shtFile = FreeFile
		
		'---open the file---
		FileOpen(shtFile, strTextFile, OpenMode.Input)
		
		If Err.Number Then
			'---file does not exist---
			TextFileToArray = -1
			Exit Function
		End If
		
		' An empty delimiter falls back to a comma, which both passes then use.
		If Len(strDelimiter) = 0 Then
			strDelimiter = ","
		End If
		
		'----set error handling---
		On Error GoTo ErrorHandler
		
		If VarType(varArray).ToString <> "Object" Then
			'---varArray is not an array---
			FileClose(shtFile)
			TextFileToArray = -2
			Exit Function
		End If
		
		'---delimit each line of text by the delimiter---
		lngRows = 0
		shtCols = 0
		' The first pass counts rows and the most delimiters found on any one line; lines "a,b,c"
		' and "d,e" give 2 rows and shtCols 2, so the array below is sized (1, 2), which holds 3
		' columns.
		Do While Not EOF(shtFile)
			strTemp = LineInput(shtFile)
			shtCount = 0
			' Each character is compared with the whole delimiter, so only a one-character
			' delimiter is ever matched.
			For j = 1 To Len(strTemp)
				strChar = Mid(strTemp, j, 1)
				If strChar = strDelimiter Then
					'---count the number of delimiters---
					shtCount = shtCount + 1
				End If
			Next 
			'---find out which record has the most number of delimiters---
			If shtCount > shtCols Then
				shtCols = shtCount
			End If
			'---count the number of records (rows)---
			lngRows = lngRows + 1
		Loop 
		FileClose(shtFile)
		
		'---redimension the array based on the number of rows and cols in text file---
		varArray = New Object(lngRows - 1, shtCols) {}
		
		'---reopen the file---
		FileOpen(shtFile, strTextFile, OpenMode.Input)
		' The second pass reuses the row counter as the write index into the array sized above.
		lngRows = 0
		
		'---delimit again, but this time store the records in the array---
		Do While Not EOF(shtFile)
			strTemp = LineInput(shtFile)
			' A delimiter is appended so the last field is flushed by the same branch as the
			' others; "d,e" becomes "d,e," and stores d and e in columns 0 and 1, leaving column 2
			' as Nothing.
			If Right(strTemp, 1) <> strDelimiter Then
				strTemp = strTemp & strDelimiter
			End If
			shtCols = 0
			For j = 1 To Len(strTemp)
				strChar = Mid(strTemp, j, 1)
				If strChar = strDelimiter Then
					strField = sb.ToString
					' Quotes are stripped only when a field both starts and ends with one; a
					' delimiter inside quotes still splits the field.
					If blnRemoveQuotes Then
						'remove encapsulating quotes if any
						If Len(strField) > 1 And Left(strField, 1) = """" And Right(strField, 1) = """" Then
							strField = Mid(strField, 2, Len(strField) - 2)
						End If
					End If
					varArray(lngRows, shtCols) = strField
					shtCols = shtCols + 1
					' Clears the builder so the next field starts empty.
					sb.Length = 0
				Else
					sb.Append(strChar)
				End If
			Next 
			lngRows = lngRows + 1
		Loop 
		FileClose(shtFile)
		sb = Nothing
		
		TextFileToArray = 1
		Exit Function
		
ErrorHandler: 
		' Closes the handle so a failed parse does not leave the file open.
		FileClose(shtFile)
		TextFileToArray = -3
		
	End Function
	
	''' <summary>
	''' Returns -1 when varArray is not an array and -2 on any error; an empty delimiter becomes a
	''' comma.
	''' </summary>
	Public Function TwoDArrayToTextFile(ByVal varArray As Object, ByVal strTextFile As String, Optional ByVal strDelimiter As String = "", Optional ByVal blnQuotes As Boolean = False) As Short
		
		Dim shtFile As Short
		Dim lngRows As Integer
		Dim lngRow As Integer
		Dim lngCName As Integer
		Dim lngCol As Integer
		Dim sb As New Text.StringBuilder
		
		On Error GoTo ErrorHandler
		
		'---check array---
		If Not IsArray(varArray) Then
			TwoDArrayToTextFile = -1
			Exit Function
		End If
		
		If Len(strDelimiter) = 0 Then
			strDelimiter = ","
		End If
		
		'---get a file handle---
		shtFile = FreeFile
		
		'---loop thru the fieldnames and rows and fields---
		lngCName = LBound(varArray, 2)
		' The inner loop stops one column short, so every column but the last gets a trailing
		' delimiter.
		lngCol = UBound(varArray, 2) - 1
		FileOpen(shtFile, strTextFile, OpenMode.Output)
		' The first dimension holds rows and the second holds columns.
		For lngRows = LBound(varArray) To UBound(varArray)
			For lngRow = lngCName To lngCol
				If blnQuotes Then
					sb.Append("""")
					sb.Append(varArray(lngRows, lngRow))
					sb.Append("""")
					sb.Append(strDelimiter)
				Else
					sb.Append(varArray(lngRows, lngRow))
					sb.Append(strDelimiter)
				End If
			Next 
			
			' After the For loop, lngRow is one past its limit, which is the last column; with
			' columns 0 to 2, the loop writes 0 and 1, and lngRow is 2 here, so no delimiter
			' follows the line.
			If blnQuotes Then
				sb.Append("""")
				sb.Append(varArray(lngRows, lngRow))
				sb.Append("""")
			Else
				sb.Append(varArray(lngRows, lngRow))
			End If
			
			'---write into the text file---
			PrintLine(shtFile, sb.ToString)
			sb.Length = 0
		Next 
		FileClose(shtFile)
		sb = Nothing
		
		TwoDArrayToTextFile = 1
		Exit Function
		
ErrorHandler: 
		FileClose(shtFile)
		TwoDArrayToTextFile = -2
		
	End Function
	
	''' <summary>
	''' Builds the whole array into strText and returns 1, -1 when varArray is not an array, or -2
	''' on error.
	''' </summary>
	Public Function TwoDArrayToText(ByVal varArray As Object, ByRef strText As String, ByVal strDelimiter As String, ByVal strEndOfRowChar As String, Optional ByVal blnQuotes As Boolean = False) As Short
		
		Dim lngRows As Integer
		Dim lngRow As Integer
		Dim shtCName As Short
		Dim lngCol As Integer
		Dim sb As New Text.StringBuilder
		
		On Error GoTo ErrorHandler
		
		'---check array---
		If Not IsArray(varArray) Then
			TwoDArrayToText = -1
			Exit Function
		End If
		
		'---loop thru the fieldnames and rows and fields---
		shtCName = LBound(varArray, 2)
		lngCol = UBound(varArray, 2)
		
		' Whitespace-only values are treated as empty, so a single-space delimiter becomes a tab
		' and a blank row end becomes CRLF.
		If Len(Trim(strDelimiter)) = 0 Then
			strDelimiter = vbTab
		End If
		
		If Len(Trim(strEndOfRowChar)) = 0 Then
			strEndOfRowChar = vbCrLf
		End If
		
		For lngRows = LBound(varArray) To UBound(varArray)
			For lngRow = shtCName To lngCol
				sb.Append(IIf(blnQuotes, """", ""))
				sb.Append(varArray(lngRows, lngRow))
				sb.Append(IIf(blnQuotes, """", ""))
				' Each row, including the last, ends with strEndOfRowChar; a 2x2 array with the
				' defaults gives "a" tab "b" CRLF "c" tab "d" CRLF.
				sb.Append(IIf(lngRow = lngCol, strEndOfRowChar, strDelimiter))
			Next 
		Next 
		strText = sb.ToString
		sb = Nothing
		
		TwoDArrayToText = 1
		Exit Function
		
ErrorHandler: 
		sb = Nothing
		TwoDArrayToText = -2
		
	End Function
	
	'---Excel 2000---
	Public Function ExcelToOneDArray(ByVal strWorkbook As String, ByVal varWorksheet As Object, ByVal lngStartRow As Integer, ByVal lngStartCol As Integer, ByVal lngEndRow As Integer, ByVal lngEndCol As Integer, ByRef varArray As Object, Optional ByVal blnCellValue As Boolean = False, Optional ByVal strPassword As String = "", Optional ByVal strWriteResPassword As String = "") As Short
		
		' Returns -1 when Excel cannot be reached, -2 when varArray fails the VarType check, -3
		' when the workbook cannot be opened, -4 for a missing or unusable sheet, and -5 on errors
		' while reading cells.
		Dim oExcel As Object
		Dim oBook As Object
		Dim oSheet As Object
		
		Dim lngRow As Integer
		Dim shtCol As Short
		Dim shtVarType As Short
		Dim blnSheetExists As Boolean
		
		Dim lngArrayPointer As Integer
		
		' Resume Next lets a failed GetObject leave oExcel as Nothing, so the code below can fall
		' back to starting a new instance.
		On Error Resume Next
		
		'---launch Excel---
		oExcel = GetObject(, "Excel.Application")
		
		If oExcel Is Nothing Then
			'---not running, so start an instance---
			Err.Clear()
			oExcel = CreateObject("Excel.Application")
			If Err.Number Then
				'---error occurred---
				ExcelToOneDArray = -1
				Exit Function
			End If
		End If
		
		' Quit is also called on an instance that was already running and was attached above.
		If VarType(varArray).ToString <> "Object" Then
			'---varArray is not an array---
			oExcel.Quit()
			Marshal.ReleaseComObject(oExcel)
			oExcel = Nothing
			ExcelToOneDArray = -2
			Exit Function
		End If
		
		'---open the specified workbook---
		oBook = oExcel.Workbooks.Open(strWorkbook, Password:=strPassword, WriteResPassword:=strWriteResPassword)
		
		If Err.Number Then
			'---workbook does not exist---
			
			oExcel.Quit()
			Marshal.ReleaseComObject(oExcel)
			oExcel = Nothing
			ExcelToOneDArray = -3
			Exit Function
		End If
		
		' A sheet is taken by name only when the string is non-empty, and by index only when it is
		' a positive Short (2) or Integer (3); any other type gives -4.
		shtVarType = VarType(varWorksheet)
		
		'---check worksheet---
		Select Case shtVarType
			
			Case VariantType.String 'check by name
				If Len(varWorksheet) > 0 Then
					blnSheetExists = True
				Else
					blnSheetExists = False
				End If
				
			Case 2, 3 'check by index num (i.e. worksheet 1, 2 ,3....)
				If varWorksheet > 0 Then
					blnSheetExists = True
				Else
					blnSheetExists = False
				End If
				
			Case Else
				blnSheetExists = False
		End Select
		
		'---If worksheet can be found...---
		If blnSheetExists Then
			'---Just a precaution in case worksheet found, but cannot activate it e.g. protected---
			oSheet = oBook.Worksheets(varWorksheet)
			' Err is still checked manually here because Resume Next remains in effect until the
			' sheet is fetched.
			If Err.Number Then
				'---error occured---
				oBook.Close()
				Marshal.ReleaseComObject(oBook)
				oBook = Nothing
				oExcel.Quit()
				Marshal.ReleaseComObject(oExcel)
				oExcel = Nothing
				ExcelToOneDArray = -4
				Exit Function
			End If
			oSheet.Activate()
		Else
			'---No worksheet found, so close---
			oBook.Close()
			Marshal.ReleaseComObject(oBook)
			oBook = Nothing
			oExcel.Quit()
			Marshal.ReleaseComObject(oExcel)
			oExcel = Nothing
			ExcelToOneDArray = -4
			Exit Function
		End If
		
		'---set error handling---
		On Error GoTo ErrorHandler
		
		'---get the range of values, and save them into the array---
		For lngRow = lngStartRow To lngEndRow
			' ReDim Preserve grows the array one cell at a time, row by row; with rows 1 to 2 and
			' columns 1 to 3 the array ends with 6 elements, and cell (2,1) lands at index 3. A
			' column past the Short range raises an error, which gives -5.
			For shtCol = lngStartCol To lngEndCol
				
				'---redimension the array---
				ReDim Preserve varArray(lngArrayPointer)
				
				' Value gives the raw cell content and Text gives the displayed, formatted string;
				' both are trimmed.
				If blnCellValue Then
					varArray(lngArrayPointer) = Trim(oSheet.Cells(lngRow, shtCol).Value)
				Else
					varArray(lngArrayPointer) = Trim(oSheet.Cells(lngRow, shtCol).text)
				End If
				
				'---increment the counter---
				lngArrayPointer = lngArrayPointer + 1
			Next 
		Next 
		
		'---close the workbook and Excel---
		oBook.Close(False)
		Marshal.ReleaseComObject(oBook)
		oBook = Nothing
		oExcel.Quit()
		Marshal.ReleaseComObject(oExcel)
		oExcel = Nothing
		ExcelToOneDArray = 1
		Exit Function
		
ErrorHandler: 
		' Closes the workbook without saving, quits Excel and releases both COM objects, as the
		' success path does.
		oBook.Close(False)
		Marshal.ReleaseComObject(oBook)
		oBook = Nothing
		oExcel.Quit()
		Marshal.ReleaseComObject(oExcel)
		oExcel = Nothing
		ExcelToOneDArray = -5
	End Function
End Class
