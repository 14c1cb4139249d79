' Moves data between ADO recordsets, ODBC data sources, arrays and text files, and each function
' returns a Short status: 1 on success, or a negative number for the stage that failed. Recordsets
' come in late-bound as Object and are read from MoveFirst until EOF. The two functions that take
' a recordset rewind it with MoveFirst once they finish, or when they fail partway. Array results
' go into a ByRef Object supplied by the caller and are resized with ReDim, so that variable must
' be able to take a new array. Files use FreeFile handles and are closed before a successful
' return.
Option Strict Off
Option Explicit On

Imports System.Text

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Writes one line per record, with an optional heading line of field names first, each field
    ''' optionally wrapped in double quotes (Chr(34)), and returns 1, or -1 if any step raises an
    ''' error.
    ''' </summary>
    Public Function RecordsetToTextFile(ByVal objRecd As Object, _
                                                 ByVal strTextFile As String, _
                                                 Optional ByVal blnIncludeHeadings As Boolean = False, _
                                                 Optional ByVal strDelimiter As String = "", _
                                                 Optional ByVal blnQuotes As Boolean = False) As Short
        'stores a recordset into a delimited text file
        'optional parameters: includes column headers
        'optional parameters: a delimiter placed between the fields
        Dim intFreeFile As Short
        Dim intFieldCount As Short
        Dim intCounter As Short
        Dim strRow As New StringBuilder
        On Error GoTo CloseFileError

        intFreeFile = FreeFile
        FileOpen(intFreeFile, strTextFile, OpenMode.Output)
        objRecd.MoveFirst()
        If blnIncludeHeadings Then
            ' The loop covers every field but the last, adding a delimiter after each one, and the
            ' last field is added after the loop without a delimiter, so no line ends in a
            ' delimiter; with one field the loop runs zero times.
            intFieldCount = objRecd.Fields.count - 2
            For intCounter = 0 To intFieldCount
                If blnQuotes Then
                    strRow.Append(Chr(34))
                    strRow.Append(objRecd(intCounter).Name)
                    strRow.Append(Chr(34))
                    strRow.Append(strDelimiter)
                Else
                    strRow.Append(objRecd(intCounter).Name)
                    strRow.Append(strDelimiter)
                End If
            Next
            ' After Next, intCounter is one past the loop's end, which is the last field's index;
            ' with 3 fields the loop writes fields 0 and 1, and intCounter is 2 here.
            If blnQuotes Then
                strRow.Append(Chr(34))
                strRow.Append(objRecd(intCounter).Name)
                strRow.Append(Chr(34))
            Else
                strRow.Append(objRecd(intCounter).Name)
            End If
            PrintLine(intFreeFile, strRow.ToString)
            ' Clearing the builder by setting Length to 0 lets the same StringBuilder be reused
            ' for the next line.
            strRow.Length = 0
        End If
        'end BlnIncludeHeadings
        Do While Not objRecd.EOF
            intFieldCount = objRecd.Fields.count - 2
            For intCounter = 0 To intFieldCount
                If blnQuotes Then
                    strRow.Append(Chr(34))
                    ' CStr turns each value into text; a value it cannot convert raises an error,
                    ' which sends control to the handler and gives -1.
                    strRow.Append(CStr(objRecd(intCounter).Value))
                    strRow.Append(Chr(34))
                    strRow.Append(strDelimiter)
                Else
                    strRow.Append(CStr(objRecd(intCounter).Value))
                    strRow.Append(strDelimiter)
                End If
            Next
            If blnQuotes Then
                strRow.Append(Chr(34))
                strRow.Append(CStr(objRecd(intCounter).Value))
                strRow.Append(Chr(34))
            Else
                strRow.Append(CStr(objRecd(intCounter).Value))
            End If
            PrintLine(intFreeFile, strRow.ToString)
            strRow.Length = 0
            ' Advancing the cursor is what ends the loop at EOF; the file is only closed after the
            ' last record has been written.
            objRecd.MoveNext()
        Loop
        'end until the End of file is found
        FileClose(intFreeFile)
        objRecd.MoveFirst()
        strRow = Nothing
        RecordsetToTextFile = 1
        Exit Function
' The handler rewinds the recordset so the caller's cursor is on the first row, just as after a
' successful run.
CloseFileError:
        FileClose(intFreeFile)
        objRecd.MoveFirst()
        RecordsetToTextFile = -1
        Exit Function
    End Function

    ''' <summary>
    ''' Copies the whole recordset into varArray, as a 1D array for a single field or as a 2D array
    ''' indexed (row, column) otherwise, with field names in row 0 when headings are requested;
    ''' returns 1, -1 if varArray fails the type check, or -2 on any other error.
    ''' </summary>
    Public Function RecordsetToArray(ByVal objRecd As Object, ByRef varArray As Object, Optional ByVal blnIncludeHeadings As Boolean = False) As Short
        'stores the returned records from a recordset into a 2D string array
        'optional parameters: includes column headers
        Dim intRowCounter As Integer
        Dim intFieldCount As Integer
        Dim intColumnCounter As Integer
        On Error GoTo CloseFileError
        'First test to see if we got a two-D array
        If VarType(varArray).ToString <> "Object" Then
            RecordsetToArray = -1
            Exit Function
        End If
        objRecd.MoveFirst()
        intFieldCount = objRecd.Fields.count
        If intFieldCount = 1 Then
            If blnIncludeHeadings Then
                intRowCounter = 1
                ' With headings, ReDim to RecordCount gives RecordCount + 1 slots: the field name
                ' at 0 and the records at 1 through RecordCount. Without headings, ReDim to
                ' RecordCount - 1 gives exactly RecordCount slots.
                ReDim varArray(objRecd.RecordCount)
                varArray(0) = objRecd(0).Name
            Else
                intRowCounter = 0
                ReDim varArray(objRecd.RecordCount - 1)
            End If
            Do While Not objRecd.EOF
                varArray(intRowCounter) = objRecd(0).Value
                intRowCounter = intRowCounter + 1
                objRecd.MoveNext()
            Loop
        Else
            If blnIncludeHeadings Then
                intRowCounter = 1
                ' With 5 records and 3 fields this makes a 6 x 3 array: names in row 0 and records
                ' in rows 1 to 5. The sizing relies on RecordCount giving the real row count.
                ReDim varArray(objRecd.RecordCount, intFieldCount - 1)
                For intColumnCounter = 0 To objRecd.Fields.count - 1
                    varArray(0, intColumnCounter) = objRecd(intColumnCounter).Name
                Next
            Else
                intRowCounter = 0
                ReDim varArray(objRecd.RecordCount - 1, intFieldCount - 1)
            End If
            Do While Not objRecd.EOF
                For intColumnCounter = 0 To intFieldCount - 1
                    varArray(intRowCounter, intColumnCounter) = objRecd(intColumnCounter).Value
                Next
                intRowCounter = intRowCounter + 1
                objRecd.MoveNext()
            Loop
        End If
        objRecd.MoveFirst()
        RecordsetToArray = 1
        Exit Function
