' Builds the bookmark tree of an open document through the late-bound object held in jso, making
' either one bookmark per page or one per numbered heading found in the page text. The heading
' routine walks every word of the chosen pages. It keeps a word that starts a text line and looks
' like "3." or "2.1", gathers the rest of that line as the title, and writes one tab-separated
' record per heading to a temporary file beside m_strPath. That file is read back into an array,
' deleted, and handed to CreateBookmarksFromArray. jso must be set before either routine runs, and
' the heading routine also needs m_strPath.
Option Strict Off
Option Explicit On

Partial Public Class Document

    ''' <summary>
    ''' Page arguments are 1-based; a start of zero or less means the first page, and an end of zero
    ''' or less means the last page. The return value is the number of heading records written.
    ''' </summary>
    Public Function CreateBookmarksFromOutline(ByVal lngStartPage As Integer, ByVal lngEndPage As Integer) As Integer
        On Error GoTo ErrorHandler
        Dim bolValidTextLine As Boolean
        Dim strText As String
        Dim varTemp, varOutLine As Object
        Dim varTemp2, arrTextStr As Object
        Dim intCount As Integer
        Dim intFileNum As Short
        Dim varText As Object
        Dim varWordNum As Short
        Dim varLines As Object
        Dim varWordNumLine As Short
        Dim varStartPageNumber As Object
        Dim varPageWordsCount As Short
        Dim varPageNum As Integer
        Dim varStartPage As Integer
        Dim varEndPage As Integer

        varOutLine = jso.BookMarkRoot
        Dim strOutFile As String
        strOutFile = m_strPath & "_tmp_file.txt"

        ' FreeFile returns an unused file number; Output mode replaces any earlier temp file with
        ' the same name.
        intFileNum = FreeFile()
        FileOpen(intFileNum, strOutFile, OpenMode.Output)

        ' Converts to 0-based page indexes, so pages 2 to 4 become indexes 1 to 3.
        If lngEndPage > 0 Then
            varEndPage = lngEndPage - 1
        Else
            varEndPage = jso.NumPages - 1
        End If
        varStartPage = IIf(lngStartPage > 0, lngStartPage - 1, 0)
        For varPageNum = varStartPage To varEndPage
            varPageWordsCount = jso.getPageNumWords(varPageNum)
            For varWordNum = 0 To varPageWordsCount - 1
                varText = jso.getPageNthWord(varPageNum, varWordNum, False)
                ' Only words returned as strings are examined; results of other variant types are
                ' skipped.
                If VarType(varText) = VariantType.String Then
                    varText = Replace(varText, vbTab, "")
                    varText = Replace(varText, vbCr, "")
                    varText = Replace(varText, vbLf, "")
                    varText = Trim(varText)

                    bolValidTextLine = False
                    ' A number ending in a dot, such as "3.", counts only if it is the page's
                    ' first word or if its first quad's second value differs from the previous
                    ' word's, meaning it starts a new line.
                    If Right(varText, 1) = "." And IsNumeric(varText) Then
                        If varWordNum > 0 Then
                            varStartPageNumber = jso.getPageNthWordQuads(varPageNum, varWordNum - 1)
                            If IsArray(varStartPageNumber) Then
                                varTemp2 = varStartPageNumber(0)
                                varStartPageNumber = jso.getPageNthWordQuads(varPageNum, varWordNum)
                                If IsArray(varStartPageNumber) Then
                                    varTemp = varStartPageNumber(0)
                                    If varTemp2(1) <> varTemp(1) Then bolValidTextLine = True
                                End If
                            End If
                        Else
                            bolValidTextLine = True
                        End If
                    End If
                    If bolValidTextLine Then
                        ' Collects the title: following words are appended while their first
                        ' quad's second value matches the heading's. The loop stops at a word on
                        ' another line or when no quad array comes back. Words are joined with no
                        ' separator.
                        varStartPageNumber = jso.getPageNthWordQuads(varPageNum, varWordNum)
                        If IsArray(varStartPageNumber) Then
                            varTemp2 = varStartPageNumber(0)
                            strText = ""
                            varWordNumLine = varWordNum + 1
                            Do
                                varStartPageNumber = jso.getPageNthWordQuads(varPageNum, varWordNumLine)
                                If IsArray(varStartPageNumber) Then
                                    varTemp = varStartPageNumber(0)
                                    If varTemp(1) <> varTemp2(1) Then
                                        Exit Do
                                    Else
                                        strText = strText & jso.getPageNthWord(varPageNum, varWordNumLine, False)
                                    End If
                                Else
                                    Exit Do
                                End If
                                varWordNumLine = varWordNumLine + 1
                            Loop
                            If Len(strText) <> 0 Then
                                strText = Replace(strText, vbTab, "")
                                strText = Replace(strText, vbCr, "")
                                strText = Replace(strText, vbLf, "")
                            End If
                            intCount = intCount + 1
                            ' The record is heading, space and title, then tab-separated level
                            ' (always 1 in this branch), 1-based page number, and the first two
                            ' values of the heading's first quad. For example, "3." on page index
                            ' 4 gives "3. Title", 1, 5, then the two position values.
                            PrintLine(intFileNum, varText & " " & strText & vbTab & "1" & vbTab & CStr(varPageNum + 1) & vbTab & CStr(varTemp2(0)) & vbTab & CStr(varTemp2(1)))
                        End If
                    Else
                        ' Reached for every word the first test rejected. Only words with an inner
                        ' dot that do not end in one get through, so a "3." that is not at the
                        ' start of a line is dropped here.
                        If InStr(1, varText, ".") And (Not (Right(varText, 1) = ".")) Then
                            If varWordNum > 0 Then
                                varStartPageNumber = jso.getPageNthWordQuads(varPageNum, varWordNum - 1)
                                If IsArray(varStartPageNumber) Then
                                    varTemp2 = varStartPageNumber(0)
                                    varStartPageNumber = jso.getPageNthWordQuads(varPageNum, varWordNum)
                                    If IsArray(varStartPageNumber) Then
                                        varTemp = varStartPageNumber(0)
                                        If varTemp2(1) <> varTemp(1) Then bolValidTextLine = True
                                    End If
                                End If
                            Else
                                bolValidTextLine = True
                            End If
                            If bolValidTextLine Then
                                ' Every dot-separated part must pass IsAlphaNumeric, otherwise the
                                ' word is dropped.
                                arrTextStr = Split(varText, ".")
                                For varWordNumLine = 0 To UBound(arrTextStr)
                                    If Not IsAlphaNumeric(arrTextStr(varWordNumLine)) Then
                                        bolValidTextLine = False
                                        Exit For
                                    End If
                                Next varWordNumLine
                            End If
                            If bolValidTextLine Then
                                varStartPageNumber = jso.getPageNthWordQuads(varPageNum, varWordNum)
                                If IsArray(varStartPageNumber) Then
                                    varTemp2 = varStartPageNumber(0)
                                    strText = ""
                                    varWordNumLine = varWordNum + 1
                                    Do
                                        varStartPageNumber = jso.getPageNthWordQuads(varPageNum, varWordNumLine)
                                        If IsArray(varStartPageNumber) Then
                                            varTemp = varStartPageNumber(0)
                                            If varTemp(1) <> varTemp2(1) Then
                                                Exit Do
                                            Else
                                                strText = strText & jso.getPageNthWord(varPageNum, varWordNumLine, False)
                                            End If
                                        Else
                                            Exit Do
                                        End If
                                        varWordNumLine = varWordNumLine + 1
                                    Loop
                                    If Len(strText) <> 0 Then
                                        strText = Replace(strText, vbTab, "")
                                        strText = Replace(strText, vbCr, "")
                                        strText = Replace(strText, vbLf, "")
                                    End If
                                    intCount = intCount + 1
                                    ' The level is CountDots of the heading plus one, so if
                                    ' CountDots returns 2 for "2.3.1", the record carries level 3.
                                    PrintLine(intFileNum, varText & " " & strText & vbTab & CStr(CountDots(varText) + 1) & vbTab & CStr(varPageNum + 1) & vbTab & CStr(varTemp2(0)) & vbTab & CStr(varTemp2(1)))
                                End If
                            End If
                        End If
                    End If
                End If
            Next varWordNum
        Next varPageNum
        ' The file must be closed before TextFileToArray reads it back; varPageNum is reused to
        ' hold that call's result, which is not read afterward.
        FileClose(intFileNum)

        varPageNum = TextFileToArray(strOutFile, varLines, vbTab, False)
        ' The temp file is deleted once its lines are in varLines, before the bookmarks are built
        ' from them.
        Kill(strOutFile)

        varPageNum = CreateBookmarksFromArray(varLines)
        varOutLine = Nothing
        CreateBookmarksFromOutline = intCount
        Exit Function
