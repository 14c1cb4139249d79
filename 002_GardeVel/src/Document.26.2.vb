Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class Document
    ''' <summary>
    ''' Late bound, so rootBookmark, children, Name, color and Style are resolved only at run time,
    ''' and a wrong member name fails only when that line runs.
    ''' </summary>
    Private cnBookmarks As Object

	'-------------------------------------------------------------------------
    'Sets all bookmarks that match the given name to the specified color
    '-------------------------------------------------------------------------
	

    ''' <summary>
    ''' Running count shared by the whole recursion. Each call returns it and then zeroes it, and
    ''' the caller stores the returned value back, so the total carries upward. If a root has
    ''' matching A, A's matching child A1, and matching B, the count goes 1, 2, 3 and 3 is returned.
    ''' </summary>
    Dim globalBMNumberClr As Integer
    ''' <summary>
    ''' Walks the children of cnBMs depth first, recolouring the matches and descending into each
    ''' child.
    ''' </summary>
    Private Function SetBookMrkClr(ByRef cnBMs As Object, ByRef varColor As System.Array, ByRef strBookmark As String, ByRef blnCaseSensitive As Boolean, ByRef blnWholeWord As Boolean, ByRef blnSearchAll As Boolean) As Integer

        Dim lngItem As Short

        Dim cnChildren As Object

        ' A bookmark without children raises on .children, so it is treated as a leaf and the
        ' error is cleared. Resume Next stays active through the loop as well, so a failed
        ' property set does not stop the walk.
        On Error Resume Next
        ' Late binding ignores case, so this reaches the same member as Children in the other
        ' helpers.
        cnChildren = cnBMs.children
        If Err.Number <> 0 Then
            Err.Clear()
        Else
            ' The index is a Short, so the child list cannot go past index 32767.
            For lngItem = 0 To UBound(cnChildren)
                ' A blank or whitespace-only name matches every bookmark.
                If Trim(strBookmark) = "" Then
                    cnChildren(lngItem).color = varColor
                    globalBMNumberClr = globalBMNumberClr + 1
                    ' Exit For ends only this level's list and skips descending into the matched
                    ' bookmark. The parent level's loop carries on with its next sibling.
                    If Not blnSearchAll Then Exit For
                Else
                    If blnWholeWord Then
                        ' Binary compares case-sensitively and Text ignores case. Whole word here
                        ' means the entire name must be equal.
                        If VB.StrComp(cnChildren(lngItem).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) = 0 Then
                            cnChildren(lngItem).color = varColor
                            globalBMNumberClr = globalBMNumberClr + 1
                            If Not blnSearchAll Then Exit For
                        End If
                    Else
                        ' InStr gives the 1-based position or 0, and any nonzero value counts as a
                        ' match, so "Sales" matches "Q1 Sales Total".
                        If InStr(1, cnChildren(lngItem).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) Then
                            cnChildren(lngItem).color = varColor
                            globalBMNumberClr = globalBMNumberClr + 1
                            If Not blnSearchAll Then Exit For
                        End If
                    End If
                End If
ContCont:


                ' Assigned, not added, because the child call returns the running total, which
                ' already includes this level's changes, and then zeroes the field.
                globalBMNumberClr = SetBookMrkClr(cnChildren(lngItem), varColor, strBookmark, blnCaseSensitive, blnWholeWord, blnSearchAll)


            Next
        End If

        SetBookMrkClr = globalBMNumberClr
        ' Leaves the field at 0 for the next top-level call. A recursive caller gets the value
        ' back through the return.
        globalBMNumberClr = 0

    End Function

    Dim globalBMNumberRenm As Integer


    ''' <summary>
    ''' The optional defaults are what the shorter SetBookmarkName overloads rely on.
    ''' </summary>
    Private Function SetBookMrkNm(ByRef cnBMs As Object, ByRef strName As String, Optional ByRef strBookmark As String = "", Optional ByRef blnCaseSensitive As Boolean = False, Optional ByRef blnWholeWord As Boolean = False, Optional ByRef blnSearchAll As Boolean = False) As Integer

        Dim lngItem As Short

        Dim cnChildren As Object

        On Error Resume Next
        cnChildren = cnBMs.Children
        If Err.Number <> 0 Then
            Err.Clear()
        Else
            For lngItem = 0 To UBound(cnChildren)
                If Trim(strBookmark) = "" Then
                    cnChildren(lngItem).Name = strName
                    globalBMNumberRenm += 1
                    If Not blnSearchAll Then
                        Exit For
                    Else
                        ' The label is the next statement, so this is the same as falling through
                        ' to the recursion.
                        GoTo ContRen
                    End If
                Else
                    If blnWholeWord Then
                        If VB.StrComp(cnChildren(lngItem).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) = 0 Then
                            cnChildren(lngItem).Name = strName
                            globalBMNumberRenm += 1
                            If Not blnSearchAll Then Exit For
                        End If
                    Else
                        If InStr(1, cnChildren(lngItem).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) Then
                            cnChildren(lngItem).Name = strName
                            globalBMNumberRenm += 1
                            If Not blnSearchAll Then Exit For
                        End If
                    End If
                End If


ContRen:


                ' Same running-count hand-off as in SetBookMrkClr.
                globalBMNumberRenm = SetBookMrkNm(cnChildren(lngItem), strName, strBookmark, blnCaseSensitive, blnWholeWord, blnSearchAll)


            Next
        End If
        SetBookMrkNm = globalBMNumberRenm
        globalBMNumberRenm = 0

    End Function

    Dim globalBMNumberStyle As Integer
    Private Function SetBookMrkStyle(ByRef cnBMs As Object, ByVal lngStyle As Short, Optional ByRef strBookmark As String = "", Optional ByRef blnCaseSensitive As Boolean = False, Optional ByRef blnWholeWord As Boolean = False, Optional ByRef blnSearchAll As Boolean = False) As Integer

        Dim lngItem As Short

        Dim cnChildren As Object

        On Error Resume Next
        cnChildren = cnBMs.Children
        If Err.Number <> 0 Then
            Err.Clear()
        Else
            For lngItem = 0 To UBound(cnChildren)
                If Trim(strBookmark) = "" Then

                    cnChildren(lngItem).Style = lngStyle
                    globalBMNumberStyle = globalBMNumberStyle + 1
                    If Not blnSearchAll Then
                        Exit For
                    Else
                        GoTo ContSt
                    End If
                Else
                    If blnWholeWord Then
                        If VB.StrComp(cnChildren(lngItem).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) = 0 Then

                            cnChildren(lngItem).Style = lngStyle
                            globalBMNumberStyle = globalBMNumberStyle + 1
                            If Not blnSearchAll Then Exit For
                        End If
                    Else
                        If InStr(1, cnChildren(lngItem).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) Then

                            cnChildren(lngItem).Style = lngStyle
                            globalBMNumberStyle = globalBMNumberStyle + 1
                            If Not blnSearchAll Then Exit For
                        End If
                    End If
                End If

ContSt:

                ' Same running-count hand-off as in SetBookMrkClr.
                globalBMNumberStyle = SetBookMrkStyle(cnChildren(lngItem), lngStyle, strBookmark, blnCaseSensitive, blnWholeWord, blnSearchAll)


            Next
        End If
        SetBookMrkStyle = globalBMNumberStyle
        globalBMNumberStyle = 0

    End Function

End Class
