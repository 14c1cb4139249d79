' Turns the rows of a two-dimensional array into a nested Acrobat bookmark tree, using the
' late-bound JavaScript object in jso, which must be set before either method runs. Both methods
' walk the rows in order and keep a current parent bookmark and an insertion index. Each bookmark
' gets a small JavaScript action that sets the page and can also scroll. A look-ahead at the next
' row then moves down into the new bookmark or back up through Parent. Option Strict Off lets
' these late-bound calls compile.
Option Strict Off
Option Explicit On

Partial Public Class Document

    '------------------------------------------------------------------
    ' Method Name: CreateBookmarksFromArray
    ' Input Parameters: Pass an array containing the following columns
    '       (1) bookmark text, (2) bookmark level, (3) page number,
    '       (4) scroll x, (5) scroll y
    '       Also make sure the data is sorted according to the page number
    '       blnExpand=False to collapse bookmarks
    ' Output Parameters: The number of bootmarks created will be returned
    '       A return value of -1 signifies an error
    ' Details: For the create child function you need to pass
    '   (1) bookmark name
    '   (2) javascript to put on the bookmark (this is executed when the user clicks
    '       the bookmark
    '   (3) Index to place the bookmark at (important for bookmarks to be in sorted order)
    '------------------------------------------------------------------
    Public Function CreateBookmarksFromArray(ByVal varArray As System.Array, ByVal blnExpand As Boolean) As Integer
        On Error GoTo FndBkMk_Err

        Dim varBookmark As Object
        Dim varBkMkChildren As Object
        Dim intCount As Integer
        Dim intPageNumCurr As Short
        Dim intLastPagePrint As Short
        Dim intCounter As Short
        Dim intIdxNum As Short
        Dim intArrRow As Short
        Dim intArrCols As Short
        Dim stkParentLevels As New Stack(Of Short)

        ' Get the bookmark root
        varBookmark = jso.BookMarkRoot
        ' UBound of dimension 2 is the last column index, so 4 means five columns with scroll x
        ' and y. Any other width creates bookmarks that only set the page.
        intArrCols = UBound(varArray, 2) ' Get # Columns in the Array

        ' The loop stops one row short because each pass reads row intArrRow + 1 to decide where
        ' the next bookmark goes. The last row is handled after the loop.
        For intArrRow = 0 To UBound(varArray) - 1
            ' Note here you can use (bksearch()) of findProgramaticIndex to find the index instead
            '  but on the initial PDF creation, it is always sorted so we use intIdxNum to find
            '  the next program index
            If intArrCols = 4 Then
                ' Acrobat's pageNum is zero-based, so page 1 in the table becomes this.pageNum =
                ' 0. intIdxNum puts the child after the siblings already created under the current
                ' parent.
                varBookmark.createChild(varArray(intArrRow, 0), "this.pageNum = " & CStr(varArray(intArrRow, 2) - 1) & ";this.scroll(" & CStr(varArray(intArrRow, 3)) & ", " & CStr(varArray(intArrRow, 4)) & ");", intIdxNum)
            Else
                varBookmark.createChild(varArray(intArrRow, 0), "this.pageNum = " & CStr(varArray(intArrRow, 2) - 1) & ";", intIdxNum)
            End If
            ' This collapses the current parent, which is the node the bookmark was added to, not
            ' the new bookmark.
            If Not blnExpand Then varBookmark.Open = False
            intCount = intCount + 1 ' our return value
            intIdxNum = intIdxNum + 1 ' increment for the next bookmark
            ' If the next row is deeper, the code descends into the last child of the current
            ' parent, which is the one just created while indices run in order. Only one level is
            ' entered, even if the level jumps by two or more.
            If varArray(intArrRow + 1, 1) > varArray(intArrRow, 1) Then
                varBkMkChildren = varBookmark.Children
                intCounter = UBound(varBkMkChildren) ' -1 for the array
                varBookmark = varBkMkChildren(intCounter)
                stkParentLevels.Push(varArray(intArrRow, 1))
                intIdxNum = 0 ' doing a bookmark child so start at 0
            End If
            ' If n < n-1 then we need to go out levels
            intPageNumCurr = varArray(intArrRow + 1, 1)
            intLastPagePrint = varArray(intArrRow, 1)
            ' Despite their names, these two variables hold the next and current levels. If the
            ' next row is shallower, the code climbs out of every parent whose level is not less
            ' than that row's. After each climb the index becomes the parent's child count,
            ' so the next bookmark goes after the existing ones. Levels beyond Short range raise
            ' an overflow error.
            If intPageNumCurr < intLastPagePrint Then
                Do While stkParentLevels.Count > 0 AndAlso intPageNumCurr <= stkParentLevels.Peek()
                    varBookmark = varBookmark.Parent
                    intIdxNum = UBound(varBookmark.Children) + 1
                    stkParentLevels.Pop()
                Loop
            End If
        Next intArrRow
        ' Now do the last bookmark which is skipped because of the -1
        If intArrCols = 4 Then
            ' After the loop, intArrRow equals UBound(varArray), the last row. With a single row
            ' the loop never runs and row 0 is created here. An array with no rows fails on this
            ' index.
            varBookmark.createChild(varArray(intArrRow, 0), "this.pageNum = " & CStr(varArray(intArrRow, 2) - 1) & ";this.scroll(" & CStr(varArray(intArrRow, 3)) & ", " & CStr(varArray(intArrRow, 4)) & ");", intIdxNum)
        Else
            varBookmark.createChild(varArray(intArrRow, 0), "this.pageNum = " & CStr(varArray(intArrRow, 2) - 1) & ";", intIdxNum)
        End If
        If Not blnExpand Then varBookmark.Open = False
        intCount = intCount + 1 ' our return value
        ' ALL DONE
        varBookmark = Nothing
        ' The count includes the last row, so it equals the number of rows when no error occurs.
        CreateBookmarksFromArray = intCount
        Exit Function
        ' -+-+- ERROR HANDLER -+-+-'
