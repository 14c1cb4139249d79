' Wraps a scripting object held in jso, forwarding property reads and writes plus page, sound and
' mail commands to it, and converting the 1-based page numbers callers pass into the 0-based
' indices the object takes. FindAndOverwriteText walks the words of each page in a range, joins
' runs of consecutive words as long as the search phrase, and places a free-text annotation over
' every match using the positions of the first and last word of the run. The Get functions map
' numeric codes to names, each with its own fallback for unknown codes. CloseDoc releases jso and
' m_objDoc and clears m_strTPath; while m_strTPath is non-empty, Path and DocumentFilename report
' "Stream Object" instead of asking jso.
Imports ADODB
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports System.Management
Imports System.ComponentModel

Partial Public Class Document

    ''' <summary>
    ''' Returns the number of matches covered; page numbers are 1-based and inclusive, with 0
    ''' meaning the first page for the start or the last page for the end; on any error it sets -1
    ''' and re-raises.
    ''' </summary>
    Public Function FindAndOverwriteText(ByVal strFindText As String, ByVal strReplaceText As String, ByVal lngStartPage As Integer, _
            ByVal lngEndPage As Integer, ByVal blnCaseSensitive As Boolean, _
            ByVal lngFont As FontType, ByVal intWidth As Short, ByVal varColor As Array, ByVal varFillColor As Array, _
            ByVal blnBorder As Boolean, ByVal intY As Short) As Integer
        Dim intSpaces As Short
        Dim lngTemp As Integer
        Dim lngCount As Integer = 0
        Dim varValue1 As Object
        Dim varValue2 As Object
        Dim varRect(3) As Object

        On Error GoTo ErrorHandler
        With Me
            ' The count from CountSpaces sets the run length: the inner loop reads intSpaces + 1
            ' words per candidate, so "total due" with one space joins two words.
            intSpaces = .CountSpaces(strFindText)
            If (lngEndPage > 0) Then
                lngTemp = lngEndPage - 1
            Else
                lngTemp = jso.NumPages - 1
            End If
            Dim lngPageCount As Integer
            Dim i As Short
            Dim intPageNumWords As Short
            Dim intIndex As Short
            Dim intLenReplaceText As Short
            Dim strTempFindText As String
            Dim strTempPageWord As String
            Dim varTempOutputObject As Object
            intLenReplaceText = Len(strReplaceText)
            ' Converts to 0-based indices, e.g. start 3 and end 5 scan pages 2 to 4; a start of 0
            ' or below begins at page index 0.
            For lngPageCount = IIf(lngStartPage > 0, lngStartPage - 1, 0) To lngTemp
                intPageNumWords = jso.getPageNumWords(lngPageCount)
                For intIndex = 0 To (intPageNumWords - 1)
                    strTempFindText = ""
                    For i = 0 To intSpaces
                        ' Words are appended as returned, after removing CR and LF, so any spacing
                        ' between joined words comes only from the returned word text.
                        strTempPageWord = jso.getPageNthWord(lngPageCount, intIndex + i, False)
                        If VarType(strTempPageWord) = VariantType.String Then
                            strTempPageWord = Replace(strTempPageWord, vbCr, "")
                            strTempPageWord = Replace(strTempPageWord, vbLf, "")
                            If i = 0 Then
                                ' The first word's first quad supplies the left and lower
                                ' coordinates of the cover box.
                                varTempOutputObject = jso.getPageNthWordQuads(lngPageCount, intIndex + i)
                                If IsArray(varTempOutputObject) Then
                                    varValue1 = varTempOutputObject(0)
                                End If
                            End If
                            If i = intSpaces Then
                                ' The last word's first quad supplies the right and upper
                                ' coordinates; for a one-word search both come from the same word.
                                varTempOutputObject = jso.getPageNthWordQuads(lngPageCount, intIndex + i)
                                If IsArray(varTempOutputObject) Then
                                    varValue2 = varTempOutputObject(0)
                                End If
                            End If
                            strTempFindText = strTempFindText & strTempPageWord
                        End If
                    Next
                    ' Trim removes only leading and trailing spaces, so inner spacing must match
                    ' strFindText exactly.
                    strTempFindText = Trim(strTempFindText)
                    ' Binary comparison when case-sensitive, otherwise text comparison, which
                    ' ignores case.
                    If StrComp(strTempFindText, strFindText, IIf(blnCaseSensitive, VB.CompareMethod.Binary, VB.CompareMethod.Text)) = 0 Then
                        ' Default width is 6 units per replacement character, e.g. 10 characters
                        ' give 60; once set it stays for later matches.
                        If intWidth = 0 Then intWidth = intLenReplaceText * 6
                        ' The box spans from the first word's x to the last word's x plus the
                        ' width, lowered by 13.8 and shifted by intY; first word at (100, 700),
                        ' last at (150, 700), width 60, intY 0 gives [100, 686.2, 210, 700].
                        varRect(0) = varValue1(0)
                        varRect(1) = varValue1(1) - 13.8 + intY
                        varRect(2) = varValue2(0) + intWidth
                        varRect(3) = varValue2(1) + intY
                        ' The page goes back to 1-based; black text and white fill are used when
                        ' the colour arguments are not arrays, and blnBorder chooses 1 or 0.
                        CreateFreeTextAnnot(lngPageCount + 1, varRect, strReplaceText, IIf(IsArray(varColor), varColor, jso.Color.black), "", "", "", True, True, AlignType.pdoAlignLeft, IIf(IsArray(varFillColor), varFillColor, jso.Color.white), lngFont, 8, IIf(blnBorder, 1, 0), RotationType.pdo__0, 1.0F)
                        lngCount = lngCount + 1
                    End If
                Next
            Next

            ' Each word index starts its own candidate, so overlapping matches are counted
            ' separately, e.g. "a a" in "a a a" matches twice.
            FindAndOverwriteText = lngCount
        End With
        Exit Function
ErrorHandler:

        ' The -1 is set before the error is re-raised with this assembly's name as its source.
        FindAndOverwriteText = -1
        Err.Raise(Err.Number, Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    ''' <summary>
    ''' Reads and writes go straight to jso with no local copy.
    ''' </summary>
    Public Property MetaData() As String
        Get
            Return jso.MetaData
        End Get
        Set(ByVal value As String)
            jso.MetaData = value
        End Set
    End Property
    ''' <summary>
    ''' Both pdobtNone and an unknown code give an empty string.
    ''' </summary>
    Public Function GetTrigger(ByVal i As Integer) As String

        Select Case i
            Case FieldTriggerType.pdoNone
                GetTrigger = ""
            Case FieldTriggerType.pdoMouseUp
                GetTrigger = "MouseUp"
            Case FieldTriggerType.pdoMouseDown
                GetTrigger = "MouseDown"
            Case FieldTriggerType.pdoMouseEnter
                GetTrigger = "MouseEnter"
            Case FieldTriggerType.pdoMouseExit
                GetTrigger = "MouseExit"
            Case FieldTriggerType.pdoOnFocus
                GetTrigger = "OnFocus"
            Case FieldTriggerType.pdoOnBlur
                GetTrigger = "OnBlur"
            Case FieldTriggerType.pdoKeyStroke
                GetTrigger = "Keystroke"
            Case FieldTriggerType.pdoValidate
                GetTrigger = "Validate"
            Case FieldTriggerType.pdoCalculate
                GetTrigger = "Calculate"
            Case FieldTriggerType.pdoFormat
                GetTrigger = "Format"
            Case Else
                GetTrigger = ""
        End Select
    End Function
    ''' <summary>
    ''' Unknown codes fall back to "Note", the same as pdoNoteNote.
    ''' </summary>
    Public Function GetNoteIcon(ByVal i As Integer) As String

        Select Case i
            Case NoteIconType.pdoNoteIconCheck
                GetNoteIcon = "Check"
            Case NoteIconType.pdoNoteIconCircle
                GetNoteIcon = "Circle"
            Case NoteIconType.pdoNoteIconComment
                GetNoteIcon = "Comment"
            Case NoteIconType.pdoNoteIconCross
                GetNoteIcon = "Cross"
            Case NoteIconType.pdoNoteIconHelp
                GetNoteIcon = "Help"
            Case NoteIconType.pdoNoteIconInsert
                GetNoteIcon = "Insert"
            Case NoteIconType.pdoNoteIconKey
                GetNoteIcon = "Key"
            Case NoteIconType.pdoNoteIconNewParagraph
                GetNoteIcon = "NewParagraph"
            Case NoteIconType.pdoNoteIconNote
                GetNoteIcon = "Note"
            Case NoteIconType.pdoNoteIconParagraph
                GetNoteIcon = "Paragraph"
            Case NoteIconType.pdoNoteIconRightArrow
                GetNoteIcon = "RightArrow"
            Case NoteIconType.pdoNoteIconRightPointer
                GetNoteIcon = "RightPointer"
            Case NoteIconType.pdoNoteIconStar
                GetNoteIcon = "Star"
            Case NoteIconType.pdoNoteIconUpArrow
                GetNoteIcon = "UpArrow"
            Case NoteIconType.pdoNoteIconUpLeftArrow
                GetNoteIcon = "UpLeftArrow"
            Case Else
                GetNoteIcon = "Note"
        End Select
    End Function
    ''' <summary>
    ''' Unknown codes fall back to "None".
    ''' </summary>
    Public Function GetNoteState(ByVal i As Integer) As String

        Select Case i
            Case NoteStateType.pdoNoteStateNone
                GetNoteState = "None"
            Case NoteStateType.pdoNoteStateAccepted
                GetNoteState = "Accepted"
            Case NoteStateType.pdoNoteStateRejected
                GetNoteState = "Rejected"
            Case NoteStateType.pdoNoteStateCancelled
                GetNoteState = "Cancelled"
            Case NoteStateType.pdoNoteStateCompleted
                GetNoteState = "Completed"
            Case Else
                GetNoteState = "None"
        End Select
    End Function
    ''' <summary>
    ''' Names are lower-case; unknown codes fall back to "check".
    ''' </summary>
    Public Function GetGlyphStyle(ByVal i As Integer) As String

        Select Case i
            Case GlyphStyleType.pdoCheck
                GetGlyphStyle = "check"
            Case GlyphStyleType.pdoCross
                GetGlyphStyle = "cross"
            Case GlyphStyleType.pdoDiamond
                GetGlyphStyle = "diamond"
            Case GlyphStyleType.pdoCircle
                GetGlyphStyle = "circle"
            Case GlyphStyleType.pdoStar
                GetGlyphStyle = "star"
            Case GlyphStyleType.pdoSquare
                GetGlyphStyle = "square"
            Case Else
                GetGlyphStyle = "check"
        End Select
    End Function
    Public Sub CloseDoc()
        ' Lets every cleanup step run even when an earlier one fails.
        On Error Resume Next

        If Not jso Is Nothing Then
            ' Closes through jso before its COM reference is released and the field cleared.
            jso.CloseDoc(True)
            Marshal.ReleaseComObject(jso)
            jso = Nothing
        End If
        If Not m_objDoc Is Nothing Then
            Marshal.ReleaseComObject(m_objDoc)
            m_objDoc = Nothing
        End If
        ' Deletes only the temp file this object wrote for a stream, if there is one.
        If m_strTPath <> "" Then Kill(m_strTPath)
        m_strTPath = ""
    End Sub
    Public ReadOnly Property Path() As String
        Get
            ' A set m_strTPath yields the fixed text instead of jso's path.
            If m_strTPath = "" Then
                Return jso.Path
            Else
                Return "Stream Object"
            End If
        End Get
    End Property
    Public ReadOnly Property CreationDate() As Date
        Get
            Return jso.CreationDate
        End Get
    End Property
    Public ReadOnly Property Creator() As String
        Get
            Return jso.Creator
        End Get
    End Property
    Public ReadOnly Property DataObjects() As Array
        Get
            Return jso.DataObjects
        End Get
    End Property
    ''' <summary>
    ''' Calls the object's delete with no range, so which pages go depends on jso's own defaults.
    ''' </summary>
    Public Sub DeletePages()
        jso.DeletePages()
    End Sub
    ''' <summary>
    ''' Deletes from the 1-based start page through the last page, e.g. start 3 on a 10-page
    ''' document deletes indices 2 to 9; 0 starts at the first page.
    ''' </summary>
    Public Sub DeletePages(ByVal lngStartPage As Integer)

        If lngStartPage = 0 Then
            jso.DeletePages(0, jso.NumPages - 1)
        Else
            jso.DeletePages(lngStartPage - 1, jso.NumPages() - 1)
        End If
    End Sub
    ''' <summary>
    ''' A 0 for either bound means first or last page; (2, 4) deletes indices 1 to 3, and both 0
    ''' falls back to the no-range call.
    ''' </summary>
    Public Sub DeletePages(ByVal lngStartPage As Integer, ByVal lngEndPage As Integer)
        If lngStartPage = 0 And lngEndPage = 0 Then
            jso.DeletePages()
        ElseIf lngStartPage = 0 Then
            jso.DeletePages(0, lngEndPage - 1)
        ElseIf lngEndPage = 0 Then
            jso.DeletePages(lngStartPage - 1, jso.NumPages() - 1)
        Else
            jso.DeletePages(lngStartPage - 1, lngEndPage - 1)
        End If
    End Sub
    ''' <summary>
    ''' Passes the name unchanged to jso.
    ''' </summary>
    Public Sub DeleteSound(ByVal strName As String)
        jso.DeleteSound(strName)
    End Sub
    ''' <summary>
    ''' Reads and writes go straight to jso.
    ''' </summary>
    Public Property Dirty() As Boolean
        Get
            Return jso.Dirty
        End Get
        Set(ByVal value As Boolean)
            jso.Dirty = value
        End Set
    End Property
    Public Property Disclosed() As Boolean
        Get
            Return jso.Disclosed
        End Get
        Set(ByVal value As Boolean)
            jso.Disclosed = value
        End Set
    End Property
    Public ReadOnly Property DocumentFilename() As String
        Get
            ' Same stream rule as Path.
            If m_strTPath = "" Then
                Return jso.DocumentFilename
            Else
                Return "Stream Object"
            End If
        End Get
    End Property
    Public ReadOnly Property DynamicXFAForm() As Boolean
        Get
            Return jso.DynamicXFAForm
        End Get
    End Property

    ''' <summary>
    ''' The overloads fill each missing cc, bcc, subject and body with an empty string before
    ''' calling MailDoc.
    ''' </summary>
    Public Sub EmailDocument(ByVal blnShowWindow As Boolean, ByVal strTo As String)
        jso.MailDoc(blnShowWindow, strTo, "", "", "", "")
    End Sub
    Public Sub EmailDocument(ByVal blnShowWindow As Boolean, ByVal strTo As String, ByVal strCC As String)
        jso.MailDoc(blnShowWindow, strTo, strCC, "", "", "")
    End Sub
    Public Sub EmailDocument(ByVal blnShowWindow As Boolean, ByVal strTo As String, ByVal strCC As String, ByVal strBCC As String)
        jso.MailDoc(blnShowWindow, strTo, strCC, strBCC, "", "")
    End Sub
    Public Sub EmailDocument(ByVal blnShowWindow As Boolean, ByVal strTo As String, ByVal strCC As String, ByVal strBCC As String, ByVal strSubject As String)
        jso.MailDoc(blnShowWindow, strTo, strCC, strBCC, strSubject, "")
    End Sub
    Public Sub EmailDocument(ByVal blnShowWindow As Boolean, ByVal strTo As String, ByVal strCC As String, ByVal strBCC As String, ByVal strSubject As String, ByVal strBody As String)
        jso.MailDoc(blnShowWindow, strTo, strCC, strBCC, strSubject, strBody)
    End Sub
    ''' <summary>
    ''' Mails the form data with empty cc, bcc, subject and body.
    ''' </summary>
    Public Sub EmailForm(ByVal blnShowWindow As Boolean, ByVal strTo As String)
        jso.MailForm(blnShowWindow, strTo, "", "", "", "")
    End Sub

End Class
