' Stamps a text watermark onto the document through late-bound calls to jso.AddWatermarkFromText,
' using the same font, size and colour in all four overloads. Without page numbers, one call
' covers pages 0 through NumPages - 1. With page numbers, each page gets its own call whose range
' is just that page, so each page can carry different text.
Partial Public Class Document


    Sub AddWatermarkFromText(ByVal strText As String)

        jso.AddWatermarkFromText(strText, 0, "Times-Roman", 24, jso.Color.black(), 0, jso.NumPages - 1, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)

    End Sub

    Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean)
        Dim i As Integer

        If blnIncludePageNo Then
            For i = 0 To jso.NumPages - 1
                ' Since + binds tighter than &, "Page " & 0 + 1 gives "Page 1", turning the
                ' zero-based index into a one-based label.
                jso.AddWatermarkFromText(strText & i + 1, 0, "Times-Roman", 24, jso.Color.black(), i, i, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
            Next
        Else
            jso.AddWatermarkFromText(strText, 0, "Times-Roman", 24, jso.Color.black(), 0, jso.NumPages - 1, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
        End If

    End Sub

    Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer)
        Dim i As Integer, lngPageNo As Integer
        If blnIncludePageNo Then
            ' With seed 5 the pages read 5, 6, 7 and so on; a seed of 0 leaves lngPageNo at 0, so
            ' the loop takes the Else branch and numbers from one.
            If lngPageNoSeed <> 0 Then lngPageNo = lngPageNoSeed
            For i = 0 To jso.NumPages - 1
                If lngPageNo <> 0 Then
                    jso.AddWatermarkFromText(strText & lngPageNo, 0, "Times-Roman", 24, jso.Color.black(), i, i, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
                    lngPageNo = lngPageNo + 1
                Else
                    jso.AddWatermarkFromText(strText & i + 1, 0, "Times-Roman", 24, jso.Color.black(), i, i, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
                End If
            Next
        Else
            jso.AddWatermarkFromText(strText, 0, "Times-Roman", 24, jso.Color.black(), 0, jso.NumPages - 1, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
        End If

    End Sub

    Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType)
        Dim i As Integer, lngPageNo As Integer
        If blnIncludePageNo Then
            If lngPageNoSeed <> 0 Then lngPageNo = lngPageNoSeed
            For i = 0 To jso.NumPages - 1
                If lngPageNo <> 0 Then
                    ' Same loop as the seeded overload, but the caller's alignment replaces the 0
                    ' passed elsewhere.
                    jso.AddWatermarkFromText(strText & lngPageNo, lngAlignment, "Times-Roman", 24, jso.Color.black(), i, i, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
                    lngPageNo = lngPageNo + 1
                Else
                    jso.AddWatermarkFromText(strText & i + 1, lngAlignment, "Times-Roman", 24, jso.Color.black(), i, i, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
                End If
            Next
        Else
            jso.AddWatermarkFromText(strText, lngAlignment, "Times-Roman", 24, jso.Color.black(), 0, jso.NumPages - 1, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
        End If

    End Sub


End Class
