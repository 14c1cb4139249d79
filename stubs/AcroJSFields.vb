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
        Dim fonts = FormFonts(doc)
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

    ' The fonts of the form's default resources (/DR /Font), made where it has none.
    Friend Shared Function FormFonts(ByVal doc As PdfDocument) As PdfDictionary
        Dim form = AcroForm(doc)
        If form.Elements.GetDictionary("/DR") Is Nothing Then form.Elements("/DR") = New PdfDictionary(doc)
        Dim resources = form.Elements.GetDictionary("/DR")
        If resources.Elements.GetDictionary("/Font") Is Nothing Then resources.Elements("/Font") = New PdfDictionary(doc)
        Return resources.Elements.GetDictionary("/Font")
    End Function

    ' A default appearance (/DA): the font, its size and the colour (a JavaScript colour array)
    ' of the text; and back, the font, size and colour that one holds.
    Friend Shared Function Appearance(ByVal doc As PdfDocument, ByVal strFont As String, ByVal dblSize As Double, ByVal aColor As Object) As String
        Dim color = ColourOperator(If(TryCast(aColor, Array), New Object() {"G", 0}), False)
        If color <> "" Then color = " " & color
        Return "/" & FontResource(doc, strFont) & " " & dblSize.ToString(Globalization.CultureInfo.InvariantCulture) & " Tf" & color
    End Function
    Friend Shared Function FromAppearance(ByVal strDA As String) As Tuple(Of String, Double, Object)
        Dim font = Text.RegularExpressions.Regex.Match(If(strDA, ""), "/(\S+)\s+([-\d.]+)\s+Tf")
        Dim color = Text.RegularExpressions.Regex.Match(If(strDA, ""), "((?:[-\d.]+\s+){1,4})(g|rg|k)\b")
        Dim values = color.Groups(1).Value.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(v) CObj(Double.Parse(v, Globalization.CultureInfo.InvariantCulture)))
        Return Tuple.Create(If(font.Success, font.Groups(1).Value, Nothing), If(font.Success, Double.Parse(font.Groups(2).Value, Globalization.CultureInfo.InvariantCulture), 0R),
                            If(color.Success, FromPdfColour(values), Nothing))
    End Function

    ' JavaScript colour arrays ({"G", grey}, {"RGB", r, g, b}, {"CMYK", c, m, y, k}) and the PDF
    ' arrays of their numbers: {"T"} (transparent) and an array of no colour space have none.
    ' A colour space takes as many numbers as it has components (the callers' arrays may hold
    ' more slots, or fewer, which are 0).
    Friend Shared Function ColourNumbers(ByVal aColor As Object) As Double()
        Dim parts = TryCast(aColor, Array)
        Dim count = If(parts Is Nothing OrElse parts.Length < 2, -1, Array.IndexOf({"", "G", "", "RGB", "CMYK"}, CStr(parts.GetValue(0))))
        If count < 1 Then Return Nothing
        Return Enumerable.Range(1, count).Select(Function(i) If(i < parts.Length, CDbl(parts.GetValue(i)), 0R)).ToArray()
    End Function
    ' The operator that sets a colour for filling (g, rg, k) or stroking (G, RG, K); "" for none.
    Friend Shared Function ColourOperator(ByVal aColor As Object, ByVal blnStroke As Boolean) As String
        Dim numbers = ColourNumbers(aColor)
        If numbers Is Nothing Then Return ""
        Dim op = {"g", "", "rg", "k"}(numbers.Length - 1)
        Return String.Join(" ", numbers.Select(Function(v) v.ToString(Globalization.CultureInfo.InvariantCulture))) & " " & If(blnStroke, op.ToUpper(), op)
    End Function
    Friend Shared Function ToPdfColour(ByVal doc As PdfDocument, ByVal aColor As Object) As PdfArray
        Dim numbers = ColourNumbers(aColor)
        If numbers Is Nothing Then Return Nothing
        Return New PdfArray(doc, numbers.Select(Function(x) CType(New PdfReal(x), PdfItem)).ToArray())
    End Function
    Friend Shared Function FromPdfColour(ByVal values As IEnumerable(Of Object)) As Object
        If values Is Nothing Then Return Nothing
        Dim numbers = values.ToArray()
        Return New Object() {If(numbers.Length = 1, "G", If(numbers.Length = 4, "CMYK", "RGB"))}.Concat(numbers).ToArray()
    End Function
    ' The numbers of a PDF array, as the integers and reals it holds; Nothing for no array.
    Friend Shared Function NumberValues(ByVal values As PdfArray) As Object()
        Return values?.Elements.Select(Function(v) CObj(If(TypeOf v Is PdfInteger, CType(v, PdfInteger).Value, CType(v, PdfReal).Value))).ToArray()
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
        field.ShowChecks(widget)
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

