' Adds bookmarks to an open PDF by driving the viewer's JavaScript document object, held in jso,
' through late binding. Every overload of CreateChildBookmark starts from the bookmark root. When
' no parent name is given, it inserts the new bookmark directly under the root, collapses the
' root, and then applies any colour and style that overload accepts to the child at the insertion
' index. When a parent name is given, it instead hands the root, a zero-based page and all options
' to CreateChildBookmarks, filling the options that overload lacks with fixed defaults. Each
' shorter overload differs from the next only by dropping one trailing parameter, and errors are
' caught by On Error and raised again with the assembly name as source.
Imports System.Runtime.InteropServices
Imports ADODB
Imports System.Reflection


Partial Public Class Document

    ''' <summary>
    ''' This basic form takes no colour, style or search options; the named-parent branch passes
    ''' Nothing for colour and zero or False for every later option.
    ''' </summary>
    Public Function CreateChildBookmark(ByVal strChildBookmark As String, _
                ByVal strBookmark As String, _
                ByVal lngPageNumber As Int32, _
                ByVal intIndex As Int16) As Int16
        '在书签树的第一层创建子书签
        Dim objBookmarks As Object
        Dim objBookmark As Object

        On Error GoTo ErrorHandle
        ' The root is the parent for top-level insertion and the starting point handed on when a
        ' parent is looked up by name.
        objBookmarks = jso.BookMarkRoot

        ' Trim makes an empty, Nothing or whitespace-only name mean "no parent", so the bookmark
        ' goes at the first level.
        If Trim(strBookmark) = "" Then '添加子书签
            ' The action script uses the viewer's zero-based pageNum: page 5 becomes "this.pageNum
            ' = 4;", while 0 or a negative number yields "this.pageNum++;", which moves to the
            ' page after the current one. The index argument picks the position among the root's
            ' children.
            objBookmarks.createChild(strChildBookmark, IIf(lngPageNumber > 0, "this.pageNum = " & (lngPageNumber - 1) & ";", "this.pageNum++;"), intIndex)
            ' Setting Open to False on the root collapses it in the bookmark pane after the
            ' insert.
            objBookmarks.Open = False
            objBookmark = objBookmarks.Children
            ' 1 is the success value for the top-level branch; the other branch returns whatever
            ' CreateChildBookmarks returns.
            CreateChildBookmark = 1
        Else
            ' The page is converted to zero-based here only when it is positive, so 5 becomes 4,
            ' while 0 and negative numbers pass through unchanged.
            CreateChildBookmark = CreateChildBookmarks(objBookmarks, _
                                    strChildBookmark, _
                                    strBookmark, _
                                    IIf(lngPageNumber > 0, lngPageNumber - 1, lngPageNumber), _
                                    intIndex, _
                                    Nothing, _
                                    0, _
                                    False, _
                                    False, _
                                    0, _
                                    0, _
                                    False, _
                                    "")
        End If

        Exit Function
ErrorHandle:
        ' -1 is assigned as the result before the error is raised again, and Err.Raise then leaves
        ' the function with an exception.
        CreateChildBookmark = -1
        ' The error number and description are kept, but the source becomes the name of the
        ' executing assembly.
        Err.Raise(Err.Number, Assembly.GetExecutingAssembly.GetName.Name, Err.Description)

    End Function

    ''' <summary>
    ''' This form adds a colour; any value that is not an array, including Nothing, leaves the
    ''' colour unset in the top-level branch.
    ''' </summary>
    Public Function CreateChildBookmark(ByVal strChildBookmark As String, _
                ByVal strBookmark As String, _
                ByVal lngPageNumber As Int32, _
                ByVal intIndex As Int16, _
                ByVal varColor As System.Array) As Int16

        Dim objBookmarks As Object
        Dim objBookmark As Object
        On Error GoTo ErrorHandle
        objBookmarks = jso.BookMarkRoot

        If Trim(strBookmark) = "" Then '添加子书签
            objBookmarks.createChild(strChildBookmark, IIf(lngPageNumber > 0, "this.pageNum = " & (lngPageNumber - 1) & ";", "this.pageNum++;"), intIndex)
            objBookmarks.Open = False
            objBookmark = objBookmarks.Children
            If IsArray(varColor) Then '设定颜色
                ' createChild placed the new bookmark at intIndex, so Children(intIndex) addresses
                ' it; with intIndex 0 the bookmark becomes the first child and Children(0) is the
                ' new one. The array is assigned as given, so its layout must be one the viewer
                ' accepts as a colour.
                objBookmark(intIndex).Color = varColor
            End If
            CreateChildBookmark = 1
        Else
            CreateChildBookmark = CreateChildBookmarks(objBookmarks, _
                                    strChildBookmark, _
                                    strBookmark, _
                                    IIf(lngPageNumber > 0, lngPageNumber - 1, lngPageNumber), _
                                    intIndex, _
                                    varColor, _
                                    0, _
                                    False, _
                                    False, _
                                    0, _
                                    0, _
                                    False, _
                                    "")
        End If

        Exit Function
