' Automates one open PDF through late-bound calls: saves go through m_objDoc with the stored path
' m_strPDF, and every other operation is forwarded to the jso object. The public overloads take
' 1-based page numbers and convert them to the 0-based indexes they pass on, where 0 stands for
' the first or last page. Bookmark removal walks the bookmark tree recursively in RemoveBookmarks,
' which keeps a shared counter e that is zeroed as each call returns.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBA = Microsoft.VisualBasic.Compatibility

Partial Public Class Document
    ''' <summary>
    ''' Running count of removed bookmarks, shared by RemoveBookmarks and its recursive calls and
    ''' reset to 0 whenever one of them returns, so each public call starts counting from zero.
    ''' </summary>
    Private e As Integer
	Public Function RemoveBookmark() As Integer
        'Removes all bookmarks
        On Error GoTo VError
        ' An empty search text makes RemoveBookmarks delete every bookmark at every level.
        Return RemoveBookmarks(jso.BookMarkRoot, "")
VError:
        RemoveBookmark = -1
        ' On failure, re-raises the error with the same number and description, giving this
        ' assembly's name as its source.
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function
    Public Function RemoveBookmark(ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean) As Integer
        'removes all bookmarks where strBookmark is contained in their title based on case sensitivity
        On Error GoTo VError
        ' Matching is by containment, using a binary comparison when case sensitive and a text
        ' comparison otherwise.
        Return RemoveBookmarks(jso.BookMarkRoot, strBookmark, blnCaseSensitive)
VError:
        RemoveBookmark = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function
    Public Function RemoveBookmark(ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWord As Boolean) As Integer
        'removes all bookmarks exactly matching strBookmark, honoring case sensitive parameter
        On Error GoTo VError
        ' A whole-word match requires the entire title to equal strBookmark; without blnSearchAll,
        ' scanning a level stops at its first match.
        Return RemoveBookmarks(jso.BookMarkRoot, strBookmark, blnCaseSensitive, blnWholeWord)
