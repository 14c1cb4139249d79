Partial Public Class Document


#Region "Functions"

    ''' <summary>
    ''' Returns the first element of the quads of the first word where the phrase matches, or
    ''' Nothing when no page in the range has a match.
    ''' </summary>
    Public Function GetTextCoordinates(ByVal strFindText As String, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, _
            ByVal blnCaseSensitive As Boolean) As System.Array
        Dim lngPage As Integer
        Dim intY As Short, intCharIndex As Short, intTextLen As Short, intNumWords As Short
        Dim varChar As String, varQuads As Object
        Dim bFound As Boolean, strText As String
        Dim varResult As Object

        On Error GoTo ErrorHandler

        intTextLen = ADwvMqP1jQMyf(strFindText)
        ' Caller pages are 1-based and are turned into 0-based ones. A start of 0 or less means
        ' the first page, and an end of 0 or less means the last page. For example, start 2 and
        ' end 0 on a 10-page document scans pages 1 to 9.
        For lngPage = IIf(lngStartPage > 0, lngStartPage - 1, 0) To IIf(lngEndPage > 0, lngEndPage - 1, CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("TgB1AG0AUABhAGcAZQBzAA=="), CallType.Get) - 1)

            'Get the number of words on the page
            intNumWords = CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("ZwBlAHQAUABhAGcAZQBOAHUAbQBXAG8AcgBkAHMA"), CallType.Get, lngPage)
            ' intY and intNumWords are Short, so a word count above 32767 raises an overflow,
            ' which the handler rethrows.
            For intY = 0 To intNumWords - 1
                'Loop through the text, checking for what the user is looking for
                strText = ""
                ' The loop is inclusive, so it joins intTextLen + 1 consecutive words starting at
                ' word intY.
                For intCharIndex = 0 To intTextLen
                    varChar = CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("ZwBlAHQAUABhAGcAZQBOAHQAaABXAG8AcgBkAA=="), CallType.Get, lngPage, (intY + intCharIndex), False)
                    ' Only string results are appended, so any other result adds nothing to the
                    ' candidate text.
                    If VarType(varChar) = vbString Then
                        varChar = Replace(varChar, BduSX.AAkp6AcYK.ACQKe1I("DQA="), "")
                        varChar = Replace(varChar, BduSX.AAkp6AcYK.ACQKe1I("CgA="), "")
                        If intCharIndex = 0 Then
                            ' Only the first word's quads are kept. They are overwritten for each
                            ' intY, and the loop exits at once on a match, so they belong to the
                            ' matching word.
                            varQuads = CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("ZwBlAHQAUABhAGcAZQBOAHQAaABXAG8AcgBkAFEAdQBhAGQAcwA="), CallType.Get, lngPage, (intY + intCharIndex))
                            If IsArray(varQuads) Then varResult = varQuads(0)
                        End If
                        strText = strText & varChar
                    End If
                Next intCharIndex

                'Trim text to get more accurate matching
                strText = Trim(strText)

                'Does the resultant string match?
                If StrComp(strText, strFindText, IIf(blnCaseSensitive, vbBinaryCompare, vbTextCompare)) = 0 Then
                    bFound = True
                    Exit For
                End If

            Next intY

            'Exit for Next Loop
            If bFound Then Exit For

        Next lngPage

        'Check if it was found anywhere
        If bFound Then GetTextCoordinates = varResult Else GetTextCoordinates = Nothing

        Exit Function

ErrorHandler:
        GetTextCoordinates = Nothing
        ' The original number and description are kept, and the assembly name becomes the error
        ' source.
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)

    End Function

    Public Sub GetURL(ByVal strURL As String)
        ' Same as the two-argument overload with blnAppend set to False.
        CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("RwBlAHQAVQBSAEwA"), CallType.Method, strURL, False)
    End Sub

    Public Sub GetURL(ByVal strURL As String, ByVal blnAppend As Boolean)
        CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("RwBlAHQAVQBSAEwA"), CallType.Method, strURL, blnAppend)
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property Icons() As System.Array
        Get
            Icons = CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("SQBjAG8AbgBzAA=="), CallType.Get)
        End Get
    End Property

