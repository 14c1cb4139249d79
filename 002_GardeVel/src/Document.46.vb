' Wraps a late-bound document scripting object, held in jso, and exposes its annotations, template
' spawning, form submission and metadata, with Option Strict Off letting every call on it resolve
' at run time. The page-based members take 1-based page numbers and pass 0-based indexes on to the
' object. Several helper functions map integer codes to the script's string names for fonts,
' alignments, field borders and document triggers, falling back to a default for unknown codes.
' GetField hands the same shared object to each Field it creates.
Option Strict Off
Option Explicit On

Imports System.Drawing.Color
Imports ADODB
Imports System.Reflection

Partial Public Class Document

#Region "SetTextAnnotProperties Method"
    ''' <param name="strName">The name of the annotation to be modified.</param>
    ''' <param name="lngPage">The page number of the annotation to be modified.</param>
    ''' <param name="fldt">
    ''' The property values to apply to the annotation.
    ''' </param>
    Public Sub SetTextAnnotProperties(ByVal strName As String, ByVal lngPage As Integer, ByVal fldt As TextAnnotType)
        On Error Resume Next
        Dim annot As Object
        Dim vAnnots As Object

        ' The caller's page is 1-based, so page 1 looks up index 0.
        vAnnots = jso.GetAnnot(lngPage - 1, strName)
        annot = vAnnots.getProps
        ' Only failures from the lookup and the first getProps are caught here; because Resume
        ' Next stays in effect, a failing assignment or setProps further down is skipped silently.
        If Err.Number <> 0 Then
            ' The error is re-raised with this assembly's name as its source.
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            On Error GoTo 0
            Err.Raise(lngErrNumber, Assembly.GetExecutingAssembly.GetName.Name, strErrDescription)
            Exit Sub
        End If

        annot.Delay = True

        annot.contents = fldt.contents


        ' Contents are committed on their own first, and the properties are read again so the
        ' second batch starts from the object's current state.
        annot.Delay = False
        vAnnots.setProps(annot)
        annot = vAnnots.getProps
        annot.Delay = True

        annot.Name = fldt.Name
        annot.State = fldt.State
        annot.page = fldt.page
        annot.Point = fldt.Point
        annot.PopupRect = fldt.PopupRect
        annot.author = fldt.author
        annot.Subject = fldt.Subject
        annot.NoteIcon = fldt.NoteIcon
        annot.StrokeColor = fldt.StrokeColor
        annot.PopupOpen = fldt.PopupOpen
        annot.Width = fldt.Width

        ' Locked and Read_Only map to the script names Lock and ReadOnly, so these two names
        ' differ between the structure and the object.
        annot.Lock = fldt.Locked
        annot.ReadOnly = fldt.Read_Only
        ' Delay is turned off before setProps, as it is in the first batch.
        annot.Delay = False
        vAnnots.setProps(annot)
    End Sub
#End Region

#Region "Sounds Property"
    Public ReadOnly Property Sounds() As Array
        Get
            ' The scripting object's list is returned as it comes, with no copying or checking.
            Sounds = jso.Sounds
        End Get
    End Property
#End Region

#Region "SpawnPageFromTemplate Method"
    Public Sub SpawnPageFromTemplate(ByVal strTemplate As String, ByVal lngPage As Integer, ByVal blnRenameFields As Boolean, ByVal blnOverlayPage As Boolean)
        ' All four choices come from the caller, with the same page conversion as the shorter
        ' overloads.
        jso.SpawnPageFromTemplate(strTemplate, IIf(lngPage > 0, lngPage - 1, lngPage), blnRenameFields, blnOverlayPage)
    End Sub
#End Region

#Region "Subject Property"
    Public Property Subject() As String
        Get
            Subject = jso.Subject
        End Get
        Set(ByVal Value As String)
            jso.Subject = Value
        End Set
    End Property


#End Region

#Region "SubmitFormToURL Method"
    Public Sub SubmitFormToURL(ByVal URL As String, ByVal blnFDF As Boolean, ByVal blnEmpty As Boolean, ByVal varFields As Array, ByVal blnGet As Boolean, ByVal blnAnnotations As Boolean, ByVal blnXML As Boolean, ByVal blnIncrementalChanges As Boolean, ByVal blnPDF As Boolean, ByVal blnCanonical As Boolean, ByVal blnExclNonUserAnnots As Boolean, ByVal blnExclFKey As Boolean, ByVal strPassword As String, ByVal blnEmbedForm As Boolean)

        ' Val reads the leading number of the version string, so "6.0" gives 6 and "5.1" gives
        ' 5.1, and both take the fourteen-argument call; "5.0" gives 5 and takes the
        ' thirteen-argument call.
        If Val(m_strVersion) > 5 Then
            ' A field list that is not an array is sent as an empty string.
            jso.submitForm(URL, blnFDF, blnEmpty, IIf(IsArray(varFields), varFields, ""), blnGet, blnAnnotations, blnXML, blnIncrementalChanges, blnPDF, blnCanonical, blnExclNonUserAnnots, blnExclFKey, strPassword, blnEmbedForm)
        Else
            ' The same call without blnEmbedForm.
            jso.submitForm(URL, blnFDF, blnEmpty, IIf(IsArray(varFields), varFields, ""), blnGet, blnAnnotations, blnXML, blnIncrementalChanges, blnPDF, blnCanonical, blnExclNonUserAnnots, blnExclFKey, strPassword)
        End If

    End Sub
#End Region

#Region "Templates Property"
    Public ReadOnly Property Templates() As Array
        Get
            ' Returned as the scripting object supplies it.
            Templates = jso.Templates
        End Get
    End Property
#End Region

#Region "Title Property"
    Public Property Title() As String
        Get
            Title = jso.Title
        End Get
        Set(ByVal Value As String)
            jso.Title = Value
        End Set
    End Property

#End Region

#Region "URL Property"
    ''' <summary>
    ''' Used to retrieve the URL of the document.
    ''' </summary>
    Public ReadOnly Property URL() As String
        Get
            URL = jso.URL
        End Get
    End Property
