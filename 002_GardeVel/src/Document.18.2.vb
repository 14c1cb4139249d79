Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.Drawing.Printing
Imports ADODB


Partial Public Class Document

            ''' <summary>
            ''' Adds a combo box to 1-based page lngPage. varExportValues, when an array, must be at
            ''' least as long as varValues and indexed alike.
            ''' </summary>
            Public Sub CreateComboBoxField(ByVal strName As String, ByVal lngPage As Integer, _
                ByVal varCoords As Array, ByVal varValues As Array, ByVal lngBorder As FieldBorderType, _
                ByVal blnCommitOnSelChange As Boolean, ByVal intCalcOrderIndex As Short, _
                ByVal strDefaultValue As String, ByVal blnEditable As Boolean, _
                ByVal lngFieldDisplay As FieldDisplayType, _
                ByVal blnDoNotSpellCheck As Boolean, ByVal varFillColor As Array, _
                ByVal intLineWidth As FieldLineWidthType, _
                ByVal blnReadOnly As Boolean, ByVal blnRequired As Boolean, ByVal varColor As Array, _
                ByVal strSubmitName As String, ByVal varTextColor As Array, _
                ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal strToolTipText As String, _
                ByVal VarValue As Object, ByVal lngTrigger As FieldTriggerType, _
                ByVal strAction As String, ByVal lngRotation As RotationType, ByVal varExportValues As Object)

                Dim objPDFField As Object
                Dim lngItem As Short

                ' A failing step raises its error to the caller and the remaining steps do not
                ' run.
                On Error GoTo 0

            ' The caller's page number is 1-based and the library's index is 0-based: page 1
            ' becomes 0.
            objPDFField = jso.AddTextBoxField(strName, BduSX.TextCodec.DecodeBase64Unicode("YwBvAG0AYgBvAGIAbwB4AA=="), lngPage - 1, varCoords)

            If lngTrigger <> FieldTriggerType.pdoNone Then
                objPDFField.SetAction(GetTrigger(lngTrigger), strAction)
            End If

            ' Stays True while properties are set and is cleared only as the final step.
            objPDFField.Delay = True
            objPDFField.BorderStyle = GetFieldBorder(lngBorder)
            objPDFField.CommitOnSelChange = blnCommitOnSelChange

            'Add the list of options
            If IsArray(varValues) Then
                If IsArray(varExportValues) Then
                    ' Assumes zero-based arrays. lngItem is Short, so more than 32767 choices
                    ' overflow.
                    For lngItem = 0 To UBound(varValues)
                        ' Position -1 appends, so choices keep the input order.
                        objPDFField.InsertItemAt(varValues(lngItem), varExportValues(lngItem), -1)
                    Next
            Else
                    For lngItem = 0 To UBound(varValues)
                        ' With no export values, each choice's display text is also its export
                        ' value.
                        objPDFField.InsertItemAt(varValues(lngItem), varValues(lngItem), -1)
                    Next
                End If
            End If

            objPDFField.CalcOrderIndex = intCalcOrderIndex

            If strDefaultValue.Length > 0 Then
                objPDFField.DefaultValue = strDefaultValue
            End If

            objPDFField.Editable = blnEditable
            objPDFField.DoNotSpellCheck = blnDoNotSpellCheck
            objPDFField.Display = lngFieldDisplay

            If IsArray(varFillColor) Then
                objPDFField.FillColor = varFillColor
            Else
            objPDFField.FillColor = jso.Colors.white
            End If
            objPDFField.LineWidth = intLineWidth
            objPDFField.ReadOnly = blnReadOnly
            objPDFField.Required = blnRequired

            If IsArray(varColor) Then
                objPDFField.StrokeColor = varColor
            Else
            objPDFField.StrokeColor = jso.Colors.black
            End If

            If strSubmitName.Length > 0 Then objPDFField.SubmitName = strSubmitName

            If IsArray(varTextColor) Then
                objPDFField.TextColor = varTextColor
            Else
            objPDFField.TextColor = jso.Colors.black
            End If

        objPDFField.TextFont = GetFont(lngFont)
            objPDFField.TextSize = intTextSize
            If strToolTipText.Length > 0 Then objPDFField.UserName = strToolTipText
            objPDFField.Value = VarValue

            ' A rotation of 0 leaves the field's default rotation.
            If lngRotation > 0 Then objPDFField.Rotation = lngRotation

            objPDFField.Delay = False

        End Sub

    End Class
