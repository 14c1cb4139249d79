' Edits the bookmark tree reached through jso, and also saves the document and reports its
' security handler through the same object. Each public SetBookmarkAction, SetBookmarkColor and
' SetBookmarkName overload reads jso.BookMarkRoot and hands it to a private walker. Arguments an
' overload lacks are filled in as an empty search text and False for case sensitivity, whole word
' and search all. The action and color walkers recurse depth first and keep their hit counts in
' class fields rather than locals. A count is therefore only right when one walk runs at a time
' and each walk ends by setting its field back to 0.
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Imports System.Runtime.InteropServices

Imports Microsoft.Win32

Partial Public Class Document

#Region " Variables "
#End Region

#Region " Bookmark Action "

    ''' <summary>
    ''' Running total shared by every level of one SetBookmarkActions walk. Each call returns it and
    ''' then sets it to 0, and the level above stores that return value back into it, so the total
    ''' survives the nested reset.
    ''' </summary>
    Dim lngActionHits As Integer


    ''' <summary>
    ''' With no search text the walker takes its blank-text branch. Because blnSearchAll is False,
    ''' only the root's first child gets the action, the loop stops without descending, and the
    ''' result is 1 when the root has children.
    ''' </summary>
    Public Function SetBookmarkAction(ByVal strAction As String) As Integer
        On Error GoTo ErrorHandler

        Dim bkm As Object

        bkm = jso.BookMarkRoot

        SetBookmarkAction = SetBookmarkActions(bkm, strAction, "", False, False, False)

        Exit Function

ErrorHandler:
        SetBookmarkAction = -1
        ' The -1 is assigned, but Err.Raise then rethrows the same number and description with
        ' this assembly's name as the source, so the caller receives the error.
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    ''' <summary>
    ''' Partial, case-insensitive match. At each level the loop stops at the first child whose title
    ''' contains strBookmark.
    ''' </summary>
    Public Function SetBookmarkAction(ByVal strAction As String, ByVal strBookmark As String) As Integer
        On Error GoTo ErrorHandler

        Dim bkm As Object

        bkm = jso.BookMarkRoot

        SetBookmarkAction = SetBookmarkActions(bkm, strAction, strBookmark, False, False, False)

        Exit Function

ErrorHandler:
        SetBookmarkAction = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    Public Function SetBookmarkAction(ByVal strAction As String, ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean) As Integer
        On Error GoTo ErrorHandler

        Dim bkm As Object

        bkm = jso.BookMarkRoot

        SetBookmarkAction = SetBookmarkActions(bkm, strAction, strBookmark, blnCaseSensitive, False, False)

        Exit Function

ErrorHandler:
        SetBookmarkAction = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    ''' <summary>
    ''' With blnWholeWord True the whole title must equal strBookmark. For example, "Intro" matches
    ''' "intro" when case is ignored, but "Introduction" never matches.
    ''' </summary>
    Public Function SetBookmarkAction(ByVal strAction As String, ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWord As Boolean) As Integer
        On Error GoTo ErrorHandler

        Dim bkm As Object

        bkm = jso.BookMarkRoot

        SetBookmarkAction = SetBookmarkActions(bkm, strAction, strBookmark, blnCaseSensitive, blnWholeWord, False)

        Exit Function

ErrorHandler:
        SetBookmarkAction = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    ''' <summary>
    ''' Only this overload lets blnSearchAll be True, so every matching bookmark at every depth is
    ''' changed and counted.
    ''' </summary>
    Public Function SetBookmarkAction(ByVal strAction As String, ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWord As Boolean, ByVal blnSearchAll As Boolean) As Integer
        On Error GoTo ErrorHandler

        Dim bkm As Object

        bkm = jso.BookMarkRoot

        SetBookmarkAction = SetBookmarkActions(bkm, strAction, strBookmark, blnCaseSensitive, blnWholeWord, blnSearchAll)

        Exit Function

