' Searches chosen pages for a phrase and marks each word of every match with its own squiggly
' annotation, flattens page ranges, collects annotation names and form field names into arrays or
' a collection, and maps export format numbers to file type identifiers. Callers pass 1-based page
' numbers, and each method turns them into the 0-based indexes that jso expects, with 0 meaning
' the first or the last page. Nearly all members work through the late-bound jso object.
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class Document

    ''' <summary>
    ''' Slides a window of int_spaces + 1 consecutive words over each page and compares the joined
    ''' text with strFindText. For example, "red fox" gives a two-word window; if words 4 and 5
    ''' match, two annotations are made, one over each word's quads. Returns the number of matched
    ''' phrases, not the number of annotations.
    ''' </summary>
    Public Function FindAndSquigglyText(ByVal strFindText As String, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnCaseSensitive As Boolean, ByVal varColor As Array, ByVal strAuthor As String, ByVal strSubject As String, ByVal blnLock As Boolean, ByVal blnReadOnly As Boolean, ByVal blnTransparent As Boolean, ByVal strContents As String, ByVal blnHidden As Boolean, ByVal strName As String, ByVal blnPopupOpen As Boolean, ByVal blnNoView As Boolean, ByVal blnToggleNoView As Boolean) As Integer
        ' Errors are skipped, so a failed call leaves the search running instead of leaving the
        ' method.
        On Error Resume Next

        Dim AnnotTmp As Object
        Dim intX, intY, j, int_spaces As Short
        Dim ctr, SearchByOne As Integer
        Dim retVal, quadtmp As Object
        Dim tmpWords As String
        Dim FoundCount As Integer

        int_spaces = CountSpaces(strFindText)
        ' One slot per word in the window, so slot j holds the quads of the j-th word of the
        ' candidate phrase.
        ReDim quadtmp(int_spaces)
        ' A 1-based end page becomes a 0-based index, so 3 becomes 2; zero or a negative value
        ' means the last page.
        If lngEndPage > 0 Then

            SearchByOne = lngEndPage - 1
        Else
            SearchByOne = jso.NumPages - 1
        End If

        ' A start of 0 or less begins at the first page; otherwise 1-based becomes 0-based.
        For ctr = IIf(lngStartPage > 0, lngStartPage - 1, 0) To SearchByOne

            intY = jso.getPageNumWords(ctr)
            For intX = 0 To intY - 1
                Dim PageStrTemp As String
                PageStrTemp = ""

                For j = 0 To int_spaces
                    ' Near the end of a page, intX + j can point past the last word; with errors
                    ' skipped, that word is simply not added.
                    Err.Clear()
                    tmpWords = jso.getPageNthWord(ctr, intX + j, False)
                    'remove line returns so they can match to FindText
                    If Err.Number = 0 And VarType(tmpWords) = 8 Then
                        tmpWords = Replace(tmpWords, vbCr, "")
                        tmpWords = Replace(tmpWords, vbLf, "")
                        quadtmp(j) = jso.getPageNthWordQuads(ctr, intX + j)
                        PageStrTemp = PageStrTemp & tmpWords
                    End If
                Next

                'remove leading and trailing spaces
                PageStrTemp = Trim(PageStrTemp)

                ' Binary compares case-sensitively and Text ignores case; the joined words have
                ' only CR/LF removed and outer spaces trimmed.
                If StrComp(PageStrTemp, strFindText, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) = 0 Then
                    For j = 0 To int_spaces
                        retVal = jso.addAnnot
                        ' Properties are edited on the copy returned by getProps and take effect
                        ' only when passed back through setProps.
                        AnnotTmp = retVal.getProps
                        AnnotTmp.Delay = True
                        AnnotTmp.page = ctr
                        If IsArray(varColor) Then
                            AnnotTmp.StrokeColor = varColor
                        Else
                            AnnotTmp.StrokeColor = jso.Color.red
                        End If

                        ' The type is applied and the properties read again before quads and the
                        ' optional settings are set, so those later settings are made on the
                        ' squiggly annotation.
                        AnnotTmp.Type = "Squiggly"
                        ' Clears any earlier error so a later check of Err.Number reflects only
                        ' the steps that follow.
                        If Err.Number Then Err.Clear()
                        AnnotTmp.Delay = False
                        retVal.setProps(AnnotTmp)
                        AnnotTmp = retVal.getProps
                        AnnotTmp.Delay = True
                        AnnotTmp.quads = quadtmp(j)
                        If Err.Number Then Err.Clear()
                        ' An empty or all-space string leaves the property unchanged, because Len
                        ' of the trimmed text is then 0.
                        If Len(Trim(strAuthor)) Then
                            AnnotTmp.author = strAuthor
                        End If
                        If Len(Trim(strSubject)) Then
                            AnnotTmp.Subject = strSubject
                        End If
                        If blnLock Then AnnotTmp.Lock = True
                        If blnReadOnly Then AnnotTmp.[ReadOnly] = True
                        ' Transparency is a fixed half opacity, not a caller-chosen value.
                        If blnTransparent Then AnnotTmp.opacity = 0.5
                        If Len(Trim(strContents)) Then
                            AnnotTmp.contents = strContents
                        End If
                        If blnHidden Then AnnotTmp.Hidden = True
                        If Len(Trim(strName)) Then AnnotTmp.name = strName
                        If blnNoView Then AnnotTmp.noView = True
                        If blnPopupOpen Then AnnotTmp.PopupOpen = True
                        If blnToggleNoView Then AnnotTmp.toggleNoView = True
                        AnnotTmp.Delay = False
                        retVal.setProps(AnnotTmp)
                    Next
                    ' Skips the other words of the match so they are not matched again. With
                    ' int_spaces = 1 and a match at word 4, intX becomes 5 and the loop moves on
                    ' to 6.
                    intX = intX + int_spaces
                    FoundCount = FoundCount + 1
                End If
            Next
        Next

        FindAndSquigglyText = FoundCount
        Exit Function
