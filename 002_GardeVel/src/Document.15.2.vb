Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class Document
	
	Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal varColor As System.Array, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short, ByVal intVertAlign As Short, ByVal intHorizValue As Short, ByVal intVertValue As Short, ByVal blnPercentage As Boolean, ByVal sngScale As Single, ByVal blnFixedPrint As Boolean, ByVal intRotation As Short, ByVal sngOpacity As Single)
		Dim lngPage As Integer
		Dim lngPageNo As Integer
		If blnIncludePageNo Then
			' A zero seed numbers each page by its position. A nonzero seed counts up from the
			' seed: seed 10 over pages 3 to 5 stamps 10, 11 and 12.
			If lngPageNoSeed Then lngPageNo = lngPageNoSeed
			' Caller pages are 1-based and become 0-based here; zero or less means first or last
			' page. For example, pages 3 to 5 become 2 to 4.
			For lngPage = IIf(lngStartPage > 0, lngStartPage - 1, 0) To IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1)
				If lngPageNo Then
					' Each page gets its own call because its text differs. IIf evaluates both
					' arms, so jso.Color.black is read even when a color is given.
					jso.AddWatermarkFromText(strText & lngPageNo, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), lngPage, lngPage, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, intRotation, sngOpacity)
					lngPageNo = lngPageNo + 1
				Else
					jso.AddWatermarkFromText(strText & lngPage + 1, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), lngPage, lngPage, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, intRotation, sngOpacity)
				End If
			Next 
		Else
			' Without page numbers the text is the same, so one call covers the whole range.
			jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, intRotation, sngOpacity)
		End If
	End Sub
	
	Public Function AddWebLinks() As Integer
        AddWebLinks = jso.AddWebLinks(0, jso.NumPages - 1)
	End Function
	
	Public Function AddWebLinks(ByVal lngStartPage As Integer) As Integer
        AddWebLinks = jso.AddWebLinks(IIf(lngStartPage > 0, lngStartPage - 1, 0), jso.NumPages - 1)
	End Function
	
	Public Function AddWebLinks(ByVal lngStartPage As Integer, ByVal lngEndPage As Integer) As Integer
		' Both zero uses the component's own parameterless call instead of a range.
		If lngStartPage = 0 And lngEndPage = 0 Then
			AddWebLinks = jso.AddWebLinks
		Else
            AddWebLinks = jso.AddWebLinks(IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1))
		End If
	End Function
	
	Public Function AttachFile(ByVal strName As String, ByVal strFile As String) As Boolean
		AttachFile = jso.importDataObject(strName, strFile)
	End Function
	
	Property Author() As String
		Get
			Author = jso.Author
		End Get
		Set(ByVal Value As String)
			jso.Author = Value
		End Set
	End Property
	
	Property BaseURL() As String
		Get
			BaseURL = jso.BaseURL
		End Get
		Set(ByVal Value As String)
			jso.BaseURL = Value
		End Set
	End Property
	
	Function BookmarkExists(ByVal strBookmark As String) As Boolean
		Dim avntBookmarks As Object
		Dim strBMString As String
		Dim intPos As Short
		Dim avntNames As Object
		On Error GoTo Err_BookmarkExists
		avntBookmarks = jso.BookMarkRoot
		GetAllBookmarkNames(avntBookmarks, strBMString)
		If Len(strBMString) = 0 Then
			BookmarkExists = False
			Exit Function
		End If
		' Drops the trailing "~" so Split does not yield an empty last name.
		avntNames = Split(Left(strBMString, Len(strBMString) - 1), "~")
		For intPos = LBound(avntNames) To UBound(avntNames)
			' Names match case-insensitively.
			If StrComp(avntNames(intPos), strBookmark, CompareMethod.Text) = 0 Then
				BookmarkExists = True
				Exit Function
			End If
		Next
		BookmarkExists = False
		Exit Function
Err_BookmarkExists: 
		BookmarkExists = False
		' Callers receive the exception with this assembly as its source, not a False result.
		Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
	End Function
End Class
