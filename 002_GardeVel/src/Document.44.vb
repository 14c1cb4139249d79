' Translates the library's own enumerations into the values Acrobat's JavaScript object expects
' and passes them through the late-bound jso object. Page methods change one-based page numbers to
' Acrobat's zero-based indices. A page of zero or less is either passed through unchanged or
' replaced by a default, either the first or the last page. Methods that touch annotations or many
' fields run under On Error Resume Next, so a failing item is skipped silently. SetColor and
' SetPageLabels instead re-raise errors with the assembly name as the source. Both jso and
' m_objDoc must be assigned before any method here is called.
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports ADODB
Imports System.Runtime.InteropServices

Partial Public Class Document

#Region "Member Variables"

#End Region

#Region "Public Methods"

	Public Sub SetFreeTextAnnotProperties(ByVal strName As String, ByVal lngPage As Integer, ByVal fldt As FreeTextAnnotType)
		' Description: Set the properties for the FreeTextAnnot field based on the FreeTextAnnotType object values
		' Comments: Cannot set the "Editable" Property in the setProps method for Adobe due to a bug in Acrobat Reader
		' Parameters: strName -> name of the FreeTextAnnot field to set properties for
		' Methods Called: none
		' Revision history:
		' PSR		Change									                  Date
		' 329		Added new function to set FreeTextAnnot Props	3/20/2011
		On Error Resume Next

		' The page is changed to a zero-based index. If the lookup fails, the error is ignored and
		' the remaining lines fail silently too.
		Dim objFieldToChange = jso.GetAnnot(lngPage - 1, strName)
		Dim objProps = objFieldToChange.getProps
		objProps.Delay = True


		'getting error if these values aren't set?
		objProps.contents = fldt.contents

		' Contents are written in a first setProps pass, then the properties are read back so the
		' second pass starts from the updated state.
		objProps.Delay = False
		objFieldToChange.setProps(objProps)
		objProps = objFieldToChange.getProps

		objProps.Delay = True
		objProps.Name = fldt.Name
		objProps.Alignment = fldt.Alignment   'left, center, right
		objProps.StrokeColor = fldt.StrokeColor  ' either dark red "CMYK",0.15,1,1,0.15 or black and white "G",1 for black only
		objProps.FillColor = fldt.FillColor  ' yellow "CMYK", 0,0,1,0
		objProps.TextFont = fldt.TextFont  ' only have limited fonts available for this
		objProps.TextSize = fldt.TextSize ' only 10, 12, 14, 18 work fine
		objProps.page = fldt.page
		objProps.Rect = fldt.Rect
		objProps.author = fldt.author
		objProps.Subject = fldt.Subject
		objProps.Width = fldt.Width
		' Lock takes fldt.Locked and ReadOnly takes fldt.Read_Only; the names differ between the
		' two objects.
		objProps.Lock = fldt.Locked
		objProps.[ReadOnly] = fldt.Read_Only
		objProps.Rotate = fldt.Rotate ' set the rotation properties

		objProps.Delay = False
		objFieldToChange.setProps(objProps)

	End Sub

	Public Sub SetPageAction(ByVal lngPage As Integer, ByVal lngTrigger As PageTriggerType, ByVal strAction As String)
		' Page 3 becomes index 2; zero or a negative page is passed through as it is.
		jso.SetPageAction(IIf(lngPage > 0, lngPage - 1, lngPage), GetPageTrigger(lngTrigger), strAction)
	End Sub

	Public Sub SetPageLabels(ByVal lngStartPage As Integer, ByVal lngPageNumberStyle As PageNumberStyleType, ByVal strPageNumberPrefix As String, ByVal lngFirstPageNumber As Integer)
		On Error GoTo Err_Handler

		' Holds style, prefix and first number, in that order, as the label array for Acrobat.
		Dim ps(2) As Object
		Dim strPageStyle As String

		Select Case lngPageNumberStyle
			Case PageNumberStyleType.pdoDecimalNumber
				strPageStyle = "D"
			Case PageNumberStyleType.pdoRomanNumeralUpperCase
				strPageStyle = "R"
			Case PageNumberStyleType.pdoRomanNumeralLowerCase
				strPageStyle = "r"
			Case PageNumberStyleType.pdoAlphaNumericUpperCase
				strPageStyle = "A"
			Case PageNumberStyleType.pdoAlphaNumericLowerCase
				strPageStyle = "a"
			Case PageNumberStyleType.pdoNoNumber
				strPageStyle = ""
			Case Else 'if the options were incorrect, set the default -- decimal #
				strPageStyle = "D"
		End Select

		' The no-number style sends only the start index, with no label array; a start page of
		' zero or less becomes index 0.
		If strPageStyle = "" Then
			jso.SetPageLabels(IIf(lngStartPage > 0, lngStartPage - 1, 0))
			Exit Sub
		End If

		ps(0) = strPageStyle
		ps(1) = strPageNumberPrefix
		ps(2) = lngFirstPageNumber
		jso.SetPageLabels(IIf(lngStartPage > 0, lngStartPage - 1, 0), ps)

		Exit Sub

