Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Partial Public Class Document

    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal varColor As System.Array)

        Dim i As Integer
        Dim intSeed As Integer
        If (blnIncludePageNo = True) Then
            ' Nothing is 0 for an Integer, so a seed of 0 counts as no seed and numbers follow
            ' each page's position instead.
            If (lngPageNoSeed <> Nothing) Then
                intSeed = lngPageNoSeed
            End If

            ' Page indices are zero-based, and each call passes i as both first and last page,
            ' stamping one page at a time.
            For i = 0 To jso.NumPages - 1
                If (intSeed <> Nothing) Then
                    ' IIf evaluates both arguments, so jso.Color.blue is read even when varColor is
                    ' given.
                    jso.AddWatermarkFromText(strText & intSeed, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.blue), i, i, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)

                    intSeed = intSeed + 1
                Else
                    jso.AddWatermarkFromText(strText & (i + 1), lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.blue), i, i, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)

                End If
            Next
        Else
            ' Without page numbers, one call stamps the same text on every page from 0 to NumPages
            ' - 1.
            jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.blue), 0, (jso.NumPages - 1), True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)

        End If
    End Sub

    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal varColor As System.Array, ByVal lngStartPage As Integer)

        Dim i As Integer
        Dim intSeed As Integer
        If (blnIncludePageNo = True) Then
            If (lngPageNoSeed <> Nothing) Then
                intSeed = lngPageNoSeed
            End If


            ' lngStartPage is one-based; 3 starts at index 2, and 0 or less starts at the first
            ' page.
            For i = CInt(IIf(lngStartPage > 0, lngStartPage - 1, 0)) To jso.NumPages - 1
                If (intSeed <> Nothing) Then
                    jso.AddWatermarkFromText(strText & intSeed, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.blue), i, i, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)

                    intSeed = intSeed + 1
                Else
                    ' Numbers keep the page's position rather than restarting, so with start page
                    ' 3 the first stamp ends in 3.
                    jso.AddWatermarkFromText(strText & (i + 1), lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.blue), i, i, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)

                End If
            Next
        Else
            jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.blue), IIf(lngStartPage > 0, lngStartPage - 1, 0), (jso.NumPages - 1), True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)

        End If
    End Sub

End Class
