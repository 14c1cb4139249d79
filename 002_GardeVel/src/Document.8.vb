' Stamps text onto a range of pages by passing it to AddWatermarkFromText on the late-bound object
' held in jso, which must be set before either overload runs. Both overloads turn 1-based page
' bounds into 0-based indexes, fall back to black and to the whole document, and pass the same
' fixed trailing arguments. With page numbering on, they make one call per page so that each page
' gets its own suffix. Otherwise a single call covers the whole range. The second overload differs
' only in letting the caller set print visibility, which the first always passes as True.
Partial Public Class Document

    ''' <summary>
    ''' Adds a watermark based on entered text
    ''' </summary>
    ''' <param name="strText">Text to display</param>
    ''' <param name="blnIncludePageNo" >Adds consecutive numbers to the end of the text entered</param>
    ''' <param name="lngPageNoSeed">First number added to the text, only used when blnIncludePageNo is On/True</param>
    ''' <param name="lngAlignment">Text position</param>
    ''' <param name="lngFont">Font used</param>
    ''' <param name="intTextSize">Font size</param>
    ''' <param name="varColor">The text color (032.03 or later)</param>
    ''' <param name="lngStartPage">First page on which the watermark is added (032.03 or later)</param>
    ''' <param name="lngEndPage">Last page on which the watermark is added (032.03 or later)</param>
    ''' <param name="blnOnTop">Text on top of or in back of page contents</param>
    ''' <param name="blnOnScreen">Text visible on screen</param>
    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, _
                                    ByVal lngAlignment As AlignType, ByVal lngFont As FontType, _
                                    ByVal intTextSize As Short, ByVal varColor As System.Array, ByVal lngStartPage As Integer, _
                                    ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean)

        Dim i As Integer
        ' Stays 0 unless a nonzero seed is given, and 0 selects numbering by the page's real
        ' position.
        Dim lngSeed As Integer

        If blnIncludePageNo Then
            If lngPageNoSeed <> 0 Then
                lngSeed = lngPageNoSeed
            End If

            ' A bound of 0 or less means the first or last page. IIf evaluates both branches,
            ' so jso.NumPages is read even when lngEndPage is given. For example, start 3 and
            ' end 0 on a 10-page document give indexes 2 to 9.
            For i = IIf(lngStartPage > 0, lngStartPage - 1, 0) To IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1)
                If lngSeed <> 0 Then
                    ' Passing i as both start and end limits each stamp to one page. With seed
                    ' 100, strText "Draft" and the range above, index 2 gets "Draft100" and
                    ' index 9 gets "Draft107".
                    jso.AddWatermarkFromText(strText & lngSeed, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), i, i, blnOnTop, blnOnScreen, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
                    lngSeed = lngSeed + 1
                Else
                    ' + binds tighter than &, so the suffix is the 1-based page number: index
                    ' 2 gives "Draft3".
                    jso.AddWatermarkFromText(strText & i + 1, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), i, i, blnOnTop, blnOnScreen, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
                End If
            Next i
        Else
            ' One call spans the whole range. A varColor that is not an array, Nothing
            ' included, falls back to black, and jso.Color.black is read either way because
            ' IIf evaluates both branches.
            jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
        End If
    End Sub

    ''' <summary>
    ''' Adds a watermark based on entered text
    ''' </summary>
    ''' <param name="strText">Text to display</param>
    ''' <param name="blnIncludePageNo" >Adds consecutive numbers to the end of the text entered</param>
    ''' <param name="lngPageNoSeed">First number added to the text, only used when blnIncludePageNo is On/True</param>
    ''' <param name="lngAlignment">Text position</param>
    ''' <param name="lngFont">Font used</param>
    ''' <param name="intTextSize">Font size</param>
    ''' <param name="varColor">The text color (032.03 or later)</param>
    ''' <param name="lngStartPage">First page on which the watermark is added (032.03 or later)</param>
    ''' <param name="lngEndPage">Last page on which the watermark is added (032.03 or later)</param>
    ''' <param name="blnOnTop">Text on top of or in back of page contents</param>
    ''' <param name="blnOnScreen">Text visible on screen</param>
    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, _
                                    ByVal lngAlignment As AlignType, ByVal lngFont As FontType, _
                                    ByVal intTextSize As Short, ByVal varColor As System.Array, ByVal lngStartPage As Integer, _
                                    ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean)

        Dim i As Integer
        Dim lngSeed As Integer

        If blnIncludePageNo Then
            If lngPageNoSeed <> 0 Then
                lngSeed = lngPageNoSeed
            End If

            ' Uses the same range rule as the first overload, so 0 bounds again mean the first
            ' and last pages.
            For i = IIf(lngStartPage > 0, lngStartPage - 1, 0) To IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1)
                If lngSeed <> 0 Then
                    ' blnOnPrint takes the place of the True that the first overload always
                    ' passes, so the stamp can be left out of print.
                    jso.AddWatermarkFromText(strText & lngSeed, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), i, i, blnOnTop, blnOnScreen, blnOnPrint, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
                    lngSeed = lngSeed + 1
                Else
                    jso.AddWatermarkFromText(strText & i + 1, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), i, i, blnOnTop, blnOnScreen, blnOnPrint, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
                End If
            Next i
        Else
            ' The single-call path also forwards blnOnPrint, keeping print visibility the same
            ' whether or not page numbers are added.
            jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
        End If
    End Sub

End Class