' Sets the result to -1, then raises the same error again with the executing assembly's name as
' its source.
ErrorHandler:
        CreateBookmarksFromOutline = -1
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        On Error Resume Next
        FileClose(intFileNum)
        Kill(strOutFile)
        On Error GoTo 0
        Err.Raise(lngErrNumber, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, strErrDescription)
    End Function
    ''' <summary>
    ''' Creates one bookmark per page, named with the 1-based page number. Its action script sets
    ''' this.pageNum to the 0-based index, and it is inserted at that index so the children stay in
    ''' page order.
    ''' </summary>
    Public Function CreateBookmarksFromPages() As Integer
        Dim varOutLine As Object
        Dim intBookmarkCount As Integer

        On Error GoTo ErrorHandler

        varOutLine = jso.BookMarkRoot
        For intBookmarkCount = 0 To jso.NumPages - 1
            varOutLine.createChild(CStr(intBookmarkCount + 1), "this.pageNum = " & intBookmarkCount, intBookmarkCount)
        Next
        varOutLine = Nothing
        ' After the For loop the counter is one past its limit, which equals NumPages: three pages
        ' run 0 to 2 and leave 3, and a document with no pages leaves 0.
        CreateBookmarksFromPages = intBookmarkCount
        Exit Function
ErrorHandler:
        ' As in the heading routine, -1 is set and the error is raised again with the assembly
        ' name as its source.
        CreateBookmarksFromPages = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function
End Class
