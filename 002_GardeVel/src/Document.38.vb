' Reads annotation properties, page labels, rotation, words, word quads, word counts and
' search-phrase coordinates from the open PDF through the late-bound scripting object held in jso.
' Methods that take a page number treat it as 1-based and subtract one before calling the 0-based
' scripting API; the label and rotation getters send zero or negative pages to the first page.
' Failures are passed to Err.Raise with the executing assembly's name as source.
' GetTextCoordinates uses the same per-page word calls as the
' word-count methods, walking pages and word indexes in order.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection

Partial Public Class Document

#Region " METHODS "

#Region " --> ACCESS METHODS "
    Public Function GetFreeTextAnnotProperties(ByVal strName As String, ByVal lngPage As Integer) As FreeTextAnnotType
        ' Under Resume Next an error from GetAnnot or getProps is held in Err until the check
        ' below, instead of leaving the function at once.
        On Error Resume Next

        Dim val As Object
        Dim objJSAnnot As Object

        ' Page 1 becomes index 0; the annotation is looked up by name on that page, and getProps
        ' returns its property object.
        val = jso.GetAnnot(lngPage - 1, strName)

        objJSAnnot = val
        val = objJSAnnot.getProps

        If Err.Number <> 0 Then
            GetFreeTextAnnotProperties = Nothing         'declared value as initialized in the type
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            On Error GoTo 0
            Err.Raise(lngErrNumber, Assembly.GetExecutingAssembly().GetName().Name, strErrDescription)
            Exit Function
        End If

        ' Once the check has passed, Resume Next is still active, so a failing conversion such as
        ' CShort on an out-of-range value leaves that field at its default and the remaining
        ' fields are still copied.
        GetFreeTextAnnotProperties.Name = CStr(val.Name)
        GetFreeTextAnnotProperties.contents = CStr(val.contents)
        GetFreeTextAnnotProperties.Alignment = CShort(val.Alignment)
        GetFreeTextAnnotProperties.StrokeColor = val.StrokeColor
        GetFreeTextAnnotProperties.FillColor = val.FillColor
        GetFreeTextAnnotProperties.TextFont = CStr(val.TextFont)
        GetFreeTextAnnotProperties.TextSize = CShort(val.TextSize)
        GetFreeTextAnnotProperties.page = CShort(val.page)
        GetFreeTextAnnotProperties.Rect = val.Rect
        GetFreeTextAnnotProperties.author = CStr(val.author)
        GetFreeTextAnnotProperties.Subject = CStr(val.Subject)
        GetFreeTextAnnotProperties.Width = CShort(val.Width)
        ' The scripting properties Lock and ReadOnly are stored in Locked and Read_Only.
        GetFreeTextAnnotProperties.Locked = CBool(val.Lock)
        GetFreeTextAnnotProperties.Read_Only = CBool(val.ReadOnly)
        GetFreeTextAnnotProperties.Rotate = CShort(val.Rotate)

    End Function
    Public Function GetNthFieldName(ByVal intIndex As Short) As String
        Return jso.GetNthFieldName(intIndex)
    End Function
    Public Function GetNthTemplate(ByVal intIndex As Short) As String
        Return jso.GetNthTemplate(intIndex)
    End Function
    Public Function GetPageLabel(Optional ByVal lngPage As Integer = 0) As String
        ' For example, lngPage 3 asks for index 2, while 0 (the default) and 1 both ask for index
        ' 0.
        Return jso.GetPageLabel(IIf(lngPage > 0, lngPage - 1, 0))
    End Function
    Public Function GetPageNthWord(Optional ByVal lngPage As Long = 1, _
                                    Optional ByVal intWordIndex As Short = 0, _
                                    Optional ByVal blnStrip As Boolean = False) As String
        ' Only the page is shifted; intWordIndex is passed on unchanged as the 0-based word index,
        ' and blnStrip goes straight to the scripting call.
        Return jso.GetPageNthWord(lngPage - 1, intWordIndex, blnStrip)
    End Function
    Public Function GetPageNthWordQuads(Optional ByVal lngPage As Long = 1, Optional ByVal intWordIndex As Short = 0) As Object
        Return jso.GetPageNthWordQuads(lngPage - 1, intWordIndex)
    End Function
    Public Function GetPageRotation(Optional ByVal lngPage As Integer = 0) As Short
        On Error GoTo HandleErr

        Return jso.GetPageRotation(IIf(lngPage > 0, lngPage - 1, 0))