Err_Handler:
		Err.Raise(Err.Number, Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)

	End Sub

	Public Sub SetPageRotations(ByVal lngStartPage As Integer)
		jso.SetPageRotations(IIf(lngStartPage > 0, lngStartPage - 1, lngStartPage), jso.NumPages - 1, 0)
	End Sub

	Public Sub SetPageRotations(ByVal lngStartPage As Integer, ByVal lngEndPage As Integer)
		' An end page of zero or less means the last page; for example, (2,0) resets indices 1 to
		' NumPages-1 to 0.
		jso.SetPageRotations(IIf(lngStartPage > 0, lngStartPage - 1, lngStartPage), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), 0)
	End Sub

	Public Sub SetPageRotations(ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal lngRotation As RotationType)

		jso.SetPageRotations(IIf(lngStartPage > 0, lngStartPage - 1, lngStartPage), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), lngRotation)

	End Sub

	Public Sub SetPageTabOrder(ByVal lngPage As Integer)
		Dim strPageTabOrder As String = "rows"
		' Unlike the label methods, a page of zero or less here selects the last page rather than
		' the first.
		jso.SetPageTabOrder(IIf(lngPage > 0, lngPage - 1, jso.NumPages - 1), strPageTabOrder)
	End Sub

	Public Sub SetPageTabOrder(ByVal lngPage As Integer, ByVal lngPageTabOrder As PageTabOrderType)
		Dim strPageTabOrder As String
		Select Case lngPageTabOrder
			Case PageTabOrderType.pdoRows
				strPageTabOrder = "rows"
			Case PageTabOrderType.pdoColumns
				strPageTabOrder = "columns"
			Case PageTabOrderType.pdoStructure
				strPageTabOrder = "structure"
		End Select

		jso.SetPageTabOrder(IIf(lngPage > 0, lngPage - 1, jso.NumPages - 1), strPageTabOrder)
	End Sub

	Public Function SetPageView(ByVal lngPageView As PageViewStyle) As Boolean
		' Passes the enum value straight to SetPageMode and returns its result as the Boolean.
		SetPageView = (m_objDoc.SetPageMode(lngPageView))
	End Function

	Public Sub SetReadOnly()
		On Error Resume Next

		Dim i As Short
		Dim strFieldName As String

		' Fields are walked by index and fetched by name; with zero fields the loop never runs,
		' and an error on one field skips only that field.
		For i = 0 To jso.NumFields - 1
			strFieldName = jso.getNthFieldName(i)
			jso.GetField(strFieldName).[ReadOnly] = True
		Next i

	End Sub

	Public Sub SetReadOnly(ByVal blnReadOnly As Boolean)
		On Error Resume Next

		Dim i As Short
		Dim strFieldName As String

		' Same walk as above, but applies the caller's flag, so it can also clear read-only.
		For i = 0 To jso.NumFields - 1
			strFieldName = jso.getNthFieldName(i)
			jso.GetField(strFieldName).[ReadOnly] = CBool(blnReadOnly)
		Next i

	End Sub

#End Region

End Class
