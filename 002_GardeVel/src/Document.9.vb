' Stamps text watermarks on a range of PDF pages through the late-bound automation object in jso.
' Caller page numbers start at 1, but the object is given page indices that start at 0. The two
' overloads share the same logic: the shorter one passes a fixed vertical alignment of 1, and the
' longer one passes the caller's value. With page numbering on, each page gets its own call so its
' appended number can differ. Otherwise one call covers the whole range.
Partial Public Class Document

    Public Sub AddWatermarkFromText(strText As String, blnIncludePageNo As Boolean, lngPageNoSeed As Integer, lngAlignment As AlignType, lngFont As FontType, intTextSize As Short, varColor As System.Array, lngStartPage As Integer, lngEndPage As Integer, blnOnTop As Boolean, blnOnScreen As Boolean, blnOnPrint As Boolean, intHorizAlign As Short)
        Dim I, lngPageNo As Integer, lngEndPageNo As Integer
        If blnIncludePageNo Then
            ' A zero seed leaves lngPageNo at 0, which picks the page-index branch below. A
            ' nonzero seed starts a separate counter, so seed 5 over pages 2 to 4 appends 5, 6 and
            ' 7.
            If lngPageNoSeed <> 0 Then lngPageNo = lngPageNoSeed
            ' A start or end of 0 or less means the first or last page, so pages 2 to 4 become
            ' indices 1 to 3.
            For I = IIf(lngStartPage > 0, lngStartPage - 1, 0) To IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1)
                If lngPageNo <> 0 Then
                    jso.AddWatermarkFromText(strText & lngPageNo, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), I, I, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, 1, 0, 0, False, 1.0, False, 0, 1.0)
                    lngPageNo = lngPageNo + 1
                Else
                    ' Addition binds tighter than &, so index 1 appends the number 2, which is the
                    ' page's own 1-based number.
                    jso.AddWatermarkFromText(strText & I + 1, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), I, I, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, 1, 0, 0, False, 1.0, False, 0, 1.0)
                End If
            Next
        Else
            ' The text is the same on every page, so a single call stamps the whole range.
            jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, 1, 0, 0, False, 1.0, False, 0, 1.0)
        End If
    End Sub

    Public Sub AddWatermarkFromText(strText As String, blnIncludePageNo As Boolean, lngPageNoSeed As Integer, lngAlignment As AlignType, lngFont As FontType, intTextSize As Short, varColor As System.Array, lngStartPage As Integer, lngEndPage As Integer, blnOnTop As Boolean, blnOnScreen As Boolean, blnOnPrint As Boolean, intHorizAlign As Short, intVertAlign As Short)
        Dim I, lngPageNo As Integer, lngEndPageNo As Integer
        If blnIncludePageNo Then
            If lngPageNoSeed <> 0 Then lngPageNo = lngPageNoSeed
            For I = IIf(lngStartPage > 0, lngStartPage - 1, 0) To IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1)
                If lngPageNo <> 0 Then
                    jso.AddWatermarkFromText(strText & lngPageNo, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), I, I, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, 0, 0, False, 1.0, False, 0, 1.0)
                    lngPageNo = lngPageNo + 1
                Else
                    jso.AddWatermarkFromText(strText & I + 1, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), I, I, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, 0, 0, False, 1.0, False, 0, 1.0)
                End If
            Next
        Else
            jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, 0, 0, False, 1.0, False, 0, 1.0)
        End If
    End Sub
End Class
