Partial Public Class Document


#Region " Methods "
    Public Sub PrintDocument(ByVal blnShowWindow As Boolean, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnSilent As Boolean, ByVal blnShrinkToFit As Boolean, ByVal blnPrintAsImage As Boolean, ByVal blnReverse As Boolean, ByVal blnAnnotations As Boolean)
        ' Page numbers arrive 1-based and are converted to 0-based. A start of 0 or less is passed
        ' through unchanged. An end of 0 or less means the last page (NumPages - 1). For example,
        ' pages 2 to 5 are sent as 1 to 4.
        jso.Print(blnShowWindow, IIf(lngStartPage > 0, lngStartPage - 1, lngStartPage), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnSilent, blnShrinkToFit, blnPrintAsImage, blnReverse, blnAnnotations)
    End Sub

#End Region

#Region " Properties "
    Public ReadOnly Property Producer() As String
        Get
            Return jso.Producer()
        End Get
    End Property
#End Region

#Region " RemoveAnnotations "
#End Region

#Region " RemoveBookmark "
    Public Function RemoveBookmark(ByVal strBookmark As String) As Integer
        On Error GoTo ErrorHandler
        Dim objBookmark As Object = jso.BookMarkRoot
        Return RemoveBookmarkItems(objBookmark, strBookmark, False, False, False)
ErrorHandler:
        RemoveBookmark = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    Public Function RemoveBookmark(ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWord As Boolean, ByVal blnSearchAll As Boolean) As Integer
        On Error GoTo ErrorHandler
        Dim objBookmark As Object = jso.BookMarkRoot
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
            On Error GoTo ErrorHandler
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
        Exit Function
ErrorHandler:
        lngCount = 0
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function
#End Region

#Region " RemoveDataObject "
    Public Sub RemoveDataObject(ByVal strName As String)
        jso.RemoveDataObject(strName)
    End Sub
#End Region

#Region " RemoveField "
    Public Sub RemoveField(ByVal strName As String)
        jso.RemoveField(strName)
    End Sub
#End Region

#Region " RemoveIcon "
    Public Sub RemoveIcon(ByVal strName As String)
        jso.RemoveIcon(strName)
    End Sub
#End Region

#Region " RemoveScript "
    Public Sub RemoveScript(ByVal strName As String)
        jso.RemoveScript(strName)
    End Sub
#End Region

#Region " RemoveTemplate "
    Public Sub RemoveTemplate(ByVal strName As String)
        jso.RemoveTemplate(strName)
    End Sub
#End Region

#Region " RemoveThumbnails "
    Public Sub RemoveThumbnails(ByVal lngStartPage As Integer)
        ' A start of 0 or less begins at the first page, and the range always runs to the last
        ' page.
        jso.RemoveThumbnails(IIf(lngStartPage > 0, lngStartPage - 1, 0), jso.NumPages - 1)
    End Sub
#End Region

#Region " RemoveWebLinks "
    Public Function RemoveWebLinks() As Integer
        Dim count As Integer = jso.RemoveWebLinks()
        Return count
    End Function

    Public Function RemoveWebLinks(ByVal lngStartPage As Integer) As Integer
        ' Start page is 1-based; 0 or less means the first page, and the range runs to the last
        ' page.
        Dim count As Integer = jso.RemoveWebLinks(IIf(lngStartPage > 0, lngStartPage - 1, 0), jso.NumPages - 1)
        Return count
    End Function

    Public Function RemoveWebLinks(ByVal lngStartPage As Integer, ByVal lngEndPage As Integer) As Integer
        Dim count As Integer
        If lngStartPage = 0 And lngEndPage = 0 Then
            count = jso.RemoveWebLinks()
        Else
            count = jso.RemoveWebLinks(IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1))
        End If
        Return count
    End Function
#End Region

#Region " ReplacePages "
    Public Sub ReplacePages(ByVal strSourcePDF As String)
        ' Replacement starts at the first page (index 0).
        jso.ReplacePages(0, strSourcePDF)
    End Sub

#End Region

End Class
