' Adds notes and text form fields to an open PDF through two automation objects: m_objDoc supplies
' page geometry, and jso supplies annotations, fields, colours and page text. FindAndCommentText
' scans a page range word by word. For each match it passes the first word's quad to
' CreateTextAnnot2, which places a note whose popup sits at the page's top-left corner.
' CreateTextField builds one text field and sets its properties inside a single delayed batch.
' Every method runs under On Error Resume Next, so a failing automation call is skipped and the
' rest of the method still runs.
Imports System.Runtime.InteropServices
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Public Class Document


#Region "Create an Annotation"
    ''' <summary>
    ''' Creates one note annotation on a 1-based page at point pt, with a closed or open popup, a
    ''' default yellow colour and optional half opacity.
    ''' </summary>
    Private Sub CreateTextAnnot2(ByVal lngPage As Integer, ByVal strText As String, _
ByVal varColor As System.Array, ByVal strAuthor As String, ByVal strSubject As String, _
ByVal pt As System.Array, ByVal lngNoteIcon As Integer, ByVal strName As String, _
ByVal blnLock As Boolean, ByVal blnReadOnly As Boolean, ByVal blnPopupOpen As Boolean, _
ByVal lngNoteState As NoteStateType, ByVal intBorderWidth As Short, _
ByVal blnTransparent As Boolean)

        Dim objAnnot As Object, objAnnotProps As Object, IPage As Object
        Dim objSize As Object
        Dim pagePt(1) As Short
        Dim intPopup(3) As Short

        On Error Resume Next
        ' Callers pass 1-based pages and the viewer expects 0-based ones, so page 1 becomes index
        ' 0 here and in the page property below.
        IPage = m_objDoc.AcquirePage(lngPage - 1)
        objSize = IPage.GetSize

        '***Create a popup for the Note
        intPopup(0) = 0
        ' The popup spans x 0 to 200 and the top 100 units of the page; for a page 792 high that
        ' gives the rectangle 0, 692, 200, 792.
        intPopup(1) = objSize.y - 100
        intPopup(2) = 200
        intPopup(3) = objSize.y
        ' In the first pass the note is created as a Text annotation with its contents and
        ' committed. The properties are then read again, so the second pass edits the committed
        ' annotation.
        objAnnot = jso.addAnnot()
        objAnnotProps = objAnnot.getProps
        ' Delay holds property changes until it is set back to False, so each pass is applied as
        ' one batch by setProps.
        objAnnotProps.Delay = True
        objAnnotProps.Type = "Text"
        objAnnotProps.contents = strText
        objAnnotProps.Delay = False
        objAnnot.setProps(objAnnotProps)
        objAnnotProps = objAnnot.getProps
        objAnnotProps.Delay = True
        objAnnotProps.State = GetNoteState(lngNoteState)
        objAnnotProps.page = lngPage - 1
        objAnnotProps.Point = pt
        objAnnotProps.PopupRect = VB6.CopyArray(intPopup)
        objAnnotProps.author = strAuthor
        objAnnotProps.Subject = strSubject
        objAnnotProps.NoteIcon = GetNoteIcon(lngNoteIcon)

        ' Anything that is not an array, including Nothing, falls back to the viewer's yellow.
        If IsArray(varColor) Then
            objAnnotProps.StrokeColor = varColor
        Else
            objAnnotProps.StrokeColor = jso.Color.yellow
        End If

        ' The name is assigned only when it is non-empty, so an empty string leaves the viewer's
        ' own name in place.
        If (strName.Length) > 0 Then
            objAnnotProps.Name = strName
        End If
        objAnnotProps.PopupOpen = blnPopupOpen
        objAnnotProps.Width = intBorderWidth
        objAnnotProps.Lock = blnLock
        objAnnotProps.ReadOnly = blnReadOnly
        ' Transparent notes get opacity 0.5, and all others get full opacity 1.0.
        objAnnotProps.opacity = IIf(blnTransparent, 0.5, 1.0)
        objAnnotProps.Delay = False
        objAnnot.setProps(objAnnotProps)
        '***Clean Up
        IPage = Nothing
        objSize = Nothing
        objAnnotProps = Nothing
        objAnnot = Nothing
    End Sub