ErrorHandle:
        CreateChildBookmark = -1
        Err.Raise(Err.Number, Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    ''' <summary>
    ''' This form adds a style; from this overload on, the style is checked before the root is read.
    ''' </summary>
    Public Function CreateChildBookmark(ByVal strChildBookmark As String, _
                ByVal strBookmark As String, _
                ByVal lngPageNumber As Int32, _
                ByVal intIndex As Int16, _
                ByVal varColor As System.Array, _
                ByVal lngStyle As BookmarkStyleType) As Int16

        Dim objBookmarks As Object
        Dim objBookmark As Object
        On Error GoTo ErrorHandle
        ' Values outside 0 to 3 are replaced by the normal style, so 7 becomes pdoBookmarkNormal;
        ' the check runs before the branch, so both paths receive a value in range.
        If lngStyle < 0 Or lngStyle > 3 Then
            lngStyle = BookmarkStyleType.pdoBookmarkNormal
        End If

        objBookmarks = jso.BookMarkRoot

        If Trim(strBookmark) = "" Then '添加子书签
            objBookmarks.createChild(strChildBookmark, IIf(lngPageNumber > 0, "this.pageNum = " & (lngPageNumber - 1) & ";", "this.pageNum++;"), intIndex)
            objBookmarks.Open = False
            objBookmark = objBookmarks.Children
            If IsArray(varColor) Then '设定颜色
                objBookmark(intIndex).Color = varColor
            End If
            ' Only a style greater than zero is written, so zero leaves the bookmark's style as
            ' the viewer created it.
            If lngStyle > 0 Then '设定效果
                objBookmark(intIndex).Style = lngStyle
            End If
            CreateChildBookmark = 1
        Else
            CreateChildBookmark = CreateChildBookmarks(objBookmarks, _
                                    strChildBookmark, _
                                    strBookmark, _
                                    IIf(lngPageNumber > 0, lngPageNumber - 1, lngPageNumber), _
                                    intIndex, _
                                    varColor, _
                                    lngStyle, _
                                    False, _
                                    False, _
                                    0, _
                                    0, _
                                    False, _
                                    "")
        End If

        Exit Function
ErrorHandle:
        CreateChildBookmark = -1

        Err.Raise(Err.Number, Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    ''' <summary>
    ''' This form adds case sensitivity, which only the named-parent branch uses; the top-level
    ''' branch ignores it.
    ''' </summary>
    Public Function CreateChildBookmark(ByVal strChildBookmark As String, _
                ByVal strBookmark As String, _
                ByVal lngPageNumber As Int32, _
                ByVal intIndex As Int16, _
                ByVal varColor As System.Array, _
                ByVal lngStyle As BookmarkStyleType, _
                ByVal blnCaseSensitive As Boolean) As Int16

        Dim objBookmarks As Object
        Dim objBookmark As Object
        On Error GoTo ErrorHandle
        If lngStyle < 0 Or lngStyle > 3 Then
            lngStyle = BookmarkStyleType.pdoBookmarkNormal
        End If

        objBookmarks = jso.BookMarkRoot

        If Trim(strBookmark) = "" Then '添加子书签
            objBookmarks.createChild(strChildBookmark, IIf(lngPageNumber > 0, "this.pageNum = " & (lngPageNumber - 1) & ";", "this.pageNum++;"), intIndex)
            objBookmarks.Open = False
            objBookmark = objBookmarks.Children
            If IsArray(varColor) Then '设定颜色
                objBookmark(intIndex).Color = varColor
            End If
            If lngStyle > 0 Then '设定效果
                objBookmark(intIndex).Style = lngStyle
            End If
            CreateChildBookmark = 1
        Else
            ' Case sensitivity is forwarded, while whole-word matching and the remaining options
            ' keep their fixed defaults of False, 0, 0, False and an empty string.
            CreateChildBookmark = CreateChildBookmarks(objBookmarks, _
                                    strChildBookmark, _
                                    strBookmark, _
                                    IIf(lngPageNumber > 0, lngPageNumber - 1, lngPageNumber), _
                                    intIndex, _
                                    varColor, _
                                    lngStyle, _
                                    blnCaseSensitive, _
                                    False, _
                                    0, _
                                    0, _
                                    False, _
                                    "")
        End If

        Exit Function
ErrorHandle:
        CreateChildBookmark = -1

        Err.Raise(Err.Number, Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    ''' <summary>
    ''' This form adds the whole-word flag, which again is used only when a parent name is given.
    ''' </summary>
    Public Function CreateChildBookmark(ByVal strChildBookmark As String, _
                ByVal strBookmark As String, _
                ByVal lngPageNumber As Int32, _
                ByVal intIndex As Int16, _
                ByVal varColor As System.Array, _
                ByVal lngStyle As BookmarkStyleType, _
                ByVal blnCaseSensitive As Boolean, _
                ByVal blnWholeWord As Boolean) As Int16

        Dim objBookmarks As Object
        Dim objBookmark As Object
        On Error GoTo ErrorHandle
        If lngStyle < 0 Or lngStyle > 3 Then
            lngStyle = BookmarkStyleType.pdoBookmarkNormal
        End If

        objBookmarks = jso.BookMarkRoot

        If Trim(strBookmark) = "" Then '添加子书签
            objBookmarks.createChild(strChildBookmark, IIf(lngPageNumber > 0, "this.pageNum = " & (lngPageNumber - 1) & ";", "this.pageNum++;"), intIndex)
            objBookmarks.Open = False
            objBookmark = objBookmarks.Children
            If IsArray(varColor) Then '设定颜色
                objBookmark(intIndex).Color = varColor
            End If
            If lngStyle > 0 Then '设定效果
                objBookmark(intIndex).Style = lngStyle
            End If
            CreateChildBookmark = 1
        Else
            CreateChildBookmark = CreateChildBookmarks(objBookmarks, _
                                    strChildBookmark, _
                                    strBookmark, _
                                    IIf(lngPageNumber > 0, lngPageNumber - 1, lngPageNumber), _
                                    intIndex, _
                                    varColor, _
                                    lngStyle, _
                                    blnCaseSensitive, _
                                    blnWholeWord, _
                                    0, _
                                    0, _
                                    False, _
                                    "")
        End If

        Exit Function
ErrorHandle:
        CreateChildBookmark = -1

        Err.Raise(Err.Number, Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    ''' <summary>
    ''' This form adds intX, forwarded as the tenth argument of CreateChildBookmarks; like the two
    ''' flags, it has no effect on top-level insertion.
    ''' </summary>
    Public Function CreateChildBookmark(ByVal strChildBookmark As String, _
                ByVal strBookmark As String, _
                ByVal lngPageNumber As Int32, _
                ByVal intIndex As Int16, _
                ByVal varColor As System.Array, _
                ByVal lngStyle As BookmarkStyleType, _
                ByVal blnCaseSensitive As Boolean, _
                ByVal blnWholeWord As Boolean, _
                ByVal intX As Int16) As Int16

        Dim objBookmarks As Object
        Dim objBookmark As Object
        On Error GoTo ErrorHandle
        If lngStyle < 0 Or lngStyle > 3 Then
            lngStyle = BookmarkStyleType.pdoBookmarkNormal
        End If

        objBookmarks = jso.BookMarkRoot

        If Trim(strBookmark) = "" Then '添加子书签
            objBookmarks.createChild(strChildBookmark, IIf(lngPageNumber > 0, "this.pageNum = " & (lngPageNumber - 1) & ";", "this.pageNum++;"), intIndex)
            objBookmarks.Open = False
            objBookmark = objBookmarks.Children
            If IsArray(varColor) Then '设定颜色
                objBookmark(intIndex).Color = varColor
            End If
            If lngStyle > 0 Then '设定效果
                objBookmark(intIndex).Style = lngStyle
            End If
            CreateChildBookmark = 1
        Else
            ' Only the last three arguments stay fixed here: 0, False and an empty string.
            CreateChildBookmark = CreateChildBookmarks(objBookmarks, _
                                    strChildBookmark, _
                                    strBookmark, _
                                    IIf(lngPageNumber > 0, lngPageNumber - 1, lngPageNumber), _
                                    intIndex, _
                                    varColor, _
                                    lngStyle, _
                                    blnCaseSensitive, _
                                    blnWholeWord, _
                                    intX, _
                                    0, _
                                    False, _
                                    "")
        End If

        Exit Function
ErrorHandle:
        ' The handling matches the other overloads: -1 is set, then the error is raised again with
        ' the assembly name as its source.
        CreateChildBookmark = -1

        Err.Raise(Err.Number, Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

End Class