VError:
        RemoveBookmark = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function
    ''' <summary>
    ''' Removes matching children of bkm, then recurses into each child that is still being scanned,
    ''' and returns the running total held in e.
    ''' </summary>
    Private Function RemoveBookmarks(ByRef bkm As Object, ByRef strBookmark As String, Optional ByRef blnCaseSensitive As Boolean = False, Optional ByRef blnWholeWord As Boolean = False, Optional ByRef blnSearchAll As Boolean = False) As Integer
        ' Any failing late-bound call on a bookmark is skipped and the loop continues.
        On Error Resume Next
        Dim bkms As Object
        Dim i As Short
        bkms = bkm.Children
        ' A bookmark whose Children cannot be read is treated as a leaf; clearing the error keeps
        ' it from affecting later checks.
        If Err.Number <> 0 Then
            Call Err.Clear()
        Else
            ' The children are read once before the loop, so removing one does not shift the
            ' indexes still to be visited.
            For i = 0 To UBound(bkms)
                ' A blank or whitespace-only search text matches every title.
                If Trim(strBookmark) = "" Then
                    'delete all
                    bkms(i).Remove()
                    e = e + 1
                ElseIf blnWholeWord Then
                    'delete matches
                    If StrComp(bkms(i).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) = 0 Then
                        'remove this bookmark
                        bkms(i).Remove()
                        e = e + 1
                        ' Exit For ends only this level's loop and skips the recursion into the
                        ' match; the caller's loop goes on to the next sibling.
                        If Not blnSearchAll Then
                            Exit For
                        End If
                    End If
                Else
                    'delete any label where strBookmark is contained in the label
                    If InStr(1, bkms(i).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) Then
                        ' InStr returns the position of the first occurrence, or 0 when absent,
                        ' and a non-zero value counts as True; "Chapter 1" contains "apt" at
                        ' position 3.
                        bkms(i).Remove()
                        e = e + 1
                        If Not blnSearchAll Then Exit For
                    End If
                End If
                'recurse to process children bookmarks of bkms(i)
                e = RemoveBookmarks(bkms(i), strBookmark, blnCaseSensitive, blnWholeWord, blnSearchAll)
            Next
        End If
        ' Example: with e = 2 before a recursive call, the child removes one bookmark and sets e
        ' to 3, returns 3 and zeroes e, and the parent then assigns e = 3, so the count survives
        ' the zeroing.
        RemoveBookmarks = e
        e = 0
    End Function
    Public Sub RemoveThumbnails()
        'removes all thumbnails
        jso.RemoveThumbnails()
    End Sub
    Public Sub RemoveThumbnails(ByVal lngStartPage As Integer, ByVal lngEndPage As Integer)
        'removes all thumbnails from lngStartPage to lngEndPage
        If lngStartPage = 0 And lngEndPage = 0 Then
            jso.RemoveThumbnails()
        Else
            ' An end of 0 or less means the last page; (3,5) becomes (2,4) and (0,4) becomes
            ' (0,3).
            jso.RemoveThumbnails(IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1))
        End If
    End Sub
    Public Sub ReplacePages(ByVal strSourcePDF As String, ByVal lngReplaceStartPage As Integer)
        'replaces the page in the calling pdf specified.  by lngReplaceStartPage with the contents of strSourcePDF
        If lngReplaceStartPage > 0 Then
            lngReplaceStartPage = lngReplaceStartPage - 1
        End If
        jso.ReplacePages(lngReplaceStartPage, strSourcePDF)
    End Sub
    Public Sub ReplacePages(ByVal strSourcePDF As String, ByVal lngReplaceStartPage As Integer, ByVal lngStartPage As Integer)
        'replaces the page range specified in the calling pdf (lngReplaceStartPage to the end of the calling document) with the contents of strSourcePDF
        If lngReplaceStartPage > 0 Then
            lngReplaceStartPage = lngReplaceStartPage - 1
        End If
        ' A source start of 0 leaves that argument out, so the application uses its own default.
        If lngStartPage = 0 Then
            jso.ReplacePages(lngReplaceStartPage, strSourcePDF)
        Else
            jso.ReplacePages(lngReplaceStartPage, strSourcePDF, lngStartPage - 1)
        End If
    End Sub
    Public Sub ReplacePages(ByVal strSourcePDF As String, ByVal lngReplaceStartPage As Integer, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer)
        'replaces the page range specified in the calling pdf (lngReplaceStartPage to lngReplaceStartPage + (lngEndPage-lngStartPage)) with the contents of strSourcePDF
        If lngReplaceStartPage > 0 Then
            lngReplaceStartPage = lngReplaceStartPage - 1
        End If
        If lngStartPage = 0 And lngEndPage = 0 Then
            jso.ReplacePages(lngReplaceStartPage, strSourcePDF)
        ElseIf lngStartPage = 0 Then
            ' The empty argument slot omits the source start page while still passing the end
            ' page.
            jso.ReplacePages(lngReplaceStartPage, strSourcePDF, , lngEndPage - 1)
        ElseIf lngEndPage = 0 Then
            jso.ReplacePages(lngReplaceStartPage, strSourcePDF, lngStartPage - 1)
        Else
            ' Example: ("x.pdf", 5, 2, 4) becomes ReplacePages(4, "x.pdf", 1, 3).
            jso.ReplacePages(lngReplaceStartPage, strSourcePDF, lngStartPage - 1, lngEndPage - 1)
        End If
    End Sub
    Public Sub ResetFormFields(ByVal varFields As System.Array)
        ' IsArray is False when Nothing is passed, so Nothing resets every field.
        If IsArray(varFields) Then
            jso.resetForm(varFields)
        Else
            jso.resetForm()
        End If
    End Sub
    Public Sub Save(ByVal lngSave As SaveType)
        ' Any value outside 0 to 1 falls back to pdoSaveChangesOnly.
        If lngSave < 0 Or lngSave > 1 Then
            lngSave = SaveType.pdoSaveChangesOnly
        End If
        m_objDoc.Save(lngSave, m_strPDF)
    End Sub
    Public Sub Save(ByVal lngSave As SaveType, ByVal strPDF As String)
        Dim strReturnFile As String
        If lngSave < 0 Or lngSave > 1 Then
            lngSave = SaveType.pdoSaveChangesOnly
        End If
        ' A blank or whitespace-only path falls back to m_strPDF.
        If Trim(strPDF) = "" Then
            strReturnFile = m_strPDF
        Else
            strReturnFile = strPDF
        End If
        m_objDoc.Save(lngSave, strReturnFile)
    End Sub
    Public Sub SaveAs(ByVal strPath As String)
        ' Goes through jso rather than m_objDoc and leaves m_strPDF unchanged, so a later Save
        ' still writes to the old path.
        jso.SaveAs(strPath)
    End Sub
End Class
