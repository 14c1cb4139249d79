Option Strict Off
Option Explicit On
Partial Public Class Document

    Private objPDFDoc As Object

#Region "Document Methods"

    ''' <summary>
    ''' Adds strText as a watermark to pages lngStartPage to lngEndPage, counted from 1. A value of
    ''' 0 or less means the first or the last page. Vertical alignment is fixed at 1.
    ''' </summary>
    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal varColor As System.Array, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short)
        Dim lngPageNo As Integer
        If blnIncludePageNo Then
            ' A nonzero seed numbers pages from the seed, while zero prints each page's own
            ' number. For pages 3 to 4, seed 5 gives "text5", "text6" and seed 0 gives "text3",
            ' "text4".
            If lngPageNoSeed Then
                lngPageNo = lngPageNoSeed
            End If
            ' Converts to the 0-based page index that AddWatermarkFormText takes.
            For lngPage As Integer = IIf(lngStartPage > 0, lngStartPage - 1, 0) To IIf(lngEndPage > 0, lngEndPage - 1, objPDFDoc.PageNbr - 1)
                If lngPageNo Then
                    ' One call per page, with equal start and end page, because the text differs
                    ' on each page. A Nothing colour falls back to black.
                    objPDFDoc.AddWatermarkFormText(strText & lngPageNo, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, objPDFDoc.Colors.black), lngPage, lngPage, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, 1, 0, 0, False, 1.0R, False, 0, 1.0R)
                    lngPageNo += 1
                Else
                    objPDFDoc.AddWatermarkFormText(strText & CStr(lngPage + 1), lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, objPDFDoc.Colors.black), lngPage, lngPage, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, 1, 0, 0, False, 1.0R, False, 0, 1.0R)
                End If
            Next lngPage
        Else
            ' Without page numbers the text is the same, so one call covers the whole range.
            objPDFDoc.AddWatermarkFormText(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, objPDFDoc.Colors.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, objPDFDoc.PageNbr - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, 1, 0, 0, False, 1.0R, False, 0, 1.0R)
        End If
    End Sub

    ''' <summary>
    ''' Same as the overload above, but with the caller's vertical alignment instead of 1.
    ''' </summary>
    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal varColor As System.Array, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short, ByVal intVertAlign As Short)
        Dim lngPageNo As Integer
        If blnIncludePageNo Then
            If lngPageNoSeed Then
                lngPageNo = lngPageNoSeed
            End If
            For lngPage As Integer = IIf(lngStartPage > 0, lngStartPage - 1, 0) To IIf(lngEndPage > 0, lngEndPage - 1, objPDFDoc.PageNbr - 1)
                If lngPageNo Then
                    objPDFDoc.AddWatermarkFormText(strText & lngPageNo, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, objPDFDoc.Colors.black), lngPage, lngPage, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, 0, 0, False, 1.0R, False, 0, 1.0R)
                    lngPageNo += 1
                Else
                    objPDFDoc.AddWatermarkFormText(strText & CStr(lngPage + 1), lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, objPDFDoc.Colors.black), lngPage, lngPage, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, 0, 0, False, 1.0R, False, 0, 1.0R)
                End If
            Next lngPage
        Else
            objPDFDoc.AddWatermarkFormText(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, objPDFDoc.Colors.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, objPDFDoc.PageNbr - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, 0, 0, False, 1.0R, False, 0, 1.0R)
        End If
    End Sub

#End Region

End Class
