' Adds a FreeText comment or a list box form field to a PDF through the viewer's scripting object
' held in jso. Both creators use that object, and CreateJavaScriptObject returns it. Each creator
' first asks jso for a new annotation or field. It then sets the properties in a batch between
' Delay True and Delay False, so the viewer applies them together. Page numbers arrive 1-based and
' are made 0-based before they reach the viewer. Colour arguments that are not arrays fall back to
' the viewer's black or white, and empty strings leave the matching property as the viewer set it.
Partial Public Class Document

    ''' <summary>
    ''' Scripting object of the open document; every call in both creators goes through it, so it
    ''' must be set before either creator is used.
    ''' </summary>


#If CONFIG <> "Lite" Then

    Public Sub CreateFreeTextAnnot(ByVal lngPage As Integer, _
        ByVal varRectangle As Array, _
        ByVal strText As String, _
        ByVal varColor As Array, _
        ByVal strAuthor As String, _
        ByVal strSubject As String, _
        ByVal strName As String, _
        ByVal blnLock As Boolean, _
        ByVal blnReadOnly As Boolean, _
        ByVal lngAlignment As AlignType, _
        ByVal varFillColor As Array, _
        ByVal lngFont As FontType, _
        ByVal intFontSize As Short, _
        ByVal intBorderWidth As Short, _
        ByVal lngRotation As RotationType, _
        Optional ByVal sngOpacity As Single = 1)

        '===============================================
        '
        '   Creates a text annotation (a FreeText
        '   comments) in the image.
        '
        '   Parameters:
        '       lngPage
        '       varRectangle
        '       strText
        '       varColor
        '       strAuthor
        '       strSubject
        '       strName
        '       blnLock
        '       blnReadOnly
        '       lngAlignment
        '       varFillColor
        '       lngFont
        '       intFontSize
        '       intBorderWidth
        '       lngRotation
        '       sngOpacity
        '
        '===============================================

        On Error Resume Next

        Dim objAnnotation As Object
        Dim objProps As Object

        ' Errors are resumed, so a failing step is skipped and the later properties are still set.
        ' The annotation is built in two getProps/setProps passes.
        objAnnotation = jso.addAnnot()
        objProps = objAnnotation.getProps()

        ' Type is set in a pass of its own and the properties are read again at 70, so the second
        ' batch works on the FreeText property set rather than on the default annotation type's.
        objProps.Delay = True
        objProps.Type = "FreeText"
        objProps.contents = strText
        objProps.Delay = False

        objAnnotation.setProps(objProps)

        objProps = objAnnotation.getProps()

        objProps.Delay = True
        objProps.Alignment = lngAlignment

        ' A colour is an array in the viewer's colour format; anything else gives a black stroke
        ' here and a white fill below.
        If IsArray(varColor) Then
            objProps.StrokeColor = varColor
        Else
            objProps.StrokeColor = jso.Color.black
        End If

        If IsArray(varFillColor) Then
            objProps.FillColor = varFillColor
        Else
            objProps.FillColor = jso.Color.white
        End If

        objProps.textFont = GetFont(lngFont)
        objProps.TextSize = intFontSize
        ' Pages are 1-based for callers and 0-based in the viewer, so lngPage 1 becomes page 0.
        objProps.page = lngPage - 1
        objProps.Rect = varRectangle
        objProps.author = strAuthor
        objProps.Subject = strSubject

        ' An empty name keeps whatever name the viewer gave the new annotation.
        If strName.Length > 0 Then
            objProps.Name = strName
        End If

        objProps.Width = intBorderWidth
        objProps.Lock = blnLock
        objProps.ReadOnly = blnReadOnly


        ' A rotation of zero or below is not written, so the viewer's default rotation stays.
        If lngRotation > 0 Then
            objProps.Rotate = lngRotation
        End If

        objProps.opacity = sngOpacity
        objProps.Delay = False

        objAnnotation.setProps(objProps)

        ' Releases the references to the viewer's objects once the second setProps has applied
        ' everything.
        objProps = Nothing
        objAnnotation = Nothing

    End Sub



    ''' <summary>
    ''' Gives callers the same scripting object the creators use, so they can make viewer calls that
    ''' this class does not wrap.
    ''' </summary>
    Public Function CreateJavaScriptObject() As Object

        CreateJavaScriptObject = jso

    End Function


    Public Sub CreateListBoxField(ByVal strName As String, _
        ByVal lngPage As Integer, _
        ByVal varCoords As Array, _
        ByVal varValues As Array, _
        ByVal lngBorder As FieldBorderType, _
        ByVal blnCommitOnSelChange As Boolean, _
        ByVal strDefaultValue As String, _
        ByVal lngFieldDisplay As FieldDisplayType, _
        ByVal varFillColor As Array, _
        ByVal blnMultipleSelection As Boolean, _
        ByVal intLineWidth As FieldLineWidthType, _
        ByVal blnReadOnly As Boolean, _
        ByVal blnRequired As Boolean, _
        ByVal varColor As Array, _
        ByVal strSubmitName As String, _
        ByVal varTextColor As Array, _
        ByVal lngFont As FontType, _
        ByVal intTextSize As Short, _
        ByVal strToolTipText As String, _
        ByVal VarValue As Object, _
        ByVal lngTrigger As FieldTriggerType, _
        ByVal strAction As String, _
        ByVal lngRotation As RotationType, _
        ByVal varExportValues As Object)

        '===============================================
        '
        '   Creates a listbox field on the specified page.
        '
        '   Parameters:
        '       strName
        '       lngPage
        '       varCoords
        '       varValues
        '       lngBorder
        '       blnCommitOnSelChange
        '       strDefaultValue
        '       lngFieldDisplay
        '       varFillColor
        '       blnMultipleSelection
        '       intLineWidth
        '       blnReadOnly
        '       blnRequired
        '       varColor
        '       strSubmitName
        '       varTextColor
        '       lngFont
        '       intTextSize
        '       strToolTipText
        '       VarValue
        '       lngTrigger
        '       strAction
        '       lngRotation
        '       varExportValues
        '===============================================

        On Error Resume Next

        Dim objField As Object
        Dim lngX As Short


        ' The field is created with its name, type, 0-based page and rectangle in one call, for
        ' example lngPage 3 gives page 2.
        objField = jso.addField(strName, _
                                "listbox", _
                                lngPage - 1, _
                                varCoords)


        ' The action is attached before the Delay batch. With pdoNone no action is added and
        ' strAction is ignored.
        If lngTrigger <> FieldTriggerType.pdoNone Then
            objField.setAction(GetTrigger(lngTrigger), strAction)
        End If

        objField.Delay = True
        objField.BorderStyle = GetFieldBorder(lngBorder)
        objField.CommitOnSelChange = blnCommitOnSelChange

        ' Items are appended in input order because index -1 inserts at the end. Without an export
        ' array, each item exports its own text: values {"Red","Blue"} export Red and Blue. With
        ' an export array, varExportValues(i) pairs with varValues(i).
        If IsArray(varValues) Then
            If IsArray(varExportValues) Then
                For lngX = 0 To UBound(varValues, 1)
                    objField.insertItemAt(varValues(lngX), varExportValues(lngX), -1)
                Next
            Else
                For lngX = 0 To UBound(varValues, 1)
                    objField.insertItemAt(varValues(lngX), varValues(lngX), -1)
                Next
            End If
        End If

        ' An empty default leaves the field without a default value.
        If strDefaultValue.Length > 0 Then
            objField.DefaultValue = strDefaultValue
        End If

        objField.Display = lngFieldDisplay

        If IsArray(varFillColor) Then
            objField.FillColor = varFillColor
        Else
            objField.FillColor = jso.Color.white
        End If

        objField.MultipleSelection = blnMultipleSelection
        objField.LineWidth = intLineWidth
        objField.ReadOnly = blnReadOnly
        objField.Required = blnRequired

        If IsArray(varColor) Then
            objField.StrokeColor = varColor
        Else
            objField.StrokeColor = jso.Color.black
        End If

        ' An empty submit name leaves the viewer's own submit naming in place.
        If strSubmitName.Length > 0 Then
            objField.SubmitName = strSubmitName
        End If

        If IsArray(varTextColor) Then
            objField.TextColor = varTextColor
        Else
            objField.TextColor = jso.Color.black
        End If

        objField.textFont = GetFont(lngFont)
        objField.TextSize = intTextSize

        ' UserName is the viewer property shown as the field's tooltip; empty text leaves it
        ' unset.
        If strToolTipText.Length > 0 Then
            objField.UserName = strToolTipText
        End If

        ' The value is set after the items are inserted, so it is applied to the filled list.
        objField.Value = VarValue

        If lngRotation > 0 Then
            objField.Rotation = lngRotation
        End If


        ' Ending the delay lets the viewer apply all the batched field changes at once.
        objField.Delay = False

    End Sub


#End If


End Class
