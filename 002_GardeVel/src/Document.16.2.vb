Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Partial Public Class Document

    Private Function IsDigitChar(ByRef sChar As String) As Boolean
        Dim arrow As Integer

        'Returns TRUE if the Character is a digit (0-9)
        arrow = Asc(sChar)
        ' 48 to 57 are the codes of '0' to '9'. Only the first character is checked.
        If arrow >= 48 And arrow <= 57 Then
            IsDigitChar = True
        Else
            IsDigitChar = False
        End If
    End Function

    Public Function TextFileToArray(ByVal strTextFile As String, ByRef varArray As Object, Optional ByVal strDelimiter As String = "", Optional ByVal blnRemoveQuotes As Boolean = False) As Short
        'PURPOSE: To import a standard text file into a two dimensional array.
        '         Note: This function will move the contents of the text file
        '         into the array return everything as text.

        'INPUTS:  strTextFile
        '             The text file to move into the array
        '
        '         varArray
        '             The array to import to text file into. Note that this is
        '             passed by reference so that the return array is accessible
        '             to the calling code. The redim of the array is handled by
        '             this function.
        '
        '         strDelimiter
        '             defaults to a comma. Allows you to import text files where the
        '             values are not necessarily seperated by a comma.
        '
        '         blnRemoveQuotes
        '             Some "comma-delimited" files have all of the values contained
        '             in quotation marks. If TRUE then this function will remove these
        '             quotation marks before the value is stored in the array.

        'RETURNS: 1              Success
        '         Negative value Failure

        '

        On Error Resume Next

        Dim nDelimterLoop As Short 'Helps loop thru looking for the correct delimters
        Dim nDelimiters As Short 'Stores the number of delimters
        Dim lLines As Integer 'Stores the number of lines used
        Dim strBuff As String 'Holds each line of data
        Dim strChar As String 'Holds each character of the line

        Dim lLoopI As Integer 'Array loop controls
        Dim lLoopJ As Short '

        Dim nFileNumber As Short 'text file number

        'NOTE: This function makes heavy use of the Error Handler.
        '

        Dim sb As New System.Text.StringBuilder() 'Used to build each of the elements
        Dim sItem As String



        nFileNumber = FreeFile()


        FileOpen(nFileNumber, strTextFile, OpenMode.Input)
        ' With Resume Next active, an open failure shows only through Err.Number.
        If Err.Number Then
            TextFileToArray = -1
            Exit Function
        End If


        If Len(strDelimiter) = 0 Then strDelimiter = ","

        ' From here on, any error closes the file and returns -3.
        On Error GoTo ErrorHandler

        ' Only an unassigned or plain object variable passes. An array or string already held in
        ' varArray returns -2.
        If Not VarType(varArray).ToString = "Object" Then
            FileClose(nFileNumber)
            TextFileToArray = -2
            Exit Function
        End If

        'get the number of lines
        'get the max number of elements per row
        lLines = 0
        nDelimiters = 0

        Do While Not EOF(nFileNumber)
            'Get the line of data
            strBuff = LineInput(nFileNumber)

            nDelimterLoop = 0

            For lLoopI = 1 To Len(strBuff)
                strChar = Mid(strBuff, lLoopI, 1)
                If strChar = strDelimiter Then nDelimterLoop = nDelimterLoop + 1
            Next lLoopI

            If nDelimterLoop > nDelimiters Then nDelimiters = nDelimterLoop

            lLines = lLines + 1

        Loop

        FileClose(nFileNumber)

        ' Rows are the line count, and columns are the most delimiters in any line plus one. For
        ' example, "a,b,c" and "d" give a 2 x 3 array whose unfilled cells stay unset. An empty
        ' file gives zero rows and still returns 1.
        ReDim varArray(lLines - 1, nDelimiters)


        FileOpen(nFileNumber, strTextFile, OpenMode.Input)

        lLines = 0

        'Loop through the file
        Do While Not EOF(nFileNumber)
            'Get to the line
            strBuff = LineInput(nFileNumber)

            ' Appending a closing delimiter lets the delimiter branch store the last item. A line
            ' already ending in the delimiter gets no extra one, so its trailing empty field is
            ' never stored.
            If Right(strBuff, 1) <> strDelimiter Then strBuff = strBuff & strDelimiter

            'Get each item from the line and load into array
            lLoopJ = 0

            For lLoopI = 1 To Len(strBuff)
                strChar = Mid(strBuff, lLoopI, 1)

                ' Quotes are stripped only after splitting, so a delimiter inside a quoted value
                ' still splits it.
                If strChar = strDelimiter Then
                    'Read the item from the StringBuilder
                    sItem = sb.ToString
                    If blnRemoveQuotes Then
                        If Left(sItem, 1) = """" And Right(sItem, 1) = """" Then
                            sItem = Mid(sItem, 2, Len(sItem) - 2)
                        End If
                    End If
                    varArray(lLines, lLoopJ) = sItem

                    lLoopJ = lLoopJ + 1

                    ' The builder is shared by every line, so it must be emptied after each item.
                    sb.Length = 0

                Else
                    'Append the data
                    sb.Append(strChar)
                End If

            Next lLoopI

            lLines = lLines + 1

        Loop

        FileClose(nFileNumber)

        sb = Nothing
        TextFileToArray = 1

        Exit Function

ErrorHandler:

        FileClose(nFileNumber)

        TextFileToArray = -3
        Exit Function

    End Function

End Class
