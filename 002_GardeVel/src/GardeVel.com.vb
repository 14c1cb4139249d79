' Exports query results and XML data into text and arrays, and each public function returns a
' Short status: 1 on success and a negative number naming the step that failed. OneDArrayToText
' joins array items with separators and optional quotes into a ByRef string.
' DatabaseTableToTextFile opens an ADO connection through a DSN, reads a forward-only recordset
' and writes one delimited line per record, with an optional heading line first.
' XMLFileToRecordset and XMLFileToArray open an XML file through the MSDAOSP provider, trying
' three data source names in turn. XMLFileToArray then sizes a two-dimensional array and hands it
' to printtbl, which fills it row by row.
Imports System.Text
Partial Public NotInheritable Class CreatePDF

#Region "Actions"

    ''' <summary>
    ''' Each item is followed by strEndOfRowChar except the last, which gets strEndOfArrayChar.
    ''' Example: items a and b, with "," and ";" and blnQuotes True, give "a","b"; in strText.
    ''' Returns 1 on success, -1 when varArray is not an array and -2 when any step raises, and
    ''' strText is left unchanged on both failures.
    ''' </summary>
    Public Function OneDArrayToText(ByVal varArray As System.Array, _
    ByRef strText As String, ByVal strEndOfRowChar As String, _
    Optional ByVal strEndOfArrayChar As String = "", _
    Optional ByVal blnQuotes As Boolean = False) As Short

        On Error GoTo PROC_ERR

        Dim intRC As Integer, intLast As Integer
        Dim strReturn As New StringBuilder()

        If Not IsArray(varArray) Then
            OneDArrayToText = -1
            Exit Function
        End If

        intLast = UBound(varArray)
        ' A separator of only spaces also counts as empty, so " " becomes vbCrLf. The end-of-array
        ' text has no such default and stays empty.
        If Len(Trim(strEndOfRowChar)) = 0 Then
            strEndOfRowChar = vbCrLf
        End If

        ' The bounds come from LBound and UBound, so arrays that do not start at 0 work too. A
        ' zero-length array skips the loop and yields an empty string with result 1.
        For intRC = LBound(varArray) To intLast

            strReturn.Append(IIf(blnQuotes, Chr(34), ""))
            ' A value that CStr cannot convert sends control to PROC_ERR, giving -2.
            strReturn.Append(CStr(varArray(intRC)))
            strReturn.Append(IIf(blnQuotes, Chr(34), ""))
            ' Comparing with intLast puts the end-of-array text only after the final item.
            strReturn.Append(IIf(intRC = intLast, strEndOfArrayChar, strEndOfRowChar))

        Next intRC

        strText = strReturn.ToString()
        strReturn = Nothing
        OneDArrayToText = 1
        Exit Function