FndBkMk_Err:
        CreateBookmarksFromArray = -1
        ' Rethrows the original error number and description with the executing assembly's name as
        ' the source, so the caller receives the failure as an exception.
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, Err.Description)
    End Function
    '------------------------------------------------------------------
    ' Method Name: CreateBookmarksFromArray2
    ' Input Parameters: Pass an array containing the following columns
    '       (1) bookmark text (containing leading spaces to show hierarchy),
    '       (2) page number, (3) scroll x, (4) scroll y
    '       Also make sure the data is sorted according to the page number
    '       Bookmarks are collapsed
    ' Output Parameters: The number of bootmarks created will be returned
    '       A return value of -1 signifies an error
    ' Details: For the create child function you need to pass
    '   (1) bookmark name
    '   (2) javascript to put on the bookmark (this is executed when the user clicks
    '       the bookmark
    '   (3) Index to place the bookmark at (important for bookmarks to be in sorted order)
    '------------------------------------------------------------------
    Public Function CreateBookmarksFromArray2(ByVal varArray As Object) As Integer
        On Error GoTo FndBkMk_Err

        Dim varBookmark As Object
        Dim varBkMkChildren As Object
        Dim intCount As Integer
        Dim intPageNumCurr As Short
        Dim intLastPagePrint As Short
        Dim intCounter As Short
        Dim intIdxNum As Short
        Dim intArrRow As Short
        Dim intArrCols As Short
        Dim stkParentLevels As New Stack(Of Short)
        ' Get the bookmark root
        varBookmark = jso.BookMarkRoot
        ' Here 3 means four columns with scroll x and y. Titles are passed through LTrim before
        ' use, so the indentation that marks depth never appears in the bookmark text.
        intArrCols = UBound(varArray, 2) ' Get # Columns in the Array

        For intArrRow = 0 To UBound(varArray) - 1
            ' Note here you can use (bksearch()) of findProgramaticIndex to find the index instead
            '  but on the initial PDF creation, it is always sorted so we use intIdxNum to find
            '  the next program index
            If intArrCols = 3 Then
                varBookmark.createChild(LTrim(CStr(varArray(intArrRow, 0))), "this.pageNum = " & CStr(varArray(intArrRow, 1) - 1) & ";this.scroll(" & CStr(varArray(intArrRow, 2)) & ", " & CStr(varArray(intArrRow, 3)) & ");", intIdxNum)
            Else
                varBookmark.createChild(LTrim(CStr(varArray(intArrRow, 0))), "this.pageNum = " & CStr(varArray(intArrRow, 1) - 1) & ";", intIdxNum)
            End If
            ' This always collapses the current parent, since this method has no expand option.
            varBookmark.Open = False
            intIdxNum = intIdxNum + 1
            intCount = intCount + 1 ' our return value
            ' here we need to see if the current line count is greater than the previous line count
            '  if so then the we add a child bookmark and have to reset the index
            If CountLeadingSpaces(varArray(intArrRow + 1, 0)) > CountLeadingSpaces(varArray(intArrRow, 0)) Then 'Bookmark is to go in deeper
                ' Depth is the CountLeadingSpaces value of each row's untrimmed title. As in
                ' CreateBookmarksFromArray, only one level is entered per step.
                varBkMkChildren = varBookmark.Children
                intCounter = UBound(varBkMkChildren) ' -1 for the array
                varBookmark = varBkMkChildren(intCounter)
                stkParentLevels.Push(CountLeadingSpaces(varArray(intArrRow, 0)))
                intIdxNum = 0 ' doing a bookmark child so start at 0
            End If
            ' Now we need to count up the leading spaces in both lines and either
            '   set the index where to place the next bookmark based on the current
            '   line count
            intPageNumCurr = CountLeadingSpaces(varArray(intArrRow + 1, 0))
            intLastPagePrint = CountLeadingSpaces(varArray(intArrRow, 0))
            ' The climb leaves every parent indented at least as far as the next row, so a level
            ' may be any number of spaces wide.
            If intPageNumCurr < intLastPagePrint Then
                ' This means move back out a level
                Do While stkParentLevels.Count > 0 AndAlso intPageNumCurr <= stkParentLevels.Peek()
                    varBookmark = varBookmark.Parent
                    intIdxNum = UBound(varBookmark.Children) + 1
                    stkParentLevels.Pop()
                Loop
            End If
        Next intArrRow
        ' Now do the last bookmark which is skipped because of the -1
        If intArrCols = 3 Then
            ' The last row is created under whatever parent the final look-ahead left current.
            varBookmark.createChild(LTrim(CStr(varArray(intArrRow, 0))), "this.pageNum = " & CStr(varArray(intArrRow, 1) - 1) & ";this.scroll(" & CStr(varArray(intArrRow, 2)) & ", " & CStr(varArray(intArrRow, 3)) & ");", intIdxNum)
        Else
            varBookmark.createChild(LTrim(CStr(varArray(intArrRow, 0))), "this.pageNum = " & CStr(varArray(intArrRow, 1) - 1) & ";", intIdxNum)
        End If
        varBookmark.Open = False
        intCount = intCount + 1 ' our return value
        ' ALL DONE
        varBookmark = Nothing
        CreateBookmarksFromArray2 = intCount
        Exit Function
        ' -+-+- ERROR HANDLER -+-+-'
FndBkMk_Err:
        CreateBookmarksFromArray2 = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, Err.Description)
    End Function

End Class
