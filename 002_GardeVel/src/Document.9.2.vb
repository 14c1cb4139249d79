Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class Document

    ' Add Watermark
    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As GardeVel.FontType, ByVal intTextSize As Short, ByVal varColor As System.Array, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short, ByVal intVertAlign As Short, ByVal intHorizValue As Short)
        Dim i As Integer
        Dim lngCurrentPage As Integer
        If blnIncludePageNo = True Then
            ' With a zero seed, each page shows its own number. With seed 10, pages 3 to 5 show
            ' 10, 11 and 12.
            If lngPageNoSeed Then
                lngCurrentPage = lngPageNoSeed
            End If
            ' Callers give 1-based pages, but indices here are 0-based. Zero or less means the
            ' first or last page. Pages 3 to 5 become indices 2 to 4.
            For i = IIf(lngStartPage > 0, lngStartPage - 1, 0) To IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1)
                If lngCurrentPage Then
                    ' The text differs on each page, so each page gets its own call.
                    jso.AddWatermarkFromText((strText & lngCurrentPage), lngAlignment, GetFont(CType(lngFont, FontType)), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), i, i, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, 0, False, 1.0, False, 0, 1.0)
                    lngCurrentPage = lngCurrentPage + 1
                Else
                    jso.AddWatermarkFromText((strText & (i + 1)), lngAlignment, GetFont(CType(lngFont, FontType)), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), i, i, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, 0, False, 1.0, False, 0, 1.0)
                End If
            Next
        Else
            jso.AddWatermarkFromText(strText, lngAlignment, GetFont(CType(lngFont, FontType)), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, 0, False, 1.0, False, 0, 1.0)
        End If
    End Sub
End Class
