' Stand-in for the form fields of a document's JavaScript object (see AcroJS.vb): fields are
' written as PDF form fields (AcroForm widgets) with PDFsharp, and their values are exported as
' text, FDF or XFDF.
Imports System.IO
Imports System.Linq
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.Advanced

Partial Public Class AcroJSObject

    ' The document's interactive form, made where it has none.
    Friend Shared Function AcroForm(ByVal doc As PdfDocument) As PdfDictionary
        Dim form = doc.Internals.Catalog.Elements.GetDictionary("/AcroForm")
        If form Is Nothing Then
            form = New PdfDictionary(doc)
            doc.Internals.AddObject(form)
            doc.Internals.Catalog.Elements("/AcroForm") = form.Reference
        End If
        If form.Elements.GetArray("/Fields") Is Nothing Then form.Elements("/Fields") = New PdfArray(doc)
        Return form
    End Function
    Private Function FieldList() As PdfArray
        Return AcroForm(Doc).Elements.GetArray("/Fields")
    End Function

    ' A standard font (Helvetica, Times-Roman, Courier and their styles, Symbol, ZapfDingbats) in
    ' the form's default resources (/DR) under its own name, which /DA strings name.
    Friend Shared Function FontResource(ByVal doc As PdfDocument, ByVal strFont As String) As String
        Dim name = If(String.IsNullOrEmpty(strFont), "Helvetica", strFont)
        Dim form = AcroForm(doc)
        If form.Elements.GetDictionary("/DR") Is Nothing Then form.Elements("/DR") = New PdfDictionary(doc)
        Dim resources = form.Elements.GetDictionary("/DR")
        If resources.Elements.GetDictionary("/Font") Is Nothing Then resources.Elements("/Font") = New PdfDictionary(doc)
        Dim fonts = resources.Elements.GetDictionary("/Font")
        If Not fonts.Elements.ContainsKey("/" & name) Then
            Dim font As New PdfDictionary(doc)
            font.Elements.SetName("/Type", "/Font")
            font.Elements.SetName("/Subtype", "/Type1")
            font.Elements.SetName("/BaseFont", "/" & name)
            If name <> "Symbol" AndAlso name <> "ZapfDingbats" Then font.Elements.SetName("/Encoding", "/WinAnsiEncoding")
            doc.Internals.AddObject(font)
            fonts.Elements("/" & name) = font.Reference
        End If
        Return name
    End Function

    ' A default appearance (/DA): the font, its size and the colour (a JavaScript colour array)
    ' of the text; and back, the font, size and colour that one holds.
    Friend Shared Function Appearance(ByVal doc As PdfDocument, ByVal strFont As String, ByVal dblSize As Double, ByVal aColor As Object) As String
        Dim parts = If(TryCast(aColor, Array), New Object() {"G", 0})
        Dim op = If(CStr(parts.GetValue(0)) = "RGB", "rg", If(CStr(parts.GetValue(0)) = "CMYK", "k", If(CStr(parts.GetValue(0)) = "G", "g", "")))
        Dim color = If(op = "", "", " " & String.Join(" ", parts.Cast(Of Object)().Skip(1).Select(Function(v) CDbl(v).ToString(Globalization.CultureInfo.InvariantCulture))) & " " & op)
        Return "/" & FontResource(doc, strFont) & " " & dblSize.ToString(Globalization.CultureInfo.InvariantCulture) & " Tf" & color
    End Function
    Friend Shared Function FromAppearance(ByVal strDA As String) As Tuple(Of String, Double, Object)
        Dim font = Text.RegularExpressions.Regex.Match(If(strDA, ""), "/(\S+)\s+([-\d.]+)\s+Tf")
        Dim color = Text.RegularExpressions.Regex.Match(If(strDA, ""), "((?:[-\d.]+\s+){1,4})(g|rg|k)\b")
        Dim values = color.Groups(1).Value.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(v) CObj(Double.Parse(v, Globalization.CultureInfo.InvariantCulture)))
        Dim kind = If(color.Groups(2).Value = "rg", "RGB", If(color.Groups(2).Value = "k", "CMYK", "G"))
        Return Tuple.Create(If(font.Success, font.Groups(1).Value, Nothing), If(font.Success, Double.Parse(font.Groups(2).Value, Globalization.CultureInfo.InvariantCulture), 0R),
                            If(color.Success, CObj(New Object() {kind}.Concat(values).ToArray()), Nothing))
    End Function

    ' The fields that hold values, named in full ("form1[0].#subform[0].TextField1[0]").
    Private Function Fields() As List(Of AcroJSField)
        Dim found As New List(Of AcroJSField)
        Collect(FieldList(), "", found)
        Return found
    End Function
    Private Shared Sub Collect(ByVal items As PdfArray, ByVal strParent As String, ByVal found As List(Of AcroJSField))
        For Each item In items.Elements
            Dim d = TryCast(If(TryCast(item, PdfReference)?.Value, item), PdfDictionary)
            If d Is Nothing Then Continue For
            Dim part = d.Elements.GetString("/T")
            Dim full = If(strParent = "", part, If(part = "", strParent, strParent & "." & part))
            Dim kids = d.Elements.GetArray("/Kids")
            Dim named = kids IsNot Nothing AndAlso kids.Elements.Any(Function(k) TryCast(If(TryCast(k, PdfReference)?.Value, k), PdfDictionary)?.Elements.ContainsKey("/T"))
            If named Then Collect(kids, full, found) Else found.Add(New AcroJSField(d, full))
        Next
    End Sub

    ' A field of the type text, button, checkbox, radiobutton, combobox, listbox or signature
    ' on page nPageNum in the rectangle oCoords (left, top, right, bottom in points). The field
    ' holds its widgets as kids; a name that exists gets one more widget (as a radio group does).
    Public Function addField(ByVal cName As String, ByVal cFieldType As String, ByVal nPageNum As Integer, ByVal oCoords As Object) As Object
        Dim field = CType(GetField(cName), AcroJSField)
        If field Is Nothing Then
            Dim d As New PdfDictionary(Doc)
            Doc.Internals.AddObject(d)
            Dim kind = LCase(cFieldType)
            d.Elements.SetName("/FT", If(kind = "text", "/Tx", If(kind.StartsWith("combo") OrElse kind.StartsWith("list"), "/Ch", If(kind = "signature", "/Sig", "/Btn"))))
            If kind = "radiobutton" Then d.Elements.SetInteger("/Ff", 1 << 15)
            If kind = "button" Then d.Elements.SetInteger("/Ff", 1 << 16)
            If kind.StartsWith("combo") Then d.Elements.SetInteger("/Ff", 1 << 17)
            d.Elements.SetString("/T", cName)
            d.Elements("/Kids") = New PdfArray(Doc)
            FieldList().Elements.Add(d.Reference)
            field = New AcroJSField(d, cName)
        End If
        Dim widget As New PdfSharp.Pdf.Annotations.PdfTextAnnotation
        widget.Elements.SetName("/Subtype", "/Widget")
        widget.Elements("/Parent") = field.Dictionary.Reference
        widget.Elements("/Rect") = New PdfArray(Doc, CType(oCoords, Array).Cast(Of Object)().Select(Function(v) CType(New PdfReal(CDbl(v)), PdfItem)).ToArray())
        Doc.Pages(nPageNum).Annotations.Add(widget)
        field.Dictionary.Elements.GetArray("/Kids").Elements.Add(widget.Reference)
        Return field
    End Function

    Public Function GetField(ByVal cName As String) As Object
        Return Fields().FirstOrDefault(Function(f) f.Name = cName)
    End Function
    Public ReadOnly Property NumFields() As Integer
        Get
            Return Fields().Count
        End Get
    End Property
    Public Function GetNthFieldName(ByVal nIndex As Integer) As String
        Return Fields()(nIndex).Name
    End Function
    Public Sub RemoveField(ByVal cName As String)
        Dim f = Fields().FirstOrDefault(Function(x) x.Name = cName)
        If f Is Nothing Then Return
        FieldList().Elements.Remove(If(f.Dictionary.Reference, CType(f.Dictionary, PdfItem)))
        For Each p As PdfPage In Doc.Pages
            Dim annots = p.Elements.GetArray("/Annots")
            If annots Is Nothing Then Continue For
            annots.Elements.Remove(f.Dictionary.Reference)
            For Each w In f.Widgets()
                annots.Elements.Remove(w.Reference)
            Next
        Next
    End Sub
    ' Every field, or those named, goes back to its default value.
    Public Sub resetForm(Optional ByVal aFields As Object = Nothing)
        For Each f In Chosen(aFields)
            f.Value = f.DefaultValue
        Next
    End Sub

    Private Function Chosen(ByVal aFields As Object) As List(Of AcroJSField)
        If Not TypeOf aFields Is Array Then Return Fields()
        Dim names = CType(aFields, Array).Cast(Of Object)().Select(Function(n) CStr(n)).ToList()
        Return Fields().Where(Function(f) names.Contains(f.Name)).ToList()
    End Function
    Private Function ExportPath(ByVal cPath As String, ByVal strExtension As String) As String
        Return If(String.IsNullOrEmpty(cPath), System.IO.Path.ChangeExtension(m_doc.FileName, strExtension), cPath)
    End Function

    ' The field names on one line and their values on the next, apart by tabs.
    Public Sub ExportAsText(Optional ByVal bNoPassword As Boolean = True, Optional ByVal aFields As Object = Nothing, Optional ByVal cPath As String = "")
        Dim chosen = Me.Chosen(aFields)
        File.WriteAllLines(ExportPath(cPath, ".txt"), {String.Join(vbTab, chosen.Select(Function(f) f.Name)), String.Join(vbTab, chosen.Select(Function(f) f.Value))})
    End Sub

    Public Sub ExportAsFDF(Optional ByVal bAllFields As Boolean = False, Optional ByVal bNoPassword As Boolean = True, Optional ByVal aFields As Object = Nothing,
                           Optional ByVal bFlags As Boolean = False, Optional ByVal cPath As String = "", Optional ByVal bAnnotations As Boolean = False)
        Dim esc = Function(s As String) If(s, "").Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")
        Dim entries = Chosen(aFields).Where(Function(f) bAllFields OrElse f.Value <> "").Select(Function(f) "<< /T (" & esc(f.Name) & ") /V (" & esc(f.Value) & ") >>")
        File.WriteAllText(ExportPath(cPath, ".fdf"), "%FDF-1.2" & vbLf & "1 0 obj" & vbLf & "<< /FDF << /Fields [ " & String.Join(" ", entries) & " ] /F (" & esc(System.IO.Path.GetFileName(m_doc.FileName)) & ") >> >>" & vbLf &
                          "endobj" & vbLf & "trailer" & vbLf & "<< /Root 1 0 R >>" & vbLf & "%%EOF" & vbLf)
    End Sub

    Public Sub ExportAsXFDF(Optional ByVal bAllFields As Boolean = False, Optional ByVal bNoPassword As Boolean = True, Optional ByVal aFields As Object = Nothing,
                            Optional ByVal cPath As String = "", Optional ByVal bAnnotations As Boolean = False)
        Dim ns As Xml.Linq.XNamespace = "http://ns.adobe.com/xfdf/"
        Dim entries = Chosen(aFields).Where(Function(f) bAllFields OrElse f.Value <> "").Select(Function(f) New Xml.Linq.XElement(ns + "field", New Xml.Linq.XAttribute("name", f.Name), New Xml.Linq.XElement(ns + "value", f.Value)))
        Dim x As New Xml.Linq.XDocument(New Xml.Linq.XElement(ns + "xfdf", New Xml.Linq.XElement(ns + "f", New Xml.Linq.XAttribute("href", System.IO.Path.GetFileName(m_doc.FileName))), New Xml.Linq.XElement(ns + "fields", entries)))
        x.Save(ExportPath(cPath, ".xfdf"))
    End Sub
