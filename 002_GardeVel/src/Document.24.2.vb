Partial Public Class Document


#Region " Methods "
    Public Sub PrintDocument(ByVal blnShowWindow As Boolean, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnSilent As Boolean, ByVal blnShrinkToFit As Boolean, ByVal blnPrintAsImage As Boolean, ByVal blnReverse As Boolean, ByVal blnAnnotations As Boolean)
        ' Page numbers arrive 1-based and are converted to 0-based. A start of 0 or less is passed
        ' through unchanged. An end of 0 or less means the last page (NumPages - 1). For example,
        ' pages 2 to 5 are sent as 1 to 4.
        al.Print(blnShowWindow, IIf(lngStartPage > 0, lngStartPage - 1, lngStartPage), IIf(lngEndPage > 0, lngEndPage - 1, al.NumPages - 1), blnSilent, blnShrinkToFit, blnPrintAsImage, blnReverse, blnAnnotations)
    End Sub

#End Region

#Region " Properties "
    Public ReadOnly Property Producer() As String
        Get
            Return al.Producer()
        End Get
    End Property
#End Region

#Region " RemoveAnnotations "
    Public Function RemoveAnnotations() As Integer
        On Error GoTo ErrorHandler
        al.syncAnnotScan()
        Dim objA As Object = al.getAnnots()
        ' The function's own return value is the loop counter. When the loop completes, it holds
        ' UBound + 1, which is the number of annotations destroyed. With 3 annotations, indices 0
        ' to 2 are destroyed and 3 is returned.
        For RemoveAnnotations = 0 To UBound(objA)
            objA(RemoveAnnotations).destroy()
        Next
    Exit Function
ErrorHandler:
        RemoveAnnotations = -1
        ' The error is raised again with this assembly's name as the source, so the caller gets
        ' the original number and description.
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    Public Function RemoveAnnotations(ByVal lngPage As Integer) As Integer
        On Error GoTo ErrorHandler
        al.syncAnnotScan()
        Dim objA As Object
        ' A page of 0 or less falls back to the annotations of all pages.
        If (lngPage > 0) Then
            objA = al.getAnnots(lngPage - 1)
        Else
            objA = al.getAnnots()
        End If
        For RemoveAnnotations = 0 To UBound(objA)
            objA(RemoveAnnotations).destroy()
        Next
    Exit Function
ErrorHandler:
        RemoveAnnotations = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function
#End Region

#Region " RemoveBookmark "
    Public Function RemoveBookmark() As Integer
        On Error GoTo ErrorHandler
        Dim objBookmark As Object = al.BookMarkRoot
        Return RemoveBookmarkItems(objBookmark, "", False, False, False)
ErrorHandler:
        RemoveBookmark = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    Public Function RemoveBookmark(ByVal strBookmark As String) As Integer
        On Error GoTo ErrorHandler
        Dim objBookmark As Object = al.BookMarkRoot
        Return RemoveBookmarkItems(objBookmark, strBookmark, False, False, False)
ErrorHandler:
        RemoveBookmark = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    Public Function RemoveBookmark(ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean) As Integer
        On Error GoTo ErrorHandler
        Dim objBookmark As Object = al.BookMarkRoot
        Return RemoveBookmarkItems(objBookmark, strBookmark, blnCaseSensitive, False, False)
ErrorHandler:
        RemoveBookmark = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    Public Function RemoveBookmark(ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWord As Boolean) As Integer
        On Error GoTo ErrorHandler
        Dim objBookmark As Object = al.BookMarkRoot
        Return RemoveBookmarkItems(objBookmark, strBookmark, blnCaseSensitive, blnWholeWord, False)
ErrorHandler:
        RemoveBookmark = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    Public Function RemoveBookmark(ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWord As Boolean, ByVal blnSearchAll As Boolean) As Integer
        On Error GoTo ErrorHandler
        Dim objBookmark As Object = al.BookMarkRoot
        Return RemoveBookmarkItems(objBookmark, strBookmark, blnCaseSensitive, blnWholeWord, blnSearchAll)
