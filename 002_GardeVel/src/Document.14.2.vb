Partial Public Class Document

    Public Sub AddWatermarkFromText(ByVal strText As String, _
    ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, _
    ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, _
    ByVal varColor As Array, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, _
    ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, _
    ByVal intHorizAlign As Short, ByVal intVertAlign As Short, ByVal intHorizValue As Short, _
    ByVal intVertValue As Short, ByVal blnPercentage As Boolean, ByVal sngScale As Single, _
    ByVal blnFixedPrint As Boolean, ByVal intRotation As Short)
        'PURPOSE: Adds a textual watermark to the document
        'PARAMETERS: strText - Text to Add as watermark
        '               blnIncludePageNo - Include page number with strText
        '               lngPageNoSeed - Starting page no
        '               lngAlignment - Alignment of watermark (CENTER, LEFT or RIGHT)
        '               lngFont - FontType of watermark (BASIC, TIMESBOLD, TIMESBOLDITALIC)
        '               intTextSize - Point Size of watermark text
        '               varColor - Color of watermark (array value, black when not an array)
        '               lngStartPage - Start Page to Add to
        '               lngEndPage - End Page to Add to
        '               blnOnTop - TRUE/FALSE Watermark On Top?
        '               blnOnScreen - TRUE/FALSE Display On Screen
        '               blnOnPrint - TRUE/FALSE Display On Printout
        '               intHorizAlign - 1 = empty will use default value of 50%, all other values allowed will be percentage amounts from 2 to 98
        '               intVertAlign - 1 = empty will use default value of 50%, all other values allowed will be percentage amounts from 2 to 98
        '                   Empty values specify 50% (1)
        '               (Horiz and Vert align refer to the watermark x,y axis)
        '               intHorizValue - used when align value is set to use inches instead of percentages (1/2 increments)
        '               intVertValue - used when align value is set to use inches instead of percentages (1/2 increments)
        '               blnPercentage - Use percentage values instead of inches for Horiz/Vert value parameters
        '               sngScale - default = 1, any value 1 to 5 for enlarging
        '               blnFixedPrint - True = fixed, false = relative to page printable area for multiple pages
        '               intRotation - Angle from horizontal in degrees
        'RETURN: n/a

        Dim i As Integer
        Dim j As Integer

        If blnIncludePageNo Then
            ' Any nonzero seed starts the count from that value. Zero leaves j at 0, so each
            ' page shows its own page number.
            If lngPageNoSeed Then j = lngPageNoSeed
            ' Caller page numbers are 1-based and are turned into 0-based indices. A start of
            ' zero or less means the first page, and an end of zero or less means the last
            ' page. Start 3 and end 0 on a 10-page document covers indices 2 to 9.
            For i = IIf(lngStartPage > 0, lngStartPage - 1, 0) To IIf(lngEndPage > 0, lngEndPage - 1, jso.Pages - 1)
                ' Once j reaches 0, for example after counting up from a negative seed, this
                ' branch is never taken again and the remaining pages show their own page
                ' number.
                If j Then
                    ' Each page gets its own call with the same start and end index because
                    ' each page carries different text.
                    Call jso.AddWatermarkFromText(strText & j, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), i, i, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, intRotation, 1.0)
                    j = j + 1
                Else
                    ' Addition binds tighter than concatenation, so index 2 with "Page " gives
                    ' "Page 3", not "Page 21".
                    Call jso.AddWatermarkFromText(strText & i + 1, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), i, i, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, intRotation, 1.0)
                End If
            Next i
        Else
            ' Without page numbers, one call covers the whole range. A color that is not an
            ' array becomes black.
            Call jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.Pages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, intRotation, 1.0)
        End If
    End Sub

End Class
