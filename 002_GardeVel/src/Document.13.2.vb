Option Strict Off
Option Explicit On

Partial Public Class Document

    ''' <summary>
    ''' Page numbers are 1-based; a start or end of zero or less means the first or last page.
    ''' </summary>
    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal varColor As System.Array, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short, ByVal intVertAlign As Short, ByVal intHorizValue As Short, ByVal intVertValue As Short, ByVal blnPercentage As Boolean, ByVal sngScale As Single, ByVal blnFixedPrint As Boolean)

        Dim i As Integer
        Dim intPageNo As Integer

        If blnIncludePageNo Then
            ' A seed of 0 leaves intPageNo at 0, so each page shows its own position instead.
            If lngPageNoSeed <> 0 Then
                intPageNo = lngPageNoSeed
            End If

            For i = IIf(lngStartPage > 0, lngStartPage - 1, 0) To IIf(lngEndPage > 0, lngEndPage - 1, Me.jso.NumPages - 1)
                If intPageNo Then
                    ' One call per page, passing i as both start and end, because the text differs
                    ' on each page. A color that is not an array falls back to black.
                    Me.jso.AddWatermarkFromTextForTextFile(strText & intPageNo, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, Me.jso.ColorTable.black), i, i, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, 0, 1.0)
                    intPageNo = intPageNo + 1
                Else
                    ' & binds looser than +, so page index 0 with "Page " gives "Page 1".
                    Me.jso.AddWatermarkFromTextForTextFile(strText & i + 1, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, Me.jso.ColorTable.black), i, i, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, 0, 1.0)
                End If
            Next i
        Else
            ' The text is the same on every page, so one call covers the whole range.
            Me.jso.AddWatermarkFromTextForTextFile(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, Me.jso.ColorTable.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, Me.jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, 0, 1.0)
        End If
    End Sub
End Class