#End Region

#Region "GetFont Method"
    ''' <summary>
    ''' Gets the text name for a font from the integer value passed in 
    ''' </summary>
    ''' <param name="lngFont">The index value of the font name</param>
    ''' <returns>The name of the font</returns>    
    Public Function GetFont(ByVal lngFont As FontType) As String

        ' Values match the standard PDF base-14 font names.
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
                ' An unrecognised value falls back to the same name as pdoTimesRoman.
                GetFont = "Times-Roman"
        End Select
    End Function
#End Region

#Region "GetAlignment Method"
    ''' <summary>
    ''' Converts from number to the name make suitable for JavaScript.
    ''' </summary>
    ''' <param name="i">Pass the number you want converted.</param>
    ''' <returns>Returns the text.</returns>
    Public Function GetAlignment(ByVal i As Integer) As String
        ' Codes 0 to 2 map to left, center and right.
        Select Case i
            Case 0
                GetAlignment = "left"
            Case 1
                GetAlignment = "center"
            Case 2
                GetAlignment = "right"
            Case Else
                ' Any other code, negative ones included, gives left.
                GetAlignment = "left"
        End Select

    End Function
#End Region

#Region "GetFieldBorder Method"
    Public Function GetFieldBorder(ByVal i As Integer) As String
        ' Codes 0 to 4 map in order to the border style names.
        Select Case i
            Case 0
                GetFieldBorder = "solid"
            Case 1
                GetFieldBorder = "beveled"
            Case 2
                GetFieldBorder = "dashed"
            Case 3
                GetFieldBorder = "inset"
            Case 4
                GetFieldBorder = "underline"

            Case Else
                ' An out-of-range code gives solid, the same as code 0.
                GetFieldBorder = "solid"

        End Select

    End Function
#End Region

#Region "GetDocumentTrigger Method"
    Public Function GetDocumentTrigger(ByVal i As Integer) As String
        ' Codes 0 to 4 map to the close, save and print trigger names in that order.
        Select Case i
            Case 0
                GetDocumentTrigger = "WillClose"
            Case 1
                GetDocumentTrigger = "WillSave"
            Case 2
                GetDocumentTrigger = "DidSave"
            Case 3
                GetDocumentTrigger = "WillPrint"
            Case 4
                GetDocumentTrigger = "DidPrint"

            Case Else
                ' An out-of-range code gives WillClose, the same as code 0.
                GetDocumentTrigger = "WillClose"

        End Select

    End Function
#End Region

#Region "GetField Method"
    ''' <summary>
    ''' Used to gain access to a field object.
    ''' </summary>
    ''' <param name="strName">Name of the field you want access to</param>
    ''' <returns>Returns a field object.</returns>
    Public Function GetField(ByVal strName As String) As Field
        ' If the Field constructor raises, the assignment is skipped, so the caller gets Nothing
        ' instead of an error.
        On Error Resume Next
        ' The field shares this document's scripting object instead of getting its own.
        Dim fld As Field = New Field(strName, jso)
        Return fld
    End Function

#End Region

End Class
