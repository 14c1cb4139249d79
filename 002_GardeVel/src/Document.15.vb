' Forwards watermark, web link, attachment, metadata and bookmark requests to a late-bound object
' held in jso, which is why Option Strict is off. Callers give 1-based page numbers that are
' converted to the component's 0-based ones. A start or end of zero or less means the first or
' last page, and the last page comes from jso.NumPages. The watermark method either stamps a whole
' range in one call or loops page by page to add a number. Both bookmark checks flatten the
' bookmark tree into one ~-delimited string, split it, and compare each entry.
Option Strict Off
Option Explicit On


Imports VB = Microsoft.VisualBasic
Partial Public Class Document


    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal varColor As System.Array, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short, ByVal intVertAlign As Short, ByVal intHorizValue As Short, ByVal intVertValue As Short, ByVal blnPercentage As Boolean, ByVal sngScale As Single, ByVal blnFixedPrint As Boolean, ByVal intRotation As Short, ByVal sngOpacity As Single)
        '
        'Adds a watermark to the specified page(s)
        '

        If blnIncludePageNo Then
            Dim i As Integer

            ' n stays 0 unless a seed is given, and its value picks which branch in the loop below
            ' runs.
            Dim n As Integer
            ' A nonzero seed numbers pages from a counter. For example, seed 10 over pages 3 to 5
            ' gives suffixes 10, 11 and 12.
            If (lngPageNoSeed <> 0) Then
                n = lngPageNoSeed
            End If
            ' Pages 3 to 0 on a 10-page document give i from 2 to 9. IIf evaluates both branches,
            ' so jso.NumPages is read even when an end page is given.
            For i = VB.IIf((lngStartPage > 0), lngStartPage - 1, 0) To VB.IIf((lngEndPage > 0), lngEndPage - 1, jso.NumPages - 1)
                If n <> 0 Then
                    ' The same i is passed as both start and end, so each page gets its own text.
                    ' Colour falls back to jso.Color.black when varColor is not an array.
                    jso.AddWatermarkFromText(strText & CStr(n), lngAlignment, GetFont(lngFont), intTextSize, VB.IIf(IsArray(varColor), CObj(varColor), jso.Color.black), i, i, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, intRotation, sngOpacity)
                    n = n + 1
                Else
                    ' Without a seed, the suffix is the 1-based page number, so index 2 stamps
                    ' "3".
                    jso.AddWatermarkFromText(strText & CStr(i + 1), lngAlignment, GetFont(lngFont), intTextSize, VB.IIf(IsArray(varColor), CObj(varColor), jso.Color.black), i, i, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, intRotation, sngOpacity)
                End If
            Next i
        Else
            ' One call covers the whole range, so every page gets identical text.
            jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), intTextSize, VB.IIf(IsArray(varColor), CObj(varColor), jso.Color.black), VB.IIf((lngStartPage > 0), lngStartPage - 1, 0), VB.IIf((lngEndPage > 0), lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, intRotation, sngOpacity)
        End If

    End Sub

    Public Function AddWebLinks() As Integer
        ' Covers every page, from index 0 to NumPages - 1, and returns the component's result
        ' unchanged.
        Return jso.AddWebLinks(0, jso.NumPages - 1)
    End Function

    Public Function AddWebLinks(ByVal lngStartPage As Integer) As Integer
        ' A start of zero or less begins at the first page.
        Return jso.AddWebLinks(VB.IIf((lngStartPage > 0), lngStartPage - 1, 0), jso.NumPages - 1)

    End Function

    Public Function AddWebLinks(ByVal lngStartPage As Integer, ByVal lngEndPage As Integer) As Integer
        ' When both bounds are zero, the component is called with no range, leaving the pages to
        ' its own defaults.
        If lngStartPage = 0 And lngEndPage = 0 Then
            Return jso.AddWebLinks()
        Else
            Return jso.AddWebLinks(VB.IIf((lngStartPage > 0), lngStartPage - 1, 0), VB.IIf((lngEndPage > 0), lngEndPage - 1, jso.NumPages - 1))
        End If

    End Function

    ''' <summary>
    ''' The display name and the file path are passed straight through, and the component's result
    ''' becomes the Boolean returned.
    ''' </summary>
    Public Function AttachFile(ByVal strName As String, ByVal strFile As String) As Boolean
        '
        'Stores the attachment into the metadata within the PDF file
        '
        Return jso.importDataObject(strName, strFile)

    End Function


    Public Property Author() As String
        Get
            '
            'Returns/sets the author metadata field of the PDF file
            '
            Return jso.Author

        End Get
        Set(ByVal Value As String)
            jso.Author = Value

        End Set
    End Property


    Public Property BaseURL() As String
        Get
            '
            'This property allows hyperlinks on the page to work - the base url should be
            'the path (URL or path) of the original web page (for example
            'http://www.yourserver.com/pathtopage/default.htm)
            '
            Return jso.BaseURL

        End Get
        Set(ByVal Value As String)
            jso.BaseURL = Value

        End Set
    End Property


    Public Function BookmarkExists(ByVal strBookmark As String) As Boolean
        '$--------------------------------------------------------------------------
        '%    Title: BookmarkExists
        '%
        '%   Purpose: Determines if a bookmark exists inside the loaded PDF
        '%
        '%   Inputs : path of bookmark with path of the bookmark relative - for example
        '%            SomeBookmark/SomeOtherBookmark/DestinationBookmark
        '%
        '%   Results: Returns boolean
        '-$--------------------------------------------------------------------------
        Dim strBookmarks As String
        Dim strBookmark2 As Object
        Dim i As Short

        On Error GoTo BookmarkExists_error

        ' The code below expects a ~ after each name, because Left drops the last character before
        ' splitting. For example, "A~B/C~" becomes "A~B/C" and then the entries "A" and "B/C". If
        ' the string is empty, there are no bookmarks and False is returned before Left is reached.
        GetAllBookmarks(jso.BookMarkRoot, strBookmarks)
        If Len(strBookmarks) = 0 Then Return False
        ' Great we have it in a string delimited by ~

        strBookmark2 = Split(Left(strBookmarks, Len(strBookmarks) - 1), "~")
        For i = LBound(strBookmark2) To UBound(strBookmark2)
            ' Matches a whole entry only, ignoring case.
            If StrComp(strBookmark2(i), strBookmark, CompareMethod.Text) = 0 Then
                Return True
            End If
        Next 'i

        Return False

