' Walks every word on every page of the open PDF through the Acrobat JavaScript object in jso and
' treats a word as a heading number when it starts a line. A heading number either is numeric and
' ends in a dot, or has inner dots whose segments all pass IsAlphaNumeric. Each heading, with the
' rest of its line, a level, the 1-based page and the x and y of its first quad point, goes as one
' tab-separated line into a temporary text file. That file is read back by TextFileToArray and
' deleted, and the array is passed to CreateBookmarksFromArray. jso and m_strPath must be assigned
' before CreateBookmarksFromOutline runs.
Imports System.Runtime.InteropServices
Partial Public Class Document

#Region "Global Variables"
    ' ReSharper disable InconsistentNaming
#End Region

    ''' <summary>
    ''' Creates Acrobat TOC from outline
    ''' </summary>
    ''' <returns>Integer</returns>    
    Public Function CreateBookmarksFromOutline() As Integer
        ' This function parse the document pages line by line and generates a table of contents
        ' CreateBookmarksFromOutline parses the document pages reading by line to find outline items
        '
        Dim strFileName As String
        ' File number from FreeFile, shared by FileOpen, PrintLine and FileClose.
        Dim Fd As Short
        Dim i As Integer
        Dim templine As String
        Dim strParenthesis_splitted As Object
        ' Counts every heading written, of either kind, and is the function's return value.
        Dim lev1index As Integer
        Dim bFound As Boolean

        ' Any runtime error below jumps to err_Handler.
        On Error GoTo err_Handler
        Dim arrOutlines As Object
        ' Get Rooot bookmark 
        Dim SingleBookMark As Object = jso.BookMarkRoot

        ' The suffix is appended directly to m_strPath, so "C:\docs\a.pdf" gives
        ' "C:\docs\a.pdf_tmp_file.txt".
        strFileName = m_strPath & "_tmp_file.txt"
        Fd = FreeFile()
        FileOpen(Fd, strFileName, OpenMode.Output)
        ' Pages are 0-based here but written as i + 1.
        For i = 0 To (jso.NumPages - 1) '0 based
            Dim nWords As Short
            ' With zero words the inner loop does not run.
            nWords = jso.getPageNumWords(i)
            Dim j As Short
            For j = 0 To (nWords - 1)
                Dim strWord As Object
                'gets the word
                strWord = jso.getPageNthWord(i, j, False) 'remove spaces == False
                ' Words that come back as non-strings are skipped entirely.
                If (VarType(strWord) = VariantType.String) Then
                    'strip tabs
                    strWord = Replace(strWord, vbTab, "")
                    'strip CR
                    strWord = Replace(strWord, vbCr, "")
                    'strip LF
                    strWord = Replace(strWord, vbLf, "")
                    'trim word
                    strWord = Trim(strWord)
                    ' Reset per word so a previous word's result cannot mark this one.
                    bFound = False
                    ' First kind, e.g. "3.", which IsNumeric accepts; such headings always get
                    ' level 1.
                    If Right(strWord, 1) = "." And IsNumeric(strWord) Then
                        If j > 0 Then
                            Dim arrx As Object, arrx2 As Object
                            ' Element 1 of a quad is the y of its first point. A y different from
                            ' the previous word's means this word starts a new line, and j = 0 is
                            ' always a line start.
                            arrx = jso.getPageNthWordQuads(i, j - 1)
                            If IsArray(arrx) Then
                                arrx2 = arrx(0)
                                Dim arry As Object, arry2 As Object
                                arry = jso.getPageNthWordQuads(i, j)
                                If IsArray(arry) Then
                                    arry2 = arry(0)
                                    ' Not same y means that is a new line                                    
                                    If arrx2(1) <> arry2(1) Then
                                        bFound = True
                                    End If
                                End If
                            End If
                        Else
                            'beginning of line
                            bFound = True
                        End If
                    End If

                    If bFound = True Then
                        'its ever in the beginning of line?
                        Dim arrx As Object, arrx2 As Object
                        ' The heading's y is the reference. Words from j + 1 on are concatenated
                        ' without a separator while their y matches. The walk stops at the first y
                        ' change or when the quad call returns no array.
                        arrx = jso.getPageNthWordQuads(i, j)
                        If IsArray(arrx) Then
                            arrx2 = arrx(0)
                            templine = ""
                            Dim k As Short
                            k = j + 1
                            Do While True
                                Dim arrz As Object, arrz2 As Object
                                arrz = jso.getPageNthWordQuads(i, k)
                                If IsArray(arrz) Then
                                    arrz2 = arrz(0)
                                    If arrz2(1) <> arrx2(1) Then
                                        Exit Do
                                    Else
                                        templine = templine & jso.getPageNthWord(i, k, False)
                                        k = k + 1
                                    End If
                                Else
                                    Exit Do
                                End If
                            Loop
                            ' Len is used as a Boolean here. The written line has the form "3.
                            ' Results<TAB>1<TAB>5<TAB>x<TAB>y", where 5 is the 1-based page.
                            If Len(templine) Then
                                'strip tabs
                                templine = Replace(templine, vbTab, "")
                                'strip CR
                                templine = Replace(templine, vbCr, "")
                                'strip LF
                                templine = Replace(templine, vbLf, "")
                            End If
                            ' Bookmarks
                            'define a "numbering convention here".
                            lev1index += 1
                            ' Print the outline source
                            PrintLine(Fd, strWord & " " & templine & vbTab & "1" & vbTab & (i + 1) & vbTab & arrx2(0) & vbTab & arrx2(1))
                        End If
                    ElseIf InStr(1, strWord, ".") And (Right(strWord, 1) <> ".") Then
                        ' Second kind, a word with a dot not at its end such as "2.3". It uses the
                        ' same line-start test as the first kind.
                        If j > 0 Then
                            Dim arrx As Object, arrx2 As Object
                            arrx = jso.getPageNthWordQuads(i, j - 1)
                            If IsArray(arrx) Then
                                arrx2 = arrx(0)
                                Dim arry As Object, arry2 As Object
                                arry = jso.getPageNthWordQuads(i, j)
                                If IsArray(arry) Then
                                    arry2 = arry(0)
                                    ' Not same y means that is a new line                                    
                                    If arrx2(1) <> arry2(1) Then
                                        bFound = True
                                    End If
                                End If
                            End If
                        Else
                            'beginning of line
                            bFound = True
                        End If
                        If bFound = True Then
                            ' "2.3" splits into "2" and "3". A False from IsAlphaNumeric for any
                            ' segment rejects the word.
                            strParenthesis_splitted = Split(strWord, ".")
                            Dim k As Short
                            For k = 0 To UBound(strParenthesis_splitted)
                                If IsAlphaNumeric(strParenthesis_splitted(k)) = False Then
                                    bFound = False
                                    Exit For
                                End If
                            Next k

                        End If

                        If bFound = True Then
                            'its ever in the beginning of line?
                            Dim arrx As Object, arrx2 As Object
                            ' The rest of the line is gathered as in the first kind. The level
                            ' written is CountDots(strWord) + 1, so if it returns 1 for "2.3" the
                            ' heading gets level 2.
                            arrx = jso.getPageNthWordQuads(i, j)
                            If IsArray(arrx) Then
                                arrx2 = arrx(0)
                                templine = ""
                                Dim k As Short
                                k = j + 1
                                Do While True
                                    Dim arrz As Object, arrz2 As Object
                                    arrz = jso.getPageNthWordQuads(i, k)
                                    If IsArray(arrz) Then
                                        arrz2 = arrz(0)
                                        If arrz2(1) <> arrx2(1) Then
                                            Exit Do
                                        Else
                                            templine = templine & jso.getPageNthWord(i, k, False)
                                            k = k + 1
                                        End If
                                    Else
                                        Exit Do
                                    End If
                                Loop
                                If Len(templine) Then
                                    'strip tabs
                                    templine = Replace(templine, vbTab, "")
                                    'strip CR
                                    templine = Replace(templine, vbCr, "")
                                    'strip LF
                                    templine = Replace(templine, vbLf, "")
                                End If
                                'defines a "numbering convention here
                                lev1index += 1
                                ' Print the outline source
                                PrintLine(Fd, strWord & " " & templine & vbTab & (CountDots(strWord) + 1) & vbTab & (i + 1) & vbTab & arrx2(0) & vbTab & arrx2(1))
                            End If

                        End If
                    End If
                End If
            Next j
        Next i
        ' The file must be closed before TextFileToArray reads it back.
        FileClose(Fd)
        ' Create outlines array
        Dim intCount As Integer

        ' Rows are split on tabs into arrOutlines. The file is then deleted, so bookmarks are
        ' built from the array only.
        intCount = TextFileToArray(strFileName, arrOutlines, vbTab, False)
        ' Delete temp file
        Kill(strFileName)
        ' The count returned here is not what the function returns; the caller gets lev1index.
        intCount = CreateBookmarksFromArray(arrOutlines)
        SingleBookMark = Nothing
        ' Return value
        Return lev1index

' Re-raises the original error number and description with the executing assembly's name as the
' source, so the error reaches the caller.
err_Handler:
        Dim iRT As Integer

        iRT = -1
        Dim errNumber As Integer = Err.Number
        Dim errDescription As String = Err.Description
        If Fd <> 0 Then FileClose(Fd)
        If System.IO.File.Exists(strFileName) Then Kill(strFileName)
        Err.Raise(errNumber, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, errDescription)
        Return iRT

    End Function


End Class
