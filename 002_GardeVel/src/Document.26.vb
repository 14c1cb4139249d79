' Walks a PDF document's bookmark outline depth-first through late-bound objects and adds a named
' child under bookmarks whose name either equals or contains the search text. Each call scans one
' Children list; a sibling that does not match is recursed into before the next sibling is tested,
' and the first match in a list gets the child and ends the scan of that list. The running total
' is kept in the shared intCounter field: each call returns the field and then zeroes it, so every
' caller must store the returned value back, as the recursive step does. Option Strict Off is what
' lets members such as Children and createChild resolve at run time on Object.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Public Class Document
    ''' <summary>
    ''' Running count of children added during the current traversal; it must be 0 when a top-level
    ''' call starts, and the reset at the end of every call leaves it at 0.
    ''' </summary>
    Private intCounter As Short

#Region "Methods"

    ' *********************************************************************'
    ' Name:     CreateChildBookmarks
    ' Purpose:  Create the bookmark tree by adding a series of child 
    '           bookmarks to the bookmark
    ' Inputs:   object: The parent bookmark object or the document object
    '           string: The name of the child bookmark to add
    '           array: The color is specified using an array ( Red, Green, Blue )
    '           int: The style or font type: plain, italic, bold or bold italic
    '           bool: Whether the search is case sensitive
    '           bool: Whether the search is for whole words
    ' Returns:  Number of bookmarks added to the parent bookmark
    ' *********************************************************************'
    Private Function CreateChildBookmarks(ByRef bkm As Object, ByRef strChildBookmark As String, ByRef strBookmark As String, ByRef lngPageNumber As Integer, ByRef intIndex As Short, ByRef varColor As System.Array, ByRef lngStyle As Integer, ByRef blnCaseSensitive As Boolean, ByRef blnWholeWord As Boolean, ByRef intX As Short, ByRef intY As Short, ByRef blnExpand As Boolean, ByRef strAction As String) As Short
        ' Any failing late-bound call below is skipped and the next line runs; errors are checked
        ' explicitly only after reading Children and after each createChild. The parameters are ByRef,
        ' but the method never assigns them, so the caller's values are unchanged.
        On Error Resume Next
        Dim objBookmarks As Object = bkm.Children
        Dim objBookmark As Object
        Dim intLoop As Short
        'UBound: function used for dimensioning arrays, subscripting 
        ' an Array or Collection object 
        ' upper bound = largest available subscript for the indicated dimension
        If Err.Number <> 0 Then
            ' When Children cannot be read, nothing is added and the call returns the total
            ' already held in intCounter.
            Err.Clear() 'reached the bottom of the outline
        Else
            For intLoop = 0 To UBound(objBookmarks)
                'Check if we need to use a whole word search
                If blnWholeWord = True Then
                    'StrComp: function comparing two strings and returns value:
                    '         -1 if strCompare1 < strCompare2
                    '         0 if strCompare1 = strCompare2
                    '         1 if strCompare1 > strCompare2
                    If StrComp(objBookmarks(intLoop).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) = 0 Then
                        'add current bookmark as a child to the specified bookmark
                        Err.Clear()
                        If Trim(strAction) = "" Then
                            ' With no custom action, a jump script is built. A zero intY means a
                            ' page jump only, even if intX is set. Otherwise the page is set and
                            ' then scrolled: page 3, x 0, y 200 gives "this.pageNum =
                            ' 3;this.scroll(0, 200);".
                            If intY = 0 Then
                                objBookmarks(intLoop).createChild(strChildBookmark, "this.pageNum = " & lngPageNumber & ";", intIndex)
                            Else
                                objBookmarks(intLoop).createChild(strChildBookmark, "this.pageNum = " & lngPageNumber & ";this.scroll(" & intX & ", " & intY & ");", intIndex)
                            End If
                        Else
                            ' A non-blank strAction is passed through unchanged, and page, intX
                            ' and intY are ignored.
                            objBookmarks(intLoop).createChild(strChildBookmark, strAction, intIndex)
                        End If
                        Dim blnCreated As Boolean = (Err.Number = 0)

                        ' Collapses the matched parent only when blnExpand is False; otherwise its
                        ' open state is left as it was.
                        If blnExpand = False Then
                            objBookmarks(intLoop).Open = False
                        End If

                        'add color of bookmark object
                        objBookmark = objBookmarks(intLoop).Children
                        ' The new child is looked up again at intIndex in the Children list, so
                        ' colour and style land on it only if createChild placed it at that index.
                        If IsArray(varColor) = True Then
                            objBookmark(intIndex).Color = varColor
                        End If
                        'add style of bookmark object
                        If lngStyle > 0 Then
                            ' A style of 0 or less leaves the child's style as createChild set it.
                            objBookmark(intIndex).Style = lngStyle
                        End If

                        ' The Exit For below also skips the recursion for this match and the rest
                        ' of its siblings, so at most one child is added directly within any one
                        ' sibling list.
                        If blnCreated Then intCounter = intCounter + 1

                        'No need to search further
                        Exit For
                    End If
                Else
                    'The Instr function returns the position of the first occurrence 
                    'of one string within another. The search begins at the first 
                    'character of the string. It terminates when the first occurrence 
                    'of string1 is found. If string1 is not found, 0 is returned.
                    'Instr = ( start, string1, string2 [, compare] )
                    If InStr(1, objBookmarks(intLoop).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) Then 'Found bookmark match
                        'add current bookmark as a child to the specified bookmark
                        Err.Clear()
                        If Trim(strAction) = "" Then
                            ' Same steps as the whole-name branch; InStr gives the 1-based
                            ' position of the text, so any non-zero result, such as 1 for
                            ' "Chapter" in "Chapter 2", counts as a match.
                            If intY = 0 Then
                                objBookmarks(intLoop).createChild(strChildBookmark, "this.pageNum = " & lngPageNumber & ";", intIndex)
                            Else
                                objBookmarks(intLoop).createChild(strChildBookmark, "this.pageNum = " & lngPageNumber & ";this.scroll(" & intX & ", " & intY & ");", intIndex)
                            End If
                        Else
                            objBookmarks(intLoop).createChild(strChildBookmark, strAction, intIndex)
                        End If
                        Dim blnCreated As Boolean = (Err.Number = 0)

                        If blnExpand = False Then
                            objBookmarks(intLoop).Open = False
                        End If

                        'add color of bookmark object
                        objBookmark = objBookmarks(intLoop).Children
                        If IsArray(varColor) = True Then
                            objBookmark(intIndex).Color = varColor
                        End If

                        'add style of bookmark object
                        If lngStyle > 0 Then
                            objBookmark(intIndex).Style = lngStyle
                        End If

                        If blnCreated Then intCounter = intCounter + 1

                        'No need to search further
                        Exit For
                    End If
                End If
                'All bookmark objects of the document object have a
                'children component. This is a collection of Bookmark objects 
                'that define the outline of a PDF file and collectively form 
                'the bookmark tree.
                '
                'Need to recurse through
                intCounter = CreateChildBookmarks(objBookmarks(intLoop), strChildBookmark, strBookmark, lngPageNumber, intIndex, varColor, lngStyle, blnCaseSensitive, blnWholeWord, intX, intY, blnExpand, strAction)
            Next intLoop
        End If
        ' Example: sibling A has a match in its subtree and sibling B matches here. The recursion
        ' into A leaves the field at 1 and returns 1, the assignment restores 1, B raises the
        ' field to 2, and this line returns 2.
        CreateChildBookmarks = intCounter
        ' Zeroes the shared field so the next top-level call counts from 0; callers rely on the
        ' return value, not on the field.
        intCounter = 0
    End Function

#End Region

End Class