Whoa:
        FindAndSquigglyText = -1
        MsgBox(Err.Description, vbOKOnly + vbSystemModal)
        Call Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)


    End Function

    ''' <summary>
    ''' Flattens every page, index 0 through NumPages - 1.
    ''' </summary>
    Sub FlattenPages()

        jso.FlattenPages(0, jso.NumPages - 1, 0)
    End Sub
    Sub FlattenPages(ByVal lngStartPage As Integer)


        ' 0 flattens the whole document, and a negative start also begins at the first page. A
        ' start of 3 flattens index 2 through the last page.
        If lngStartPage = 0 Then
            jso.FlattenPages(0, jso.NumPages - 1, 0)
        Else
            jso.FlattenPages(IIf(lngStartPage > 0, lngStartPage - 1, 0), jso.NumPages - 1, 0)
        End If

    End Sub

    Sub FlattenPages(ByVal lngStartPage As Integer, ByVal lngEndPage As Integer)

        ' Each bound is mapped on its own, so a start of 2 with an end of 0 flattens index 1
        ' through the last page.
        If lngStartPage = 0 And lngEndPage = 0 Then
            jso.FlattenPages(0, jso.NumPages - 1, 0)
        Else
            jso.FlattenPages(IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), 0)
        End If

    End Sub

    ''' <summary>
    ''' Fills varAnnots with the Name of each annotation in the document and returns how many there
    ''' are (UBound + 1).
    ''' </summary>
    Function GetAnnotations(ByRef varAnnots As Array) As Integer


        On Error GoTo Whoa

        Dim MyTmpArray() As Object
        Dim lnCtr As Integer
        Dim mytextobject As Object
        Dim textArry As Object

        ' Brings the annotation list up to date before getAnnots reads it.
        jso.syncAnnotScan()
        textArry = jso.getAnnots()
        If IsNothing(textArry) OrElse UBound(textArry) < 0 Then
            GetAnnotations = 0
            Exit Function
        End If

        For lnCtr = 0 To UBound(textArry)
            mytextobject = textArry(lnCtr)
            Dim objAnnot = mytextobject.getProps
            ' The array grows by one slot on each pass, keeping the names already stored.
            ReDim Preserve MyTmpArray(lnCtr)
            MyTmpArray(lnCtr) = objAnnot.Name
        Next

        varAnnots = Support.CopyArray(MyTmpArray)
        GetAnnotations = UBound(MyTmpArray) + 1

        Exit Function


Whoa:

        GetAnnotations = 0
        ' The result is set to 0, then the error is raised again with this assembly's name as its
        ' source, so the caller gets the error.
        Call Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    Function GetAnnotations(ByRef varAnnots As Array, ByVal lngPage As Integer) As Integer


        On Error GoTo Whoa

        Dim MyTmpArray() As Object
        Dim lnCtr As Integer
        Dim mytextobject As Object
        Dim textArry As Object

        jso.syncAnnotScan()
        ' Page 0 lists annotations from all pages; any other value is a 1-based page number.
        If lngPage = 0 Then
            textArry = jso.getAnnots()
        Else
            textArry = jso.getAnnots(lngPage - 1)
        End If

        For lnCtr = 0 To UBound(textArry)
            mytextobject = textArry(lnCtr)
            Dim objAnnot = mytextobject.getProps
            ReDim Preserve MyTmpArray(lnCtr)

            MyTmpArray(lnCtr) = objAnnot.Name
        Next

        varAnnots = Support.CopyArray(MyTmpArray)
        GetAnnotations = UBound(MyTmpArray) + 1

        Exit Function


Whoa:

        GetAnnotations = 0
        Call Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    ''' <summary>
    ''' Fills varFields with field names in index order and returns their count.
    ''' </summary>
    Function GetFieldsArray(ByRef varFields As Array) As Integer


        On Error GoTo Whoa

        Dim strNames() As Object
        Dim i As Integer

        For i = 0 To jso.NumFields - 1
            ReDim Preserve strNames(i)
            strNames(i) = jso.getNthFieldName(i)
        Next i
        If strNames Is Nothing Then
            GetFieldsArray = 0
            Exit Function
        End If

        varFields = Support.CopyArray(strNames)
        GetFieldsArray = UBound(strNames) + 1

        Exit Function


