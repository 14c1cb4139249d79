Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic


Partial Public Class Document
	
	Private ak As Object
    Private am As String
    ''' <summary>
    ''' Running match count shared across the recursive ChangeBookmarkAction calls. It is reset to 0
    ''' whenever a call returns.
    ''' </summary>
    Private ar As Integer

    ''' <summary>
    ''' Page numbers are 1-based on input and 0-based for the call. Both 0 and 1 as the replace
    ''' start mean the first page, and page 3 becomes index 2.
    ''' </summary>
    Public Sub ReplacePages(ByVal strSourcePDF As String, ByVal lngReplaceStartPage As Integer, ByVal lngStartPage As Integer)
        If lngReplaceStartPage > 0 Then lngReplaceStartPage = lngReplaceStartPage - 1
        ' A source start of 0 leaves the argument out, so the call's own default applies.
        If lngStartPage = 0 Then
            al.ReplacePages(lngReplaceStartPage, strSourcePDF)
        Else
            al.ReplacePages(lngReplaceStartPage, strSourcePDF, (lngStartPage - 1))
        End If
    End Sub
    Public Sub ReplacePages(ByVal strSourcePDF As String, ByVal lngReplaceStartPage As Integer, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer)
        If lngReplaceStartPage > 0 Then lngReplaceStartPage = lngReplaceStartPage - 1
        ' A 0 start or end leaves that argument out. Start 2 and end 5 pass indexes 1 and 4.
        If lngStartPage = 0 And lngEndPage = 0 Then
            al.ReplacePages(lngReplaceStartPage, strSourcePDF)
        ElseIf lngStartPage = 0 Then
            al.ReplacePages(lngReplaceStartPage, strSourcePDF, , (lngEndPage - 1))
        ElseIf lngEndPage = 0 Then
            al.ReplacePages(lngReplaceStartPage, strSourcePDF, (lngStartPage - 1))
        Else
            al.ReplacePages(lngReplaceStartPage, strSourcePDF, (lngStartPage - 1), (lngEndPage - 1))
        End If
    End Sub
    Public Sub ResetFormFields()
        al.resetForm()
    End Sub
    ''' <summary>
    ''' Nothing or any non-array value resets every field rather than failing.
    ''' </summary>
    Public Sub ResetFormFields(ByVal varFields As System.Array)
        If VB.IsArray(varFields) Then
            al.resetForm(varFields)
        Else
            al.resetForm()
        End If
    End Sub
    Public Sub Save(ByVal lngSave As SaveType)
        ' Values outside 0..1 quietly fall back to saving changes only instead of raising.
        If lngSave < 0 Or lngSave > 1 Then lngSave = SaveType.pdoSaveChangesOnly
        ak.Save(lngSave, am)
    End Sub
    Public Sub Save(ByVal lngSave As SaveType, ByVal strPDF As String)
        Dim pdf As String
        If lngSave < 0 Or lngSave > 1 Then lngSave = SaveType.pdoSaveChangesOnly
        ' A blank or whitespace-only path saves to the stored path in am.
        If VB.Trim(strPDF) = "" Then
            pdf = am
        Else
            pdf = strPDF
        End If
        ak.Save(lngSave, pdf)
    End Sub
    Public Sub SaveAs(ByVal strPath As String)
        al.SaveAs(strPath)
    End Sub
    Public Sub SaveAs(ByVal strPath As String, ByVal lngFileType As PDFFileType)
        ' PDF output omits the file-type argument. Other types are mapped through GetFileType
        ' first.
        If lngFileType = PDFFileType.pdoPDF Then
            al.SaveAs(strPath)
        Else
            al.SaveAs(strPath, GetFileType(CInt(lngFileType)))
        End If
    End Sub
    Public ReadOnly Property SecurityHandler() As String
        Get
            SecurityHandler = al.SecurityHandler()
        End Get
    End Property
    ''' <summary>
    ''' Returns the number of bookmarks changed. Any error is raised again with this assembly's name
    ''' as its source.
    ''' </summary>
    Public Function SetBookmarkAction(ByVal strAction As String) As Integer
        On Error GoTo HANDLER
        Dim objBookMarks As Object
        objBookMarks = al.BookMarkRoot
        ' Return leaves before the HANDLER label, so the handler runs only when an error occurs.
        Return ChangeBookmarkAction(objBookMarks, strAction, "", False, False, False)
HANDLER:
        SetBookmarkAction = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function
    Public Function SetBookmarkAction(ByVal strAction As String, ByVal strBookmark As String) As Integer
        On Error GoTo HANDLER
        Dim objBookMarks As Object
        objBookMarks = al.BookMarkRoot
        Return ChangeBookmarkAction(objBookMarks, strAction, strBookmark, False, False, False)
HANDLER:
        SetBookmarkAction = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function
    Public Function SetBookmarkAction(ByVal strAction As String, _
                                      ByVal strBookmark As String, _
                                      ByVal blnCaseSensitive As Boolean) As Integer
        On Error GoTo HANDLER
        Dim objBookMarks As Object
        objBookMarks = al.BookMarkRoot
        Return ChangeBookmarkAction(objBookMarks, strAction, strBookmark, blnCaseSensitive, False, False)
HANDLER:
        SetBookmarkAction = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function
    Public Function SetBookmarkAction(ByVal strAction As String, _
                                      ByVal strBookmark As String, _
                                      ByVal blnCaseSensitive As Boolean, _
                                      ByVal blnWholeWord As Boolean) As Integer
        On Error GoTo HANDLER
        Dim objBookMarks As Object
        objBookMarks = al.BookMarkRoot
        Return ChangeBookmarkAction(objBookMarks, strAction, strBookmark, blnCaseSensitive, blnWholeWord, False)
HANDLER:
        SetBookmarkAction = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function
    Public Function SetBookmarkAction(ByVal strAction As String, _
                                      ByVal strBookmark As String, _
                                      ByVal blnCaseSensitive As Boolean, _
                                      ByVal blnWholeWord As Boolean, _
                                      ByVal blnSearchAll As Boolean) As Integer
        On Error GoTo HANDLER
        Dim objBookMarks As Object
        objBookMarks = al.BookMarkRoot
        Return ChangeBookmarkAction(objBookMarks, strAction, strBookmark, blnCaseSensitive, blnWholeWord, blnSearchAll)
HANDLER:
        SetBookmarkAction = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function
    ''' <summary>
    ''' Walks the bookmark tree depth-first. An empty strBookmark matches every bookmark, whole-word
    ''' matching needs the full name to be equal, and otherwise a substring match is enough.
    ''' </summary>
    Private Function ChangeBookmarkAction(ByRef objBookmark As Object, _
                                          ByRef strAction As String, _
                                          ByRef strBookmark As String, _
                                          ByRef blnCaseSensitive As Boolean, _
                                          ByRef blnWholeWord As Boolean, _
                                          ByRef blnSearchAll As Boolean) As Integer
        ' Errors inside the walk are skipped and never reach the public callers' handlers.
        On Error Resume Next
        Dim cc As Object
        Dim x As Short
        cc = objBookmark.Children
        ' A bookmark whose Children cannot be read counts as a leaf. The error is cleared so it
        ' does not spill into the caller's loop.
        If Err.Number Then
            Err.Clear()
        Else
            For x = 0 To UBound(cc)
                If VB.Trim(strBookmark) = "" Then
                    cc(x).SetAction(strAction)
                    ar += 1
                    ' Without blnSearchAll the first match at a level ends that level's loop, and
                    ' the matched bookmark's children are not visited.
                    If Not blnSearchAll Then Exit For
                ElseIf blnWholeWord Then
                    ' blnCaseSensitive chooses binary or text comparison, so "Intro" matches
                    ' "intro" only when it is False.
                    If VB.StrComp(cc(x).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) = 0 Then
                        cc(x).SetAction(strAction)
                        ar += 1
                        If Not blnSearchAll Then Exit For
                    End If
                Else
                    If InStr(1, cc(x).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) Then
                        cc(x).SetAction(strAction)
                        ar += 1
                        If Not blnSearchAll Then Exit For
                    End If
                End If
                ' The running total goes through ar into the child call and comes back as its
                ' return value, because each call resets ar to 0 before returning.
                ar = ChangeBookmarkAction(cc(x), strAction, strBookmark, blnCaseSensitive, blnWholeWord, blnSearchAll)
            Next x
        End If
        ChangeBookmarkAction = ar
        ' Clearing ar means the next top-level call counts from zero.
        ar = 0
    End Function
    ''' <summary>
    ''' Returns -1 when varColor is not an array, including Nothing. Other errors are raised again
    ''' with this assembly's name as the source.
    ''' </summary>
    Public Function SetBookmarkColor(ByVal varColor As System.Array) As Integer
        On Error GoTo HANDLER
        If Not VB.IsArray(varColor) Then
            SetBookmarkColor = -1
            Exit Function
        End If
        Dim objBookMarks As Object
        objBookMarks = al.BookMarkRoot
        Return ChangeBookmarkColor(objBookMarks, varColor, "", False, False, False)
HANDLER:
        SetBookmarkColor = -2
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function
    Public Function SetBookmarkColor(ByVal varColor As System.Array, ByVal strBookmark As String) As Integer
        On Error GoTo HANDLER
        If Not VB.IsArray(varColor) Then
            SetBookmarkColor = -1
            Exit Function
        End If
        Dim objBookMarks As Object
        objBookMarks = al.BookMarkRoot
        Return ChangeBookmarkColor(objBookMarks, varColor, strBookmark, False, False, False)
HANDLER:
        SetBookmarkColor = -2
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function
    Public Function SetBookmarkColor(ByVal varColor As System.Array, _
                                     ByVal strBookmark As String, _
                                     ByVal blnCaseSensitive As Boolean) As Integer
        On Error GoTo HANDLER
        If Not VB.IsArray(varColor) Then
            SetBookmarkColor = -1
            Exit Function
        End If
        Dim objBookMarks As Object
        objBookMarks = al.BookMarkRoot
        Return ChangeBookmarkColor(objBookMarks, varColor, strBookmark, blnCaseSensitive, False, False)
HANDLER:
        SetBookmarkColor = -2
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function
    Public Function SetBookmarkColor(ByVal varColor As System.Array, _
                                     ByVal strBookmark As String, _
                                     ByVal blnCaseSensitive As Boolean, _
                                     ByVal blnWholeWord As Boolean) As Integer
        On Error GoTo HANDLER
        If Not VB.IsArray(varColor) Then
            SetBookmarkColor = -1
            Exit Function
        End If
        Dim objBookMarks As Object
        objBookMarks = al.BookMarkRoot
        Return ChangeBookmarkColor(objBookMarks, varColor, strBookmark, blnCaseSensitive, blnWholeWord, False)
HANDLER:
        SetBookmarkColor = -2
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function
End Class
