' Scans a span of pages of the document held in the late-bound jso field for runs of consecutive
' words whose joined text equals a phrase, and underlines each matched word with its own
' annotation. Option Strict Off is what allows the calls on jso, annot and annotProps, which are
' typed Object, to be resolved at run time. For each page the method reads the word count, builds
' a candidate from the words at each start index and compares it with the phrase. On a match it
' creates and configures one annotation per word, then skips ahead.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class Document

	'- pointer to de COM object

    ''' <summary>
    ''' Mark text as underline
    ''' </summary>
    ''' <param name="strFindText">text to find and underline</param>
    ''' <param name="lngStartPage">index of the first page to scan (0 indexed)</param>
    ''' <param name="lngEndPage">index of the last page to scan (0 indexed)</param>
    ''' <param name="blnCaseSensitive">case sensitive flag; if True, the search is case sensivite (helps narrow down the clusters of hits)</param>
    ''' <param name="varColor">array containing a predefined color format or a custom color format. optional.</param>
    ''' <param name="strAuthor">user name of the author. optional.</param>
    ''' <param name="strSubject">annotation subject. optional.</param>
    ''' <param name="blnLock">indicates if the object is locked against interactive pointer based deletion or changes in properties. optional.</param>
    ''' <param name="blnReadOnly">if True, forces the text annotation to be displayed read-only. optional.</param>
    ''' <param name="blnTransparent">if True, creates the annotation with a 0.5 transparency (halftone). optional.</param>
    ''' <param name="strContents">the text contents of the annotation object. optional.</param>
    ''' <param name="blnHidden">if True, the annotation object is hidden. optional.</param>
    ''' <param name="strName">a unique name for the annotation object. optional.</param>
    ''' <param name="blnPopupOpen">if True, the annotation is displayed with the popup note window open. optional.</param>
    ''' <param name="blnNoView">if True, the annotation is created with hidden and no-view flag turned on. Used to create manuals of arms and other dynamic behavior. optional.</param>
    ''' <param name="blnToggleNoView">if True, creates the annotation with noView flag toggled from toggleNoView flag.</param>
    ''' <returns>the number of occurrences found and underlined. In case of error, returns -1</returns>
    Public Function FindAndUnderlineText(ByVal strFindText As String, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnCaseSensitive As Boolean, ByVal varColor As System.Array, ByVal strAuthor As String, ByVal strSubject As String, ByVal blnLock As Boolean, ByVal blnReadOnly As Boolean, ByVal blnTransparent As Boolean, ByVal strContents As String, ByVal blnHidden As Boolean, ByVal strName As String, ByVal blnPopupOpen As Boolean, ByVal blnNoView As Boolean, ByVal blnToggleNoView As Boolean) As Integer
        ' From here on a failing statement is skipped and execution continues with the next one,
        ' so a failed word read or property assignment does not stop the scan.
        On Error Resume Next

        Dim annot As Object
        Dim annotProps As Object
        Dim intWordHighLightNum As Short
        Dim intWordHighLightIter As Short
        Dim intPgNum As Integer
        Dim intFirstHighLightPage As Integer
        Dim intLastHighLightPage As Integer
        Dim intWordsIter As Short
        Dim varQuadsSet As Object
        Dim intPageNumWords As Short
        Dim strActualText As String
        Dim varActualWord As String
        Dim lngRet As Integer

        ' The result is the last word index within one match: the inner loops run from 0 to it, so
        ' a value of 1 means each candidate is built from two consecutive words.
        intWordHighLightNum = Me.CountSpaces(strFindText)
        ' One slot per word of the phrase, holding that word's quads until its annotation is made.
        ReDim varQuadsSet(intWordHighLightNum)

        ' Page arguments are taken as 1-based here, with 0 or less meaning the default: start 3
        ' and end 5 scan page indices 2 to 4, while end 0 runs to the last page of the document.
        If lngEndPage > 0 Then
            intLastHighLightPage = lngEndPage - 1
        Else
            intLastHighLightPage = jso.NumPages - 1
        End If

        intFirstHighLightPage = CInt(IIf(lngStartPage > 0, lngStartPage - 1, 0))

        For intPgNum = intFirstHighLightPage To intLastHighLightPage
            'get number of words in a page.
            intPageNumWords = jso.getPageNumWords(intPgNum)

            For intWordsIter = 0 To intPageNumWords - 1
                strActualText = ""

                For intWordHighLightIter = 0 To intWordHighLightNum
                    ' Passing False keeps the word unstripped, so punctuation stays part of the
                    ' text compared; the index is the start word plus the word's position in the
                    ' phrase.
                    varActualWord = jso.getPageNthWord(intPgNum, CShort(intWordsIter + intWordHighLightIter), False)

                    ' CR and LF are removed so a word that ends a line can still compare equal.
                    If VB.VarType(varActualWord) = VariantType.String Then
                        varActualWord = Replace(varActualWord, vbCr, "")
                        varActualWord = Replace(varActualWord, vbLf, "")

                        varQuadsSet(intWordHighLightIter) = jso.getPageNthWordQuads(intPgNum, CShort(intWordsIter + intWordHighLightIter))
                        ' Words are appended with no separator added, and the joined string is
                        ' trimmed before the comparison.
                        strActualText = strActualText & varActualWord
                    End If
                Next intWordHighLightIter

                strActualText = Trim(strActualText)
                ' Binary comparison is exact, while Text comparison ignores case; a result of 0
                ' means the candidate equals the phrase.
                If StrComp(strActualText, strFindText, CInt(IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text))) = 0 Then
                    ' Every word of the match gets its own underline built from its own quads, so
                    ' the marks follow the words even when they lie on different lines.
                    For intWordHighLightIter = 0 To intWordHighLightNum
                        annot = jso.addAnnot()

                        'use the VBA Array-valued quads property to pass the quadrangles to the annotation
                        annotProps = annot.getProps

                        ' Delay defers the annotation's redraw while several properties change;
                        ' page, colour and type are committed in this first round.
                        annotProps.Delay = True
                        annotProps.page = intPgNum

                        If VB.IsArray(varColor) Then
                            annotProps.StrokeColor = varColor
                        Else
                            ' Without a colour array the underline is red.
                            annotProps.StrokeColor = jso.Color.red
                        End If

                        annotProps.Type = "Underline"

                        ' Clears any error raised by the assignments above before the properties
                        ' are applied.
                        If Err.Number Then Err.Clear()

                        annotProps.Delay = False

                        annot.setProps(annotProps)

                        ' Second round: fresh properties are read back from the annotation, the
                        ' word's quads and the optional settings are set on them, and setProps
                        ' applies them.
                        annotProps = annot.getProps

                        annotProps.Delay = True

                        annotProps.quads = varQuadsSet(intWordHighLightIter)
                        If Err.Number Then Err.Clear()

                        ' Blank or whitespace-only strings leave these properties unset; any
                        ' non-zero length counts as True.
                        If Len(Trim(strAuthor)) Then annotProps.author = strAuthor
                        If Len(Trim(strSubject)) Then annotProps.Subject = strSubject

                        If blnLock Then annotProps.Lock = True
                        If blnReadOnly Then annotProps.ReadOnly = True
                        ' 0.5 gives the halftone look.
                        If blnTransparent Then annotProps.opacity = 0.5

                        If Len(Trim(strContents)) Then annotProps.contents = strContents
                        If blnHidden Then annotProps.Hidden = True

                        If Len(Trim(strName)) Then annotProps.name = strName
                        If blnNoView Then annotProps.noView = True
                        If blnPopupOpen Then annotProps.PopupOpen = True
                        If blnToggleNoView Then annotProps.toggleNoView = True

                        annotProps.Delay = False

                        annot.setProps(annotProps)
                    Next intWordHighLightIter

                    ' Adds the match's last word index to the counter and the For step adds one
                    ' more, so a two-word match starting at word 10 makes word 12 the next start tried.
                    intWordsIter = intWordsIter + intWordHighLightNum
                    ' Counts occurrences, not annotations: three matches of a two-word phrase
                    ' return 3 with six underlines.
                    lngRet = lngRet + 1
                End If
            Next intWordsIter
        Next intPgNum

        FindAndUnderlineText = lngRet
        Exit Function

ErrH:
        ' This block sets -1, shows the error text in a system-modal box and raises the error
        ' again with the assembly name as its source.
        FindAndUnderlineText = -1
        MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)

    End Function

End Class
