Partial Public Class Document

    ''' <summary>
    ''' Page arguments are 1-based; zero or less means the first page for the start and the last
    ''' page for the end. A non-array colour falls back to black.
    ''' </summary>
    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal varColor As System.Array, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short, ByVal intVertAlign As Short, ByVal intHorizValue As Short, ByVal intVertValue As Short, ByVal blnPercentage As Boolean)
        Dim i As Integer
        Dim lngPageSeed As Integer

        If blnIncludePageNo Then
            ' A zero seed leaves lngPageSeed at 0, so each page shows its own number.
            If Not lngPageNoSeed = 0 Then
                lngPageSeed = lngPageNoSeed
            End If
            ' Text differs per page, so each page gets its own call. For example, start 3 and seed
            ' 10 stamp pages 3, 4 and 5 with 10, 11 and 12.
            For i = IIf(lngStartPage > 0, lngStartPage - 1, 0) To IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1)
                If CBool(lngPageSeed) Then
                    jso.AddWatermarkFromText(strText & lngPageSeed, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), i, i, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, 1.0, False, 0, 1.0)
                    lngPageSeed = CInt(lngPageSeed) + 1
                Else
                    jso.AddWatermarkFromText(strText & CStr(i + 1), lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), i, i, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, 1.0, False, 0, 1.0)
                End If
            Next
        Else
            ' The text is the same on every page, so a single call covers the whole 0-based range.
            jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, 1.0, False, 0, 1.0)
        End If
    End Sub


End Class