Whoa:

        ' Unlike GetAnnotations, this handler returns -1 and raises nothing.
        GetFieldsArray = -1


    End Function

    Function GetFields() As Collection


        Dim colFields As New Collection
        Dim ctr As Integer

        On Error Resume Next

        For ctr = 1 To colFields.Count

            colFields.Remove(ctr)

        Next

        For ctr = 0 To jso.NumFields - 1
            ' Names are added in field index order, passing ctr + 1 as the key argument.
            colFields.Add(jso.GetNthFieldName(ctr), ctr + 1)
        Next

        GetFields = colFields

    End Function

    ''' <summary>
    ''' Maps an export format number to a type identifier; for example, 4 gives
    ''' "com.adobe.acrobat.jpeg" and any number outside 0 to 14 gives the pdf identifier.
    ''' </summary>
    Function GetFileType(ByVal i As Integer) As String

        On Error Resume Next
        GetFileType = "com.adobe.acrobat."
        Select Case i
            Case 0
                ' Val reads only the leading number of m_strVersion, so "9.0" gives 9 and format 0
                ' then returns the pdfa identifier.
                If Val(m_strVersion) < 8 Then
                    GetFileType = GetFileType & "pdf"
                Else
                    GetFileType = "com.callas.preflight.pdfa"
                End If
            Case 1
                GetFileType = GetFileType & "eps"
            Case 2
                GetFileType = GetFileType & "html-3-20"
            Case 3
                GetFileType = GetFileType & "html-4-01-css-1-00"
            Case 4
                GetFileType = GetFileType & "jpeg"
            Case 5
                GetFileType = GetFileType & "jp2k"
            Case 6
                GetFileType = GetFileType & "doc"
            Case 7
                GetFileType = GetFileType & "png"
            Case 8
                GetFileType = GetFileType & "ps"
            Case 9
                GetFileType = GetFileType & "rtf"
            Case 10
                GetFileType = GetFileType & "accesstext"
            Case 11
                GetFileType = GetFileType & "plain-text"
            Case 12
                GetFileType = GetFileType & "tiff"
            Case 13
                GetFileType = GetFileType & "xml-1-00"
            Case 14
                GetFileType = GetFileType & "xdp"
            Case Else
                GetFileType = GetFileType & "pdf"
        End Select
    End Function


End Class
