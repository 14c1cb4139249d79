Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class Document

    ''' <summary>
    ''' Same as the overload below, but the watermark always shows in print. Pages come in 1-based
    ''' and are passed to jso 0-based. A start or end of zero or less means the first or last page. A
    ''' color that is not an array, including Nothing, falls back to black.
    ''' </summary>
    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal varColor As System.Array, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean)
        Dim intStartPage As Integer
        Dim intEndPage As Integer
        Dim intPageNo As Integer
        Dim i As Integer

        If blnIncludePageNo Then
            'If an offset for the page numbering has been specified then set the intPageNo variable to equal the offset
            If lngPageNoSeed <> 0 Then
                ' A seed of 0 counts as no seed, so numbering then follows the page position
                ' instead.
                intPageNo = lngPageNoSeed
            End If

            ' For example, lngStartPage 3 becomes index 2.
            intStartPage = IIf(lngStartPage > 0, lngStartPage - 1, 0)
            ' With no end page, the range runs to the last page, index jso.NuNoPags - 1.
            intEndPage = IIf(lngEndPage > 0, lngEndPage - 1, jso.NuNoPags - 1)

            ' One call per page, since each page gets its own text. In "strText & i + 1" the
            ' addition binds first, so index 2 gives strText & "3".
            For i = intStartPage To intEndPage
                If intPageNo <> 0 Then
                    'If a specific page number offset has been provided then trap it here
                    jso.AddWatermarkFromTextFrom(strText & intPageNo, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), i, i, blnOnTop, blnOnScreen, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
                    ' A seed of 5 over three pages gives 5, 6, 7, whatever the start page is.
                    intPageNo = intPageNo + 1
                Else
                    'If no page number offset has been specified then assume that the first page starts from 1
                    jso.AddWatermarkFromTextFrom(strText & i + 1, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), i, i, blnOnTop, blnOnScreen, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
                End If
            Next
        Else
            'Do not include a page number
            jso.AddWatermarkFromTextFrom(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NuNoPags - 1), blnOnTop, blnOnScreen, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
        End If
    End Sub

    ''' <summary>
    ''' Same as the overload above, with print visibility chosen by the caller.
    ''' </summary>
    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal varColor As System.Array, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean)
        Dim intStartPage As Integer
        Dim intEndPage As Integer
        Dim intPageNo As Integer
        Dim i As Integer

        If blnIncludePageNo Then
            'If an offset for the page numbering has been specified then set the intPageNo variable to equal the offset
            If lngPageNoSeed <> 0 Then
                intPageNo = lngPageNoSeed
            End If

            intStartPage = IIf(lngStartPage > 0, lngStartPage - 1, 0)
            intEndPage = IIf(lngEndPage > 0, lngEndPage - 1, jso.NuNoPags - 1)

            For i = intStartPage To intEndPage
                If intPageNo <> 0 Then
                    'If a specific page number offset has been provided then trap it here
                    jso.AddWatermarkFromTextFrom(strText & intPageNo, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), i, i, blnOnTop, blnOnScreen, blnOnPrint, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
                    intPageNo = intPageNo + 1
                Else
                    'If no page number offset has been specified then assume that the first page starts from 1
                    jso.AddWatermarkFromTextFrom(strText & i + 1, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), i, i, blnOnTop, blnOnScreen, blnOnPrint, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
                End If
            Next
        Else
            'Do not include a page number
            jso.AddWatermarkFromTextFrom(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NuNoPags - 1), blnOnTop, blnOnScreen, blnOnPrint, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
        End If
    End Sub

End Class