CloseFileError:
        objRecd.MoveFirst()
        RecordsetToArray = -2
        Exit Function
    End Function

    ''' <summary>
    ''' Opens an ODBC DSN connection, runs strSQL and copies the result into a 2D varArray, indexed
    ''' (row, column), with optional field names in row 0. Returns 1, -1 if varArray is not an
    ''' array, -2 if the connection fails, -3 if the query fails, and -4 if the copy fails.
    ''' </summary>
    Public Function DatabaseTableToArray(ByVal strDSN As String, _
                                          ByVal strSQL As String, _
                                          ByRef varArray As Object, _
                                          Optional ByVal strUserID As String = "", _
                                          Optional ByVal strPassword As String = "", _
                                          Optional ByVal blnIncludeHeadings As Boolean = False) As Short
        'stores records from a recordset into a 2D string array
        'optional parameters: includes column headers
        Dim objCx As Object
        Dim objRecd As Object
        Dim strCx As String
        Dim intRowCounter As Integer
        Dim intColumnCounter As Short
        On Error Resume Next
        'If we do not accept an array, exit function
        If Not IsArray(varArray) Then
            DatabaseTableToArray = -1
            Exit Function
        End If
        objCx = CreateObject("ADODB.Connection")
        strCx = "DSN=" & strDSN & ";UID=" & strUserID & ";PWD=" & strPassword & ";"
        objCx.Open(strCx)                          'object connection to db
        ' Because of On Error Resume Next, a failed CreateObject or Open does not jump anywhere;
        ' it only sets Err.Number, which is read here.
        If Err.Number() Then
            DatabaseTableToArray = -2
            Exit Function
        End If
        objRecd = CreateObject("ADODB.Recordset")                'open recordset
        ' A client-side cursor fetches the result to the client, so RecordCount gives the row
        ' count used to size the array below.
        objRecd.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        objRecd.CacheSize = 20
        objRecd.Open(strSQL, objCx, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        If Err.Number() Then
            objCx.Close()
            objCx = Nothing
            DatabaseTableToArray = -3
            Exit Function
        End If
        ' From here on, errors jump to the handler, which closes both the recordset and the
        ' connection.
        On Error GoTo CloseFileError
        If blnIncludeHeadings Then
            intRowCounter = 1
            ReDim varArray(objRecd.RecordCount, objRecd.Fields.count - 1)
            For intColumnCounter = 0 To objRecd.Fields.count - 1
                varArray(0, intColumnCounter) = objRecd(intColumnCounter).Name
            Next
        Else
            intRowCounter = 0
            ReDim varArray(objRecd.RecordCount - 1, objRecd.Fields.count - 1)
        End If
        Do While Not objRecd.EOF
            For intColumnCounter = 0 To objRecd.Fields.count - 1
                varArray(intRowCounter, intColumnCounter) = objRecd(intColumnCounter).Value
            Next
            intRowCounter = intRowCounter + 1
            objRecd.MoveNext()
        Loop
        objRecd.Close()
        objCx.Close()
        objRecd = Nothing
        objCx = Nothing
        DatabaseTableToArray = 1
        Exit Function
CloseFileError:
        objRecd.Close()
        objCx.Close()
        objRecd = Nothing
        objCx = Nothing
        DatabaseTableToArray = -4
        Exit Function
    End Function

    ''' <summary>
    ''' Reads every line of the text file into a 1D varArray, growing the array one element per
    ''' line; returns 1, -1 if the file cannot be opened, -2 if varArray fails the VarType check, or
    ''' -3 if reading fails.
    ''' </summary>
    Public Function TextFileToOneDArray(ByVal strTextFile As String, _
                                        ByRef varArray As Object) As Short
        'puts every line, delimited with a CRLF, into a 1 D array
        Dim intFreeFile As Short
        Dim intIndex As Integer

        On Error Resume Next
        intFreeFile = FreeFile
        FileOpen(intFreeFile, strTextFile, OpenMode.Input)
        If Err.Number() Then
            TextFileToOneDArray = -1
            Exit Function
        End If
        On Error GoTo CloseFileError
        'the following is needed, because the array will accept whatever we dimension it as
        'so, if varArray is dimmed as Array instead of an Object, varArray will be dimmed as a one D array
        'in such a case, we wouldn't get a trappable error.  This error is for .NET
        If VarType(varArray).ToString <> "Object" Then
            FileClose(intFreeFile)
            TextFileToOneDArray = -2
            Exit Function
        End If
        Do Until EOF(intFreeFile)
            ' The ByVal path parameter is reused to hold each line, so the caller's string is not
            ' changed; LineInput returns the line without its line ending.
            strTextFile = LineInput(intFreeFile)
            ' ReDim Preserve keeps the earlier lines while adding one slot, so 3 lines give
            ' indexes 0 to 2. For an empty file the loop never runs, varArray is left as it was,
            ' and the function still returns 1.
            ReDim Preserve varArray(intIndex)
            varArray(intIndex) = strTextFile
            intIndex = intIndex + 1
        Loop
        FileClose(intFreeFile)
        TextFileToOneDArray = 1
        Exit Function
CloseFileError:
        FileClose(intFreeFile)
        TextFileToOneDArray = -3
        Exit Function
    End Function


End Class
