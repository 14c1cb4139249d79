' Stamps a text watermark onto a range of pages of the document held in jso. jso is a late-bound
' Object, so NumPages, Color and AddWatermarkFromText are resolved at run time, which needs Option
' Strict Off. The three AddWatermarkFromText overloads differ only in what the caller controls:
' the first always runs to the last page with the mark on top, the second adds an end page, and
' the third also chooses on top or underneath. Each overload turns the caller's 1-based page
' numbers into 0-based indexes. It then makes either one call for the whole range or, when page
' numbers are wanted, one call per page so each page gets its own number appended to the text. jso
' must be assigned before any overload is called, because every path reads jso.NumPages.
Option Strict Off
Option Explicit On

Partial Public Class Document

#Region "Declerations"

    'JSObject object.

#End Region

#Region "Public methods"

#Region "Watermarking"

#Region "Create a watermark object from a baseline document object"

    ''' <summary>
    ''' add a watermark from text, will close the text object
    ''' </summary>
    ''' <param name="strText">Text for the watermark</param>
    ''' <param name="blnIncludePageNo">if we include page number or not</param>
    ''' <param name="lngPageNoSeed">value of the seed</param>
    ''' <param name="lngAlignment">alignment for text</param>
    ''' <param name="lngFont">font for text</param>
    ''' <param name="intTextSize">size of the text fot the watermark</param>
    ''' <param name="varColor">Color for the watermark, array containing the RGB values</param>
    ''' <param name="lngStartPage">page to start adding watermark (defaults to first page if not passed)</param>
    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, _
            ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType, _
            ByVal intTextSize As Short, ByVal varColor As Array, ByVal lngStartPage As Integer)

        ' Holds a 0-based page index, passed as both the first and the last page of each per-page
        ' call, so every call stamps exactly one page.
        Dim i As Integer
        ' Holds the running page number. It stays 0 when no seed is given, and that sends every
        ' page to the branch that uses the page's own position instead.
        Dim intWPNO As Integer

        ' A single call applies one text string to its whole range, so appending a different
        ' number to each page needs one call per page. In every call, a varColor that is not an
        ' array, such as Nothing, falls back to jso.Color.black; because IIf evaluates both
        ' branches, jso.Color.black is read even when a color is given.
        If blnIncludePageNo Then

            ' A seed of 0 leaves intWPNO at 0. For example, with seed 10 the first stamped page
            ' shows strText followed directly by 10, with no separator, so "Page " gives "Page
            ' 10".
            If lngPageNoSeed <> 0 Then intWPNO = lngPageNoSeed

            ' A start page of 0 or less means the first page. The For bounds are evaluated once,
            ' and the Object returned by IIf is converted to Integer at run time. For example, a
            ' 5-page document with lngStartPage 3 gives i = 2, 3, 4. A start page past the last
            ' page makes the loop run zero times, so nothing is stamped.
            For i = IIf(lngStartPage > 0, lngStartPage - 1, 0) To jso.NumPages - 1

                'check if lngPageNoSeed is 0
                If intWPNO <> 0 Then
                    'WATCH OUT. Setting ontop to true renders the watermark
                    'in the actual pdf content. CHANGE IT TO FALSE IF YOU WANT
                    'UNDO/REDO TO WORK PROPERLY.
                    jso.AddWatermarkFromText(strText & intWPNO, lngAlignment, _
                             GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, _
                             jso.Color.black), i, i, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
                    ' Counting happens after stamping, so the numbers follow the stamped pages and
                    ' not their position. For example, seed 10 over pages 3 to 5 gives 10, 11 and
                    ' 12, whereas with seed 0 the same pages show 3, 4 and 5 from i + 1.
                    intWPNO += 1
                Else
                    'WATCH OUT. Setting ontop to true renders the watermark
                    'in the actual pdf content. CHANGE IT TO FALSE IF YOU WANT
                    'UNDO/REDO TO WORK PROPERLY.
                    jso.AddWatermarkFromText(strText & (i + 1), lngAlignment, _
                             GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, _
                             jso.Color.black), i, i, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)

                End If
            Next

        Else
            'WATCH OUT. Setting ontop to true renders the watermark
            'in the actual pdf content. CHANGE IT TO FALSE IF YOU WANT
            'UNDO/REDO TO WORK PROPERLY.
            jso.AddWatermarkFromText(strText, lngAlignment, _
                GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, _
                jso.Color.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), _
                jso.NumPages - 1, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
        End If

    End Sub


    ''' <summary>
    ''' add a watermark from text, will close the text object
    ''' </summary>
    ''' <param name="strText">Text for the watermark</param>
    ''' <param name="blnIncludePageNo">if we include page number or not</param>
    ''' <param name="lngPageNoSeed">value of the seed</param>
    ''' <param name="lngAlignment">alignment for text</param>
    ''' <param name="lngFont">font for text</param>
    ''' <param name="intTextSize">size of the text fot the watermark</param>
    ''' <param name="varColor">Color for the watermark, array containing the RGB values</param>
    ''' <param name="lngStartPage">page to start adding watermark (defaults to first page if not passed)</param>
    ''' <param name="lngEndPage">page to end adding the watermark to (defaults to last page if not passed)</param>
    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, _
                                    ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, _
                                    ByVal lngFont As FontType, ByVal intTextSize As Short, _
                                    ByVal varColor As Array, ByVal lngStartPage As Integer, _
                                    ByVal lngEndPage As Integer)


        ' Holds the 0-based page index, walked from the start page to the end page inclusive.
        Dim i As Integer
        ' Holds the running number, which stays 0 when no seed is given.
        Dim intWPNO As Integer

        ' Without page numbers, one call stamps the identical text from the start index to the end
        ' index.
        If blnIncludePageNo Then

            ' The seed is applied once, before the loop, and then only increases.
            If lngPageNoSeed <> 0 Then intWPNO = lngPageNoSeed

            ' An end page of 0 or less means the last page; otherwise it is made 0-based like the
            ' start page. For example, lngStartPage 2 and lngEndPage 4 give i = 1, 2, 3, and with
            ' seed 0 the texts end in 2, 3 and 4. Because IIf evaluates both branches,
            ' jso.NumPages is read even when an end page is given.
            For i = IIf(lngStartPage > 0, lngStartPage - 1, 0) To _
                    IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1)

                'check if lngPageNoSeed is 0
                If intWPNO <> 0 Then
                    'WATCH OUT. Setting ontop to true renders the watermark
                    'in the actual pdf content. CHANGE IT TO FALSE IF YOU WANT
                    'UNDO/REDO TO WORK PROPERLY.
                    jso.AddWatermarkFromText(strText & intWPNO, lngAlignment, _
                             GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, _
                             jso.Color.black), i, i, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
                    ' Moves to the next number for the next page in the range.
                    intWPNO += 1
                Else
                    'WATCH OUT. Setting ontop to true renders the watermark
                    'in the actual pdf content. CHANGE IT TO FALSE IF YOU WANT
                    'UNDO/REDO TO WORK PROPERLY.
                    jso.AddWatermarkFromText(strText & (i + 1), lngAlignment, _
                             GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, _
                             jso.Color.black), i, i, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)

                End If
            Next

        Else
            'WATCH OUT. Setting ontop to true renders the watermark
            'in the actual pdf content. CHANGE IT TO FALSE IF YOU WANT
            'UNDO/REDO TO WORK PROPERLY.
            jso.AddWatermarkFromText(strText, lngAlignment, _
                        GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, _
                        jso.Color.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), _
                        IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
        End If

    End Sub


    ''' <summary>
    ''' add a watermark from text, will close the text object
    ''' </summary>
    ''' <param name="strText">Text for the watermark</param>
    ''' <param name="blnIncludePageNo">if we include page number or not</param>
    ''' <param name="lngPageNoSeed">value of the seed</param>
    ''' <param name="lngAlignment">alignment for text</param>
    ''' <param name="lngFont">font for text</param>
    ''' <param name="intTextSize">size of the text fot the watermark</param>
    ''' <param name="varColor">Color for the watermark, array containing the RGB values</param>
    ''' <param name="lngStartPage">page to start adding watermark (defaults to first page if not passed)</param>
    ''' <param name="lngEndPage">page to end adding the watermark to (defaults to last page if not passed)</param>
    ''' <param name="blnOnTop">Watermark on top or on background (defaults to True)</param>
    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, _
                                    ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, _
                                    ByVal lngFont As FontType, ByVal intTextSize As Short, _
                                    ByVal varColor As Array, ByVal lngStartPage As Integer, _
                                    ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean)

        ' Works as the overload with an end page, except that blnOnTop is passed where the others
        ' pass a fixed True, the first flag after the page range.
        Dim i As Integer
        ' Holds the running number, which stays 0 when no seed is given.
        Dim intWPNO As Integer

        ' The blnOnTop choice applies identically to the single-call path and to the per-page
        ' path.
        If blnIncludePageNo Then

            ' The seed is applied once, before the loop.
            If lngPageNoSeed <> 0 Then intWPNO = lngPageNoSeed

            ' The range rules match the overload with an end page: 0 or less selects the first or
            ' last page, and other values are made 0-based.
            For i = IIf(lngStartPage > 0, lngStartPage - 1, 0) To _
                    IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1)

                'check if lngPageNoSeed is 0
                If intWPNO <> 0 Then
                    'WATCH OUT. Setting ontop to true renders the watermark
                    'in the actual pdf content. CHANGE IT TO FALSE IF YOU WANT
                    'UNDO/REDO TO WORK PROPERLY.
                    jso.AddWatermarkFromText(strText & intWPNO, lngAlignment, _
                             GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, _
                             jso.Color.black), i, i, blnOnTop, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
                    ' Moves to the next number after each stamped page, so the numbers run without
                    ' gaps across the range.
                    intWPNO += 1
                Else
                    'WATCH OUT. Setting ontop to true renders the watermark
                    'in the actual pdf content. CHANGE IT TO FALSE IF YOU WANT
                    'UNDO/REDO TO WORK PROPERLY.
                    jso.AddWatermarkFromText(strText & (i + 1), lngAlignment, _
                             GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, _
                             jso.Color.black), i, i, blnOnTop, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)

                End If
            Next

        Else
            'WATCH OUT. Setting ontop to true renders the watermark
            'in the actual pdf content. CHANGE IT TO FALSE IF YOU WANT
            'UNDO/REDO TO WORK PROPERLY.
            jso.AddWatermarkFromText(strText, lngAlignment, _
                        GetFont(lngFont), intTextSize, IIf(IsArray(varColor), varColor, _
                        jso.Color.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), _
                        IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
        End If

    End Sub

#End Region

#End Region

#End Region

End Class
