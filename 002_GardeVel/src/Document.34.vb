' Searches pages of an Acrobat document, reached through the late-bound JavaScript object in jso,
' for a phrase and places one highlight annotation over each word of every match. The phrase's
' space count N gives N+1 words, and for each start word on a page that many consecutive words are
' joined and compared with the phrase. Each annotation is built in two setProps passes: the first
' fixes page, type and colour, and the second places the quad and the optional properties. After a
' match the scan jumps past the matched words, and jso must already hold the document object when
' the function is called.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Math
Imports System.Reflection

Partial Public Class Document


    ''' <summary>
    ''' Page numbers are one-based, and a start of 0 or less begins at the first page while an end
    ''' of 0 or less runs to the last, so start 2 and end 3 scan zero-based pages 1 and 2. Blank
    ''' strings and False flags leave the annotation's defaults untouched.
    ''' </summary>
    Public Function FindAndHighlightText(ByVal strFindText As String, _
                                         ByVal lngStartPage As Integer, _
                                         ByVal lngEndPage As Integer, _
                                         ByVal blnCaseSensitive As Boolean, _
                                         ByVal varColor As System.Array, _
                                         ByVal strAuthor As String, _
                                         ByVal strSubject As String, _
                                         ByVal blnLock As Boolean, _
                                         ByVal blnReadOnly As Boolean, _
                                         ByVal blnTransparent As Boolean, _
                                         ByVal strContents As String, _
                                         ByVal blnHidden As Boolean, _
                                         ByVal strName As String, _
                                         ByVal blnPopupOpen As Boolean, _
                                         ByVal blnNoView As Boolean, _
                                         ByVal blnToggleNoView As Boolean) As Integer

        ' A failing Acrobat call is skipped rather than ending the search, so a bad page or word
        ' index or a rejected property leaves the function running with its count so far intact.
        On Error Resume Next

        Dim Annot
        Dim i As Integer
        Dim s As Object
        Dim lngNumWords As Short
        Dim lngWordCount As Short
        Dim lngPageCount As Integer
        Dim lngTermNumSpaces As Short
        Dim intSpaceCount As Short
        Dim strFoundText As String
        Dim lngResult As Integer
        Dim varWord As String
        Dim varQuad As Object

        ' Count the number of spaces in the search phrase
        lngTermNumSpaces = CountSpaces(strFindText)

        ' One slot per phrase word, so a phrase with two spaces holds three quads at indices 0 to
        ' 2, overwritten for each candidate.
        ReDim varQuad(lngTermNumSpaces)

        ' Find the last page number to search
        If lngEndPage > 0 Then
            lngPageCount = lngEndPage - 1
        Else
            ' NumPages is a count, so subtracting one gives the last zero-based page index.
            lngPageCount = jso.NumPages - 1
        End If

        ' Begin the loop through all the pages
        For i = IIf(lngStartPage > 0, lngStartPage - 1, 0) To lngPageCount

            ' Determine the number of words on the page
            lngNumWords = jso.getPageNumWords(i)

            ' Cycle through all the words
            For lngWordCount = 0 To lngNumWords - 1

                ' Reset for each start word, since each candidate is rebuilt from the words that
                ' follow it.
                strFoundText = ""

                ' Get the spaced words of the length of the search term
                For intSpaceCount = 0 To lngTermNumSpaces
                    ' Get the word
                    varWord = jso.getPageNthWord(i, lngWordCount + intSpaceCount, False)
                    ' With stripping turned off in the call above, each word keeps its trailing
                    ' whitespace, so the joined string keeps the spaces between phrase words and
                    ' the Trim below removes only the last one.
                    If VarType(varWord) = vbString Then
                        ' Clear crlf's
                        varWord = Replace(varWord, vbCr, "")
                        varWord = Replace(varWord, vbLf, "")

                        ' Record the quad of the word
                        varQuad(intSpaceCount) = jso.getPageNthWordQuads(i, lngWordCount + intSpaceCount)

                        ' Append it to the num spaces word so far
                        strFoundText = strFoundText & varWord
                    End If
                Next

                ' Trim spaces from end
                strFoundText = Trim(strFoundText)

                ' Compare the found text to the search term
                If StrComp(strFoundText, strFindText, _
                    IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) = 0 Then

                    ' If it's a match, cycle through the quadrilaterals
                    For intSpaceCount = 0 To lngTermNumSpaces

                        ' Found a match. Highlight according to parameters
                        Annot = jso.addAnnot
                        ' Get the annotation's property object and set the properties
                        s = Annot.getProps
                        ' In the first pass Delay holds redraws while page, colour and Highlight
                        ' type are set, and a colour that is not an array falls back to Acrobat's
                        ' yellow.
                        With s
                            .Delay = True
                            .page = i
                            If IsArray(varColor) Then
                                ' Handle color array
                                .StrokeColor = varColor
                            Else
                                ' Handle non-array
                                .StrokeColor = jso.Color.yellow
                            End If
                            .Type = "Highlight"
                            ' Under Resume Next a failed assignment leaves Err set without
                            ' stopping, so it is cleared here to keep a stale error from carrying
                            ' into later steps.
                            If Err.Number Then Err.Clear()
                            .Delay = False
                        End With

                        ' Committing here makes the annotation a highlight on the right page
                        ' before its position and optional properties are applied in the second
                        ' pass.
                        Annot.setProps(s)
                        s = Annot.getProps() ' get the 'delay' property object again, the idea being that 'delay'
                        s.Delay = True        ' can be used to delay screen redraws until after the annot is
                        ' filled in with other properties in the code that follows.

                        ' Set the location
                        s.quads = varQuad(intSpaceCount)
                        If Err.Number Then Err.Clear()

                        ' Set other props
                        ' Set author
                        If Len(Trim(strAuthor)) Then
                            ' The trimmed length is non-zero only for non-blank input, so
                            ' whitespace-only strings leave author, subject, contents and name
                            ' unset.
                            s.author = strAuthor
                        End If

                        ' Set subject
                        If Len(Trim(strSubject)) Then
                            s.Subject = strSubject
                        End If

                        ' Lock
                        If blnLock Then
                            s.Lock = True
                        End If

                        ' Read-Only
                        If blnReadOnly Then
                            s.ReadOnly = True
                        End If

                        ' Transparent
                        If blnTransparent Then
                            ' Transparent maps to half opacity, and otherwise the annotation keeps
                            ' its default opacity.
                            s.opacity = 0.5
                        End If

                        ' Set contents
                        If Len(Trim(strContents)) Then
                            s.contents = strContents
                        End If

                        ' Hidden
                        If blnHidden Then
                            s.Hidden = True
                        End If

                        ' Name
                        If Len(Trim(strName)) Then
                            s.name = strName
                        End If

                        ' noView
                        If blnNoView Then
                            s.noView = True
                        End If

                        ' open a popup
                        If blnPopupOpen Then
                            s.PopupOpen = True
                        End If

                        If blnToggleNoView Then
                            s.toggleNoView = True
                        End If

                        ' Set the 'delay' property object's 'delay' to false
                        s.Delay = False
                        ' Set the 'delay' property object for the annotation
                        Annot.setProps(s)
                    Next

                    ' Moves the index to the last matched word so Next steps beyond them and none
                    ' of them starts another match, because changing the For variable inside the
                    ' loop shifts where the next iteration begins.
                    lngWordCount = lngWordCount + lngTermNumSpaces
                    ' Track number of matches
                    lngResult += 1
                End If
            Next
        Next

        ' The result counts phrase matches, not annotations, so a three-word match adds three
        ' highlights but adds only one here.
        FindAndHighlightText = lngResult
        Exit Function

Err_FindAndHighlightText:
        FindAndHighlightText = -1
        Err.Raise(Err.Number, _
                Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                Err.Description)
    End Function
End Class