ErrorHandler:

        SetBookmarkAction = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    ''' <summary>
    ''' Walks bkm's Children depth first. A matching child gets the action and is counted. Unless
    ''' blnSearchAll is True, the loop then leaves this level without visiting that child's own
    ''' children or its later siblings. Children that do not match are always descended into, and
    ''' the parent's loop carries on after a nested call returns, so stopping at one level does not
    ''' end the search at the levels above.
    ''' </summary>
    Private Function SetBookmarkActions(ByRef bkm As Object, ByRef strAction As String, ByRef strBookmark As String, ByRef blnCaseSensitive As Boolean, ByRef blnWholeWord As Boolean, ByRef blnSearchAll As Boolean) As Integer
        ' Errors in any late-bound step are passed over. Only the Children read and each setAction
        ' call are checked below: a failed Children read is treated as having no children, and a
        ' failed setAction is not counted.
        On Error Resume Next

        Dim arrChildren As Object
        Dim counter As Short

        arrChildren = bkm.Children

        If Err.Number <> 0 Then

            Err.Clear()

        Else

            For counter = 0 To UBound(arrChildren)
                '===================================================
                'This checks if the bookmark value is null or empty
                '===================================================

                If Trim(strBookmark) = "" Then
                    ' A search text that is empty or only spaces matches any child, whatever the
                    ' other flags are.
                    Err.Clear()
                    arrChildren(counter).setAction(strAction)

                    If Err.Number = 0 Then lngActionHits += 1

                    ' GoTo NextIteration skips the match tests below and descends into this child.
                    ' Exit For instead returns at once with the count so far.
                    If blnSearchAll Then
                        GoTo NextIteration
                    Else
                        Exit For
                    End If
                End If
                '===================================================
                'Set the action
                '===================================================
                If blnWholeWord Then
                    '===================================================
                    'This tests for for whole word and case sensitivity
                    '===================================================
                    If StrComp(arrChildren(counter).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) = 0 Then
                        Err.Clear()
                        arrChildren(counter).setAction(strAction)

                        If Err.Number = 0 Then lngActionHits += 1

                        If blnSearchAll Then
                            GoTo NextIteration
                        Else
                            Exit For
                        End If
                    End If
                Else
                    '==================================================
                    'This tests for whole or part word and case sensitivity
                    '==================================================
                    If InStr(1, arrChildren(counter).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) <> 0 Then
                        ' InStr gives the 1-based position of the text or 0. For example, "chap"
                        ' in "Chapter 1" gives 1 with Text comparison, a match, but 0 with Binary,
                        ' no match.
                        Err.Clear()
                        arrChildren(counter).setAction(strAction)

                        If Err.Number = 0 Then lngActionHits += 1

                        If blnSearchAll Then
                            GoTo NextIteration
                        Else
                            Exit For
                        End If
                    End If
                End If
NextIteration:

                ' The nested call adds its own matches to the shared field and returns the total,
                ' and this assignment undoes the reset it did on exit. Example: B matches (field
                ' 1) and its child C matches (field 2). The call for C returns 2 and resets the
                ' field to 0, B's loop stores 2, B's call returns 2 and resets again, and here the
                ' field is 2 once more.
                lngActionHits = SetBookmarkActions(arrChildren(counter), strAction, strBookmark, blnCaseSensitive, blnWholeWord, blnSearchAll)
            Next counter
        End If

        SetBookmarkActions = lngActionHits

        ' Leaves the field at 0 so the next public call starts counting from zero. A caller one
        ' level up restores its total from the return value.
        lngActionHits = 0
    End Function
#End Region

#Region " Bookmark Color "

    ''' <summary>
    ''' Running total for SetBookmarkColors, kept and reset the same way as lngActionHits.
    ''' </summary>
    Dim lngColorHits As Integer

    ''' <summary>
    ''' varColor is assigned unchanged to each matched bookmark's Color. A Nothing argument fails
    ''' IsArray and returns -1 without raising, while a runtime error sets -2 and is then re-raised.
    ''' </summary>
    Public Function SetBookmarkColor(ByVal varColor As Array) As Integer
        On Error GoTo ErrorHandler

        Dim bkm As Object

        ' Filters out a missing array before the tree is touched, so nothing is changed on this
        ' path.
        If Not IsArray(varColor) Then
            SetBookmarkColor = -1
            Exit Function
        End If

        bkm = jso.BookMarkRoot

        SetBookmarkColor = SetBookmarkColors(bkm, varColor, "", False, False, False)

        Exit Function

