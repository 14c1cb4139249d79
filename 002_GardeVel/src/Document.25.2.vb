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

    Public Sub ResetFormFields()
        jso.resetForm()
    End Sub
    Public Sub SaveAs(ByVal strPath As String, ByVal lngFileType As PDFFileType)
        ' PDF output omits the file-type argument. Other types are mapped through GetFileType
        ' first.
        If lngFileType = PDFFileType.pdoPDF Then
            jso.SaveAs(strPath)
        Else
            jso.SaveAs(strPath, GetFileType(CInt(lngFileType)))
        End If
    End Sub
    Public ReadOnly Property SecurityHandler() As String
        Get
            SecurityHandler = jso.SecurityHandler()
        End Get
    End Property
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
End Class
