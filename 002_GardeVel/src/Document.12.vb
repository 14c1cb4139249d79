' Adds a text watermark to a range of pages through the late-bound scripting object in jso, which
' must be set before the method runs. Page arguments are 1-based and converted to the 0-based
' indices the scripting call takes. When page numbers are wanted, a number is appended to the text
' and one call is made per page; otherwise a single call covers the whole range.
Option Strict Off
Option Explicit On

Imports System
Imports System.Linq
Imports System.Drawing.Imaging
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports System.Drawing.Printing

Partial Public Class Document

#Region "Object Model: Document Functions"
#Region "GardeVel Functions"

    ''' <summary>
    ''' Add Watermark from Text
    ''' </summary>
    ''' <param name="strText">Text for Watermark</param>
    ''' <param name="blnIncludePageNo">If true, add page number to Text</param>
    ''' <param name="lngPageNoSeed">Start page number (if IncludePageNumber = True)</param>
    ''' <param name="lngAlignment">Alignment of watermark</param>
    ''' <param name="lngFont">Font of Watermark</param>
    ''' <param name="intTextSize">Size of Watermark</param>
    ''' <param name="varColor">Color of Watermark (defaults to black)</param>
    ''' <param name="lngStartPage">Start page for Watermark (defaults to first page)</param>
    ''' <param name="lngEndPage">End page for Watermark (defaults to last page)</param>
    ''' <param name="blnOnTop">Watermark on top of page flag</param>
    ''' <param name="blnOnScreen">Watermark on screen flag</param>
    ''' <param name="blnOnPrint">Watermark on printout flag</param>
    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, _
                        ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, _
                        ByVal varColor As Array, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, _
                        ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, _
                        ByVal intHorizAlign As Short, ByVal intVertAlign As Short, ByVal intHorizValue As Short, _
                        ByVal intVertValue As Short, ByVal blnPercentage As Boolean, ByVal sngScale As Single)

        Dim x As Integer
        Dim lngSeed As Integer
        If blnIncludePageNo Then
            ' Nothing compared with an Integer is 0, so a seed of 0 counts as absent and the
            ' page's own number is used instead.
            If lngPageNoSeed <> Nothing Then
                lngSeed = lngPageNoSeed
            End If
            ' A start or end of 0 or less means the first or last page; for example, start 3 and
            ' end 5 give x = 2, 3, 4. IIf evaluates both branches, so NumPages is read even when
            ' an end page is given.
            For x = IIf(lngStartPage > 0, lngStartPage - 1, 0) To IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1)
                If lngSeed <> Nothing Then
                    ' A seed of 10 over pages 3 to 5 stamps text & "10", "11", "12". The colour
                    ' falls back to black when varColor is not an array.
                    jso.AddWatermarkFromText(strText & lngSeed, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), x, x, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, False, 0, 1.0)
                    lngSeed = lngSeed + 1
                Else
                    ' Uses the absolute 1-based page number, so index 2 stamps text & "3".
                    jso.AddWatermarkFromText(strText & x + 1, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), x, x, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, False, 0, 1.0)
                End If
            Next
        Else
            jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, False, 0, 1.0)
        End If

    End Sub

#End Region
#End Region

End Class