BookmarkExists_error:

        ' Err.Raise below re-raises with the original number and description, so the caller
        ' receives an error rather than False.
        BookmarkExists = False

        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)

    End Function


    Public Function BookmarkExists(ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWord As Boolean) As Boolean
        '$--------------------------------------------------------------------------
        '        Title: BookmarkExists
        '
        '      Purpose: Determines if a bookmark exists in the active pdf
        '               Only uses bookmarks - if you want to search the text use SearchText
        '
        '       Inputs: strBookmark - string to search for
        '               blnCaseSensitive - find strings where case matters
        '               blnWholeWord - only match the whole bookmark name
        '
        '      Results: Returns True if the bookmark was found, otherwise False
        '-$--------------------------------------------------------------------------

        Dim strBookmarks As String
        Dim strBookmark2 As Object
        Dim i As Short

        On Error GoTo BookmarkExists_error

        GetAllBookmarks(jso.BookMarkRoot, strBookmarks)
        If Len(strBookmarks) = 0 Then Return False
        'Great we have it in a string delimited by ~
        strBookmark2 = Split(Left(strBookmarks, Len(strBookmarks) - 1), "~")
        For i = LBound(strBookmark2) To UBound(strBookmark2)
            If blnWholeWord Then
                ' Whole-word mode needs an exact entry match, using binary comparison when case
                ' matters and text comparison otherwise.
                If StrComp(strBookmark2(i), strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) = 0 Then
                    Return True
                End If
            Else
                ' InStr returns a position, and any nonzero value counts as True, so "Chap"
                ' matches "Chapter1".
                If InStr(1, strBookmark2(i), strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) Then
                    Return True
                End If
            End If
        Next 'i
        'If we get to here then the Search Term wasn't found
        Return False

BookmarkExists_error:

        BookmarkExists = False

        ' Errors are passed on with the assembly name as their source instead of returning False.
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)

    End Function
End Class
