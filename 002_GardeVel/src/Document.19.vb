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
                Do Until NextLevel >= CurrentLevel
                    'Set root to next bookmark's parent (ancestor)
                    ObjLastNonDescendent = ObjLastNonDescendent.Parent
                    'Now that an ancestor has risen to the root reassign k so next bookmark
                    'will be made the next child.
                    k = CShort(UBound(ObjLastNonDescendent.Children) + 1)
                    ' Each pass climbs one parent for one space of difference, so a drop of n
                    ' spaces climbs n levels, and k becomes the parent's child count so the next
                    ' bookmark is appended. Example: titles A, " B", " C", D have levels 0, 1, 1,
                    ' 0; after C the parent climbs from A to the root, k becomes 1, and D becomes
                    ' the root's second child.
                    NextLevel = CShort(NextLevel + 1)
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
    ''' <summary>
    ''' Returns 1 on success, -1 if the file cannot be opened, -2 if the VarType name of varArray is
    ''' not "Object", and -3 on an error while reading or filling. varArray is replaced by a new
    ''' zero-based array with one row per line.
    ''' </summary>
    Public Function TextFileToArray(ByVal strTextFile As String, ByRef varArray As Object, Optional ByVal strDelimiter As String = "", Optional ByVal blnRemoveQuotes As Boolean = False) As Short

        'Purpose: Parse a text file into an array.  Caution : Arrays count from zero.  Thus, you need
        '         to know the number of rows and columns in advance before creating the array ReDim
        '         filArray(2, 2).
        '         Note that when filling a delimited array if the Araay has two columns and the file has
        '         four columns then the rest of the data will not be put into the array so column 1 (i.e. 1,1)
        '         will have the values of both column 1 and 2 in the text file.

        Dim strChar As String
        Dim strRecord As New StringBuilder
        Dim intFileHandle As Short
        Dim intNumberOfRows As Integer
        Dim intMaxColumn As Short
        Dim intColumn As Short
        Dim strValue As String
        Dim StrData As String
        Dim M As Integer
        'Open source text file.

        On Error Resume Next
        ' The same handle number is reused for the second open after the first pass closes it.
        intFileHandle = CShort(FreeFile())
        FileOpen(intFileHandle, strTextFile, OpenMode.Input)
        If Err.Number Then TextFileToArray = -1 : Exit Function

        'Set strDelimiter to something if empty string.
        If Len(strDelimiter) = 0 Then
            strDelimiter = ","
        End If

        'Check to see if a 2 dimensional object is passed
        On Error GoTo FillArrayError
        If VarType(varArray).ToString <> "Object" Then FileClose(intFileHandle) : TextFileToArray = -2 : Exit Function


        'Read file in twice.  First, to get array dimentions
        'Then to put into array.

        'Count number of rows in file.
        intNumberOfRows = 0
        'Determine max number of columns.

        intMaxColumn = 0
        'For each record look for as many delimitters as possible
        Do Until EOF(intFileHandle)
            StrData = LineInput(intFileHandle)
            intColumn = 0
            For M = 1 To Len(StrData)
                strChar = Mid(StrData, M, 1)
                ' Compared one character at a time, so a delimiter longer than one character never
                ' matches and each line counts as a single field.
                If strChar = strDelimiter Then 'if current character matches delimiter then add 1 to letter count for current row
                    intColumn = CShort(intColumn + 1)
                End If
            Next M
            ' The widest line sets the upper column bound, which is its delimiter count; "a,b,c"
            ' has two delimiters and gives columns 0 to 2. Shorter lines leave their extra cells
            ' as Nothing.
            If intColumn > intMaxColumn Then intMaxColumn = intColumn
            intNumberOfRows = intNumberOfRows + 1
        Loop

        FileClose(intFileHandle)

        'Redim array
        ReDim varArray(intNumberOfRows - 1, intMaxColumn)

        'Reopen file to read into array
        FileOpen(intFileHandle, strTextFile, OpenMode.Input)
        intNumberOfRows = 0
        Do Until EOF(intFileHandle)
            StrData = LineInput(intFileHandle)
            'tack on a ending delimiter so while look will capture last value in line
            If VB.Right(StrData, 1) <> strDelimiter Then StrData = StrData & strDelimiter
            intColumn = 0
            'Tally each character in current line (i.e., record)
            For M = 1 To Len(StrData)
                strChar = Mid(StrData, M, 1) 'get current character in line

                If strChar = strDelimiter Then
                    strValue = strRecord.ToString() 'copy contents of temporary cache into string
                    'Strip out quotes
                    If blnRemoveQuotes Then
                        ' Quotes are removed only when they wrap the whole field, and only after
                        ' splitting, so a delimiter inside quotes still splits: "x,y" in quotes
                        ' becomes two fields, each keeping one quote.
                        If Left(strValue, 1) = Chr(34) And VB.Right(strValue, 1) = Chr(34) Then
                            strValue = Mid(strValue, 2, Len(strValue) - 2)
                        End If
                    End If
                    'Copy into array string contents and increment to next column
                    varArray(intNumberOfRows, intColumn) = strValue
                    'Move pointer to next column
                    intColumn = CShort(intColumn + 1)
                    'Clear cache
                    strRecord.Length = 0
                Else 'not end of column so add letter to cache
                    strRecord.Append(strChar)
                End If
            Next M
            intNumberOfRows = intNumberOfRows + 1
        Loop

        'Close the source file.
        FileClose(intFileHandle)
        strRecord = Nothing
        TextFileToArray = 1
        Exit Function
' Closes the file and returns -3; any rows already stored stay in the array.
FillArrayError:
        'Close the source file.
        FileClose(intFileHandle)
        TextFileToArray = -3
    End Function

End Class
