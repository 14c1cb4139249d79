' Builds a nested bookmark tree under the bookmark root of the object held in jso, using a
' two-column array where column 0 holds the title, whose leading spaces give its depth, and column
' 1 holds the bookmark action. It also reads a delimited text file into a two-dimensional array.
' The bookmark routine walks the rows in order and carries the current parent and the next child
' index k from row to row, looking one row ahead to decide whether to step down or climb back up.
' The file routine reads the file twice: first to size the array, then to fill it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports System.Reflection
Partial Public Class Document
	
    ''' <summary>
    ''' Returns the number of bookmarks created. Each row becomes one bookmark, in array order, with
    ''' its title left-trimmed; when blnExpand is False, Open = False is set on the parent each new
    ''' bookmark is added under.
    ''' </summary>
    Public Function CreateBookmarksFromArray3(ByVal varArray As System.Array, ByVal blnExpand As Boolean) As Integer
        On Error GoTo ErrorHandler
        'Purpose: Create bookmarks divisions based on a 2 dimensional Array
        '         See notes in CreateBookmarksFromArray function.
        Dim ObjLastNonDescendent As Object 'Bookmark    'The most recently entered bookmark (whether descendant or not)
        Dim i As Short 'index for varArray (Loop counter)
        Dim k As Short 'index for levels leading spaces array
        Dim M As Integer 'Bookmark Counter
        'Set root from which IP bookmarks will be created
        ObjLastNonDescendent = jso.BookMarkRoot

        'MaxLevel
        Dim objChildren As Object
        Dim maxLevel As Short
        Dim NextLevel, CurrentLevel As Short
        Dim stkParentLevels As New Stack(Of Short)

        ' Stops one row short because each pass reads row i + 1 to place the next bookmark; the
        ' last row is added after the loop, where i already equals the upper bound.
        For i = 0 To UBound(varArray, 1) - 1
            'Create bookmark in IpDummyDoc
            ObjLastNonDescendent.createChild(LTrim(CType(varArray(i, 0), String)), varArray(i, 1), k)

            'If true don't collapse bookmark.  False, collapse bookmark
            If Not blnExpand Then ObjLastNonDescendent.Open = False

            'Increment the nest level, k, to prepare for any children the current
            'bookmark may be awarded.
            k = CShort(k + 1)

            'Increment the bookmark counter, M, to count bookmarks created.
            M = M + 1

            'If the next bookmark is indented deeper than the current bookmark
            'then it becomes a child of the current bookmark.
            If CountLeadingSpaces(varArray(i + 1, 0)) > CountLeadingSpaces(varArray(i, 0)) Then
                'Get the children of the root; -1 because Children array is zero based.
                objChildren = ObjLastNonDescendent.Children
                ' A deeper next row always descends exactly one level, to the child just created,
                ' however many spaces deeper it is.
                maxLevel = UBound(objChildren)

                'Set root to the most recently created bookmark
                ObjLastNonDescendent = objChildren(maxLevel)
                stkParentLevels.Push(CountLeadingSpaces(varArray(i, 0)))

                'Since root has changed reset the child count (k)
                k = 0

            End If

            'Determine buried bookmark level
            NextLevel = CountLeadingSpaces(varArray(i + 1, 0))

            CurrentLevel = CountLeadingSpaces(varArray(i, 0))


            'This sub routine backs up on the bookmark hierarchy when it is determined
            'that the next bookmark is lower in rank (has less indents) than the current
            'bookmark.
            If NextLevel < CurrentLevel Then
                'First get back to root of next ancestory.
                Do Until stkParentLevels.Count = 0 OrElse NextLevel > stkParentLevels.Peek()
                    'Set root to next bookmark's parent (ancestor)
                    ObjLastNonDescendent = ObjLastNonDescendent.Parent
                    'Now that an ancestor has risen to the root reassign k so next bookmark
                    'will be made the next child.
                    k = CShort(UBound(ObjLastNonDescendent.Children) + 1)
                    ' Each pass leaves one parent indented at least as far as the next row,
                    ' and k becomes the parent's child count so the next
                    ' bookmark is appended. Example: titles A, " B", " C", D have levels 0, 1, 1,
                    ' 0; after C the parent climbs from A to the root, k becomes 1, and D becomes
                    ' the root's second child.
                    stkParentLevels.Pop()
                Loop
            End If
        Next

        'Process final bookmark in the array
        'Create bookmark in IpDummyDoc
        ObjLastNonDescendent.createChild(LTrim(CType(varArray(i, 0), String)), varArray(i, 1), k)
        'If true don't collapse bookmark.  False, collapse bookmark
        If Not blnExpand Then ObjLastNonDescendent.Open = False

        ' Counts every row, so on success M equals the number of rows in varArray.
        M = M + 1
        ObjLastNonDescendent = Nothing

        CreateBookmarksFromArray3 = M
        Exit Function
' Sets -1 and then re-raises the error with this assembly's name as the source, so callers receive
' the error rather than the -1.
ErrorHandler:
        CreateBookmarksFromArray3 = -1
        Err.Raise(Err.Number, Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function
    ''' <summary>
    ''' Checks only the first character: True when its code is 48 to 57, the digits 0 to 9, so
    ''' letters give False; an empty string makes Asc raise an error.
    ''' </summary>
    Private Function IsAlphaNumeric(ByRef s As String) As Boolean
        Select Case Asc(s)
            Case 48 To 57
                IsAlphaNumeric = True
            Case Else
                IsAlphaNumeric = False
        End Select
    End Function
End Class
