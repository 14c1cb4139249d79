Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Public Class Document

	' ------------------------------------------------------------------------
	'
	'   AddWatermarkFromText - Adds a watermark on each page of the document
	'                          using text
	'   Parameters:
	'       strText         - text of watermark to be added
	'       blnIncludePageNo- Boolean flag indicating whether pageno will be
	'                          included in the watermark text
	'       lngPageNoSeed   - Integer indicating starting page number for the
	'                          watermark
	'       lngAlignment    - enumeration of alignment locations.  Possible
	'                          values are:
	'                          msoAlignBottomLeft, msoAlignTopLeft,
	'                           msoAlignTopRight, msoAlignBottomRight
	'       lngFont         - enumeration of PDF fonts
	'   Additional overloaded version has intTextSize as a parameter
	'
	' ------------------------------------------------------------------------

	Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType)

		Dim lngCPage As Integer
		Dim lngPageNo As Integer
		
		If blnIncludePageNo Then
			
			' A seed of zero counts as False, so the counter stays at zero and numbering falls
			' back to the page position, starting at 1.
			If lngPageNoSeed Then
				lngPageNo = lngPageNoSeed
			End If
			
			' There is one call per page because each page gets its own text. With no pages the
			' loop does not run.
			For lngCPage = 0 To jso.NumPages - 1
				
				' Once the counter reaches zero it stops counting and page positions take over.
				' For example, seed -2 on four pages gives -2, -1, 3, 4.
				If lngPageNo Then
					' The number is appended with no separator, so "Page " plus 5 gives "Page 5".
					jso.AddWatermarkFromText(strText & lngPageNo, lngAlignment, GetFont(lngFont), 24, jso.Color.black, lngCPage, lngCPage, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
					lngPageNo = lngPageNo + 1
				Else
					jso.AddWatermarkFromText(strText & CStr(lngCPage + 1), lngAlignment, GetFont(lngFont), 24, jso.Color.black, lngCPage, lngCPage, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
				End If
				
			Next 
		Else
			' A single call stamps the same text over the whole page range, 0 to NumPages - 1.
			jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), 24, jso.Color.black, 0, jso.NumPages - 1, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
		End If
		
	End Sub
	
	
	''' <summary>
	''' This follows the same numbering rules as the overload above, but uses the given text size
	''' instead of the fixed 24.
	''' </summary>
	Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short)
		
		Dim lngCPage As Integer
		Dim lngPageNo As Integer
		
		If blnIncludePageNo Then
			
			If lngPageNoSeed Then
				lngPageNo = lngPageNoSeed
			End If
			
			For lngCPage = 0 To jso.NumPages - 1
				
				If lngPageNo Then
					jso.AddWatermarkFromText(strText & lngPageNo, lngAlignment, GetFont(lngFont), intTextSize, jso.Color.black, lngCPage, lngCPage, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
					lngPageNo = lngPageNo + 1
				Else
					jso.AddWatermarkFromText(strText & CStr(lngCPage + 1), lngAlignment, GetFont(lngFont), intTextSize, jso.Color.black, lngCPage, lngCPage, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
				End If
				
			Next 
		Else
			jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), intTextSize, jso.Color.black, 0, jso.NumPages - 1, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
		End If
		
	End Sub
End Class
