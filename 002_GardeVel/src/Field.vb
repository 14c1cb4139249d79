' Wraps one form field of an open PDF document, reached through a late-bound JavaScript object, so
' .NET callers can work with it through typed members. The constructor keeps the document-level
' object and the field object fetched from it by name. The properties read and write the
' same-named members of the field object. A group of lookup functions turns enum values into the
' strings that the field's properties and actions expect, with a default for unlisted values.
' Locking builds a JavaScript text that marks fields read-only and installs it as this field's
' Format action. Signing logs in with a certificate file and then signs this field.
Public Class Field

    ''' <summary>
    ''' Late-bound field object returned by the document's GetField for the constructor's name.
    ''' Every member except the constructor and the string lookup functions calls through it, so
    ''' it must be set before any of them is used.
    ''' </summary>
    Private m_objField As Object
    ''' <summary>
    ''' Document-level JavaScript object kept from the constructor. Only the locking and signing
    ''' methods use it: they count and name the document's fields and get a security handler
    ''' from it.
    ''' </summary>
    Private m_jso As Object

#Region "Code"

    ''' <summary>
    ''' Stores the document object first, because the lock and sign methods need it later, and
    ''' then asks it for the named field. Errors are resumed past, so any error from GetField is
    ''' passed over here rather than raised to the caller.
    ''' </summary>
    Friend Sub New(ByVal strName As String, ByRef jso As Object)
        On Error Resume Next
        ' set local var to module-level jsobject
        m_jso = jso
        ' set local var to actual jsobject.getField
        m_objField = jso.GetField(strName)
    End Sub

    ''' <summary>
    ''' Turns the trigger enum into its event name through the enum overload of GetTrigger, then
    ''' passes that name and the script text to the field's setAction. For example, pdoValidate
    ''' becomes "Validate".
    ''' </summary>
    Public Sub SetFieldAction(ByVal lngTrigger As FieldTriggerType, ByVal strAction As String)
        ' sets the javascript action to a particular trigger (or event)
        m_objField.setAction(GetTrigger(lngTrigger), strAction)
    End Sub

    ''' <summary>
    ''' Integer overload of the trigger lookup. Codes 0 to 9 map in order to MouseUp, MouseDown,
    ''' MouseEnter, MouseExit, OnFocus, OnBlur, Keystroke, Validate, Calculate and Format; any
    ''' other number, such as -1 or 10, falls back to "MouseUp". SetFieldAction does not reach
    ''' this overload, because a FieldTriggerType argument matches the enum overload exactly.
    ''' </summary>
    Public Function GetTrigger(ByVal i As Integer) As String
        ' returns trigger name based on iEnum
        Select Case i
            Case 0
                GetTrigger = "MouseUp"
            Case 1
                GetTrigger = "MouseDown"
            Case 2
                GetTrigger = "MouseEnter"
            Case 3
                GetTrigger = "MouseExit"
            Case 4
                GetTrigger = "OnFocus"
            Case 5
                GetTrigger = "OnBlur"
            Case 6
                GetTrigger = "Keystroke"
            Case 7
                GetTrigger = "Validate"
            Case 8
                GetTrigger = "Calculate"
            Case 9
                GetTrigger = "Format"
            Case Else
                GetTrigger = "MouseUp"
        End Select
    End Function
#End Region

