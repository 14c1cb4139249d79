' Stamps text watermarks onto a range of PDF pages by passing every setting through to the
' late-bound jso object's AddWatermarkFromText. AddWatermarkFromText turns the caller's 1-based
' page range into the 0-based indexes that jso expects, with zero or less meaning the first or
' last page. With page numbering on, it makes one jso call per page so that each page can carry
' its own number. With page numbering off, a single call covers the whole range.
Partial Public Class Document

#Region " Watermarks "

    ''' <summary>
    ''' Start and end pages are 1-based and inclusive, and a value of zero or less means the first
    ''' or last page. The number is joined straight onto strText with no separator, so "Page " gives
    ''' "Page 7".
    ''' </summary>
    Public Sub AddWatermarkFromText(ByVal strText As String,
                                    ByVal blnIncludePageNo As Boolean,
                                    ByVal lngPageNoSeed As Integer,
                                    ByVal lngAlignment As AlignType,
                                    ByVal lngFont As FontType,
                                    ByVal intTextSize As Short,
                                    ByVal varColor As Array,
                                    ByVal lngStartPage As Integer,
                                    ByVal lngEndPage As Integer,
                                    ByVal blnOnTop As Boolean,
                                    ByVal blnOnScreen As Boolean,
                                    ByVal blnOnPrint As Boolean,
                                    ByVal intHorizAlign As Short,
                                    ByVal intVertAlign As Short,
                                    ByVal intHorizValue As Short,
                                    ByVal intVertValue As Short,
                                    ByVal blnPercentage As Boolean,
                                    ByVal sngScale As Single,
                                    ByVal blnFixedPrint As Boolean)
        Dim lngPageNo, lngCurPageNo As Integer
        ' Each page gets its own text here, so each jso call passes the same index as both its
        ' start and end page.
        If blnIncludePageNo Then
            ' A nonzero seed starts the count. A zero seed leaves lngPageNo at 0, so the loop
            ' below falls back to each page's real number.
            If lngPageNoSeed Then
                lngPageNo = lngPageNoSeed
            End If
            ' For example, start 3 and end 5 loop over indexes 2 to 4. IIf evaluates both of its
            ' branches, so jso.NumPages is read even when an end page is given. An end page below
            ' the start page runs the loop zero times, and no watermark is added.
            For lngCurPageNo = IIf(lngStartPage > 0, lngStartPage - 1, 0) To IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1)
                ' With seed 10 over pages 3 to 5, the pages are stamped 10, 11 and 12, because the
                ' counter rises once per page.
                If lngPageNo Then
                    jso.AddWatermarkFromText(strText & CStr(lngPageNo),
                                             lngAlignment,
                                             GetFont(lngFont),
                                             intTextSize,
                                             IIf(IsArray(varColor), varColor, jso.Color.black),
                                             lngCurPageNo,
                                             lngCurPageNo,
                                             blnOnTop,
                                             blnOnScreen,
                                             blnOnPrint,
                                             intHorizAlign,
                                             intVertAlign,
                                             intHorizValue,
                                             intVertValue,
                                             blnPercentage,
                                             sngScale,
                                             blnFixedPrint,
                                             0,
                                             1.0)
                    lngPageNo = lngPageNo + 1
                Else
                    ' Without a seed, the 0-based index plus one is used. For example, index 2
                    ' shows 3, which matches the page's printed position.
                    jso.AddWatermarkFromText(strText & CStr(lngCurPageNo + 1),
                                             lngAlignment,
                                             GetFont(lngFont),
                                             intTextSize,
                                             IIf(IsArray(varColor), varColor, jso.Color.black),
                                             lngCurPageNo,
                                             lngCurPageNo,
                                             blnOnTop,
                                             blnOnScreen,
                                             blnOnPrint,
                                             intHorizAlign,
                                             intVertAlign,
                                             intHorizValue,
                                             intVertValue,
                                             blnPercentage,
                                             sngScale,
                                             blnFixedPrint,
                                             0,
                                             1.0)
                End If
            Next
        Else
            ' The same text goes on every page of the range in one call. Whenever varColor is not
            ' an array, the colour falls back to jso's black.
            jso.AddWatermarkFromText(strText,
                                     lngAlignment,
                                     GetFont(lngFont),
                                     intTextSize,
                                     IIf(IsArray(varColor), varColor, jso.Color.black),
                                     IIf(lngStartPage > 0, lngStartPage - 1, 0),
                                     IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1),
                                     blnOnTop,
                                     blnOnScreen,
                                     blnOnPrint,
                                     intHorizAlign,
                                     intVertAlign,
                                     intHorizValue,
                                     intVertValue,
                                     blnPercentage,
                                     sngScale,
                                     blnFixedPrint,
                                     0,
                                     1.0)
        End If
    End Sub

#End Region

End Class