ErrorHandler:
        RemoveBookmark = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    Private Function RemoveBookmarkItems(ByRef objBookmark As Object, ByRef strBookmark As String, ByRef blnCaseSensitive As Boolean, ByRef blnWholeWord As Boolean, ByRef blnSearchAll As Boolean) As Integer
        Static lngCount As Integer
        ' A node whose Children cannot be read is treated as a leaf, and its error is cleared.
        On Error Resume Next
        Dim Child As Object
        Dim ChildID As Short
        Child = objBookmark.Children
        If Err.Number <> 0 Then
            Err.Clear()
        Else
            For ChildID = 0 To UBound(Child)
                ' A blank or whitespace-only name matches every child, so every bookmark is
                ' removed.
                If Trim(strBookmark) = "" Then
                    Child(ChildID).Remove()
                    lngCount += 1
                Else
                    If blnWholeWord Then
                        If StrComp(Child(ChildID).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) = 0 Then
                            Child(ChildID).Remove()
                            lngCount += 1
                            ' Without blnSearchAll, only the first match at this level is removed.
                            If Not blnSearchAll Then Exit For
                        End If
                    Else
                        ' A nonzero InStr result means the name contains strBookmark as a
                        ' substring.
                        If InStr(1, Child(ChildID).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) Then
                            Child(ChildID).Remove()
                            lngCount += 1
                            If Not blnSearchAll Then Exit For
                        End If
                    End If
                End If
                ' The inner call zeroes the shared counter before it returns, so its returned
                ' running total has to be stored back here.
                lngCount = RemoveBookmarkItems(Child(ChildID), strBookmark, blnCaseSensitive, blnWholeWord, blnSearchAll)
            Next ChildID
        End If
        RemoveBookmarkItems = lngCount : lngCount = 0
    End Function
#End Region

#Region " RemoveDataObject "
    Public Sub RemoveDataObject(ByVal strName As String)
        al.RemoveDataObject(strName)
    End Sub
#End Region

#Region " RemoveField "
    Public Sub RemoveField(ByVal strName As String)
        al.RemoveField(strName)
    End Sub
#End Region

#Region " RemoveIcon "
    Public Sub RemoveIcon(ByVal strName As String)
        al.RemoveIcon(strName)
    End Sub
#End Region

#Region " RemoveScript "
    Public Sub RemoveScript(ByVal strName As String)
        al.RemoveScript(strName)
    End Sub
#End Region

#Region " RemoveTemplate "
    Public Sub RemoveTemplate(ByVal strName As String)
        al.RemoveTemplate(strName)
    End Sub
#End Region

#Region " RemoveThumbnails "
    Public Sub RemoveThumbnails()
        al.RemoveThumbnails()
    End Sub
    Public Sub RemoveThumbnails(ByVal lngStartPage As Integer)
        ' A start of 0 or less begins at the first page, and the range always runs to the last
        ' page.
        al.RemoveThumbnails(IIf(lngStartPage > 0, lngStartPage - 1, 0), al.NumPages - 1)
    End Sub
    Public Sub RemoveThumbnails(ByVal lngStartPage As Integer, ByVal lngEndPage As Integer)
        ' When both pages are 0, the call without a range is used for the whole document.
        If lngStartPage = 0 And lngEndPage = 0 Then
            al.RemoveThumbnails()
        Else
            al.RemoveThumbnails(IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, al.NumPages - 1))
        End If
    End Sub
#End Region

#Region " RemoveWebLinks "
    Public Function RemoveWebLinks() As Integer
        Dim count As Integer = al.RemoveWebLinks()
        Return count
    End Function

    Public Function RemoveWebLinks(ByVal lngStartPage As Integer) As Integer
        ' Start page is 1-based; 0 or less means the first page, and the range runs to the last
        ' page.
        Dim count As Integer = al.RemoveWebLinks(IIf(lngStartPage > 0, lngStartPage - 1, 0), al.NumPages - 1)
        Return count
    End Function

    Public Function RemoveWebLinks(ByVal lngStartPage As Integer, ByVal lngEndPage As Integer) As Integer
        Dim count As Integer
        If lngStartPage = 0 And lngEndPage = 0 Then
            count = al.RemoveWebLinks()
        Else
            count = al.RemoveWebLinks(IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, al.NumPages - 1))
        End If
        Return count
    End Function
#End Region

#Region " ReplacePages "
    Public Sub ReplacePages(ByVal strSourcePDF As String)
        ' Replacement starts at the first page (index 0).
        al.ReplacePages(0, strSourcePDF)
    End Sub

    Public Sub ReplacePages(ByVal strSourcePDF As String, ByVal lngReplaceStartPage As Integer)
        ' Converts to 0-based; a value of 0 or less is passed through unchanged.
        If lngReplaceStartPage > 0 Then lngReplaceStartPage -= 1
        al.ReplacePages(lngReplaceStartPage, strSourcePDF)
    End Sub
#End Region

End Class
