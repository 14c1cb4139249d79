' Edits an open PDF through a late-bound scripting object held in jso, which every method reads
' and which must already be set before any of them is called. The bookmark methods take the
' outline root from jso.BookMarkRoot. They add children whose actions are small script strings
' that change this.pageNum when the bookmark is clicked. The field methods create a field with
' jso.addField and attach its action. They then set its appearance properties between Delay = True
' and Delay = False. Bookmark failures are re-raised to the caller, while field methods carry on
' past any failing step, except that the button method re-raises a failure of addField.
Imports ADODB
Imports System.Runtime.InteropServices

Partial Public Class Document

#Region "Bookmarks"

    ''' <summary>
    ''' Adds one bookmark per page, labelled strText followed by the 1-based page number. It returns
    ''' the number of pages it walked. With strText "Page " and a three-page document it creates
    ''' "Page 1", "Page 2" and "Page 3", with actions this.pageNum = 0, 1 and 2, and returns 3.
    ''' </summary>
    Public Function CreateBookmarksFromPages(ByVal strText As String) As Integer

        ' Any failure jumps to sysError, which re-raises it.
        On Error GoTo sysError

        Dim root
        Dim intCount As Integer

        root = jso.BookMarkRoot

        ' The loop runs zero times when NumPages is 0, so intCount stays 0. Otherwise intCount
        ' ends one past the last index, which equals NumPages.
        For intCount = 0 To jso.NumPages - 1
            ' Because & binds looser than +, the page number is added before it is joined to the
            ' text. The third argument inserts each bookmark at the position matching its page.
            root.createChild(strText & intCount + 1, "this.pageNum = " & intCount, intCount)
        Next

        root = Nothing

        CreateBookmarksFromPages = intCount

        Exit Function

sysError:

        CreateBookmarksFromPages = -1

        ' The error keeps its original number and description, but its source becomes this
        ' assembly's name, so callers can tell which component raised it.
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, Err.Description)

    End Function

#End Region

#Region "Fields"

    ''' <summary>
    ''' The create button field.
    ''' </summary>
    ''' <param name="strName">
    ''' The str name.
    ''' </param>
    ''' <param name="lngPage">
    ''' The lng page.
    ''' </param>
    ''' <param name="varCoords">
    ''' The var coords.
    ''' </param>
    ''' <param name="strText">
    ''' The str text.
    ''' </param>
    ''' <param name="lngBorder">
    ''' The lng border.
    ''' </param>
    ''' <param name="intButtonAlignX">
    ''' The int button align x.
    ''' </param>
    ''' <param name="intButtonAlignY">
    ''' The int button align y.
    ''' </param>
    ''' <param name="blnButtonFitBounds">
    ''' The bln button fit bounds.
    ''' </param>
    ''' <param name="lngFieldDisplay">
    ''' The lng field display.
    ''' </param>
    ''' <param name="varFillColor">
    ''' The var fill color.
    ''' </param>
    ''' <param name="intLineWidth">
    ''' The int line width.
    ''' </param>
    ''' <param name="blnReadOnly">
    ''' The bln read only.
    ''' </param>
    ''' <param name="varColor">
    ''' The var color.
    ''' </param>
    ''' <param name="strSubmitName">
    ''' The str submit name.
    ''' </param>
    ''' <param name="varTextColor">
    ''' The var text color.
    ''' </param>
    ''' <param name="lngFont">
    ''' The lng font.
    ''' </param>
    ''' <param name="intTextSize">
    ''' The int text size.
    ''' </param>
    ''' <param name="strToolTipText">
    ''' The str tool tip text.
    ''' </param>
    ''' <param name="lngTrigger">
    ''' The lng trigger.
    ''' </param>
    ''' <param name="strAction">
    ''' The str action.
    ''' </param>
    ''' <param name="lngRotation">
    ''' The lng rotation.
    ''' </param>
    Public Sub CreateButtonField(ByVal strName As String, ByVal lngPage As Integer, ByVal varCoords As Array, ByVal strText As String, _
                                    ByVal lngBorder As FieldBorderType, ByVal intButtonAlignX As Short, ByVal intButtonAlignY As Short, ByVal blnButtonFitBounds As Boolean, _
                                    ByVal lngFieldDisplay As FieldDisplayType, ByVal varFillColor As Array, ByVal intLineWidth As FieldLineWidthType, ByVal blnReadOnly As Boolean, _
                                    ByVal varColor As Array, ByVal strSubmitName As String, ByVal varTextColor As Array, ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal strToolTipText As String, _
                                    ByVal lngTrigger As FieldTriggerType, ByVal strAction As String, Optional ByVal lngRotation As RotationType = RotationType.pdo__0)

        ' With Resume Next, a failing step is skipped and the remaining properties are still
        ' applied. Only a failure of addField reaches the caller.
        On Error Resume Next

        Dim objField
        ' lngPage is 1-based, while addField expects a 0-based page index, so page 1 becomes index
        ' 0. varCoords is passed through unchanged as the field rectangle.
        objField = jso.addField(strName, "button", lngPage - 1, varCoords)

        If Err.Number <> 0 Then
            Dim intErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            On Error GoTo 0
            Err.Raise(intErrNumber, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, strErrDescription)
        End If

        ' No action is attached when the trigger is pdoNone, so strAction is ignored in that case.
        If lngTrigger <> FieldTriggerType.pdoNone Then
            objField.setAction(GetTrigger(CInt(lngTrigger)), strAction)
        End If

        ' Delay holds back redrawing of the field while the many appearance properties below are
        ' changed. It is released once at the end.
        objField.Delay = True

        ' An empty caption leaves the button without one rather than setting an empty string.
        If strText.Length > 0 Then
            objField.buttonSetCaption(strText)
        End If

        objField.BorderStyle = GetFieldBorder(CInt(lngBorder))
        objField.ButtonAlignX = intButtonAlignX
        objField.ButtonAlignY = intButtonAlignY
        objField.ButtonFitBounds = blnButtonFitBounds
        ' Position 0 lays out the button face as its caption text only.
        objField.buttonPosition = 0
        objField.Highlight = 1 ' Invert
        objField.Display = lngFieldDisplay

        ' Each colour parameter falls back to a fixed default from jso.Color when it is not an
        ' array. The fill defaults to white, and stroke and text default to black.
        If IsArray(varFillColor) Then
            objField.FillColor = varFillColor
        Else
            objField.FillColor = jso.Color.white
        End If

        objField.LineWidth = intLineWidth
        objField.ReadOnly = blnReadOnly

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

        ' The font enum goes through GetFont before assignment, while the text size is assigned as
        ' given.
        objField.TextFont = GetFont(lngFont)
        objField.TextSize = intTextSize

        ' UserName is the property shown as the field's tooltip. It is only set when text is
        ' supplied.
        If strToolTipText.Length > 0 Then
            objField.UserName = strToolTipText
        End If

        ' Rotation is only set for values above zero, so zero or negative values leave the field
        ' at its default orientation.
        If lngRotation > 0 Then
            objField.Rotation = lngRotation
        End If

        ' Releasing Delay applies all the queued property changes in one redraw.
        objField.Delay = False

    End Sub

    ''' <summary>
    ''' The create check box field.
    ''' </summary>
    ''' <param name="strName">
    ''' The str name.
    ''' </param>
    ''' <param name="lngPage">
    ''' The lng page.
    ''' </param>
    ''' <param name="varCoords">
    ''' The var coords.
    ''' </param>
    ''' <param name="varExportValues">
    ''' The var export values.
    ''' </param>
    ''' <param name="lngBorder">
    ''' The lng border.
    ''' </param>
    ''' <param name="strDefaultValue">
    ''' The str default value.
    ''' </param>
    ''' <param name="lngFieldDisplay">
    ''' The lng field display.
    ''' </param>
    ''' <param name="varFillColor">
    ''' The var fill color.
    ''' </param>
    ''' <param name="intLineWidth">
    ''' The int line width.
    ''' </param>
    ''' <param name="blnReadOnly">
    ''' The bln read only.
    ''' </param>
    ''' <param name="blnRequired">
    ''' The bln required.
    ''' </param>
    ''' <param name="varColor">
    ''' The var color.
    ''' </param>
    ''' <param name="strSubmitName">
    ''' The str submit name.
    ''' </param>
    ''' <param name="varTextColor">
    ''' The var text color.
    ''' </param>
    ''' <param name="intTextSize">
    ''' The int text size.
    ''' </param>
    ''' <param name="strToolTipText">
    ''' The str tool tip text.
    ''' </param>
    ''' <param name="lngTrigger">
    ''' The lng trigger.
    ''' </param>
    ''' <param name="strAction">
    ''' The str action.
    ''' </param>
    ''' <param name="lngRotation">
    ''' The lng rotation.
    ''' </param>
    Public Sub CreateCheckBoxField(ByVal strName As String, ByVal lngPage As Integer, ByVal varCoords As Array, ByVal varExportValues As Array, _
                                    ByVal lngBorder As FieldBorderType, ByVal strDefaultValue As String, ByVal lngFieldDisplay As FieldDisplayType, ByVal varFillColor As Array, _
                                    ByVal intLineWidth As FieldLineWidthType, ByVal blnReadOnly As Boolean, ByVal blnRequired As Boolean, ByVal varColor As Array, _
                                    ByVal strSubmitName As String, ByVal varTextColor As Array, ByVal intTextSize As Short, ByVal strToolTipText As String, _
                                    ByVal VarValue As Object, ByVal lngTrigger As FieldTriggerType, ByVal strAction As String, ByVal lngRotation As RotationType, _
                                    ByVal lngGlyphStyle As GlyphStyleType)

        ' As in CreateButtonField, errors do not stop the method. Steps after a failed one still
        ' run against objField.
        On Error Resume Next

        Dim objField
        objField = jso.addField(strName, "checkbox", lngPage - 1, varCoords)

        ' Only a failure from addField itself is reported here, in a message box captioned "2".
        ' Execution then continues with the remaining steps.
        If Err.Number <> 0 Then
            MsgBox(Err.Description, , "2")
        End If

        If lngTrigger <> FieldTriggerType.pdoNone Then
            objField.setAction(GetTrigger(CInt(lngTrigger)), strAction)
        End If

        objField.Delay = True
        ' The glyph style enum is converted by GetGlyphStyle before it is assigned as the check
        ' mark style.
        objField.Style = GetGlyphStyle(CInt(lngGlyphStyle))
        objField.BorderStyle = GetFieldBorder(CInt(lngBorder))

        ' Export values replace the field's defaults only when an array is supplied.
        If IsArray(varExportValues) Then
            objField.ExportValues = varExportValues
        End If

        ' An empty default value is skipped, so the field keeps whatever default it already has.
        If strDefaultValue.Length > 0 Then
            objField.DefaultValue = strDefaultValue
        End If

        objField.Display = lngFieldDisplay

        If IsArray(varFillColor) Then
            objField.FillColor = varFillColor
        Else
            objField.FillColor = jso.Color.white
        End If

        objField.LineWidth = intLineWidth
        objField.ReadOnly = blnReadOnly
        ' Unlike the button, the check box also carries a Required flag and has no font setting.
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

        ' The button is either selected or not
        objField.Value = VarValue

        ' Same rule as for the button: only positive rotation values are applied.
        If lngRotation > 0 Then
            objField.Rotation = lngRotation
        End If

        objField.Delay = False

    End Sub

#End Region

#Region "Page Labels"

    ''' <summary>
    ''' Adds a child under the outline root at index 0, so it appears first. Its action advances one
    ''' page from whatever page is current when it is clicked. It returns 1 on success.
    ''' </summary>
    Public Function CreateChildBookmark(ByVal strChildBookmark As String) As Short

        On Error GoTo sysError

        Dim root

        ' Set the root bookmark
        root = jso.BookMarkRoot
        root.createChild(strChildBookmark, "this.pageNum++;", 0)
        ' Open = False collapses the root in the outline panel after the insert.
        root.Open = False

        CreateChildBookmark = 1

        Exit Function

sysError:

        CreateChildBookmark = -1

        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, Err.Description)

    End Function

    ''' <summary>
    ''' A blank or whitespace-only strBookmark adds the child directly under the root, exactly as
    ''' the one-argument overload does. Any other name is passed to CreateChildBookmarks with page 0
    ''' and default settings, and its result is returned.
    ''' </summary>
    Public Function CreateChildBookmark(ByVal strChildBookmark As String, ByVal strBookmark As String) As Short

        On Error GoTo sysError

        Dim root, children

        ' Set the root bookmark
        root = jso.BookMarkRoot

        ' Trim makes a name of only spaces count as blank.
        If Trim(strBookmark) = "" Then

            root.createChild(strChildBookmark, "this.pageNum++;", 0)
            root.Open = False

            children = root.Children

            CreateChildBookmark = 1

        Else

            ' The remaining arguments are fixed defaults, so this overload controls only the two
            ' names.
            CreateChildBookmark = CreateChildBookmarks(root, strChildBookmark, strBookmark, 0, 0, Nothing, 0, False, False, 0, 0, False, "")

        End If

        Exit Function

