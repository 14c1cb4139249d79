Imports VB = Microsoft.VisualBasic
Imports System
Partial Public Class Document

    ''' <summary>
    ''' This overload passes False for fixed print and 0 for rotation.
    ''' </summary>
    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As String, ByVal lngSourcePage As Integer, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short, ByVal intVertAlign As Short, ByVal intHorizValue As Short, ByVal intVertValue As Short, ByVal blnPercentage As Boolean, ByVal sngScale As Single)
        ' When both bounds are zero, every page from index 0 to NumPages - 1 gets the watermark.
        If lngStartPage = 0 And lngEndPage = 0 Then
            ' Source page 3 becomes index 2. Zero or a negative number picks the first page of
            ' strSourcePDF.
            jso.AddWatermarkFromFile(strSourcePDF, IIf(lngSourcePage > 0, lngSourcePage - 1, 0), 0, jso.NumPages - 1, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, False, 0, 1.0)
        Else
            ' Page numbers come in 1-based and go out 0-based. A start of zero or less means the
            ' first page, and an end of zero or less means the last page. For example, start 0 and
            ' end 5 on a ten-page document gives indexes 0 to 4. IIf evaluates both branches, so
            ' NumPages is read even when an end page is given.
            jso.AddWatermarkFromFile(strSourcePDF, IIf(lngSourcePage > 0, lngSourcePage - 1, 0), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, False, 0, 1.0)
        End If
    End Sub

End Class
