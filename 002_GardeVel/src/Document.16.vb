' Reads a PDF's bookmark tree and builds one, and switches form calculation on or off, all through
' the scripting object in jso. GetBookmarks walks the tree from its root with a recursive helper
' that joins the names into one tilde-separated string, then splits that string into an array.
' CreateBookmarksFromArray reads a two-dimensional table row by row and moves its insertion point
' down or up the tree as each row's level changes. Errors in both public functions are re-raised
' with the assembly name as their source.
Imports System.IO, System.Data.OleDb

Partial Public Class Document

#Region " Bookmarks Related Subroutines "


    ''' <summary>
    ''' Pre-order walk: each child's name is appended before its own children, so parents come
    ''' before their descendants. A node whose Children cannot be read ends that branch.
    ''' </summary>
    Private Sub GetAllBookmarks(ByRef bkm As Object, ByRef s As String)
        On Error Resume Next
        Dim i As Integer, bm As Object
        bm = bkm.Children
        If Err.Number <> 0 Then
            Err.Clear()
            Exit Sub
        End If
        For i = 0 To UBound(bm)
            s &= bm(i).Name & "~"
            GetAllBookmarks(bm(i), s)
        Next i
    End Sub

    Function GetBookmarks(ByRef varBookmarks As Array) As Integer
        On Error GoTo Err_GetBookmarks
        Dim s As String, j As Integer, bk As Object
        bk = jso.BookMarkRoot
        GetAllBookmarks(bk, s)
        If Len(s) = 0 Then
            GetBookmarks = 0
            Exit Function
        End If
        ' Drops the trailing tilde before splitting. For A with child B, then C, s is "A~B~C~" and
        ' the function returns 3.
        varBookmarks = Split(Left(s, Len(s) - 1), "~")
        bk = Nothing
        GetBookmarks = UBound(varBookmarks) + 1
        Exit Function
Err_GetBookmarks:
        GetBookmarks = -1
        Err.Raise(Err.Number, Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    Property Calculate() As Boolean
        Get
            Calculate = jso.Calculate
        End Get
        Set(ByVal Value As Boolean)
            jso.Calculate = Value
        End Set
    End Property

    Sub CalculateNow()
        jso.CalculateNow()
    End Sub

    Private Function CountDots(ByRef s As Object) As Short
        Dim i As Short, j As Short
        For i = 1 To Len(s)
            If Mid(s, i, 1) = "." Then j += 1
        Next i
        CountDots = j
    End Function
    Private Function CountSpaces(ByRef s As Object) As Short
        Dim i As Short, j As Short
        For i = 1 To Len(s)
            If Mid(s, i, 1) = " " Then j += 1
        Next i
        CountSpaces = j
    End Function
    ''' <summary>
    ''' Stops at the first non-space, so for "  a b" this gives 2 while CountSpaces gives 3.
    ''' </summary>
    Private Function CountLeadingSpaces(ByRef s As Object) As Short
        Dim i As Short, j As Short
        For i = 1 To Len(s)
            If Mid(s, i, 1) = " " Then
                j += 1
            Else
                Exit For
            End If
        Next i
        CountLeadingSpaces = j
    End Function
    Function CreateBookmarksFromArray(ByVal varArray As Object) As Integer
        On Error GoTo Err_CreateBookmarksFromArray
        Dim rootBM As Object, pbm As Object, i As Short, n As Object, tmp As Short
        Dim j As Short, k As Integer, c As Short, p As Short, idxParent As Integer
        Dim lastCol As Short
        Dim stkParentLevels As New Stack(Of Short)

        rootBM = jso.BookMarkRoot
        ' An upper bound of 4 means the scroll columns 3 and 4 exist. Column 0 holds the title,
        ' column 1 the level and column 2 a one-based page.
        lastCol = UBound(varArray, 2)
        For j = 0 To UBound(varArray, 1) - 1
            If lastCol = 4 Then
                ' Subtraction binds tighter than &, so page 5 gives "this.pageNum = 4;".
                rootBM.createChild(varArray(j, 0), "this.pageNum = " & varArray(j, 2) - 1 & ";this.scroll(" & varArray(j, 3) & ", " & varArray(j, 4) & ");", i)
            Else
                rootBM.createChild(varArray(j, 0), "this.pageNum = " & varArray(j, 2) - 1 & ";", i)
            End If
            rootBM.Open = False
            CreateBookmarksFromArray = CreateBookmarksFromArray + 1
            i = i + 1
            ' Looking one row ahead decides the parent of the next bookmark. That is why the loop
            ' stops one row short and the last row is created after it.
            If varArray(j + 1, 1) > varArray(j, 1) Then
                n = rootBM.Children
                tmp = i - 1
                rootBM = n(tmp)
                stkParentLevels.Push(varArray(j, 1))
                i = 0
            End If
            'account for misformatted array
            p = varArray(j + 1, 1)
            c = varArray(j, 1)
            If p < c Then
                Do While stkParentLevels.Count > 0 AndAlso p <= stkParentLevels.Peek()
                    rootBM = rootBM.Parent
                    ' Leaves each parent at level p or deeper and appends after the existing children.
                    ' For levels 0,1,1,0, the second and third rows go under the first, and the
                    ' fourth goes back to the root at index 1.
                    i = UBound(rootBM.Children) + 1
                    stkParentLevels.Pop()
                Loop
            End If
        Next j
        If lastCol = 4 Then
            rootBM.createChild(varArray(j, 0), "this.pageNum = " & varArray(j, 2) - 1 & ";this.scroll(" & varArray(j, 3) & ", " & varArray(j, 4) & ");", i)
        Else
            rootBM.createChild(varArray(j, 0), "this.pageNum = " & varArray(j, 2) - 1 & ";", i)
        End If
        rootBM.Open = False
        CreateBookmarksFromArray = CreateBookmarksFromArray + 1
        rootBM = Nothing

        Exit Function
Err_CreateBookmarksFromArray:
        CreateBookmarksFromArray = -1
        Err.Raise(Err.Number, Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

#End Region

End Class