sysError:

        CreateChildBookmark = -1

        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, Err.Description)

    End Function


    ''' <summary>
    ''' The create child bookmark.
    ''' </summary>
    ''' <param name="strChildBookmark">
    ''' The str child bookmark.
    ''' </param>
    ''' <param name="strBookmark">
    ''' The str bookmark.
    ''' </param>
    ''' <param name="lngPageNumber">
    ''' The lng page number.
    ''' </param>
    ''' <returns>
    ''' The <see cref="Short"/>.
    ''' </returns>
    Public Function CreateChildBookmark(ByVal strChildBookmark As String, ByVal strBookmark As String, ByVal lngPageNumber As Integer) As Short

        ' Same branching as the two-argument overload, but a positive lngPageNumber makes the
        ' bookmark jump to that 1-based page instead of advancing one page.
        On Error GoTo sysError

        Dim root, children

        ' Set the root bookmark
        root = jso.BookMarkRoot

        If Trim(strBookmark) = "" Then

            ' With lngPageNumber 5 the action is "this.pageNum = 4;", which is the fifth page.
            ' With 0 or a negative number it becomes "this.pageNum++;".
            root.createChild(strChildBookmark, IIf(lngPageNumber > 0, "this.pageNum = " & CStr(lngPageNumber - 1) & ";", "this.pageNum++;"), 0)

            root.Open = False
            children = root.Children

            CreateChildBookmark = 1

        Else

            ' Positive numbers are shifted to 0-based before delegating, so 3 becomes 2. Zero and
            ' negative values pass through unchanged.
            CreateChildBookmark = CreateChildBookmarks(root, strChildBookmark, strBookmark, IIf(lngPageNumber > 0, lngPageNumber - 1, lngPageNumber), 0, Nothing, 0, False, False, 0, 0, False, "")

        End If

        Exit Function

sysError:

        CreateChildBookmark = -1

        ' Re-raised the same way as in the other bookmark methods, so the caller sees the original
        ' error number and description.
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, Err.Description)

    End Function

#End Region

End Class
