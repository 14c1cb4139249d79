Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices

Partial Public Class Document

    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, _
                                    ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal varColor As System.Array, _
                                    ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, _
                                    ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short, ByVal intVertAlign As Short, ByVal intHorizValue As Short, _
                                    ByVal intVertValue As Short, ByVal blnPercentage As Boolean, ByVal sngScale As Single)

        Dim lngTempPageNo As Integer
        Dim i As Integer

        ' Numbered text differs on every page, so each page is stamped by its own call with the
        ' same start and end index. A colour that is not an array falls back to black.
        If blnIncludePageNo Then
            'use Add Text From Variable
            If lngPageNoSeed <> 0 Then lngTempPageNo = lngPageNoSeed
            ' Start and end are 1-based; zero or less means the first or last page. Start 3 and
            ' end 0 on a 10-page document gives indices 2 to 9.
            For i = CInt(IIf(lngStartPage > 0, lngStartPage - 1, 0)) To CInt(IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1))
                ' A nonzero seed counts up from the seed; otherwise each page uses its own
                ' position.
                If lngTempPageNo <> 0 Then
                    'check for seed
                    jso.AddWatermarkFromTextVariable(strText & lngTempPageNo, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), i, i, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, False, 0, 1.0)
                    lngTempPageNo = lngTempPageNo + 1
                Else
                    ' Here + binds tighter than &, so index 0 with "Page " gives "Page 1".
                    jso.AddWatermarkFromTextVariable(strText & i + 1, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), i, i, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, False, 0, 1.0)
                End If
            Next
        Else
            ' Without numbers, one call covers the whole range.
            jso.AddWatermarkFromTextVariable(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, False, 0, 1.0)
        End If

    End Sub

End Class
