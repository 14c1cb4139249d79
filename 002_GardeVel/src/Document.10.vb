' Places text watermarks on a range of pages by forwarding to the AddWatermarkFromText method of
' the late-bound object held in jso. The two overloads differ only in the vertical offset: the
' shorter one always passes 0. Page arguments are 1-based, and 0 or less means first or last page;
' both are turned into the 0-based indices jso expects. With page numbers, each page gets its own
' call with its number appended; without them, one call covers the whole range. Option Strict Off
' lets calls on the Object-typed jso resolve at run time, and jso must be set before either method
' runs.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

Partial Public Class Document

#Region "(D) Imported Methods"

    ''' <summary>
    ''' For a 10-page document, lngStartPage 3 and lngEndPage 0 give indices 2 through 9. The
    ''' vertical offset passed on is fixed at 0.
    ''' </summary>
    Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal varColor As System.Array, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short, ByVal intVertAlign As Short, ByVal intHorizValue As Short)

        ' add watermark with page numbers, allowing for specification of starting number
        ' in a repeated sequence of identical watermarks
        Dim lngLoopIndex As Integer
        ' Starts at 0, and 0 also means "no seed", so a seed of 0 numbers pages by their position.
        Dim currentpageno As Integer

        ' Test to see if we must add page numbers...
        If blnIncludePageNo = True Then

            ' Test to see if we start the Pagenumber at Zero (0) or a different page#...
            If lngPageNoSeed <> 0 Then
                ' With seed 5 and start page 3, the pages are labelled 5, 6, 7 and so on. With
                ' seed -1, the counter reaches 0 after one page and later pages fall back to their
                ' position numbers.
                currentpageno = lngPageNoSeed ' Start the page numbering at this Number
            End If

            ' Loop from the start page through the end of page setting...
            For lngLoopIndex = CInt(IIf((lngStartPage > 0), lngStartPage - 1, 0)) To CInt(IIf((lngEndPage > 0), lngEndPage - 1, jso.NumPages - 1))
                ' Test to see if we start at the Number other than zero(0)...
                If currentpageno <> 0 Then
                    ' Start and end index are the same, so each call marks one page. IIf evaluates
                    ' both arms, so jso.Color.black is read even when an array colour is given.
                    ' The number is appended with no separator, so the caller's text must hold any
                    ' space.
                    jso.AddWatermarkFromText(strText & CStr(currentpageno), lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), lngLoopIndex, lngLoopIndex, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, 0, False, 1.0, False, 0, 1.0)
                    currentpageno = currentpageno + 1
                Else
                    ' The label is the 1-based page position, so index 4 gets "5".
                    jso.AddWatermarkFromText(strText & CStr(lngLoopIndex + 1), lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), lngLoopIndex, lngLoopIndex, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, 0, False, 1.0, False, 0, 1.0)
                End If
            Next lngLoopIndex

        Else
            ' If we do not need page number, then...
            jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), IIf((lngStartPage > 0), lngStartPage - 1, 0), IIf((lngEndPage > 0), lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, 0, False, 1.0, False, 0, 1.0)
        End If

    End Sub

    ''' <summary>
    ''' Same flow as the overload above, but intVertValue is passed through instead of 0.
    ''' </summary>
    Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal varColor As System.Array, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short, ByVal intVertAlign As Short, ByVal intHorizValue As Short, ByVal intVertValue As Short)

        ' add watermark with page numbers, allowing for specification of starting number
        ' in a repeated sequence of identical watermarks
        Dim lngLoopIndex As Integer
        ' A value of 0 again means no seed was given.
        Dim currentpageno As Integer

        ' Test to see if we must add page numbers...
        If blnIncludePageNo = True Then

            ' Test to see if we start the Pagenumber at Zero (0) or a different page#...
            If lngPageNoSeed <> 0 Then
                ' The counter advances only while it is non-zero.
                currentpageno = lngPageNoSeed ' Start the page numbering at this Number
            End If

            ' Loop from the start page through the end of page setting...
            For lngLoopIndex = CInt(IIf((lngStartPage > 0), lngStartPage - 1, 0)) To CInt(IIf((lngEndPage > 0), lngEndPage - 1, jso.NumPages - 1))
                ' Test to see if we start at the Number other than zero(0)...
                If currentpageno <> 0 Then
                    ' Only the vertical offset differs from the shorter overload's call.
                    jso.AddWatermarkFromText(strText & CStr(currentpageno), lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), lngLoopIndex, lngLoopIndex, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, False, 1.0, False, 0, 1.0)
                    currentpageno = currentpageno + 1
                Else
                    ' The label is the index plus one, matching the page's position in the
                    ' document.
                    jso.AddWatermarkFromText(strText & CStr(lngLoopIndex + 1), lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), lngLoopIndex, lngLoopIndex, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, False, 1.0, False, 0, 1.0)
                End If
            Next lngLoopIndex

        Else
            ' If we do not need page number, then...
            jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, jso.Color.black), IIf((lngStartPage > 0), lngStartPage - 1, 0), IIf((lngEndPage > 0), lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, False, 1.0, False, 0, 1.0)
        End If

    End Sub

#End Region

End Class