ErrorHandler:
        SetBookmarkColor = -2
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    Public Function SetBookmarkColor(ByVal varColor As Array, ByVal strBookmark As String) As Integer
        On Error GoTo ErrorHandler

        Dim bkm As Object

        If Not IsArray(varColor) Then
            SetBookmarkColor = -1
            Exit Function
        End If
        bkm = jso.BookMarkRoot

        SetBookmarkColor = SetBookmarkColors(bkm, varColor, strBookmark, False, False, False)

        Exit Function

ErrorHandler:
        SetBookmarkColor = -2
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    Public Function SetBookmarkColor(ByVal varColor As Array, ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean) As Integer
        On Error GoTo ErrorHandler

        Dim bkm As Object



        If Not IsArray(varColor) Then
            SetBookmarkColor = -1
            Exit Function
        End If

        bkm = jso.BookMarkRoot

        SetBookmarkColor = SetBookmarkColors(bkm, varColor, strBookmark, blnCaseSensitive, False, False)


        Exit Function

ErrorHandler:
        SetBookmarkColor = -2
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    Public Function SetBookmarkColor(ByVal varColor As Array, ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWord As Boolean) As Integer
        On Error GoTo ErrorHandler

        Dim bkm As Object

        If Not IsArray(varColor) Then
            SetBookmarkColor = -1
            Exit Function
        End If

        bkm = jso.BookMarkRoot

        SetBookmarkColor = SetBookmarkColors(bkm, varColor, strBookmark, blnCaseSensitive, blnWholeWord, False)


        Exit Function

ErrorHandler:
        SetBookmarkColor = -2
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    ''' <summary>
    ''' Only this overload can search all levels fully. The others pass blnSearchAll as False and
    ''' stop each level at its first match.
    ''' </summary>
    Public Function SetBookmarkColor(ByVal varColor As Array, ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWord As Boolean, ByVal blnSearchAll As Boolean) As Integer
        On Error GoTo ErrorHandler

        Dim bkm As Object

        If Not IsArray(varColor) Then
            SetBookmarkColor = -1
            Exit Function
        End If

        bkm = jso.BookMarkRoot

        SetBookmarkColor = SetBookmarkColors(bkm, varColor, strBookmark, blnCaseSensitive, blnWholeWord, blnSearchAll)


        Exit Function

