Imports Microsoft.VisualBasic.Compatibility
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Management

Partial Public Class Document

	''' <summary>
	''' Start and end pages are 1-based and are converted to 0-based indexes. A value of zero or
	''' less means the first or last page. If varColor is not an array, the colour falls back to
	''' black.
	''' </summary>
	Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal varColor As Array, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short, ByVal intVertAlign As Short, ByVal intHorizValue As Short, ByVal intVertValue As Short)

		Dim lngPageCount As Integer
		Dim lngPageNumber As Integer

		If blnIncludePageNo = True Then

			' Reset page number only if seed variable is defined
			If lngPageNoSeed <> 0 Then
				lngPageNumber = lngPageNoSeed
			End If

			' Add the watermark to each page separately
			For lngPageCount = IIf(lngStartPage > 0, lngStartPage - 1, 0) To IIf(lngEndPage > 0, lngEndPage - 1, jso.Pages - 1)

				' A nonzero counter means a seed was given. For example, seed 5 from page 3 stamps
				' "5" on page 3 and "6" on page 4. The number is appended with no separator.
				If lngPageNumber <> 0 Then
					' Use the page number counted from the seed
					jso.AddWatermarkFromText(strText & lngPageNumber, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), lngPageCount, lngPageCount, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, False, 1.0, False, 0, 1.0)
					lngPageNumber = lngPageNumber + 1
				Else
					' Without a seed, the page's own 1-based position is appended, so index 2
					' shows "3".
					jso.AddWatermarkFromText(strText & CStr(lngPageCount + 1), lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), lngPageCount, lngPageCount, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, False, 1.0, False, 0, 1.0)
				End If

			Next lngPageCount

		Else
			' place watermark on every page of the range
			jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.Pages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, False, 1.0, False, 0, 1.0)
		End If

	End Sub

End Class
