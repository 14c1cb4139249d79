' Stamps one page of another PDF file as a watermark over a page range of this document by
' forwarding each overload to the late-bound jso object, which Option Strict Off allows to be
' called without a declared type. Each overload turns the caller's 1-based page numbers into
' 0-based indexes and fills the arguments it does not take with fixed values. The three overloads
' differ only in whether the percentage flag and scale come from the caller or default to False
' and 1.0.
Option Strict Off
Option Explicit On

Partial Public Class Document

    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As String, ByVal lngSourcePage As Integer, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short, ByVal intVertAlign As Short, ByVal intHorizValue As Short, ByVal intVertValue As Short)
        ' When start and end are both 0, the whole document is covered, from index 0 through
        ' NumPages - 1. A source page of 0 or less selects the first page.
        If lngStartPage = 0 And lngEndPage = 0 Then
            jso.AddWatermarkFromFile(strSourcePDF, IIf(lngSourcePage > 0, lngSourcePage - 1, 0), 0, jso.NumPages - 1, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, False, 1.0, False, 0, 1.0)
        Else
            ' Each bound is handled on its own: start 3 and end 5 become indexes 2 to 4, while
            ' start 2 with end 0 runs from index 1 to the last page. IIf evaluates both branches,
            ' so NumPages is read even when an end page is given.
            jso.AddWatermarkFromFile(strSourcePDF, IIf(lngSourcePage > 0, lngSourcePage - 1, 0), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, False, 1.0, False, 0, 1.0)
        End If
    End Sub
    ''' <summary>
    ''' Uses the same page mapping as above, passing the caller's percentage flag with a fixed scale
    ''' of 1.0.
    ''' </summary>
    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As String, ByVal lngSourcePage As Integer, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short, ByVal intVertAlign As Short, ByVal intHorizValue As Short, ByVal intVertValue As Short, ByVal blnPercentage As Boolean)
        If lngStartPage = 0 And lngEndPage = 0 Then
            jso.AddWatermarkFromFile(strSourcePDF, IIf(lngSourcePage > 0, lngSourcePage - 1, 0), 0, jso.NumPages - 1, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, 1.0, False, 0, 1.0)
        Else
            jso.AddWatermarkFromFile(strSourcePDF, IIf(lngSourcePage > 0, lngSourcePage - 1, 0), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, 1.0, False, 0, 1.0)
        End If
    End Sub
End Class