' A form field. Its properties are kept in the PDF where it keeps them: the field's value,
' flags, default appearance and scripts, its widgets' looks.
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
                ' With no value, every widget of a check box or radio group shows off.
                Dictionary.Elements.Remove("/V")
            ElseIf IsCheckable Then
                Dictionary.Elements.SetName("/V", "/" & CStr(v))
            Else
                Dictionary.Elements.SetString("/V", CStr(v))
            End If
            ShowChecks()
        End Set
    End Property
    ' The widgets of check boxes and radio buttons whose appearances this stand-in made: those the
    ' library created (addField) and those that had none. Their appearances are made again when
    ' the field's look changes; a form's own appearances are kept.
    Private Shared ReadOnly Made As New Runtime.CompilerServices.ConditionalWeakTable(Of PdfDictionary, Object)
    Private Shared Function IsMade(ByVal widget As PdfDictionary) As Boolean
        Dim mark As Object = Nothing
        Return Made.TryGetValue(widget, mark)
    End Function
    ' A check box's or radio group's widgets show checked (/AS) where the value is their export
    ' value, their "on" state, and Off elsewhere; a widget made by the library (newWidget) or one
    ' without appearances gets them, and those made here are made again.
    Friend Sub ShowChecks(Optional ByVal newWidget As PdfDictionary = Nothing)
        If Not IsCheckable Then Return
        Dim widgets = Me.Widgets()
        For i As Integer = 0 To widgets.Count - 1
            If (widgets(i) Is newWidget OrElse widgets(i).Elements.GetDictionary("/AP") Is Nothing) AndAlso Not IsMade(widgets(i)) Then Made.Add(widgets(i), Nothing)
            Dim export = ExportValue(i)
            If IsMade(widgets(i)) Then widgets(i).Elements("/AP") = CheckAppearance(widgets(i), export)
            widgets(i).Elements.SetName("/AS", If(export = CStr(Value), "/" & export, "/Off"))
        Next
    End Sub
    ' The normal appearances of a check box's or radio button's widget: both states paint its
    ' background (/MK /BG) and border (/MK /BC, width and style from /BS); the on state adds its
    ' glyph (/MK /CA, a check or, for a radio button, a dot) in ZapfDingbats in the text colour.
    Private Function CheckAppearance(ByVal widget As PdfDictionary, ByVal strOn As String) As PdfDictionary
        Dim doc = Dictionary.Owner
        Dim r = AcroJSObject.NumberValues(widget.Elements.GetArray("/Rect"))
        Dim w = Math.Abs(CDbl(r(2)) - CDbl(r(0))), h = Math.Abs(CDbl(r(3)) - CDbl(r(1)))
        Dim mk = If(widget.Elements.GetDictionary("/MK"), New PdfDictionary())
        Dim glyph = mk.Elements.GetString("/CA")
        If String.IsNullOrEmpty(glyph) Then glyph = If((Dictionary.Elements.GetInteger("/Ff") And (1 << 15)) <> 0, "l", "4")
        Dim size = h * 0.8, inv = Globalization.CultureInfo.InvariantCulture
        Dim colour = Function(strKey As String, blnStroke As Boolean) AcroJSObject.ColourOperator(AcroJSObject.FromPdfColour(AcroJSObject.NumberValues(mk.Elements.GetArray(strKey))), blnStroke)
        Dim look = "", fill = colour("/BG", False), stroke = colour("/BC", True)
        If fill <> "" Then look = String.Format(inv, "q {0} 0 0 {1:0.##} {2:0.##} re f Q ", fill, w, h)
        If stroke <> "" Then
            Dim bs = If(widget.Elements.GetDictionary("/BS"), New PdfDictionary())
            Dim bw = If(bs.Elements.ContainsKey("/W"), bs.Elements.GetReal("/W"), 1)
            Dim dash = If(bs.Elements.GetName("/S") = "/D", "[3] 0 d ", "")
            Dim path = If(bs.Elements.GetName("/S") = "/U", String.Format(inv, "0 {0:0.##} m {1:0.##} {0:0.##} l", bw / 2, w), String.Format(inv, "{0:0.##} {0:0.##} {1:0.##} {2:0.##} re", bw / 2, w - bw, h - bw))
            If bw > 0 Then look &= String.Format(inv, "q {0} {1:0.##} w {2}{3} S Q ", stroke, bw, dash, path)
        End If
        Dim textColour = AcroJSObject.ColourOperator(If(TryCast(DA().Item3, Array), New Object() {"G", 0}), False)
        Dim form = Function(strOps As String)
                       Dim s As New PdfDictionary(doc)
                       doc.Internals.AddObject(s)
                       s.Elements.SetName("/Type", "/XObject")
                       s.Elements.SetName("/Subtype", "/Form")
                       s.Elements("/BBox") = New PdfArray(doc, New PdfReal(0), New PdfReal(0), New PdfReal(w), New PdfReal(h))
                       Dim resources As New PdfDictionary(doc), fonts As New PdfDictionary(doc)
                       fonts.Elements("/ZapfDingbats") = AcroJSObject.FormFonts(doc).Elements("/" & AcroJSObject.FontResource(doc, "ZapfDingbats"))
                       resources.Elements("/Font") = fonts
                       s.Elements("/Resources") = resources
                       s.CreateStream(Text.Encoding.ASCII.GetBytes(strOps))
                       Return s
                   End Function
        Dim normal As New PdfDictionary(doc)
        normal.Elements("/" & strOn) = form(look & String.Format(inv, "q {4} BT /ZapfDingbats {0:0.##} Tf {1:0.##} {2:0.##} Td ({3}) Tj ET Q", size, (w - size * 0.75) / 2, (h - size * 0.7) / 2, glyph, textColour)).Reference
        normal.Elements("/Off") = form(look).Reference
        Dim appearance As New PdfDictionary(doc)
        appearance.Elements("/N") = normal
        Return appearance
    End Function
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
            ShowChecks()
        End Set
    End Property
    ' A widget's export value: the field's /Opt entry for it, else the widget's own on state (its
    ' appearance other than Off, unless this stand-in made it), else Yes for a lone widget or its
    ' index.
    Private Function ExportValue(ByVal nWidget As Integer) As String
        Dim values = Items()
        If nWidget < values.Count Then Return values(nWidget)
        Dim normal = If(IsMade(Widgets()(nWidget)), Nothing, Widgets()(nWidget).Elements.GetDictionary("/AP")?.Elements.GetDictionary("/N"))
        Dim onState = normal?.Elements.Keys.FirstOrDefault(Function(k) k <> "/Off")
        If onState IsNot Nothing Then Return onState.TrimStart("/"c)
        Return If(Widgets().Count = 1, "Yes", CStr(nWidget))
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

    Public Delay As Boolean
    ' Field flags (/Ff) by property.
    Public Property Comb() As Boolean
        Get
            Return Flag(1 << 24)
        End Get
        Set(ByVal v As Boolean)
            SetFlag(1 << 24, v)
        End Set
    End Property
    Public Property DoNotSpellCheck() As Boolean
        Get
            Return Flag(1 << 22)
        End Get
        Set(ByVal v As Boolean)
            SetFlag(1 << 22, v)
        End Set
    End Property
    Public Property FileSelect() As Boolean
        Get
            Return Flag(1 << 20)
        End Get
        Set(ByVal v As Boolean)
            SetFlag(1 << 20, v)
        End Set
    End Property
    Public Property MultiLine() As Boolean
        Get
            Return Flag(1 << 12)
        End Get
        Set(ByVal v As Boolean)
            SetFlag(1 << 12, v)
        End Set
    End Property
    Public Property Password() As Boolean
        Get
            Return Flag(1 << 13)
        End Get
        Set(ByVal v As Boolean)
            SetFlag(1 << 13, v)
        End Set
    End Property
    Public Property RadiosInUnison() As Boolean
        Get
            Return Flag(1 << 25)
        End Get
        Set(ByVal v As Boolean)
            SetFlag(1 << 25, v)
        End Set
    End Property
    Public Property CommitOnSelChange() As Boolean
        Get
            Return Flag(1 << 26)
        End Get
        Set(ByVal v As Boolean)
            SetFlag(1 << 26, v)
        End Set
    End Property
    Public Property Editable() As Boolean
        Get
            Return Flag(1 << 18)
        End Get
        Set(ByVal v As Boolean)
            SetFlag(1 << 18, v)
        End Set
    End Property
    Public Property MultipleSelection() As Boolean
        Get
            Return Flag(1 << 21)
        End Get
        Set(ByVal v As Boolean)
            SetFlag(1 << 21, v)
        End Set
    End Property
    Private Function Flag(ByVal bit As Integer) As Boolean
        Return (Dictionary.Elements.GetInteger("/Ff") And bit) <> 0
    End Function

    ' The text's font, size and colour, in the field's default appearance (/DA).
    Private Function DA() As Tuple(Of String, Double, Object)
        Return AcroJSObject.FromAppearance(Dictionary.Elements.GetString("/DA"))
    End Function
    Private Sub SetDA(ByVal strFont As String, ByVal dblSize As Double, ByVal aColor As Object)
        Dictionary.Elements.SetString("/DA", AcroJSObject.Appearance(Dictionary.Owner, strFont, dblSize, aColor))
    End Sub
    Public Property TextFont() As String
        Get
            Return DA().Item1
        End Get
        Set(ByVal v As String)
            Dim held = DA()
            SetDA(v, held.Item2, held.Item3)
        End Set
    End Property
    Public Property TextSize() As Integer
        Get
            Return CInt(DA().Item2)
        End Get
        Set(ByVal v As Integer)
            Dim held = DA()
            SetDA(held.Item1, v, held.Item3)
        End Set
    End Property
    Public Property TextColor() As Object
        Get
            Return DA().Item3
        End Get
        Set(ByVal v As Object)
            Dim held = DA()
            SetDA(held.Item1, held.Item2, v)
            ShowChecks()
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return Dictionary.Elements.GetString("/TU")
        End Get
        Set(ByVal v As String)
            Dictionary.Elements.SetString("/TU", v)
        End Set
    End Property
    Public Property SubmitName() As String
        Get
            Return Dictionary.Elements.GetString("/TM")
        End Get
        Set(ByVal v As String)
            Dictionary.Elements.SetString("/TM", v)
        End Set
    End Property
    Private Shared ReadOnly Alignments() As String = {"left", "center", "right"}
    Public Property Alignment() As String
        Get
            Return Alignments(Dictionary.Elements.GetInteger("/Q"))
        End Get
        Set(ByVal v As String)
            Dictionary.Elements.SetInteger("/Q", Math.Max(0, Array.IndexOf(Alignments, LCase(v))))
        End Set
    End Property
    Public Property CharLimit() As Integer
        Get
            Return Dictionary.Elements.GetInteger("/MaxLen")
        End Get
        Set(ByVal v As Integer)
            Dictionary.Elements.SetInteger("/MaxLen", v)
        End Set
    End Property

    ' The order of calculation: the field's place in the form's /CO, which holds the fields that
    ' have a calculation script.
    Public Property CalcOrderIndex() As Integer
        Get
            Return AcroJSObject.AcroForm(Dictionary.Owner).Elements.GetArray("/CO")?.Elements.IndexOf(Dictionary.Reference)
        End Get
        Set(ByVal v As Integer)
            Dim order = AcroJSObject.AcroForm(Dictionary.Owner).Elements.GetArray("/CO")
            If order Is Nothing OrElse Not order.Elements.Contains(Dictionary.Reference) Then Return
            order.Elements.Remove(Dictionary.Reference)
            order.Elements.Insert(Math.Max(0, Math.Min(v, order.Elements.Count)), Dictionary.Reference)
        End Set
    End Property

    ' The look of the widgets: display (/F), border (/BS), highlight (/H) and the appearance
    ' characteristics (/MK).
    Private Sub OnWidgets(ByVal strKey As String, ByVal setter As Action(Of PdfDictionary))
        For Each w In Widgets()
            If strKey = "" Then
                setter(w)
            Else
                If w.Elements.GetDictionary(strKey) Is Nothing Then w.Elements(strKey) = New PdfDictionary(Dictionary.Owner)
                setter(w.Elements.GetDictionary(strKey))
            End If
        Next
    End Sub
    Private Function FirstWidget(ByVal strKey As String) As PdfDictionary
        Dim w = Widgets().First()
        Return If(strKey = "", w, If(w.Elements.GetDictionary(strKey), New PdfDictionary()))
    End Function
    ' display: 0 visible, 1 hidden, 2 not printed, 3 not on screen; as the flags print (4),
    ' hidden (2) and no view (32).
    Private Shared ReadOnly DisplayFlags() As Integer = {4, 2, 0, 36}
    Public Property Display() As Integer
        Get
            Return Math.Max(0, Array.IndexOf(DisplayFlags, FirstWidget("").Elements.GetInteger("/F") And 38))
        End Get
        Set(ByVal v As Integer)
            OnWidgets("", Sub(w) w.Elements.SetInteger("/F", (w.Elements.GetInteger("/F") And Not 38) Or DisplayFlags(v)))
        End Set
    End Property
    Private Shared ReadOnly BorderStyles As New Dictionary(Of String, String) From {{"solid", "/S"}, {"dashed", "/D"}, {"beveled", "/B"}, {"inset", "/I"}, {"underline", "/U"}}
    Public Property BorderStyle() As String
        Get
            Return BorderStyles.FirstOrDefault(Function(s) s.Value = FirstWidget("/BS").Elements.GetName("/S")).Key
        End Get
        Set(ByVal v As String)
            OnWidgets("/BS", Sub(bs) bs.Elements.SetName("/S", BorderStyles(LCase(v))))
            ShowChecks()
        End Set
    End Property
    Public Property LineWidth() As Integer
        Get
            Return FirstWidget("/BS").Elements.GetInteger("/W")
        End Get
        Set(ByVal v As Integer)
            OnWidgets("/BS", Sub(bs) bs.Elements.SetInteger("/W", v))
            ShowChecks()
        End Set
    End Property
    Private Shared ReadOnly Highlights() As String = {"none", "invert", "push", "outline"}
    Public Property Highlight() As String
        Get
            Return Highlights(Math.Max(0, Array.IndexOf({"/N", "/I", "/P", "/O"}, FirstWidget("").Elements.GetName("/H"))))
        End Get
        Set(ByVal v As String)
            Dim i = If(IsNumeric(v), CInt(v), Array.IndexOf(Highlights, LCase(v)))
            OnWidgets("", Sub(w) w.Elements.SetName("/H", {"/N", "/I", "/P", "/O"}(Math.Max(0, i))))
        End Set
    End Property
    Public Property Rotation() As Integer
        Get
            Return FirstWidget("/MK").Elements.GetInteger("/R")
        End Get
        Set(ByVal v As Integer)
            OnWidgets("/MK", Sub(mk) mk.Elements.SetInteger("/R", v))
        End Set
    End Property
    ' Colours (JavaScript colour arrays) of the background (/BG) and border (/BC); transparent
    ' ({"T"}) is none, and an array of no colour space changes nothing.
    Private Sub SetColour(ByVal strKey As String, ByVal aColor As Object)
        Dim parts = TryCast(aColor, Array)
        If parts Is Nothing OrElse Array.IndexOf({"T", "G", "RGB", "CMYK"}, CStr(parts.GetValue(0))) < 0 Then Return
        OnWidgets("/MK", Sub(mk)
                             Dim values = AcroJSObject.ToPdfColour(Dictionary.Owner, aColor)
                             If values Is Nothing Then mk.Elements.Remove(strKey) Else mk.Elements(strKey) = values
                         End Sub)
        ShowChecks()
    End Sub
    Private Function Colour(ByVal strKey As String) As Object
        Return If(AcroJSObject.FromPdfColour(AcroJSObject.NumberValues(FirstWidget("/MK").Elements.GetArray(strKey))), New Object() {"T"})
    End Function
    Public Property FillColor() As Object
        Get
            Return Colour("/BG")
        End Get
        Set(ByVal v As Object)
            SetColour("/BG", v)
        End Set
    End Property
    Public Property StrokeColor() As Object
        Get
            Return Colour("/BC")
        End Get
        Set(ByVal v As Object)
            SetColour("/BC", v)
        End Set
    End Property
    ' The glyph of a check box or radio button: its ZapfDingbats character (/MK /CA).
    Private Shared ReadOnly Glyphs As New Dictionary(Of String, String) From {{"check", "4"}, {"cross", "8"}, {"diamond", "u"}, {"circle", "l"}, {"star", "H"}, {"square", "n"}}
    Public Property Style() As String
        Get
            Return Glyphs.FirstOrDefault(Function(g) g.Value = FirstWidget("/MK").Elements.GetString("/CA")).Key
        End Get
        Set(ByVal v As String)
            OnWidgets("/MK", Sub(mk) mk.Elements.SetString("/CA", Glyphs(LCase(v))))
            ShowChecks()
        End Set
    End Property
    ' A button's layout: 0 caption only (/MK /TP), and where its icon sits (/MK /IF).
    Public Property buttonPosition() As Integer
        Get
            Return FirstWidget("/MK").Elements.GetInteger("/TP")
        End Get
        Set(ByVal v As Integer)
            OnWidgets("/MK", Sub(mk) mk.Elements.SetInteger("/TP", v))
        End Set
    End Property
    Private Function IconFit() As PdfDictionary
        Return If(FirstWidget("/MK").Elements.GetDictionary("/IF"), New PdfDictionary())
    End Function
    Private Sub SetIconFit(ByVal dblX As Double, ByVal dblY As Double, ByVal blnFit As Boolean)
        OnWidgets("/MK", Sub(mk)
                             Dim fit As New PdfDictionary(Dictionary.Owner)
                             fit.Elements("/A") = New PdfArray(Dictionary.Owner, New PdfReal(dblX / 100), New PdfReal(dblY / 100))
                             fit.Elements.SetBoolean("/FB", blnFit)
                             mk.Elements("/IF") = fit
                         End Sub)
    End Sub
    Private Function IconAlign(ByVal i As Integer) As Integer
        Dim a = IconFit().Elements.GetArray("/A")
        Return If(a Is Nothing, 50, CInt(100 * a.Elements.GetReal(i)))
    End Function
    Public Property ButtonAlignX() As Integer
        Get
            Return IconAlign(0)
        End Get
        Set(ByVal v As Integer)
            SetIconFit(v, ButtonAlignY, ButtonFitBounds)
        End Set
    End Property
    Public Property ButtonAlignY() As Integer
        Get
            Return IconAlign(1)
        End Get
        Set(ByVal v As Integer)
            SetIconFit(ButtonAlignX, v, ButtonFitBounds)
        End Set
    End Property
    Public Property ButtonFitBounds() As Boolean
        Get
            Return IconFit().Elements.GetBoolean("/FB")
        End Get
        Set(ByVal v As Boolean)
            SetIconFit(ButtonAlignX, ButtonAlignY, v)
        End Set
    End Property

    ' Scripts run as JavaScript actions: the mouse and focus triggers on the widgets' additional
    ' actions (/AA), keystroke, validation, calculation and format on the field's; a calculated
    ' field joins the form's calculation order (/CO).
    Private Shared ReadOnly Triggers As New Dictionary(Of String, String) From {
        {"MouseUp", "/U"}, {"MouseDown", "/D"}, {"MouseEnter", "/E"}, {"MouseExit", "/X"}, {"OnFocus", "/Fo"}, {"OnBlur", "/Bl"},
        {"Keystroke", "/K"}, {"Validate", "/V"}, {"Calculate", "/C"}, {"Format", "/F"}}
    Public Sub setAction(ByVal cTrigger As String, ByVal cScript As String)
        Dim key = Triggers(cTrigger)
        Dim action As New PdfDictionary(Dictionary.Owner)
        action.Elements.SetName("/S", "/JavaScript")
        action.Elements.SetString("/JS", cScript)
        Dim addTo = Sub(d As PdfDictionary)
                        If d.Elements.GetDictionary("/AA") Is Nothing Then d.Elements("/AA") = New PdfDictionary(Dictionary.Owner)
                        d.Elements.GetDictionary("/AA").Elements(key) = action
                    End Sub
        If Array.IndexOf({"/K", "/V", "/C", "/F"}, key) >= 0 Then addTo(Dictionary) Else OnWidgets("", addTo)
        If key = "/C" Then
            Dim form = AcroJSObject.AcroForm(Dictionary.Owner)
            If form.Elements.GetArray("/CO") Is Nothing Then form.Elements("/CO") = New PdfArray(Dictionary.Owner)
            If Not form.Elements.GetArray("/CO").Elements.Contains(Dictionary.Reference) Then form.Elements.GetArray("/CO").Elements.Add(Dictionary.Reference)
        End If
    End Sub
    Public Sub buttonSetCaption(ByVal cCaption As String, Optional ByVal nFace As Integer = 0)
        OnWidgets("/MK", Sub(mk) mk.Elements.SetString("/CA", cCaption))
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
