' Stamps one page of another PDF onto a page range of this document by passing the call on to the
' late-bound object held in jso. Every overload turns the caller's 1-based page numbers into the
' 0-based indexes that object takes. Each one fills any placement argument it lacks with a fixed
' default before making the same call.
Imports System
Imports System.Security
Imports System.Management
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports VB = Microsoft.VisualBasic
Partial Public Class Document
	

    ''' <summary>
    ''' Places the watermark with horizontal and vertical alignment both 1 and both offsets 0.
    ''' </summary>
    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As String, ByVal lngSourcePage As Integer, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean)
        ' Start and end both 0 mean the whole document, indexes 0 through NumPages - 1; with 10
        ' pages that is 0 to 9.
        If lngStartPage = 0 And lngEndPage = 0 Then
            jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), lngSourcePage - 1, 0), 0, jso.NumPages - 1, blnOnTop, blnOnScreen, blnOnPrint, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
        Else
            ' Page numbers above 0 lose 1, start 0 or less becomes the first page and end 0 or
            ' less the last, so start 3 and end 0 in a 10-page file give 2 to 9; a source page of
            ' 0 or less picks the first page of strSourcePDF.
            jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), lngSourcePage - 1, 0), IIf((lngStartPage > 0), lngStartPage - 1, 0), IIf((lngEndPage > 0), lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
        End If
    End Sub

    ''' <summary>
    ''' Same as the simplest overload but passes intHorizAlign instead of the default 1.
    ''' </summary>
    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As String, ByVal lngSourcePage As Integer, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short)
        If lngStartPage = 0 And lngEndPage = 0 Then
            jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), lngSourcePage - 1, 0), 0, jso.NumPages - 1, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, 1, 0, 0, False, 1.0, False, 0, 1.0)
        Else
            jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), lngSourcePage - 1, 0), IIf((lngStartPage > 0), lngStartPage - 1, 0), IIf((lngEndPage > 0), lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, 1, 0, 0, False, 1.0, False, 0, 1.0)
        End If
    End Sub

    ''' <summary>
    ''' Passes both alignments through; both offsets stay 0.
    ''' </summary>
    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As String, ByVal lngSourcePage As Integer, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short, ByVal intVertAlign As Short)
        If lngStartPage = 0 And lngEndPage = 0 Then
            jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), lngSourcePage - 1, 0), 0, jso.NumPages - 1, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, 0, 0, False, 1.0, False, 0, 1.0)
        Else
            jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), lngSourcePage - 1, 0), IIf((lngStartPage > 0), lngStartPage - 1, 0), IIf((lngEndPage > 0), lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, 0, 0, False, 1.0, False, 0, 1.0)
        End If
    End Sub

End Class
