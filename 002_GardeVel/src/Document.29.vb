' Adds radio-button and signature form fields, page templates and text (note) annotations to an
' open PDF through two late-bound objects: jso handles addField, addAnnot and CreateTemplate, and
' m_objDoc is used only to get a page and read its size. Callers pass one-based page numbers, and
' each method turns them into zero-based indexes. Fields and annotations are built the same way:
' create the item, set Delay true, assign the properties, then set Delay false. Missing color
' arrays fall back to fixed defaults. Option Strict Off is needed because every call goes through
' Object.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class Document

    ''' <summary>
    ''' Creates a radiobutton field.
    ''' </summary>
    Public Sub CreateRadioButtonField(ByVal strName As String, ByVal lngPage As Integer, _
                            ByVal varCoords As Array, ByVal varExportValues As Array, _
                            ByVal lngBorder As FieldBorderType, ByVal strDefaultValue As String, _
                            ByVal lngFieldDisplay As FieldDisplayType, ByVal varFillColor As Array, _
                            ByVal intLineWidth As FieldLineWidthType, ByVal blnReadOnly As Boolean, _
                            ByVal blnRequired As Boolean, ByVal varColor As Array, _
                            ByVal strSubmitName As String, ByVal varTextColor As Array, _
                            ByVal intTextSize As Short, ByVal strToolTipText As String, _
                            ByVal VarValue As Object, ByVal blnRadiosInUnison As Boolean, _
                            ByVal lngTrigger As FieldTriggerType, ByVal strAction As String, _
                            ByVal lngRotation As RotationType, ByVal lngGlyphStyle As GlyphStyleType)

        ' Declared without a type, so it is Object and every member access below is resolved at
        ' run time.
        Dim objField

        ' Any failing step raises its error to the caller, so no half-configured field is
        ' reported as created.
        On Error GoTo 0

        ' The page is one-based, so page 1 becomes index 0; varCoords is passed unchanged as the
        ' field's rectangle.
        objField = jso.addField(strName, "radiobutton", lngPage - 1, varCoords)

        ' pdoNone skips attaching an action, and strAction is then ignored; otherwise the trigger
        ' enum is mapped by GetTrigger.
        If lngTrigger <> FieldTriggerType.pdoNone Then
            objField.setAction(GetTrigger(lngTrigger), strAction)
        End If

        ' Delay stays true until the last step sets it false, so the property changes below are
        ' applied with a single redraw of the widget.
        objField.Delay = True
        objField.Style = GetGlyphStyle(lngGlyphStyle)
        objField.BorderStyle = GetFieldBorder(lngBorder)

        ' Export values and the default value are set only when supplied; a non-array or an empty
        ' string leaves what addField created.
        If IsArray(varExportValues) Then
            objField.ExportValues = varExportValues
        End If

        If strDefaultValue.Length > 0 Then
            objField.DefaultValue = strDefaultValue
        End If

        objField.Display = lngFieldDisplay
        objField.RadiosInUnison = blnRadiosInUnison

        ' A missing fill array falls back to white; stroke and text colors below fall back to
        ' black.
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

        If strSubmitName.Length > 0 Then
            objField.SubmitName = strSubmitName
        End If

        If IsArray(varTextColor) Then
            objField.TextColor = varTextColor
        Else
            objField.TextColor = jso.Color.black
        End If

        objField.TextSize = intTextSize

        If strToolTipText.Length > 0 Then
            objField.UserName = strToolTipText
        End If

        objField.Value = VarValue

        ' A rotation of zero or less skips the assignment, so the field keeps the rotation it was
        ' created with.
        If lngRotation > 0 Then
            objField.Rotation = lngRotation
        End If

        objField.Delay = False

    End Sub


    ''' <summary>
    ''' creates a signature field
    ''' </summary>
    Public Sub CreateSignatureField(ByVal strName As String, ByVal lngPage As Integer, _
                                    ByVal varCoords As Array, ByVal lngBorder As FieldBorderType, _
                                    ByVal lngFieldDisplay As FieldDisplayType, ByVal varFillColor As Array, _
                                    ByVal intLineWidth As FieldLineWidthType, ByVal blnReadOnly As Boolean, _
                                    ByVal blnRequired As Boolean, ByVal varColor As Array, _
                                    ByVal strSubmitName As String, ByVal varTextColor As Array, _
                                    ByVal intTextSize As Short, ByVal strToolTipText As String, _
                                    Optional ByVal VarValue As Object = Nothing, Optional ByVal lngTrigger As FieldTriggerType = FieldTriggerType.pdoNone, _
                                    Optional ByVal strAction As String = "", Optional ByVal lngRotation As RotationType = RotationType.pdo__0)

        Dim objField

        On Error GoTo 0

        ' Same sequence as the radio-button method, but with no glyph style, export values,
        ' default value or unison setting; the page is again made zero-based.
        objField = jso.addField(strName, "signature", CType(lngPage - 1, Integer), varCoords)

        If lngTrigger <> FieldTriggerType.pdoNone Then
            objField.setAction(GetTrigger(lngTrigger), strAction)
        End If

        objField.Delay = True
        objField.BorderStyle = GetFieldBorder(lngBorder)
        objField.Display = lngFieldDisplay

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

        If strSubmitName.Length > 0 Then
            objField.SubmitName = strSubmitName
        End If

        If IsArray(varTextColor) Then
            objField.TextColor = varTextColor
        Else
            objField.TextColor = jso.Color.black
        End If

        objField.TextSize = intTextSize

        If strToolTipText.Length > 0 Then
            objField.UserName = strToolTipText
        End If

        objField.Value = VarValue

        If lngRotation > 0 Then
            objField.Rotation = lngRotation
        End If

        objField.Delay = False

    End Sub

    ''' <summary>
    ''' Creates a template on the first page
    ''' </summary>
    Public Overloads Sub CreateTemplate()

        ' Index 0 is the first page.
        jso.CreateTemplate(0)

    End Sub

    ''' <summary>
    ''' Creates a template
    ''' </summary>
    Public Overloads Sub CreateTemplate(ByVal lngPage As Integer)

        ' Converts a one-based page to zero-based, with anything at or below zero mapped to the
        ' first page: 3 gives 2, while 0 and -5 both give 0.
        jso.CreateTemplate(IIf(lngPage > 0, lngPage - 1, 0))

    End Sub

    ''' <summary>
    ''' Creates a TextAnnot (aka noteannot) AT a specified location displaying a specified image
    ''' </summary>
    Public Sub CreateTextAnnot(ByVal lngPage As Integer, ByVal strText As String, _
                       ByVal varColor As Array, ByVal strAuthor As String, _
                       ByVal strSubject As String, ByVal intLeftMargin As Short, _
                       ByVal intTopMargin As Short, ByVal lngNoteIcon As NoteIconType, _
                       ByVal strName As String, ByVal blnLock As Boolean, _
                       ByVal blnReadOnly As Boolean, ByVal blnPopupOpen As Boolean, _
                       Optional ByVal lngNoteState As NoteStateType = NoteStateType.pdoNoteStateNone, Optional ByVal intBorderWidth As Short = 0, _
                       Optional ByVal sngOpacity As Single = 1)

        '// The location of the note
        Dim varPoint(1) As Short

        '// The location of the note's popup.
        Const intPopUpLeftOffset = 0
        ' Both offsets are zero, so the popup box is anchored at the page's left edge and top.
        Const intPopUpTopOffset = 0
        Dim varPopupRect(3) As Short


        Dim objPage8, objRect, objAnnot


        On Error GoTo 0
        ' AcquirePage takes a zero-based index, matching the page value set on the annotation
        ' further down.
        objPage8 = m_objDoc.AcquirePage(lngPage - 1)

        '// Get location on screen to place annot
        objRect = objPage8.GetSize()
        ' The x position is the left margin as given, measured from the page's left edge.
        varPoint(0) = intLeftMargin
        ' objRect.y is read as the page height; a height of 792 with a top margin of 50 puts the
        ' note at y 742.
        varPoint(1) = objRect.y - intTopMargin 'NOTE: PDF coordinates start at the bottom of a page instead of the top like graphics coordinates, which we are more used to

        '// Ensure that the popup appears in the same place in all viewers, 
        '// regardless of how large the viewer's window is
        varPopupRect(0) = intPopUpLeftOffset
        ' The popup rectangle is left, bottom, right, top: for a page height of 792 it is 0, 692,
        ' 200, 792, a box 200 wide and 100 tall in the top-left corner. The values are Short, so
        ' they must fit that range.
        varPopupRect(1) = objRect.y - (intPopUpTopOffset + 100)
        varPopupRect(2) = 200 + intPopUpLeftOffset 'Width of pop-up
        varPopupRect(3) = objRect.y

        Dim objProp8

        '// Construct the annotation
        objAnnot = jso.addAnnot
        ' The new annotation's properties are read, changed and written back in two passes; this
        ' first pass makes it a text annotation and sets its contents.
        objProp8 = objAnnot.getProps

        objProp8.Delay = True
        objProp8.Type = "Text"

        objProp8.contents = strText 'insert annot text here

        objProp8.Delay = False

        '// Construct the annotation
        objAnnot.setProps(objProp8)

        ' The properties are read again so the second pass starts from the annotation as it now
        ' stands.
        objProp8 = objAnnot.getProps
        objProp8.Delay = True

        objProp8.State = GetNoteState(lngNoteState)

        ' Zero-based, like the index passed to AcquirePage.
        objProp8.page = lngPage - 1

        '// The location of the annotation
        objProp8.Point = VB6.CopyArray(varPoint)

        '// What the pop-up looks like
        objProp8.PopupRect = VB6.CopyArray(varPopupRect)

        '// The note's owner
        objProp8.author = strAuthor

        '// The note's subject
        objProp8.Subject = strSubject

        '// The icon to use
        objProp8.NoteIcon = GetNoteIcon(lngNoteIcon)

        ' With no color array the note is stroked yellow.
        If IsArray(varColor) Then
            objProp8.StrokeColor = varColor
        Else
            objProp8.StrokeColor = jso.Color.yellow
        End If

        ' The name is set only when one is supplied, so an empty string keeps the name the
        ' annotation already has.
        If strName.Length > 0 Then
            objProp8.Name = strName
        End If

        objProp8.PopupOpen = blnPopupOpen

        objProp8.Width = intBorderWidth

        '// Prevent users from moving or resizing the annotation
        objProp8.Lock = blnLock

        '// Prevent users from modifying the annotation
        objProp8.ReadOnly = blnReadOnly

        ' The opacity is passed through unchanged.
        objProp8.opacity = sngOpacity

        objProp8.Delay = False
        ' This second setProps applies the state, position, popup, icon, color and lock settings
        ' together.
        objAnnot.setProps(objProp8)

        ' Drops the references to the page, size, properties and annotation objects.
        objPage8 = Nothing
        objRect = Nothing

        objProp8 = Nothing
        objAnnot = Nothing

    End Sub


End Class