#End Region

#Region "Methods"

    'New formdata import/export functions
    Public Sub ImportAnFDF(ByVal strPath As String)
        CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("SQBtAHAAbwByAHQAQQBuAEYARABGAA=="), CallType.Method, strPath)
    End Sub

    Public Sub ImportAnXFDF(ByVal strPath As String)
        CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("SQBtAHAAbwByAHQAQQBuAFgARgBEAEYA"), CallType.Method, strPath)
    End Sub

    Public Sub ImportTextData(ByVal strPath As String)
        CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("SQBtAHAAbwByAHQAVABlAHgAdABEAGEAdABhAA=="), CallType.Method, strPath, 0)
    End Sub

    Public Sub ImportTextData(ByVal strPath As String, ByVal lngRow As Integer)
        CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("SQBtAHAAbwByAHQAVABlAHgAdABEAGEAdABhAA=="), CallType.Method, strPath, lngRow)
    End Sub

    Public Sub ImportXFAData(ByVal strPath As String)
        CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("SQBtAHAAbwByAHQAWABGAEEARABhAHQAYQA="), CallType.Method, strPath)
    End Sub

    Public Sub InsertPages(ByVal strSourcePDF As String)
        ' Passes -1 as the insert position.
        CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("SQBuAHMAZQByAHQAUABhAGcAZQBzAA=="), CallType.Method, -1, strSourcePDF)
    End Sub

    Public Sub InsertPages(ByVal strSourcePDF As String, ByVal lngInsertAfterPage As Integer)
        ' 0 means after the last page. A positive page is turned into a 0-based one (3 becomes 2),
        ' and a negative one is passed unchanged.
        If lngInsertAfterPage = 0 Then
            CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("SQBuAHMAZQByAHQAUABhAGcAZQBzAA=="), CallType.Method, CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("TgB1AG0AUABhAGcAZQBzAA=="), CallType.Get) - 1, strSourcePDF)
        Else
            CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("SQBuAHMAZQByAHQAUABhAGcAZQBzAA=="), CallType.Method, IIf(lngInsertAfterPage > 0, lngInsertAfterPage - 1, lngInsertAfterPage), strSourcePDF)
        End If
    End Sub

    Public Sub InsertPages(ByVal strSourcePDF As String, ByVal lngInsertAfterPage As Integer, ByVal lngStartPage As Integer)
        If lngInsertAfterPage = 0 Then
            If lngStartPage = 0 Then
                CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("SQBuAHMAZQByAHQAUABhAGcAZQBzAA=="), CallType.Method, CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("TgB1AG0AUABhAGcAZQBzAA=="), CallType.Get) - 1, strSourcePDF)
            Else
                ' lngStartPage is 1-based. The end index passed is this document's page count
                ' minus 1.
                CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("SQBuAHMAZQByAHQAUABhAGcAZQBzAA=="), CallType.Method, CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("TgB1AG0AUABhAGcAZQBzAA=="), CallType.Get) - 1, strSourcePDF, lngStartPage - 1, CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("TgB1AG0AUABhAGcAZQBzAA=="), CallType.Get) - 1)
            End If
        Else
            If lngStartPage = 0 Then
                CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("SQBuAHMAZQByAHQAUABhAGcAZQBzAA=="), CallType.Method, IIf(lngInsertAfterPage > 0, lngInsertAfterPage - 1, lngInsertAfterPage), strSourcePDF)
            Else
                CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("SQBuAHMAZQByAHQAUABhAGcAZQBzAA=="), CallType.Method, IIf(lngInsertAfterPage > 0, lngInsertAfterPage - 1, lngInsertAfterPage), strSourcePDF, lngStartPage - 1, CallByName(al, BduSX.AAkp6AcYK.ACQKe1I("TgB1AG0AUABhAGcAZQBzAA=="), CallType.Get) - 1)
            End If
        End If
    End Sub

#End Region

End Class