' Reached only on error, because the Return above leaves the function on success.
HandleErr:
        GetPageRotation = -1
        Err.Raise(Err.Number, Assembly.GetExecutingAssembly().GetName().Name, Err.Description)

    End Function
    Public Function GetPagesWordCount(ByRef varPages As Object) As Integer
        On Error GoTo HandleErr

        Dim aryPages() As Object
        Dim sht As Short
        Dim intTotalWords As Integer

        Dim i As Integer
        ' Pages are visited in order, so aryPages(i) holds the count for page i+1; with three
        ' pages of 10, 0 and 5 words the array is {10, 0, 5} and the total is 15.
        For i = 0 To jso.NumPages - 1
            ' A count above 32767 does not fit in the Short and raises an overflow, which jumps to
            ' HandleErr.
            sht = jso.getPageNumWords(i)
            ' The array grows by one element per page while keeping earlier counts.
            ReDim Preserve aryPages(i)
            aryPages(i) = sht
            intTotalWords += sht
        Next

        GetPagesWordCount = intTotalWords
        varPages = VB6.CopyArray(aryPages)

        Exit Function

HandleErr:
        GetPagesWordCount = -1
        Err.Raise(Err.Number, Assembly.GetExecutingAssembly().GetName().Name, Err.Description)
    End Function
    Public Function GetPagesWordCount(ByRef varPages As Array, ByVal lngPage As Integer) As Integer
        On Error GoTo HandleErr

        Dim aryPages() As Object
        Dim sht As Short
        Dim intTotalWords As Integer

        ' A positive page reads only that page, e.g. lngPage 2 reads index 1 into a one-element
        ' array; zero or negative counts all pages as in the other overload.
        If lngPage > 0 Then
            sht = jso.getPageNumWords(lngPage - 1)
            ReDim aryPages(0)
            aryPages(0) = sht
            intTotalWords = sht
        Else

            Dim i As Integer
            For i = 0 To jso.NumPages - 1
                sht = jso.getPageNumWords(i)
                ReDim Preserve aryPages(i)
                aryPages(i) = sht
                intTotalWords += sht
            Next
        End If
        GetPagesWordCount = intTotalWords
        varPages = VB6.CopyArray(aryPages)

        Exit Function

HandleErr:
        GetPagesWordCount = -1
        Err.Raise(Err.Number, Assembly.GetExecutingAssembly().GetName().Name, Err.Description)

    End Function
    ''' <summary>
    ''' 0 gives "Open", 1 gives "Close", and any other value also gives "Open".
    ''' </summary>
    Public Function GetPageTrigger(ByVal i As Integer) As String
        Select Case i
            Case 0
                GetPageTrigger = "Open"
            Case 1
                GetPageTrigger = "Close"
            Case Else
                GetPageTrigger = "Open"
        End Select
    End Function
    Public Function GetTextCoordinates(ByVal strFindText As String) As System.Array
        On Error GoTo HandleErr

        Dim blnTextFound As Boolean
        Dim aryReturnCoords As Object
        Dim shtSearchWords As Short
        Dim shtNumWords As Short
        Dim lngCount As Integer
        Dim shtWordCount As Short
        Dim strWord As String
        Dim tmpCoord As Object
        Dim varNumWord As String

        ' The result sets how many words after the first are joined to form each candidate; a
        ' result of 1 joins words n and n+1.
        shtSearchWords = Me.CountSpaces(strFindText)

        For lngCount = 0 To jso.NumPages - 1
            shtNumWords = jso.getPageNumWords(lngCount)

            For shtWordCount = 0 To shtNumWords - 1
                strWord = ""
                For i As Short = 0 To shtSearchWords
                    ' Words are joined with no separator added, so any spacing in the candidate
                    ' comes only from the words as returned with strip set to False.
                    varNumWord = jso.getPageNthWord(lngCount, shtWordCount + i, False)

                    If VB.VarType(varNumWord) = vbString Then
                        ' Removing line breaks lets a phrase that wraps across lines still match.
                        varNumWord = Replace(varNumWord, vbCr, "")
                        varNumWord = Replace(varNumWord, vbLf, "")

                        ' Only the first word's quads are kept, so a match reports the first quad
                        ' of the phrase's first word.
                        If i = 0 Then
                            tmpCoord = jso.getPageNthWordQuads(lngCount, shtWordCount + i)
                            If IsArray(tmpCoord) Then aryReturnCoords = tmpCoord(0)
                        End If

                        strWord &= varNumWord
                    End If
                Next

                ' Comparison is case-insensitive after trimming the ends.
                strWord = Trim(strWord)
                If StrComp(strWord, strFindText, CompareMethod.Text) = 0 Then
                    blnTextFound = True
                    Exit For
                End If

            Next

            ' The Exit For above leaves only the word loop, so the page loop needs its own exit to
            ' stop at the first match.
            If blnTextFound Then Exit For

        Next

        ' Returns Nothing when no page contains the phrase.
        If blnTextFound Then
            GetTextCoordinates = aryReturnCoords
        Else
            GetTextCoordinates = Nothing
        End If

        Exit Function

HandleErr:
        GetTextCoordinates = Nothing
        Err.Raise(Err.Number, Assembly.GetExecutingAssembly().GetName().Name, Err.Description)
    End Function


#End Region

#End Region

End Class