#End Region
#Region "Form Fields"

    ''' <summary>
    ''' Adds a text field on a 1-based page and applies its properties. The colours fall back to
    ''' white fill, black border and black text when no array is given.
    ''' </summary>
    Public Sub CreateTextField(ByVal strName As String, ByVal lngPage As Integer, ByVal varCoords As System.Array, _
   ByVal lngAlignment As AlignType, ByVal lngBorder As FieldBorderType, _
   ByVal intCharLimit As Short, ByVal blnComb As Boolean, ByVal intCalcOrderIndex As Short, _
   ByVal strDefaultValue As String, ByVal lngFieldDisplay As FieldDisplayType, _
   ByVal blnDoNotSpellCheck As Boolean, ByVal blnFileSelect As Boolean, _
   ByVal varFillColor As System.Array, ByVal intLineWidth As FieldLineWidthType, _
   ByVal blnMultiLine As Boolean, ByVal blnPassword As Boolean, ByVal blnReadOnly As Boolean, _
   ByVal blnRequired As Boolean, ByVal varBorderColor As System.Array, _
   ByVal strSubmitName As String, ByVal varTextColor As System.Array, ByVal lngFont As FontType, _
   ByVal intTextSize As Short, ByVal strToolTipText As String, Optional ByVal VarValue As Object = Nothing, _
   Optional ByVal lngTrigger As FieldTriggerType = FieldTriggerType.pdoNone, Optional ByVal strAction As String = "", Optional ByVal lngRotation As RotationType = RotationType.pdo__0)

        Dim objField As Object

        On Error Resume Next


        ' The page is converted to a 0-based index, and varCoords is passed through unchanged as
        ' the field rectangle.
        objField = jso.addField(strName, "text", lngPage - 1, varCoords)

        '***trigger
        If lngTrigger <> FieldTriggerType.pdoNone Then
            ' The action is attached before the Delay batch opens, so it is applied at once.
            objField.setAction(GetTrigger(lngTrigger), strAction)
        End If
        ' The property changes from here until Delay is cleared are applied together.
        objField.Delay = True

        '***Text Alignment for Form Field
        objField.Alignment = GetAlignment(lngAlignment)

        '***Border Style
        objField.BorderStyle = GetFieldBorder(lngBorder)
        ' A limit of zero or less leaves the character limit unset.
        If intCharLimit > 0 Then
            objField.CharLimit = intCharLimit
        End If
        '***Comb
        objField.Comb = blnComb
        '***Calculation order index
        objField.CalcOrderIndex = intCalcOrderIndex
        If strDefaultValue.Length > 0 Then
            objField.DefaultValue = strDefaultValue
        End If
        objField.DoNotSpellCheck = blnDoNotSpellCheck
        '***Field Display
        objField.Display = lngFieldDisplay
        objField.FileSelect = blnFileSelect
        If IsArray(varFillColor) Then
            objField.FillColor = varFillColor
        Else
            objField.FillColor = jso.Color.white
        End If
        objField.LineWidth = intLineWidth
        objField.MultiLine = blnMultiLine
        objField.Password = blnPassword
        objField.ReadOnly = blnReadOnly
        objField.Required = blnRequired

        If IsArray(varBorderColor) Then
            objField.StrokeColor = varBorderColor
        Else
            objField.StrokeColor = jso.Color.black
        End If
        If strSubmitName.Length > 0 Then
            objField.SubmitName = strSubmitName
        End If

        If IsArray(varTextColor) Then
            objField.TextColor = varTextColor
        Else
            objField.TextColor = jso.Color.black
        End If
        objField.TextFont = GetFont(lngFont)
        objField.TextSize = intTextSize
        If strToolTipText.Length > 0 Then
            ' The tooltip text is stored in the field's UserName property, and only when it is
            ' non-empty.
            objField.UserName = strToolTipText
        End If
        ' Only positive rotations are assigned; zero or less leaves the field's rotation as it is.
        If lngRotation > 0 Then
            objField.Rotation = lngRotation
        End If
        ' The value is set last, and the next line closes the batch.
        objField.Value = VarValue
        objField.Delay = False
    End Sub