#Region "Properties"

    ''' <summary>
    ''' Takes the text form of an alignment, such as the "left", "center" or "right" that
    ''' GetAlignment produces. The string reaches the field unchanged.
    ''' </summary>
    Public Property Alignment() As String
        Get
            Alignment = m_objField.Alignment
        End Get
        Set(ByVal Value As String)
            m_objField.Alignment = Value
        End Set
    End Property

    ''' <summary>
    ''' Takes a border style name such as those returned by GetBorderStyle, passed to the field
    ''' as is.
    ''' </summary>
    Public Property BorderStyle() As String
        Get
            BorderStyle = m_objField.BorderStyle
        End Get
        Set(ByVal Value As String)
            m_objField.BorderStyle = Value
        End Set
    End Property

    Public Property ButtonAlignX() As Int16
        Get
            ButtonAlignX = m_objField.ButtonAlignX
        End Get
        Set(ByVal Value As Int16)
            m_objField.ButtonAlignX = Value
        End Set
    End Property

    Public Property ButtonAlignY() As Int16
        Get
            ButtonAlignY = m_objField.ButtonAlignY
        End Get
        Set(ByVal Value As Int16)
            m_objField.ButtonAlignY = Value
        End Set
    End Property

    Public Property ButtonFitBounds() As Boolean
        Get
            ButtonFitBounds = m_objField.ButtonFitBounds
        End Get
        Set(ByVal Value As Boolean)
            m_objField.ButtonFitBounds = Value
        End Set
    End Property

    Public Property ButtonPosition() As ButtonPositionType
        Get
            ' Enum-typed getters convert the late-bound value with CInt and rely on implicit
            ' conversion from Integer to the enum. Setters pass the enum straight to the
            ' field. ButtonScaleHow, ButtonScaleWhen, Display, LineWidth and Rotation follow
            ' the same pattern.
            ButtonPosition = CInt(m_objField.ButtonPosition)
        End Get
        Set(ByVal Value As ButtonPositionType)
            m_objField.ButtonPosition = Value
        End Set
    End Property

    Public Property ButtonScaleHow() As ButtonScaleHowType
        Get
            ButtonScaleHow = CInt(m_objField.ButtonScaleHow)
        End Get
        Set(ByVal Value As ButtonScaleHowType)
            m_objField.ButtonScaleHow = Value
        End Set
    End Property

    Public Property ButtonScaleWhen() As ButtonScaleWhenType
        Get
            ButtonScaleWhen = CInt(m_objField.ButtonScaleWhen)
        End Get
        Set(ByVal Value As ButtonScaleWhenType)
            m_objField.ButtonScaleWhen = Value
        End Set
    End Property

    Public Property CalcOrderIndex() As Int16
        Get
            CalcOrderIndex = m_objField.CalcOrderIndex
        End Get
        Set(ByVal Value As Int16)
            m_objField.CalcOrderIndex = Value
        End Set
    End Property

    Public Property CharLimit() As Int16
        Get
            CharLimit = m_objField.CharLimit
        End Get
        Set(ByVal Value As Int16)
            m_objField.CharLimit = Value
        End Set
    End Property

    Public Sub ClearItems()
        m_objField.ClearItems()
    End Sub

    Public Property Comb() As Boolean
        Get
            Comb = m_objField.Comb
        End Get
        Set(ByVal Value As Boolean)
            m_objField.Comb = Value
        End Set
    End Property

    Public Property CommitOnSelChange() As Boolean
        Get
            CommitOnSelChange = m_objField.CommitOnSelChange
        End Get
        Set(ByVal Value As Boolean)
            m_objField.CommitOnSelChange = Value
        End Set
    End Property

    ''' <summary>
    ''' Typed as Object, so either a single index or an array of indices passes through
    ''' unchanged in both directions.
    ''' </summary>
    Public Property CurrentValueIndices() As Object
        ' Changes the selected value(s) of the list or combo box.
        Get
            CurrentValueIndices = m_objField.CurrentValueIndices
        End Get
        Set(ByVal Value As Object)
            m_objField.CurrentValueIndices = Value
        End Set
    End Property

    Public Property DefaultValue() As String
        Get
            DefaultValue = m_objField.DefaultValue
        End Get
        Set(ByVal Value As String)
            m_objField.DefaultValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Calls deleteItemAt with no index argument, the same call the overload below makes for
    ''' -1. It then sets the selection to index 0, so the first remaining item becomes current.
    ''' </summary>
    Public Sub DeleteItem()
        m_objField.deleteItemAt()
        ' set default to first selected item
        m_objField.currentValueIndices = 0
    End Sub

    ''' <summary>
    ''' An index of -1 takes the no-argument path. Any other value is passed on as a 0-based
    ''' position, so DeleteItem(2) removes the third item. In both cases the selection is then
    ''' reset to index 0.
    ''' </summary>
    Public Sub DeleteItem(ByVal intIndex As Int16)
        If intIndex = -1 Then
            ' at index? If not, use selected index of field
            m_objField.deleteItemAt()
        Else
            m_objField.deleteItemAt(intIndex)
        End If
        ' set default to first selected item
        m_objField.currentValueIndices = 0
    End Sub

    Public Property Display() As DisplayType
        Get
            Display = CInt(m_objField.Display)
        End Get
        Set(ByVal Value As DisplayType)
            m_objField.Display = Value
        End Set
    End Property

    Public Property DoNotScroll() As Boolean
        Get
            DoNotScroll = m_objField.DoNotScroll
        End Get
        Set(ByVal Value As Boolean)
            m_objField.DoNotScroll = Value
        End Set
    End Property

    Public Property DoNotSpellCheck() As Boolean
        Get
            DoNotSpellCheck = m_objField.DoNotSpellCheck
        End Get
        Set(ByVal Value As Boolean)
            m_objField.DoNotSpellCheck = Value
        End Set
    End Property

    Public Property Editable() As Boolean
        Get
            Editable = m_objField.Editable
        End Get
        Set(ByVal Value As Boolean)
            m_objField.Editable = Value
        End Set
    End Property

    Public Property ExportValues() As Array
        Get
            ExportValues = m_objField.ExportValues
        End Get
        Set(ByVal Value As Array)
            m_objField.ExportValues = Value
        End Set
    End Property

    ''' <summary>
    ''' Returned as Object, so whatever the field's page member reports, a number or an array,
    ''' passes through unconverted.
    ''' </summary>
    Public Function FieldPages() As Object
        ' Returns field's pages.
        FieldPages = m_objField.page
    End Function

    Public ReadOnly Property FieldType() As String
        Get
            FieldType = m_objField.FieldType
        End Get
    End Property

    Public Property FileSelect() As Boolean
        Get
            FileSelect = m_objField.FileSelect
        End Get
        Set(ByVal Value As Boolean)
            m_objField.FileSelect = Value
        End Set
    End Property

    ''' <summary>
    ''' Colours pass through as arrays exactly as the field holds them; nothing here checks
    ''' their length or contents.
    ''' </summary>
    Public Property FillColor() As Array
        Get
            FillColor = m_objField.FillColor
        End Get
        Set(ByVal Value As Array)
            m_objField.FillColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Maps the alignment enum to the lowercase strings that the Alignment property takes. Any
    ''' unlisted value gives "left", so even an integer cast to AlignType outside the listed
    ''' members still yields an alignment.
    ''' </summary>
    Public Function GetAlignment(ByVal i As AlignType) As String
        Select Case i
            Case AlignType.pdoAlignLeft
                GetAlignment = "left"
            Case AlignType.pdoAlignCenter
                GetAlignment = "center"
            Case AlignType.pdoAlignRight
                GetAlignment = "right"
            Case Else
                GetAlignment = "left"
        End Select
    End Function

    ''' <summary>
    ''' Maps the five listed border styles to their names. Anything else gives "solid", which
    ''' suits the BorderStyle property.
    ''' </summary>
    Public Function GetBorderStyle(ByVal i As BorderStyleType) As String
        Select Case i
            Case BorderStyleType.pdoSolid
                GetBorderStyle = "solid"
            Case BorderStyleType.pdoBeveled
                GetBorderStyle = "beveled"
            Case BorderStyleType.pdoDashed
                GetBorderStyle = "dashed"
            Case BorderStyleType.pdoInset
                GetBorderStyle = "inset"
            Case BorderStyleType.pdoUnderline
                GetBorderStyle = "underline"
            Case Else
                GetBorderStyle = "solid"
        End Select
    End Function

    ''' <summary>
    ''' Short form that always reads the normal face, the same as calling the other overload
    ''' with pdoNormalCaption.
    ''' </summary>
    Public Function GetButtonCaption() As String
        ' Returns the requested caption for the form field if it is a button.
        GetButtonCaption = m_objField.buttonGetCaption(ButtonFaceType.pdoNormalCaption)
    End Function

    ''' <summary>
    ''' Any face below 0 or above 2 is replaced with the normal face before the call, so a value
    ''' of 5 or -1 reads the normal caption instead of being passed to the field.
    ''' </summary>
    Public Function GetButtonCaption(ByVal lngButtonFace As ButtonFaceType) As String
        ' Returns the requested caption for the form field if it is a button.
        ' Otherwise, returns ""
        ' lngButtonFace - the face of the button whose caption is being read. Values are:
        ' 0 - ButtonFace.Normal (Default)
        ' 1 - ButtonFace.Rollover
        ' 2 - ButtonFace.Down
        If (lngButtonFace < 0) Or (lngButtonFace > 2) Then lngButtonFace = ButtonFaceType.pdoNormalCaption
        GetButtonCaption = m_objField.buttonGetCaption(lngButtonFace)
    End Function

    ''' <summary>
    ''' Fills the caller's array from the field's getArray and returns the element count of its
    ''' first dimension. For an array of three names the result is 3; for a single name it is
    ''' 1.
    ''' </summary>
    Public Function GetChildFields(ByRef varFields As Array) As Int16
        ' Gets the names of the child fields.
        ' var fields (out) - on return, an array containing the names of the field
        ' and its children.
        ' Returns the number of child fields. If the specified field has no child
        ' fields,then the number of returned fields is one: the original field.
        On Error GoTo errGetChildFields
        ' varFields is ByRef, so the caller's variable receives the whole array, while the
        ' function result is only its element count.
        varFields = m_objField.getArray
        GetChildFields = UBound(varFields, 1) - LBound(varFields, 1) + 1
        Exit Function
' On any failure, -1 is assigned and the same error number and description are raised again with
' this assembly's name as the source. The caller therefore gets an error carrying the original
' details, not a -1 result.
errGetChildFields:
        GetChildFields = -1
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    ''' <summary>
    ''' Maps the font enum to the names of the fourteen standard PDF base fonts, suitable for
    ''' TextFont. An unlisted value falls back to "Times-Roman".
    ''' </summary>
    Public Function GetFont(ByVal lngFont As FontType) As String
        ' Returns the printable string value representing the specified enum type
        Select Case lngFont
            Case FontType.pdoTimesRoman
                GetFont = "Times-Roman"
            Case FontType.pdoTimesBold
                GetFont = "Times-Bold"
            Case FontType.pdoTimesItalic
                GetFont = "Times-Italic"
            Case FontType.pdoTimesBoldItalic
                GetFont = "Times-BoldItalic"
            Case FontType.pdoHelvetica
                GetFont = "Helvetica"
            Case FontType.pdoHelveticaBold
                GetFont = "Helvetica-Bold"
            Case FontType.pdoHelveticaOblique
                GetFont = "Helvetica-Oblique"
            Case FontType.pdoHelveticaBoldOblique
                GetFont = "Helvetica-BoldOblique"
            Case FontType.pdoCourier
                GetFont = "Courier"
            Case FontType.pdoCourierBold
                GetFont = "Courier-Bold"
            Case FontType.pdoCourierOblique
                GetFont = "Courier-Oblique"
            Case FontType.pdoCourierBoldOblique
                GetFont = "Courier-BoldOblique"
            Case FontType.pdoSymbol
                GetFont = "Symbol"
            Case FontType.pdoZapfDingbats
                GetFont = "ZapfDingbats"
            Case Else
                GetFont = "Times-Roman"
        End Select
    End Function

    ''' <summary>
    ''' Maps the glyph enum to the style names that the Style property takes. An unlisted value
    ''' gives "check".
    ''' </summary>
    Public Function GetGlyphStyle(ByVal i As GlyphStyleType) As String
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

    ''' <summary>
    ''' Maps the highlight enum to its mode name. An unlisted value gives "none".
    ''' </summary>
    Public Function GetHighlight(ByVal i As HighlightType) As String
        ' Highlight
        Select Case i
            Case HighlightType.pdoNoHighlight
                GetHighlight = "none"
            Case HighlightType.pdoInvert
                GetHighlight = "invert"
            Case HighlightType.pdoPush
                GetHighlight = "push"
            Case HighlightType.pdoOutline
                GetHighlight = "outline"
            Case Else
                GetHighlight = "none"
        End Select
    End Function

    ''' <summary>
    ''' Short form that always asks for the user-visible value, passing False as the export
    ''' flag.
    ''' </summary>
    Public Function GetItem(ByVal intIndex As Int16) As String
        ' Returns the item specified.
        ' intIndex - index of the member of the items array to get. Array is 0-based.
        GetItem = m_objField.getItemAt(intIndex, False)
    End Function

    Public Function GetItem(ByVal intIndex As Int16, ByVal blnExportValue As Boolean) As String
        ' Gets the item specified.
        ' intIndex - the index of the member of the List or ComboBoxs array to be retrieved.
        ' Array is 0-based.
        ' blnExportValue To retrieve the exportValue, set to true. To retrieve user value, set to false.

        GetItem = m_objField.getItemAt(intIndex, blnExportValue)
    End Function

    ''' <summary>
    ''' Returns the field's SignatureInfo object unchanged. IsSigned and SignDocument read their
    ''' Status from the same member.
    ''' </summary>
    Public Function GetSignatureInfo() As Object
        GetSignatureInfo = m_objField.SignatureInfo
    End Function

    ''' <summary>
    ''' Enum overload, the one SetFieldAction uses. It produces the same names and the same
    ''' "MouseUp" fallback as the integer overload, so the two lookups must change together if
    ''' an event is added.
    ''' </summary>
    Public Function GetTrigger(ByVal i As FieldTriggerType) As String
        ' returns trigger name based on iEnum
        Select Case i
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
            Case FieldTriggerType.pdoKeystroke
                GetTrigger = "Keystroke"
            Case FieldTriggerType.pdoValidate
                GetTrigger = "Validate"
            Case FieldTriggerType.pdoCalculate
                GetTrigger = "Calculate"
            Case FieldTriggerType.pdoFormat
                GetTrigger = "Format"
            Case Else
                GetTrigger = "MouseUp"
        End Select
    End Function

    Public Property Hidden() As Boolean
        Get
            Hidden = m_objField.Hidden
        End Get
        Set(ByVal Value As Boolean)
            m_objField.Hidden = Value
        End Set
    End Property

    Public Property Highlight() As String
        Get
            Highlight = m_objField.Highlight
        End Get
        Set(ByVal Value As String)
            m_objField.Highlight = Value
        End Set
    End Property

    ''' <summary>
    ''' Calls insertItemAt with an empty export value and insertion index 0.
    ''' </summary>
    Public Sub InsertItem(ByVal strItem As String)
        ' adds an item to the end of the combo/list box
        m_objField.insertItemAt(strItem, "", 0)
    End Sub

    ''' <summary>
    ''' Same insertion index 0 as the single-argument form, but with the caller's export value.
    ''' </summary>
    Public Sub InsertItem(ByVal strItem As String, ByVal strExportValue As String)
        ' adds an item to the end of the combo/list box
        m_objField.insertItemAt(strItem, strExportValue, 0)
    End Sub

    ''' <summary>
    ''' The index is passed to insertItemAt unchecked.
    ''' </summary>
    Public Sub InsertItem(ByVal strItem As String, ByVal strExportValue As String, ByVal intIndex As Int16)
        ' adds an item to the end or at an index of the combo/list box
        m_objField.insertItemAt(strItem, strExportValue, intIndex)
    End Sub

    ''' <summary>
    ''' The index selects which widget of the field is tested and is passed to the field
    ''' unchecked.
    ''' </summary>
    Public Function IsBoxChecked(ByVal intIndex As Int16) As Boolean
        ' Returns whether the check box is checked.
        IsBoxChecked = m_objField.IsBoxChecked(intIndex)
    End Function

    Public Function IsDefaultChecked(ByVal intIndex As Int16) As Boolean
        ' Returns true if and only if the indexed radio button is set to checked in the default state.
        ' This is always false for a check box field.
        IsDefaultChecked = m_objField.IsDefaultChecked(intIndex)
    End Function

    ''' <summary>
    ''' Reads Status from SignatureInfo on each call. A status below 3 gives False and 3 or more
    ''' gives True, so 2 gives False and 4 gives True. Nothing catches errors here, so a failing
    ''' read raises to the caller.
    ''' </summary>
    Public Function IsSigned() As Boolean
        ' Returns whether signature valid, if cert requirements apply.
        If m_objField.SignatureInfo.Status < 3 Then
            IsSigned = False
        Else
            IsSigned = True
        End If
    End Function

    Public Property LineWidth() As LineWidthType
        Get
            LineWidth = CInt(m_objField.LineWidth)
        End Get
        Set(ByVal Value As LineWidthType)
            m_objField.LineWidth = Value
        End Set
    End Property

    Public Property MultiLine() As Boolean
        ' Whether Multiline
        Get
            MultiLine = m_objField.MultiLine
        End Get
        Set(ByVal Value As Boolean)
            m_objField.MultiLine = Value
        End Set
    End Property

    Public Property MultipleSelection() As Boolean
        ' Indicates whether multiple items can be selected in a list box.
        Get
            MultipleSelection = m_objField.MultipleSelection
        End Get
        Set(ByVal Value As Boolean)
            m_objField.MultipleSelection = Value
        End Set
    End Property

    Public ReadOnly Property Name() As String
        Get
            Name = m_objField.Name
        End Get
    End Property

    Public ReadOnly Property NumItems() As Int16
        ' Returns the number of items in this field's itemList array.
        Get
            NumItems = m_objField.NumItems
        End Get
    End Property

    Public ReadOnly Property Page() As Object
        Get
            Page = m_objField.Page
        End Get
    End Property

    Public Property Password() As Boolean
        Get
            Password = m_objField.Password
        End Get
        Set(ByVal Value As Boolean)
            m_objField.Password = Value
        End Set
    End Property

    Public Property PrintField() As Boolean
        Get
            PrintField = m_objField.PrintField
        End Get
        Set(ByVal Value As Boolean)
            m_objField.PrintField = Value
        End Set
    End Property

    Public Property RadiosInUnison() As Boolean
        Get
            RadiosInUnison = m_objField.RadiosInUnison
        End Get
        Set(ByVal Value As Boolean)
            m_objField.RadiosInUnison = Value
        End Set
    End Property

    ''' <summary>
    ''' Brackets are needed because ReadOnly is a Visual Basic keyword. The field member itself
    ''' is reached by its plain name through late binding.
    ''' </summary>
    Public Property [ReadOnly]() As Boolean
        Get
            [ReadOnly] = m_objField.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            m_objField.ReadOnly = Value
        End Set
    End Property

    Public Property Rect() As Array
        Get
            Rect = m_objField.Rect
        End Get
        Set(ByVal Value As Array)
            m_objField.Rect = Value
        End Set
    End Property

    Public Property Required() As Boolean
        Get
            Required = m_objField.Required
        End Get
        Set(ByVal Value As Boolean)
            m_objField.Required = Value
        End Set
    End Property

    Public Property Rotation() As RotationType
        Get
            Rotation = CInt(m_objField.Rotation)
        End Get
        Set(ByVal Value As RotationType)
            m_objField.Rotation = Value
        End Set
    End Property

    ''' <summary>
    ''' Always sets the normal face, the same as calling the other overload with
    ''' pdoNormalCaption.
    ''' </summary>
    Public Sub SetButtonCaption(ByVal strCaption As String)
        ' Sets the caption for the normal button face.
        ' strCaption - text caption to set for this button face
        m_objField.buttonSetCaption(strCaption, ButtonFaceType.pdoNormalCaption)
    End Sub

    ''' <summary>
    ''' Uses the same range check as GetButtonCaption, so a face of 7 sets the normal caption
    ''' instead.
    ''' </summary>
    Public Sub SetButtonCaption(ByVal strCaption As String, ByVal lngButtonFace As ButtonFaceType)
        ' Sets the caption for the button face specified.
        ' lngButtonFace - the face of the button being captioned. Values are:
        ' 0 - ButtonFace.Normal (Default)
        ' 1 - ButtonFace.Rollover
        ' 2 - ButtonFace.Down
        If (lngButtonFace < 0) Or (lngButtonFace > 2) Then lngButtonFace = ButtonFaceType.pdoNormalCaption
        m_objField.buttonSetCaption(strCaption, lngButtonFace)
    End Sub

    ''' <summary>
    ''' Always checks; the two-argument overload is the only way to uncheck a widget.
    ''' </summary>
    Public Sub SetCheckBox(ByVal intIndex As Int16)
        ' Checks the radio button or check box.
        m_objField.checkThisBox(intIndex, True)
    End Sub

    Public Sub SetCheckBox(ByVal intIndex As Int16, ByVal blnChecked As Boolean)
        ' Checks or unchecks the radio button or check box.
        ' blnChecked - true to check this button/box. false to uncheck.
        m_objField.checkThisBox(intIndex, blnChecked)
    End Sub

    ''' <summary>
    ''' Passes True to defaultIsChecked, so the indexed widget becomes checked in the default
    ''' state.
    ''' </summary>
    Public Sub SetDefaultValue(ByVal intIndex As Int16)
        ' Sets the checked state of the default value of a radio button or check box.
        m_objField.defaultIsChecked(intIndex, True)
    End Sub

    Public Sub SetDefaultValue(ByVal intIndex As Int16, ByVal blnChecked As Boolean)
        ' Sets the checked state of the default value of a radio button or check box.
        m_objField.defaultIsChecked(intIndex, blnChecked)
    End Sub

    Public Sub SetItems(ByVal varItems As Array)
        ' Populates the field with the items. Clears all current items.
        ' Explicitly sets the current value to the default for that field
        m_objField.SetItems(varItems)
    End Sub

    ''' <summary>
    ''' Locks every field the document reports, using NumFields for the count and
    ''' GetNthFieldName for the names. Nothing is locked during the call: the script only marks
    ''' the fields read-only when this field's Format action runs. Errors are resumed past, so a
    ''' failing call is skipped and building continues.
    ''' </summary>
    Public Sub SetSignatureFieldLocks()
        ' All form fields become read-only.
        On Error Resume Next
        ' strScript starts as Nothing, and the first &= treats it as empty text, so no initial
        ' assignment is needed.
        Dim i As Integer, strField As String, strScript As String
        ' walk through fields and define them as vars
        For i = 0 To m_jso.NumFields - 1
            ' Each variable number is the document's field index, so f3 always stands for the
            ' fourth name returned here.
            strField = m_jso.GetNthFieldName(i)
            ' With two fields A and B, this loop appends "var f0 = this.getField('A');" and
            ' "var f1 = this.getField('B');", each followed by CR LF.
            strScript &= "var f" & CStr(i) & " = this.getField('" & strField.Replace("\", "\\").Replace("'", "\'") & "');" & vbCrLf
        Next i
        ' walk through fields and set readonly property
        For i = 0 To m_jso.NumFields - 1
            ' All declarations come before any assignment, and this loop uses the same index
            ' range, so each readonly line names a variable declared above. For A and B it
            ' appends "f0.readonly = true;" and "f1.readonly = true;".
            strScript &= "f" & CStr(i) & ".readonly = true;" & vbCrLf
        Next i
        ' The whole script goes onto this one field's Format trigger through setAction; the
        ' other fields change only when it runs.
        m_objField.setAction("Format", strScript)
    End Sub

    ''' <summary>
    ''' Chooses which fields to lock from varFields and lngLock. Nothing, or pdoAll, locks all
    ''' fields, as the parameterless overload does. An array or a single string is either the
    ''' set to lock (pdoInclude) or the set to leave editable (pdoExclude). Any other
    ''' combination adds no statements, yet setAction is still called.
    ''' </summary>
    Public Sub SetSignatureFieldLocks(ByVal varFields As Object, ByVal lngLock As LockType)
        ' Specified form fields become read-only.
        On Error Resume Next
        Dim i As Integer, strField As String, strScript As String
        Dim intElem As Integer, blnFound As Boolean, strTempField As String
        ' The Nothing test comes first, and OrElse skips the second test when it is true, so
        ' Nothing means lock everything whatever lngLock holds.
        If varFields Is Nothing OrElse lngLock = LockType.pdoAll Then
            ' lock all fields
            ' walk through fields and define them as vars
            For i = 0 To m_jso.NumFields - 1
                strField = m_jso.GetNthFieldName(i)
                strScript &= "var f" & CStr(i) & " = this.getField('" & strField & "');" & vbCrLf
            Next i

            For i = 0 To m_jso.NumFields - 1
                strScript &= "f" & CStr(i) & ".readonly = true;" & vbCrLf
            Next i
        ElseIf IsArray(varFields) Then
            ' The names come from the array itself and are not checked against the document.
            ' Variable numbers follow the array's own bounds, so a 0-based array holding X and
            ' Y gives f0 and f1.
            If lngLock = LockType.pdoInclude Then
                ' walk through fields and define them as vars
                For i = LBound(varFields) To UBound(varFields)
                    strScript &= "var f" & CStr(i) & " = this.getField('" & varFields(i) & "');" & vbCrLf
                Next i

                For i = LBound(varFields) To UBound(varFields)
                    strScript &= "f" & CStr(i) & ".readonly = true;" & vbCrLf
                Next i
            ElseIf lngLock = LockType.pdoExclude Then
                ' walk through fields and define them as vars
                For intElem = 0 To m_jso.NumFields - 1
                    ' For each document field, the whole array is scanned for a matching name,
                    ' and the field is locked only when none matches.
                    strTempField = m_jso.GetNthFieldName(intElem)
                    blnFound = False
                    For i = LBound(varFields) To UBound(varFields)
                        ' vbTextCompare ignores case, so "name" in the array matches a
                        ' document field called "Name".
                        If StrComp(varFields(i), strTempField, vbTextCompare) = 0 Then
                            blnFound = True
                            Exit For
                        End If
                    Next i

                    ' The declaration and its readonly line are appended together and named by
                    ' document index, so skipped fields leave gaps. With fields A, B and C and
                    ' B excluded, the script uses only f0 and f2.
                    If Not blnFound Then
                        strScript &= "var f" & CStr(intElem) & " = this.getField('" & strTempField & "');" & vbCrLf
                        strScript &= "f" & CStr(intElem) & ".readonly = true;" & vbCrLf
                    End If
                Next intElem
            End If
        ElseIf VarType(varFields) = vbString Then
            If lngLock = LockType.pdoInclude Then
                ' Plain assignment starts the script afresh, and the single field gets a
                ' variable called f with no number.
                strScript = "var f = this.getField('" & varFields & "');" & vbCrLf
                strScript &= "f.readonly = true;" & vbCrLf
            ElseIf lngLock = LockType.pdoExclude Then
                ' walk through fields and define them as vars
                For intElem = 0 To m_jso.NumFields - 1
                    strField = m_jso.GetNthFieldName(intElem)
                    ' Locks every document field except the one equal to varFields ignoring
                    ' case; passing "total" spares a field named "Total".
                    If StrComp(varFields, strField, vbTextCompare) <> 0 Then
                        strScript &= "var f" & CStr(intElem) & " = this.getField('" & strField & "');" & vbCrLf
                        strScript &= "f" & CStr(intElem) & ".readonly = true;" & vbCrLf
                    End If
                Next intElem
            End If
        End If
        ' As in the parameterless overload, the script becomes this field's Format action.
        ' When no branch matched, the call is made with no statements in it.
        m_objField.setAction("Format", strScript)

    End Sub

    ''' <summary>
    ''' Gets a security handler, logs in with the password and certificate file path, signs only
    ''' when the field's status allows it, and logs out again. A failed step raises its error
    ''' to the caller with this assembly's name as the source.
    ''' </summary>
    Public Sub SignDocument(ByVal strCertificateFile As String, ByVal strPassword As String)
        ' Signs the field using a certificate file (pfx, pf, or p12 file).
        On Error GoTo errSignDocument
        Dim pdpkLite As Object, pdsSig As Object
        ' The handler is requested by name from the document object's security member, which
        ' is why the constructor keeps m_jso.
        pdpkLite = m_jso.security.getHandler("Adobe.PPKLite")
        ' login takes the password first and the file path second. A False result skips both
        ' signing and logout.
        If (pdpkLite.login(strPassword, strCertificateFile)) Then
            pdsSig = m_objField.SignatureInfo
            ' Only a Status of 0 leads to signatureSign with the logged-in handler. Any other
            ' status leaves the field as it is, but logout still runs.
            If (pdsSig.Status = 0) Then
                m_objField.signatureSign(pdpkLite)
            End If
            pdpkLite.logout()
        End If
        ' Both late-bound references are set to Nothing at the end, including when login
        ' failed and pdsSig was never assigned.
        pdsSig = Nothing
        pdpkLite = Nothing
        Exit Sub
errSignDocument:
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Sub

    Public Property StrokeColor() As Array
        Get
            StrokeColor = m_objField.StrokeColor
        End Get
        Set(ByVal Value As Array)
            m_objField.StrokeColor = Value
        End Set
    End Property

    Public Property Style() As String
        Get
            Style = m_objField.Style
        End Get
        Set(ByVal Value As String)
            m_objField.Style = Value
        End Set
    End Property

    Public Property SubmitName() As String
        Get
            SubmitName = m_objField.SubmitName
        End Get
        Set(ByVal Value As String)
            m_objField.SubmitName = Value
        End Set
    End Property

    Public Property TextColor() As Array
        Get
            TextColor = m_objField.TextColor
        End Get
        Set(ByVal Value As Array)
            m_objField.TextColor = Value
        End Set
    End Property

    Public Property TextFont() As String
        Get
            TextFont = m_objField.TextFont
        End Get
        Set(ByVal Value As String)
            m_objField.TextFont = Value
        End Set
    End Property

    Public Property TextSize() As Int16
        Get
            TextSize = m_objField.TextSize
        End Get
        Set(ByVal Value As Int16)
            m_objField.TextSize = Value
        End Set
    End Property

    Public Property UserName() As String
        Get
            UserName = m_objField.UserName
        End Get
        Set(ByVal Value As String)
            m_objField.UserName = Value
        End Set
    End Property

    ''' <summary>
    ''' Typed as Object so whatever type the field holds passes through unconverted;
    ''' ValueAsString gives the text form instead.
    ''' </summary>
    Public Property Value() As Object
        Get
            Value = m_objField.Value
        End Get
        Set(ByVal Value As Object)
            ' The setter's parameter shares the property's name, so Value here means the
            ' incoming argument, not the property.
            m_objField.Value = Value
        End Set
    End Property

    Public ReadOnly Property ValueAsString() As String
        Get
            ValueAsString = m_objField.ValueAsString
        End Get
    End Property

#End Region

End Class
