' Adds a child bookmark to a PDF through the late-bound Acrobat JavaScript object in jso, placing
' it directly under the bookmark root or, when a parent name is given, passing the root and the
' search options to CreateChildBookmarks. The three overloads run the same steps. They clamp the
' style, build a JavaScript action that jumps to a page and may scroll, and create the child at
' intIndex. They then set its colour and style through the root's Children collection. Later
' overloads add control over leaving the root expanded and a caller-supplied action that replaces
' the generated one. jso must refer to a live Acrobat JavaScript object before any overload runs.
Partial Public Class Document



    ''' <summary>
    ''' Returns 1 when the child is added under the root, otherwise whatever CreateChildBookmarks
    ''' returns. lngPageNumber is 1-based for the root case and is converted to 0-based before the
    ''' search, while zero or negative values pass unchanged.
    ''' </summary>
    Public Function CreateChildBookmark(ByVal strChildBookmark As String, ByVal strBookmark As String, ByVal lngPageNumber As Int32, ByVal intIndex As Int16, ByVal varColor As Array, ByVal lngStyle As BookmarkStyleType, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWord As Boolean, ByVal intX As Int16, ByVal intY As Int16) As Int16
        On Error GoTo CreateChildBookmark_Trap

        ' Any value below zero or above pdoBookmarkBoldItalic falls back to pdoBookmarkNormal, so
        ' only values in that span reach the Style setter or the search.
        If lngStyle < 0 Or lngStyle > BookmarkStyleType.pdoBookmarkBoldItalic Then lngStyle = BookmarkStyleType.pdoBookmarkNormal

        Dim objBookmarkRoot As Object
        objBookmarkRoot = jso.BookMarkRoot

        Dim objChild As Object

        ' Trim makes a name of only spaces target the root as well.
        If Trim(strBookmark) = "" Then  'if nothing is passed, we will generate a child from the root of the bookmark tree
            If intY = 0 Then
                ' Example: lngPageNumber 3 gives "this.pageNum = 2;" because Acrobat pages count
                ' from 0, while 0 gives "this.pageNum++;", which moves one page forward from the
                ' current page.
                objBookmarkRoot.createChild(strChildBookmark, IIf(lngPageNumber > 0, "this.pageNum = " & (lngPageNumber - 1) & ";", "this.pageNum++;"), intIndex)
            Else
                ' VB's - binds tighter than &, so the page is subtracted before joining. Example:
                ' page 5, intX 10, intY 20 gives "this.pageNum = 4;this.scroll(10, 20);". A
                ' nonzero intX is ignored when intY is 0.
                objBookmarkRoot.createChild(strChildBookmark, IIf(lngPageNumber > 0, "this.pageNum = " & lngPageNumber - 1 & ";this.scroll(" & intX & ", " & intY & ");", "this.pageNum++;this.scroll(" & intX & ", " & intY & ");"), intIndex)
            End If

            'Close the root
            objBookmarkRoot.Open = False


            'Create a reference to the children
            objChild = objBookmarkRoot.Children

            'Set the specific child's attributes 
            If IsArray(varColor) Then objChild(intIndex).Color = varColor
            ' Colour is written only when varColor is an array, and style only when it is above
            ' normal, so otherwise the new child keeps its defaults.
            If lngStyle > BookmarkStyleType.pdoBookmarkNormal Then objChild(intIndex).Style = lngStyle

            CreateChildBookmark = 1

        Else

            'Recursively search all children to find a matching bookmark
            CreateChildBookmark = CreateChildBookmarks(objBookmarkRoot, strChildBookmark, strBookmark, IIf(lngPageNumber > 0, lngPageNumber - 1, lngPageNumber), intIndex, varColor, lngStyle, blnCaseSensitive, blnWholeWord, intX, intY, False, "")

        End If

        Exit Function

CreateChildBookmark_Trap:
        CreateChildBookmark = -1
        ' Re-raises the trapped error with its original number and description, with the source
        ' replaced by this assembly's name.
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function


    ''' <summary>
    ''' Same as the first overload, except that blnExpand set to True leaves the root's Open state
    ''' untouched. blnExpand is also passed on to the search.
    ''' </summary>
    Public Function CreateChildBookmark(ByVal strChildBookmark As String, ByVal strBookmark As String, ByVal lngPageNumber As Int32, ByVal intIndex As Int16, ByVal varColor As Array, ByVal lngStyle As BookmarkStyleType, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWord As Boolean, ByVal intX As Int16, ByVal intY As Int16, ByVal blnExpand As Boolean) As Int16
        On Error GoTo CreateChildBookmark_Trap

        If lngStyle < 0 Or lngStyle > BookmarkStyleType.pdoBookmarkBoldItalic Then lngStyle = BookmarkStyleType.pdoBookmarkNormal

        Dim objBookmarkRoot As Object = jso.BookMarkRoot

        Dim objChild As Object

        If Trim(strBookmark) = "" Then  'if nothing is passed, we will generate a child from the root of the bookmark tree
            If intY = 0 Then
                objBookmarkRoot.createChild(strChildBookmark, IIf(lngPageNumber > 0, "this.pageNum = " & (lngPageNumber - 1) & ";", "this.pageNum++;"), intIndex)
            Else
                objBookmarkRoot.createChild(strChildBookmark, IIf(lngPageNumber > 0, "this.pageNum = " & lngPageNumber - 1 & ";this.scroll(" & intX & ", " & intY & ");", "this.pageNum++;this.scroll(" & intX & ", " & intY & ");"), intIndex)
            End If

            'Close the root
            If Not blnExpand Then objBookmarkRoot.Open = False

            'Create a reference to the children
            objChild = objBookmarkRoot.Children

            'Set the specific child's attributes 
            If IsArray(varColor) Then objChild(intIndex).Color = varColor
            If lngStyle > BookmarkStyleType.pdoBookmarkNormal Then objChild(intIndex).Style = lngStyle

            CreateChildBookmark = 1

        Else

            'Recursively search all children to find a matching bookmark
            CreateChildBookmark = CreateChildBookmarks(objBookmarkRoot, strChildBookmark, strBookmark, IIf(lngPageNumber > 0, lngPageNumber - 1, lngPageNumber), intIndex, varColor, lngStyle, blnCaseSensitive, blnWholeWord, intX, intY, blnExpand, "")

        End If

        Exit Function

CreateChildBookmark_Trap:
        CreateChildBookmark = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)

    End Function


    ''' <summary>
    ''' A non-blank strAction becomes the child's action verbatim, so lngPageNumber, intX and intY
    ''' do not affect a root child. strAction is also passed on to the search.
    ''' </summary>
    Public Function CreateChildBookmark(ByVal strChildBookmark As String, ByVal strBookmark As String, ByVal lngPageNumber As Int32, ByVal intIndex As Int16, ByVal varColor As Array, ByVal lngStyle As BookmarkStyleType, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWord As Boolean, ByVal intX As Int16, ByVal intY As Int16, ByVal blnExpand As Boolean, ByVal strAction As String) As Int16
        On Error GoTo CreateChildBookmark_Trap

        If lngStyle < 0 Or lngStyle > BookmarkStyleType.pdoBookmarkBoldItalic Then lngStyle = BookmarkStyleType.pdoBookmarkNormal

        Dim objBookmarkRoot As Object
        objBookmarkRoot = jso.BookMarkRoot

        Dim objChild As Object

        If Trim(strBookmark) = "" Then  'if nothing is passed, we will generate a child from the root of the bookmark tree
            ' A blank or whitespace-only action falls back to the generated page-jump script.
            If Trim(strAction) = "" Then
                If intY = 0 Then
                    objBookmarkRoot.createChild(strChildBookmark, IIf(lngPageNumber > 0, "this.pageNum = " & (lngPageNumber - 1) & ";", "this.pageNum++;"), intIndex)
                Else
                    objBookmarkRoot.createChild(strChildBookmark, IIf(lngPageNumber > 0, "this.pageNum = " & lngPageNumber - 1 & ";this.scroll(" & intX & ", " & intY & ");", "this.pageNum++;this.scroll(" & intX & ", " & intY & ");"), intIndex)
                End If
            Else
                objBookmarkRoot.createChild(strChildBookmark, strAction, intIndex)
            End If

            'Close the root
            If Not blnExpand Then objBookmarkRoot.Open = False

            'Create a reference to the children
            objChild = objBookmarkRoot.Children

            'Set the specific child's attributes 
            If IsArray(varColor) Then objChild(intIndex).Color = varColor
            If lngStyle > BookmarkStyleType.pdoBookmarkNormal Then objChild(intIndex).Style = lngStyle

            CreateChildBookmark = 1

        Else

            'Recursively search all children to find a matching bookmark
            CreateChildBookmark = CreateChildBookmarks(objBookmarkRoot, strChildBookmark, strBookmark, IIf(lngPageNumber > 0, lngPageNumber - 1, lngPageNumber), intIndex, varColor, lngStyle, blnCaseSensitive, blnWholeWord, intX, intY, blnExpand, strAction)

        End If

        Exit Function

CreateChildBookmark_Trap:
        CreateChildBookmark = -1
        ' As in the other overloads, the error keeps its number and description and takes the
        ' assembly name as its source.
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function


End Class