End Class

' A form field. Value, DefaultValue, ReadOnly and Required are kept in the PDF; the other
' properties describe its look and behaviour in the viewer and are only held.
Public Class AcroJSField
    Friend ReadOnly Dictionary As PdfDictionary
    Private ReadOnly m_name As String

    Friend Sub New(ByVal dict As PdfDictionary, ByVal strName As String)
        Dictionary = dict
        m_name = strName
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_name
        End Get
    End Property
    ' A check box or radio button (a button that is not a push button) holds its value as a name,
    ' and the widget whose export value it is shows checked (/AS); the others show /Off.
    Private ReadOnly Property IsCheckable() As Boolean
        Get
            Return Dictionary.Elements.GetName("/FT") = "/Btn" AndAlso (Dictionary.Elements.GetInteger("/Ff") And (1 << 16)) = 0
        End Get
    End Property
    Public Property Value() As Object
        Get
            If IsCheckable Then Return Dictionary.Elements.GetName("/V").TrimStart("/"c)
            Return Dictionary.Elements.GetString("/V")
        End Get
        Set(ByVal v As Object)
            If v Is Nothing Then
                Dictionary.Elements.Remove("/V")
            ElseIf IsCheckable Then
                Dictionary.Elements.SetName("/V", "/" & CStr(v))
                Dim widgets = Me.Widgets()
                For i As Integer = 0 To widgets.Count - 1
                    Dim export = ExportValue(i)
                    widgets(i).Elements.SetName("/AS", If(export = CStr(v), "/" & export, "/Off"))
                    ' The widget's appearance names its export value as its "on" state.
                    Dim normal As New PdfDictionary(), appearance As New PdfDictionary()
                    normal.Elements("/" & export) = New PdfDictionary()
                    appearance.Elements("/N") = normal
                    widgets(i).Elements("/AP") = appearance
                Next
            Else
                Dictionary.Elements.SetString("/V", CStr(v))
            End If
        End Set
    End Property
    ' The widgets of the field: its kids, or the field itself where it is its own widget.
    Friend Function Widgets() As List(Of PdfDictionary)
        Dim kids = Dictionary.Elements.GetArray("/Kids")
        If kids Is Nothing Then Return New List(Of PdfDictionary) From {Dictionary}
        Return kids.Elements.Select(Function(k) CType(If(TryCast(k, PdfReference)?.Value, k), PdfDictionary)).ToList()
    End Function
    ' The export values of a check box's or radio button's widgets, kept in the field's /Opt.
    Public Property ExportValues() As Object
        Get
            Return Items().ToArray()
        End Get
        Set(ByVal v As Object)
            Dictionary.Elements("/Opt") = New PdfArray(Dictionary.Owner, CType(v, Array).Cast(Of Object)().Select(Function(i) CType(New PdfString(CStr(i)), PdfItem)).ToArray())
        End Set
    End Property
    Private Function ExportValue(ByVal nWidget As Integer) As String
        Dim values = Items()
        Return If(nWidget < values.Count, values(nWidget), If(Widgets().Count = 1, "Yes", CStr(nWidget)))
    End Function
    ' Checks or unchecks the widget nWidget.
    Public Sub checkThisBox(ByVal nWidget As Integer, Optional ByVal bCheckIt As Boolean = True)
        If bCheckIt Then
            Value = ExportValue(nWidget)
        ElseIf CStr(Value) = ExportValue(nWidget) Then
            Value = "Off"
        End If
    End Sub
    Public Property DefaultValue() As String
        Get
            Return Dictionary.Elements.GetString("/DV")
        End Get
        Set(ByVal v As String)
            Dictionary.Elements.SetString("/DV", v)
        End Set
    End Property
    Public Property [ReadOnly]() As Boolean
        Get
            Return (Dictionary.Elements.GetInteger("/Ff") And 1) <> 0
        End Get
        Set(ByVal v As Boolean)
            SetFlag(1, v)
        End Set
    End Property
    Public Property Required() As Boolean
        Get
            Return (Dictionary.Elements.GetInteger("/Ff") And 2) <> 0
        End Get
        Set(ByVal v As Boolean)
            SetFlag(2, v)
        End Set
    End Property
    Private Sub SetFlag(ByVal bit As Integer, ByVal blnOn As Boolean)
        Dim ff = Dictionary.Elements.GetInteger("/Ff")
        Dictionary.Elements.SetInteger("/Ff", If(blnOn, ff Or bit, ff And Not bit))
    End Sub

    Public Delay, Comb, DoNotSpellCheck, FileSelect, MultiLine, Password, RadiosInUnison, CommitOnSelChange, Editable, MultipleSelection, ButtonFitBounds As Boolean
    Public Alignment, BorderStyle, SubmitName, TextFont, UserName, Style, Highlight As String
    Public CharLimit, CalcOrderIndex, Display, LineWidth, TextSize, Rotation, ButtonAlignX, ButtonAlignY, buttonPosition As Integer
    Public FillColor, StrokeColor, TextColor As Object
    Private ReadOnly m_actions As New Dictionary(Of String, String)

    Public Sub setAction(ByVal cTrigger As String, ByVal cScript As String)
        m_actions(cTrigger) = cScript
    End Sub
    Public Sub buttonSetCaption(ByVal cCaption As String, Optional ByVal nFace As Integer = 0)
        Dictionary.Elements.SetValue("/MK", New PdfDictionary())
        Dictionary.Elements.GetDictionary("/MK").Elements.SetString("/CA", cCaption)
    End Sub
    ' Items of a list or combo box, kept in the field's options (/Opt): a name, or an
    ' [export value, name] pair.
    Private Function Options() As PdfArray
        If Dictionary.Elements.GetArray("/Opt") Is Nothing Then Dictionary.Elements("/Opt") = New PdfArray(Dictionary.Owner)
        Return Dictionary.Elements.GetArray("/Opt")
    End Function
    Private Function Items() As List(Of String)
        Dim opt = Dictionary.Elements.GetArray("/Opt")
        If opt Is Nothing Then Return New List(Of String)
        Return opt.Elements.Select(Function(i) If(TypeOf i Is PdfArray, CType(i, PdfArray).Elements.GetString(0), CType(i, PdfString).Value)).ToList()
    End Function
    Private Function Item(ByVal cName As String, ByVal cExport As String) As PdfItem
        If String.IsNullOrEmpty(cExport) Then Return New PdfString(cName)
        Return New PdfArray(Dictionary.Owner, New PdfString(cExport), New PdfString(cName))
    End Function
    Public Sub insertItemAt(ByVal cName As String, Optional ByVal cExport As String = Nothing, Optional ByVal nIdx As Integer = -1)
        Dim opt = Options()
        opt.Elements.Insert(If(nIdx < 0 OrElse nIdx > opt.Elements.Count, opt.Elements.Count, nIdx), Item(cName, cExport))
    End Sub
    Public ReadOnly Property numItems() As Integer
        Get
            Return Options().Elements.Count
        End Get
    End Property
    Public Sub clearItems()
        Dictionary.Elements.Remove("/Opt")
    End Sub
    ' Each item is a name, or an array of the name and its export value.
    Public Sub setItems(ByVal oArray As Object)
        clearItems()
        For Each i In CType(oArray, Array)
            If TypeOf i Is Array Then insertItemAt(CStr(CType(i, Array).GetValue(0)), CStr(CType(i, Array).GetValue(1))) Else insertItemAt(CStr(i))
        Next
    End Sub
End Class