#End Region
#Region "Find And Comment Text"
    ''' <summary>
    ''' Returns the number of matches in the page range and adds one note per match, placed at the
    ''' match's first word. A start or end page of zero or less means the first or last page.
    ''' </summary>
    Public Function FindAndCommentText(ByVal strFindText As String, _
        ByVal strText As String, _
        ByVal lngStartPage As Integer, _
        ByVal lngEndPage As Integer, _
        ByVal blnCaseSensitive As Boolean, _
        ByVal lngNoteIcon As NoteIconType, _
        ByVal varColor As Array, _
        ByVal strAuthor As String, _
        ByVal strSubject As String, _
        ByVal intBorderWidth As Short, _
        ByVal blnLock As Boolean, _
        ByVal blnReadOnly As Boolean, _
        ByVal lngAlignment As AlignType, _
        ByVal lngNoteState As NoteStateType, _
        ByVal blnTransparent As Boolean) _
        As Integer


        Dim i As Short, j As Short, m As Short, intNumWords As Short, k As Integer, n As Integer, intCount As Integer
        Dim varQuad1 As Object, varQuad2 As Object, varReturn As Object
        Dim strText2 As String, strWord As String
        On Error Resume Next
        ' A phrase is matched as i + 1 consecutive words, where i comes from CountSpaces.
        i = CountSpaces(strFindText)

        If lngEndPage > 0 Then
            n = lngEndPage - 1
        Else
            n = jso.NumPages - 1
        End If


        ' With start 2 and end 4, k runs over the 0-based pages 1 to 3.
        For k = IIf(lngStartPage > 0, lngStartPage - 1, 0) To n
            intNumWords = jso.getPageNumWords(k)
            For j = 0 To intNumWords - 1
                strText2 = ""
                ' This builds the candidate text from word j and the next i words; the words are
                ' read unstripped, and line breaks are removed from each.
                For m = 0 To i
                    strWord = jso.GetPageNthWord(k, j + m, False)
                    If VarType(strWord) = VariantType.String Then
                        strWord = Replace(strWord, vbCr, "")
                        strWord = Replace(strWord, vbLf, "")
                        If m = 0 Then
                            ' The first word's quad is kept as the note position. The last word's
                            ' quad is read when m reaches i.
                            varReturn = jso.GetPageNthWordQuads(k, j + m)
                            If IsArray(varReturn) Then
                                varQuad1 = varReturn(0)
                            End If
                        End If

                        If m = i Then
                            varReturn = jso.GetPageNthWordQuads(k, j + m)
                            If IsArray(varReturn) Then
                                varQuad2 = varReturn(0)
                            End If
                        End If
                        strText2 = strText2 & strWord
                    End If
                Next m
                strText2 = Trim(strText2)
                '***Now compare
                If StrComp(strText2, strFindText, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) = 0 Then
                    ' The note is named after its 1-based page, so all matches on one page share
                    ' the same name; its popup starts closed.
                    CreateTextAnnot2(k + 1, strText, IIf(IsArray(varColor), varColor, jso.Color.yellow), _
         strAuthor, strSubject, varQuad1, lngNoteIcon, "Comment" & CStr(k + 1), blnLock, blnReadOnly, False, _
         lngNoteState, intBorderWidth, blnTransparent)
                    ' This skips the matched words so that matches never overlap. With i = 1 and a
                    ' match at word 5, the scan resumes at word 7.
                    j = j + i
                    intCount = intCount + 1
                End If
            Next j
        Next k

        ' Zero means no match was found anywhere in the range.
        FindAndCommentText = intCount


        Exit Function
ErrorHandler:
        FindAndCommentText = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, Err.Description)
    End Function
#End Region
End Class