ErrorHandler:
        SetBookmarkColor = -2
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    ''' <summary>
    ''' Same walk, matching rules and per-level stop as SetBookmarkActions, but it assigns Color
    ''' instead of calling setAction.
    ''' </summary>
    Private Function SetBookmarkColors(ByRef bkm As Object, ByRef varColor As Array, ByRef strBookmark As String, ByRef blnCaseSensitive As Boolean, ByRef blnWholeWord As Boolean, ByRef blnSearchAll As Boolean) As Integer
        On Error Resume Next

        Dim arrChildren As Object
        Dim counter As Short

        arrChildren = bkm.Children

        If Err.Number <> 0 Then

            Err.Clear()

        Else

            For counter = 0 To UBound(arrChildren)
                '===================================================
                'This checks if the bookmark value is null or empty
                '===================================================

                If Trim(strBookmark) = "" Then
                    Err.Clear()
                    arrChildren(counter).Color = varColor
                    If Err.Number = 0 Then lngColorHits += 1
                    If blnSearchAll Then
                        GoTo NextIteration
                    Else
                        Exit For
                    End If
                End If
                '===================================================
                'Set the color
                '===================================================
                If blnWholeWord Then
                    '===================================================
                    'This tests for for whole word and case sensitivity
                    '===================================================
                    If StrComp(arrChildren(counter).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) = 0 Then
                        Err.Clear()
                        arrChildren(counter).Color = varColor
                        If Err.Number = 0 Then lngColorHits += 1
                        If blnSearchAll Then
                            GoTo NextIteration
                        Else
                            Exit For
                        End If
                    End If
                Else
                    '==================================================
                    'This tests for whole or part word and case sensitivity
                    '==================================================
                    If InStr(1, arrChildren(counter).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) <> 0 Then
                        Err.Clear()
                        arrChildren(counter).Color = varColor
                        If Err.Number = 0 Then lngColorHits += 1
                        If blnSearchAll Then
                            GoTo NextIteration
                        Else
                            Exit For
                        End If
                    End If
                End If

NextIteration:
                ' Restores the shared total after the nested call resets it to 0, exactly as in
                ' the action walker.
                lngColorHits = SetBookmarkColors(arrChildren(counter), varColor, strBookmark, blnCaseSensitive, blnWholeWord, blnSearchAll)
            Next counter
        End If

        SetBookmarkColors = lngColorHits

        ' Reset for the next public call; callers one level up keep their total from the return
        ' value.
        lngColorHits = 0
    End Function
#End Region

#Region " Bookmark Name "

    ''' <summary>
    ''' Same defaults and error handling as the action overloads. The new name and the filters go to
    ''' SetBookmarkNames, and its result is returned unchanged.
    ''' </summary>
    Public Function SetBookmarkName(ByVal strName As String) As Integer
        On Error GoTo ErrorHandler

        Dim bkm As Object

        bkm = jso.BookMarkRoot

        SetBookmarkName = SetBookmarkNames(bkm, strName, "", False, False, False)

        Exit Function

ErrorHandler:
        SetBookmarkName = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    Public Function SetBookmarkName(ByVal strName As String, ByVal strBookmark As String) As Integer
        On Error GoTo ErrorHandler

        Dim bkm As Object

        bkm = jso.BookMarkRoot

        SetBookmarkName = SetBookmarkNames(bkm, strName, strBookmark, False, False, False)

        Exit Function

ErrorHandler:
        SetBookmarkName = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    Public Function SetBookmarkName(ByVal strName As String, ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean) As Integer
        On Error GoTo ErrorHandler

        Dim bkm As Object

        bkm = jso.BookMarkRoot

        SetBookmarkName = SetBookmarkNames(bkm, strName, strBookmark, blnCaseSensitive, False, False)

        Exit Function

ErrorHandler:
        SetBookmarkName = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    Public Function SetBookmarkName(ByVal strName As String, ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWord As Boolean) As Integer
        On Error GoTo ErrorHandler

        Dim bkm As Object

        bkm = jso.BookMarkRoot

        SetBookmarkName = SetBookmarkNames(bkm, strName, strBookmark, blnCaseSensitive, blnWholeWord, False)

        Exit Function

ErrorHandler:
        SetBookmarkName = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    ''' <summary>
    ''' The only name overload that passes blnSearchAll through; the others pass False.
    ''' </summary>
    Public Function SetBookmarkName(ByVal strName As String, ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWord As Boolean, ByVal blnSearchAll As Boolean) As Integer
        On Error GoTo ErrorHandler

        Dim bkm As Object

        bkm = jso.BookMarkRoot

        SetBookmarkName = SetBookmarkNames(bkm, strName, strBookmark, blnCaseSensitive, blnWholeWord, blnSearchAll)

        Exit Function

ErrorHandler:
        SetBookmarkName = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function
#End Region
End Class
