Option Strict Off
Option Explicit On

Imports ADODB

Partial Public Class Document

    ''' <summary>
    ''' Calls through this field are late-bound, so they compile only with Option Strict Off, and
    ''' argument mismatches show up only at run time.
    ''' </summary>
    Private jso As Object

    ' Methods
    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As String, ByVal lngSourcePage As Integer, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean)
        ' Page arguments are 1-based and passed on as 0-based. Zero or less means the first page
        ' for source and start, and the last page for end. For a 10-page file, start 2 and end 5
        ' pass 1 and 4, while start 0 and end 0 pass 0 and 9.
        If ((lngStartPage = 0) And (lngEndPage = 0)) Then
            Me.jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), (lngSourcePage - 1), 0), 0, (Me.jso.NumPages - 1), blnOnTop, blnOnScreen, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
        Else
            ' IIf evaluates both branches, so NumPages is read even when an end page is given.
            Me.jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), (lngSourcePage - 1), 0), IIf((lngStartPage > 0), (lngStartPage - 1), 0), IIf((lngEndPage > 0), (lngEndPage - 1), (Me.jso.NumPages - 1)), blnOnTop, blnOnScreen, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
        End If
    End Sub

    ''' <summary>
    ''' Same as the overload above, except the caller sets print visibility instead of the fixed
    ''' True.
    ''' </summary>
    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As String, ByVal lngSourcePage As Integer, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean)
        If ((lngStartPage = 0) And (lngEndPage = 0)) Then
            Me.jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), (lngSourcePage - 1), 0), 0, (Me.jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
        Else
            Me.jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), (lngSourcePage - 1), 0), IIf((lngStartPage > 0), (lngStartPage - 1), 0), IIf((lngEndPage > 0), (lngEndPage - 1), (Me.jso.NumPages - 1)), blnOnTop, blnOnScreen, blnOnPrint, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
        End If
    End Sub

    ''' <summary>
    ''' Vertical alignment stays at 1 in this overload.
    ''' </summary>
    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As String, ByVal lngSourcePage As Integer, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short)
        If ((lngStartPage = 0) And (lngEndPage = 0)) Then
            Me.jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), (lngSourcePage - 1), 0), 0, (Me.jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, 1, 0, 0, False, 1.0, False, 0, 1.0)
        Else
            Me.jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), (lngSourcePage - 1), 0), IIf((lngStartPage > 0), (lngStartPage - 1), 0), IIf((lngEndPage > 0), (lngEndPage - 1), (Me.jso.NumPages - 1)), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, 1, 0, 0, False, 1.0, False, 0, 1.0)
        End If
    End Sub

    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As String, ByVal lngSourcePage As Integer, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short, ByVal intVertAlign As Short)
        If ((lngStartPage = 0) And (lngEndPage = 0)) Then
            Me.jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), (lngSourcePage - 1), 0), 0, (Me.jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, 0, 0, False, 1.0, False, 0, 1.0)
        Else
            Me.jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), (lngSourcePage - 1), 0), IIf((lngStartPage > 0), (lngStartPage - 1), 0), IIf((lngEndPage > 0), (lngEndPage - 1), (Me.jso.NumPages - 1)), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, 0, 0, False, 1.0, False, 0, 1.0)
        End If
    End Sub


End Class
