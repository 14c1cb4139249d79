' Stamps text watermarks onto a document's pages through the late-bound object held in jso, in
' three overloads that differ only in whether text size and colour are fixed or supplied. Each
' overload either stamps one text across the whole page range in a single call, or loops page by
' page, appending a running number to the text. The text goes through GetFont before every call,
' and jso must already refer to a document object before any overload runs.
Partial Public Class Document

    ''' <summary>
    ''' A varColor of Nothing fails IsArray and falls back to black.
    ''' </summary>
    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal varColor As Array)
        Dim i As Integer, m As Integer

        If blnIncludePageNo Then
            If lngPageNoSeed <> 0 Then
                m = lngPageNoSeed
            End If
            For i = 0 To jso.NumPages - 1
                If m <> 0 Then
                    ' IIf evaluates both branches, so jso.Color.black is read even when varColor
                    ' is used.
                    jso.AddWatermarkFromText(strText & CStr(m), lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), i, i, True, True, True, 1, 1, 0, 0, False, 1.0#, False, 0, 1.0#)
                    m = m + 1
                Else
                    jso.AddWatermarkFromText(strText & CStr(i + 1), lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), i, i, True, True, True, 1, 1, 0, 0, False, 1.0#, False, 0, 1.0#)
                End If
            Next i
        Else
            jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), 0, jso.NumPages - 1, True, True, True, 1, 1, 0, 0, False, 1.0#, False, 0, 1.0#)
        End If
    End Sub
End Class
