' Adds drop-down list fields and sticky-note comments to a PDF through two late-bound objects. jso
' supplies addField, addAnnot and the Color constants, and m_objDoc is used only to acquire a page
' so its height can be read. Both routines take 1-based page numbers and subtract one before
' passing them on. Both run under On Error Resume Next, so a failing call or property set is
' skipped silently; if jso is not set, nothing is created and no error reaches the caller.
' Property changes are wrapped in Delay True and Delay False so each object is redrawn once, after
' all settings are applied.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.Compatibility
Imports System.Management
Imports System.IO.File
Imports System.IO.Path
Imports System.IO
Partial Public Class Document

#Region " Local Variables "
#End Region

    ' ************************************************************************************************************
    ' Routine: CreateComboBoxField
    ' 
    ' Purpose:  Creates a combo box form field for an interactive PDF file
    '
    ' Inputs:   strName = The name of the form field
    '           lngpage = The page on which to place the field starting with 1
    '           varCoords = Coordinates of Box as a 4 Element array
    '           varValues = list of values to put in the boxb
    '           lngBorder = Style of box used for the bordewr
    '
    ' Examples:
    '           objform.CreateComboBoxField("Select a date", 1, Array(430, 703, 540, 720), Array("4/13/2004", _
    '           "4/20/2004", "4/27/2004", "5/4/2004", "5/11/2004"), pdoBorder_Solid)
    '
    ' ************************************************************************************************************

    Public Sub CreateComboBoxField(ByVal strName As String, _
                      ByVal lngPage As Integer, _
                      ByVal varCoords As System.Array, _
                      ByVal varValues As System.Array, _
             Optional ByVal lngBorder As FieldBorderType = FieldBorderType.pdoFieldBorderSolid, _
             Optional ByVal blnCommitOnSelChange As Boolean = False, _
             Optional ByVal intCalcOrderIndex As Short = 0, _
             Optional ByVal strDefaultValue As String = "", _
             Optional ByVal blnEditable As Boolean = True, _
             Optional ByVal lngFieldDisplay As FieldDisplayType = FieldDisplayType.pdoFieldDisplayVisible, _
             Optional ByVal blnDoNotSpellCheck As Boolean = False, _
             Optional ByVal varFillColor As System.Array = Nothing, _
             Optional ByVal intLineWidth As FieldLineWidthType = FieldLineWidthType.pdoFieldLineWidthThin, _
             Optional ByVal blnReadOnly As Boolean = False, _
             Optional ByVal blnRequired As Boolean = False, _
             Optional ByVal varColor As System.Array = Nothing, _
             Optional ByVal strSubmitName As String = "", _
             Optional ByVal varTextColor As System.Array = Nothing, _
             Optional ByVal lngFont As FontType = FontType.pdoHelvetica, _
             Optional ByVal intTextSize As Short = 0, _
             Optional ByVal strToolTipText As String = "", _
             Optional ByVal VarValue As Object = Nothing, _
             Optional ByVal lngTrigger As FieldTriggerType = FieldTriggerType.pdoNone, _
             Optional ByVal strAction As String = "", _
             Optional ByVal lngRotation As RotationType = RotationType.pdo__0, _
             Optional ByVal varExportValues As Object = Nothing)

        ' Late-bound field returned by addField; every later property set goes through it, so a
        ' failed addField leaves the rest of the routine doing nothing.
        Dim objField As Object
        Dim ii As Short

        ' Ignore all errors
        On Error Resume Next

        ' Create the form field
        objField = jso.addField(strName, "combobox", lngPage - 1, varCoords)

        ' Add scriptJs Actions
        If lngTrigger <> FieldTriggerType.pdoNone Then
            ' The script text in strAction is attached only when a trigger other than pdoNone is
            ' given, and the trigger is passed through GetTrigger first.
            objField.setAction(GetTrigger(lngTrigger), strAction)
        End If

        ' Set Delay Flag so the field is not redrawn on each update
        objField.Delay = True

        ' Convert Border Value
        objField.BorderStyle = GetFieldBorder(lngBorder)

        ' Apply combobox settings
        objField.CommitOnSelChange = blnCommitOnSelChange
        ' Items are added only when varValues is an array; with Nothing the list stays empty.
        If IsArray(varValues) Then
            ' With export values, item ii shows varValues(ii) and exports varExportValues(ii). The
            ' loop bound comes from varValues, so the export array must have at least as many
            ' elements.
            If IsArray(varExportValues) Then
                For ii = 0 To UBound(varValues)
                    ' An index of -1 appends, so items keep the order of the input array.
                    objField.insertItemAt(varValues(ii), varExportValues(ii), -1)
                Next
            Else
                ' With no export array, each entry exports its own display text; for ("A","B") the
                ' pairs are A/A and B/B.
                For ii = 0 To UBound(varValues)
                    objField.insertItemAt(varValues(ii), varValues(ii), -1)
                Next
            End If
        End If

        ' Apply field settings
        objField.CalcOrderIndex = intCalcOrderIndex
        ' An empty default is not assigned, so the field keeps whatever default it already had.
        If strDefaultValue.Length > 0 Then objField.DefaultValue = strDefaultValue
        objField.Editable = blnEditable
        objField.DoNotSpellCheck = blnDoNotSpellCheck
        ' Display receives the enum value directly, unlike border and font, which go through
        ' helper routines.
        objField.Display = lngFieldDisplay
        ' When no colour array is given, the fill defaults to white, and the stroke and text
        ' colours below default to black.
        If IsArray(varFillColor) Then
            objField.FillColor = varFillColor
        Else
            objField.FillColor = jso.Color.white
        End If
        objField.LineWidth = intLineWidth
        objField.ReadOnly = blnReadOnly
        objField.Required = blnRequired
        If IsArray(varColor) Then
            objField.StrokeColor = varColor
        Else
            objField.StrokeColor = jso.Color.black
        End If
        If strSubmitName.Length > 0 Then objField.SubmitName = strSubmitName
        If IsArray(varTextColor) Then
            objField.TextColor = varTextColor
        Else
            objField.TextColor = jso.Color.black
        End If
        objField.TextFont = GetFont(lngFont)
        ' The size is passed through as given, including the default of 0.
        objField.TextSize = intTextSize
        If strToolTipText.Length > 0 Then objField.UserName = strToolTipText
        ' Value is assigned even when VarValue is Nothing.
        objField.Value = VarValue
        ' Rotation is written only for enum values above zero; otherwise the field's existing
        ' rotation is left alone.
        If lngRotation > 0 Then objField.Rotation = lngRotation

        ' Set the Delay Flag to False so that further updates redraw the field contents
        objField.Delay = False

    End Sub

    ' ************************************************************************************************************
    ' Routine: CreateComment
    ' 
    ' Purpose:  Creates a Comment field for an interactive PDF file
    '
    ' Inputs:   lngpage = The page on which to place the comment startting with 1
    '           strComment = The text of the comment
    '           varColor = An Array of Integers {RGB} for the BackGround Color of the comment
    '           strAuthor = The of the person who owns this comment (default to Adobe User Name)
    '           strSubject = The short subject of the comment
    '           intLeftMargin = The Left Margin Placement of the comment "Pin" on the page
    '           intTopMargin = The Top Margin Placement of the comment "Pin" on the page
    '           lngNoteIcon =  "Pushpin" binary icon, "Exclamation" exclamation point icon,
    '                          "QUestion" Question mark icon, "Speechbubble" to generate a word balloon icon
    '           strName = The unique name for the comment object
    '           blnLock = Lock the comment from editing
    '           blnReadonly = Make the comment "Read Only"
    '           blnPopupOpen = Show popup initially as "Open"
    '           lngNoteState = Show popup's "Open/Closed" state
    '           intBorderWidth = The border width 0-12, 0 = invisible
    '           sngOpacity = The opacity of the comment object from 0 to 1
    ' Examples:
    '           objform.CreateComment(1, "This is a Comment!", Array(255,0,0), "Author", "This is a comment", 100, 200, pdoNote_Icon_Comment,"myComment", _
    '                                 False,False,True, pdoNoteState_Normal, 2, 0.75)
    '
    ' ************************************************************************************************************
    Public Sub CreateComment( _
                    ByVal lngPage As Integer, _
                    ByVal strComment As String, _
                    ByVal varColor As System.Array, _
                    ByVal strAuthor As String, _
                    ByVal strSubject As String, _
                    ByVal intLeftMargin As Short, _
                    ByVal intTopMargin As Short, _
                    ByVal lngNoteIcon As NoteIconType, _
                    ByVal strName As String, _
                    ByVal blnLock As Boolean, _
                    ByVal blnReadOnly As Boolean, _
                    ByVal blnPopupOpen As Boolean, _
                    ByVal lngNoteState As NoteStateType, _
                    ByVal intBorderWidth As Short, _
                    ByVal sngOpacity As Single)

        ' Page object is held only long enough to read its size.
        Dim objPage As Object
        Dim objSize As Object
        Dim objAnnots As Object
        Dim objNote As Object
        ' Note anchor as (x, y) in page units, stored as Short, so coordinates are truncated to
        ' whole numbers.
        Dim varNotePos(1) As Short
        ' Popup rectangle in the order left, bottom, right, top.
        Dim varPopupRect(3) As Short

        On Error Resume Next

        ' Aquire the page
        objPage = m_objDoc.AcquirePage(lngPage - 1)
        ' objSize.y is the page height, which turns top-down margins into bottom-up page
        ' coordinates.
        objSize = objPage.GetSize

        ' Assign the margins to the Annotion Position
        varNotePos(0) = intLeftMargin
        ' On a page 792 high with margins 100 and 200, the anchor is (100, 592).
        varNotePos(1) = objSize.y - intTopMargin

        ' Assign the Pop Up annotion positions
        varPopupRect(0) = 0
        ' The popup is always a fixed 200 by 100 box in the top-left corner, independent of the
        ' margins. On a 792-high page it is (0, 692, 200, 792).
        varPopupRect(1) = objSize.y - 100
        varPopupRect(2) = 200
        varPopupRect(3) = objSize.y

        ' Creaste the Annotion object
        objAnnots = jso.addAnnot
        ' addAnnot is called without arguments. Its settings are edited on the property object
        ' returned by getProps and only take effect when passed back through setProps.
        objNote = objAnnots.getProps

        ' Create the comment object
        objNote.Delay = True
        ' Set the annotion "Type"
        objNote.Type = "Text"
        ' The type and text are committed in a first setProps, before any other property is
        ' applied.
        objNote.contents = strComment
        objNote.Delay = False
        ' Set the new comment object in the object's properties
        objAnnots.setProps(objNote)

        ' Refetch the properties after setting them
        objNote = objAnnots.getProps
        ' The properties are re-read after the first commit, so the second pass edits the
        ' annotation's current state rather than the stale copy.
        objNote.Delay = True
        ' Set the state of the object
        objNote.State = GetNoteState(lngNoteState)
        ' Assign the Page
        objNote.page = lngPage - 1
        ' Set the Position 
        objNote.Point = Microsoft.VisualBasic.Compatibility.VB6.CopyArray(varNotePos)
        ' CopyArray passes copies of the local position arrays rather than the arrays themselves.
        objNote.PopupRect = Microsoft.VisualBasic.Compatibility.VB6.CopyArray(varPopupRect)
        ' Set the Author, Subect, Icon and color of the comment object
        objNote.author = strAuthor
        objNote.Subject = strSubject
        ' The icon, like the state above, is passed through a helper before being assigned.
        objNote.NoteIcon = GetNoteIcon(lngNoteIcon)
        ' Without a colour array the note defaults to yellow.
        If IsArray(varColor) Then
            objNote.StrokeColor = varColor
        Else
            objNote.StrokeColor = jso.Color.yellow
        End If
        ' Set the uniwue name for the comment object
        If strName.Length > 0 Then objNote.Name = strName
        ' Set the Locked state
        objNote.Lock = blnLock
        ' Set the Read Only State
        objNote.ReadOnly = blnReadOnly
        ' Set the Popup state
        objNote.PopupOpen = blnPopupOpen
        '   Set the Border Width
        objNote.Width = intBorderWidth
        ' Set the Opacity
        objNote.opacity = sngOpacity
        ' Clearing Delay before the second setProps applies all settings together.
        objNote.Delay = False
        ' Now set the new comment properties
        objAnnots.setProps(objNote)

        ' Release the varables
        objPage = Nothing
        ' References are released after the final commit; the annotation itself stays in the
        ' document.
        objSize = Nothing
        objNote = Nothing
        objAnnots = Nothing

    End Sub
End Class