PROC_ERR:
        strReturn = Nothing
        OneDArrayToText = -2

    End Function

    ''' <summary>
    ''' Writes the rows of strSQL to strTextFile. Returns 1 on success, -1 if the connection fails,
    ''' -2 if the recordset fails and -3 on any later error.
    ''' </summary>
    Public Function DatabaseTableToTextFile(ByVal strDSN As String, _
    ByVal strSQL As String, _
    ByVal strTextFile As String, _
    Optional ByVal strUserID As String = "", _
    Optional ByVal strPassword As String = "", _
    Optional ByVal blnIncludeHeadings As Boolean = False, _
    Optional ByVal strDelimiter As String = "", _
    Optional ByVal blnQuotes As Boolean = False) As Short

        ' Resume Next lets each open be checked through Err.Number instead of jumping away.
        On Error Resume Next

        Dim intFile As Short, ifld As Short
        Dim objCN As Object, objRS As Object
        Dim strConnect As String
        Dim strReturn As New StringBuilder()

        '### Open Connection

        objCN = CreateObject("ADODB.Connection")
        ' When UID and PWD are omitted, they are sent empty.
        strConnect = "DSN=" & strDSN & _
                        ";UID=" & strUserID & _
                        ";PWD=" & strPassword & _
                        ";"
        objCN.Open(strConnect)

        If Err.Number Then
            DatabaseTableToTextFile = -1
            Exit Function
        End If

        '### Open RecordSet

        objRS = CreateObject("ADODB.Recordset")
        ' A client-side, forward-only, read-only cursor means the rows are read once, in order.
        objRS.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        objRS.CacheSize = 20
        objRS.Open(strSQL, objCN, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        If Err.Number Then
            objCN.Close()
            objCN = Nothing
            DatabaseTableToTextFile = -2
            Exit Function
        End If

        '### Open Text File

        On Error GoTo TextFileErr
        ' From here on, errors jump to TextFileErr, which closes the recordset and connection and
        ' returns -3.
        intFile = FreeFile()
        ' OpenMode.Output creates the file or replaces its contents.
        FileOpen(intFile, strTextFile, OpenMode.Output)

        '### Write Field Headings

        If blnIncludeHeadings Then

            ' The loop covers every field but the last, each followed by strDelimiter. After it,
            ' ifld holds Fields.count - 1, so the block below writes the last field with no
            ' trailing delimiter. Example: fields A, B, C with "," give A,B,C. With one field the
            ' loop does not run and ifld stays 0.
            For ifld = 0 To objRS.Fields.count - 2

                If blnQuotes Then
                    strReturn.Append(Chr(34))
                    strReturn.Append(objRS(ifld).Name)
                    strReturn.Append(Chr(34))
                    ' strDelimiter defaults to "", which runs the fields together.
                    strReturn.Append(strDelimiter)
                Else
                    strReturn.Append(objRS(ifld).Name)
                    strReturn.Append(strDelimiter)
                End If
            Next ifld

            If blnQuotes Then
                strReturn.Append(Chr(34))
                strReturn.Append(objRS(ifld).Name)
                strReturn.Append(Chr(34))
            Else
                strReturn.Append(objRS(ifld).Name)
            End If

            ' PrintLine adds the line terminator, and resetting Length reuses the builder for the
            ' next line.
            PrintLine(intFile, strReturn.ToString())
            strReturn.Length = 0

        End If

        '### Write Data to Text File

        Do While Not objRS.EOF

            ' Same split as the heading line: every field but the last gets a delimiter, and ifld
            ' ends on the last field.
            For ifld = 0 To objRS.Fields.count - 2

                If blnQuotes Then
                    strReturn.Append(Chr(34))
                    ' A DBNull value makes CStr raise, which jumps to TextFileErr and gives -3.
                    strReturn.Append(CStr(objRS(ifld).Value))
                    strReturn.Append(Chr(34))
                    strReturn.Append(strDelimiter)
                Else
                    strReturn.Append(CStr(objRS(ifld).Value))
                    strReturn.Append(strDelimiter)
                End If
            Next ifld

            If blnQuotes Then
                strReturn.Append(Chr(34))
                strReturn.Append(CStr(objRS(ifld).Value))
                strReturn.Append(Chr(34))
            Else
                strReturn.Append(CStr(objRS(ifld).Value))
            End If

            PrintLine(intFile, strReturn.ToString())
            strReturn.Length = 0

            ' Without MoveNext, EOF would never become true.
            objRS.MoveNext()

        Loop

        '### Close Text File

        FileClose(intFile)

        '### Close Database

        objRS.Close()
        objCN.Close()

        objRS = Nothing
        objCN = Nothing
        strReturn = Nothing

        DatabaseTableToTextFile = 1
        Exit Function

TextFileErr:

        FileClose(intFile)
        objRS.Close()
        objCN.Close()
        objRS = Nothing
        objCN = Nothing
        strReturn = Nothing

        DatabaseTableToTextFile = -3

    End Function

    '************************************************************************************************

    ' Function: XMLFileToRecordset
    '
    ' Description:
    '       To import xml file to database recordset from XML file.
    '
    ' Inputs:
    '       strXMLFile - Source XML file

    ' Outputs:
    '       objRecd - XML data file in a recordset
    '
    ' Called By: Application
    '
    ' Output values of the function:
    '       1 - Success

    ' Error values of the function:
    '       -1 
    ' Global Variables Used: None
    '
    ' ************************************************************************************************
    Public Function XMLFileToRecordset(ByVal strXMLFile As String, ByRef objRecd As Object) As Short

        ' objRecd must be a Recordset already created by the caller. Resume Next lets each
        ' connection attempt be tested in turn.
        On Error Resume Next

        ' The three data source names are tried in order, stopping at the first one accepted.
        ' Err.Clear before each retry makes the next check see only that attempt's error, and -1
        ' means none was accepted.
        objRecd.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl;"
        If Err.Number <> 0 Then
            Err.Clear()
            objRecd.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl.2.6;"

            If Err.Number <> 0 Then
                Err.Clear()
                objRecd.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl.3.0;"

                If Err.Number <> 0 Then
                    Err.Clear()
                    XMLFileToRecordset = -1
                    Exit Function
                Else
                End If
            Else
            End If
        End If

        ' On result 1, the recordset is left open for the caller; if opening the file fails, the
        ' result is -2.
        objRecd.Open(strXMLFile)
        If Err.Number <> 0 Then
            XMLFileToRecordset = -2
            Exit Function
        End If
        XMLFileToRecordset = 1

    End Function

    '************************************************************************************************

    ' Function: XMLFileToArray
    '
    ' Description:
    '       To load data from an XML file to a two dimensional array.
    '
    ' Inputs:
    '       strXMLFile - Source XML file
    '       blnIncludeHeadings - Option to include headings

    ' Outputs:
    '       varArray - XML data file in a two dimensional array.
    '
    ' Called By: Application
    '
    ' Output values of the function:
    '       1 - Success

    ' Error values of the function:
    '       -1 
    ' Global Variables Used: None
    '
    ' ************************************************************************************************
    Public Function XMLFileToArray(ByVal strXMLFile As String, ByRef varArray As Object, Optional ByVal blnIncludeHeadings As Boolean = False) As Short

        On Error Resume Next

        Dim objRS As Object

        ' varArray must already be an array on entry, even though ReDim later replaces it.
        If Not IsArray(varArray) Then
            XMLFileToArray = -1
            Exit Function
        End If

        ' Uses its own recordset. Results are -2 when no provider name is accepted, -3 when the
        ' file fails to open and -4 when sizing fails.
        objRS = CreateObject("ADODB.Recordset")
        objRS.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl;"
        If Err.Number <> 0 Then
            Err.Clear()
            objRS.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl.2.6;"
            If Err.Number <> 0 Then
                Err.Clear()
                objRS.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl.3.0;"
                If Err.Number <> 0 Then
                    Err.Clear()
                    XMLFileToArray = -2
                    Exit Function
                Else
                End If
            Else
            End If
        End If

        objRS.Open(strXMLFile)
        If Err.Number <> 0 Then
            objRS = Nothing
            XMLFileToArray = -3
            Exit Function
        End If

        On Error GoTo ErrorHandler
        ' Row upper bound RecordCount with headings leaves room for the heading row; without
        ' headings it is RecordCount - 1. Columns are one fewer than the fields, matching printtbl
        ' skipping "$Text". Example: 5 records, 4 fields and headings give varArray(5, 2), which
        ' is 6 rows by 3 columns.
        ReDim varArray(objRS.RecordCount() - IIf(blnIncludeHeadings, 0, 1), _
                       objRS.Fields.count() - 2)

        ' printtbl handles its own errors, so ErrorHandler here catches only failures of ReDim or
        ' of the count calls.
        printtbl(objRS, 0, blnIncludeHeadings, varArray)

        objRS.Close()
        objRS = Nothing
        XMLFileToArray = 1
        Exit Function

ErrorHandler:
        objRS = Nothing
        XMLFileToArray = -4

    End Function

    ''' <summary>
    ''' Fills arr from row 0: an optional row of field names, then one row per record from the
    ''' current position to EOF. Resume Next skips any write that falls outside arr and carries on.
    ''' </summary>
    Private Sub printtbl(ByRef rs As Object, ByRef indent As Object, _
        ByRef headings As Object, ByRef arr As Object)
        On Error Resume Next
        Dim fld As Object
        Dim r As Integer
        Dim c As Short
        If headings Then
            Dim i As Short
            For i = 0 To rs.Fields.count() - 1
                ' Skipping "$Text" keeps the column count in line with the ReDim in
                ' XMLFileToArray.
                If rs(i).name <> "$Text" Then
                    arr(r, c) = rs(i).name
                    c = c + 1
                End If
            Next i
            r = r + 1
        End If
        Do While rs.EOF <> True
            ' c restarts on each record, but r carries on, so data rows follow the heading row.
            c = 0
            For Each fld In rs.Fields
                If fld.name <> "$Text" Then
                    ' Chapter fields hold child recordsets rather than plain values, so they are
                    ' left out of the data rows.
                    If fld.Type <> ADODB.DataTypeEnum.adChapter Then
                        arr(r, c) = fld.Value
                        c = c + 1
                    End If
                End If
            Next fld
            r = r + 1
            rs.MoveNext()
        Loop
    End Sub

#End Region

End Class
