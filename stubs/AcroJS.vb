' Stand-in for the JavaScript object of a document (AcroExch.PDDoc.GetJSObject): the members
' the library calls, working on the PDFsharp document of the stand-in PDDoc (stubs/Acrobat.vb).
Imports System.IO
Imports System.Linq
Imports System.Text.RegularExpressions
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO

Partial Public Class AcroJSObject
    Private ReadOnly m_doc As AcroPDDoc

    Friend Sub New(ByVal doc As AcroPDDoc)
        m_doc = doc
    End Sub

    Private ReadOnly Property Doc() As PdfDocument
        Get
            Return m_doc.Document
        End Get
    End Property

    Public ReadOnly Property App() As Object
        Get
            Return New AcroJSApp
        End Get
    End Property
    Public ReadOnly Property NumPages() As Integer
        Get
            Return Doc.PageCount
        End Get
    End Property
    Public Property PageNum() As Integer
        Get
            Return m_doc.CurrentPage
        End Get
        Set(ByVal value As Integer)
            m_doc.CurrentPage = value
        End Set
    End Property
    Public ReadOnly Property Path() As String
        Get
            Return m_doc.FileName
        End Get
    End Property
    Public ReadOnly Property DocumentFilename() As String
        Get
            Return System.IO.Path.GetFileName(m_doc.FileName)
        End Get
    End Property
    Public ReadOnly Property FileSize() As Long
        Get
            Return New FileInfo(m_doc.FileName).Length
        End Get
    End Property
    ' Embeds the file cDIPath in the document as the attachment cName.
    Public Function importDataObject(ByVal cName As String, Optional ByVal cDIPath As String = "") As Boolean
        Doc.AddEmbeddedFile(cName, cDIPath)
        Return True
    End Function
    Public ReadOnly Property URL() As String
        Get
            Return New Uri(System.IO.Path.GetFullPath(m_doc.FileName)).AbsoluteUri
        End Get
    End Property
    ' Held for the viewer: the base of relative links, whether fields are calculated, whether the
    ' document has unsaved changes, whether other documents may reach it.
    Public BaseURL As String = ""
    Public Calculate As Boolean = True
    Public Dirty As Boolean
    Public Disclosed As Boolean
    ' The documents here are not encrypted.
    Public ReadOnly Property SecurityHandler() As Object
        Get
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property BookMarkRoot() As Object
        Get
            Return New AcroJSBookmark(m_doc, Nothing)
        End Get
    End Property

    Public Property Title() As String
        Get
            Return Doc.Info.Title
        End Get
        Set(ByVal value As String)
            Doc.Info.Title = value
        End Set
    End Property
    Public Property Author() As String
        Get
            Return Doc.Info.Author
        End Get
        Set(ByVal value As String)
            Doc.Info.Author = value
        End Set
    End Property
    Public Property Subject() As String
        Get
            Return Doc.Info.Subject
        End Get
        Set(ByVal value As String)
            Doc.Info.Subject = value
        End Set
    End Property
    Public Property Keywords() As String
        Get
            Return Doc.Info.Keywords
        End Get
        Set(ByVal value As String)
            Doc.Info.Keywords = value
        End Set
    End Property
    Public Property Creator() As String
        Get
            Return Doc.Info.Creator
        End Get
        Set(ByVal value As String)
            Doc.Info.Creator = value
        End Set
    End Property
    ' The dates as the file holds them; an absent date is empty.
    Public ReadOnly Property CreationDate() As Object
        Get
            Return m_doc.FileDate("/CreationDate")
        End Get
    End Property
    Public ReadOnly Property ModDate() As Object
        Get
            Return m_doc.FileDate("/ModDate")
        End Get
    End Property
    Public ReadOnly Property Producer() As String
        Get
            Return Doc.Info.Producer
        End Get
    End Property

    ' Saves as PDF, or converts by cConvID to plain or accessible text, Word (in the Word
    ' stand-in's form: the pages' lines, pages apart by form feeds), HTML or PostScript.
    ' Pictures, PDF/A, RTF and XML need a renderer or programs that are not here.
    Public Sub SaveAs(ByVal cPath As String, Optional ByVal cConvID As String = "")
        Dim pages = If(cConvID = "" OrElse cConvID.EndsWith(".pdf"), Nothing, m_doc.PageLines())
        Select Case If(cConvID, "").Replace("com.adobe.acrobat.", "")
            Case "", "pdf"
                m_doc.Save(1, cPath)
            Case "plain-text", "accesstext", "doc"
                File.WriteAllText(cPath, String.Join(vbCrLf & vbFormFeed, pages.Select(Function(p) String.Join(vbCrLf, p))))
            Case "html-3-20", "html-4-01-css-1-00"
                Dim enc = Function(t As String) Net.WebUtility.HtmlEncode(t)
                File.WriteAllText(cPath, "<html><head><title>" & enc(DocumentFilename) & "</title></head><body>" & vbLf &
                    String.Join(vbLf, pages.Select(Function(p) "<div>" & String.Concat(p.Select(Function(l) "<p>" & enc(l) & "</p>")) & "</div>")) & vbLf & "</body></html>" & vbLf)
            Case "ps", "eps"
                PostScript.WriteText(cPath, DocumentFilename, pages.SelectMany(Function(p) p.Concat(Enumerable.Repeat("", Math.Max(0, PostScript.LinesPerPage - p.Count)))).ToList())
            Case Else
                Throw New NotSupportedException("Conversion to " & cConvID & " is not available here.")
        End Select
    End Sub
    ' Closes the document; its changes stay unsaved, as the viewer does when asked not to save.
    Public Sub CloseDoc(Optional ByVal bNoSave As Boolean = False)
        m_doc.Close()
    End Sub
    Public Sub DeletePages(Optional ByVal nStart As Integer = 0, Optional ByVal nEnd As Integer = -1)
        If nEnd < 0 Then nEnd = nStart
        If Not m_doc.DeletePages(nStart, nEnd) Then Throw New ArgumentException("Invalid page range.")
    End Sub
    ' Inserts pages nStart..nEnd of the file cPath after page nPage (-1 puts them first).
    Public Sub InsertPages(ByVal nPage As Integer, ByVal cPath As String, Optional ByVal nStart As Integer = 0, Optional ByVal nEnd As Integer = -1)
        Dim src As New AcroPDDoc
        If Not src.Open(cPath) Then Throw New FileNotFoundException("Cannot open " & cPath)
        If nEnd < 0 Then nEnd = src.GetNumPages() - 1
        m_doc.InsertPages(nPage, src, nStart, nEnd - nStart + 1, 0)
    End Sub
    ' Writes pages nStart..nEnd to a new file cPath.
    Public Sub ExtractPages(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal cPath As String)
        Dim target As New AcroPDDoc
        target.Create()
        target.InsertPages(-1, m_doc, nStart, nEnd - nStart + 1, 0)
        target.Save(1, cPath)
    End Sub
    Public Sub SetPageRotations(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nRotate As Integer)
        For i As Integer = nStart To nEnd
            Doc.Pages(i).Rotate = nRotate
        Next
    End Sub
    ' The page's box as left, top, right, bottom in points; the boxes here are all the media box.
    Public Function getPageBox(Optional ByVal cBox As String = "Crop", Optional ByVal nPage As Integer = 0) As Object
        Dim p = Doc.Pages(nPage)
        Return New Object() {0.0, p.Height.Point, p.Width.Point, 0.0}
    End Function
    ' A blank page of the size given, after the first nPage pages.
    Public Sub newPage(Optional ByVal nPage As Integer = -1, Optional ByVal nWidth As Double = 612, Optional ByVal nHeight As Double = 792)
        m_doc.Changed()
        Dim p = Doc.InsertPage(If(nPage < 0 OrElse nPage > Doc.PageCount, Doc.PageCount, nPage))
        p.Width = XUnit.FromPoint(nWidth)
        p.Height = XUnit.FromPoint(nHeight)
    End Sub
    ' Prints pages nStart..nEnd (from 0) as the viewer's PrintPagesSilent does.
    Public Sub print(Optional ByVal bUI As Boolean = True, Optional ByVal nStart As Integer = 0, Optional ByVal nEnd As Integer = -1, Optional ByVal bSilent As Boolean = False,
                     Optional ByVal bShrinkToFit As Boolean = False, Optional ByVal bPrintAsImage As Boolean = False, Optional ByVal bReverse As Boolean = False, Optional ByVal bAnnotations As Boolean = True)
        m_doc.Print(nStart, If(nEnd < 0, Doc.PageCount - 1, nEnd))
    End Sub
    ' Words that are web addresses become links to them; returns how many.
    Public Function addWebLinks(Optional ByVal nStart As Integer = 0, Optional ByVal nEnd As Integer = -1) As Integer
        Dim count = 0
        For i As Integer = nStart To If(nEnd < 0, Doc.PageCount - 1, nEnd)
            For Each w In m_doc.PageWords(i).Where(Function(x) Regex.IsMatch(x.Text, "^(https?://|www\.)\S+", RegexOptions.IgnoreCase))
                Dim address = w.Text.TrimEnd(".,;:!?)".ToCharArray())
                Dim link As New PdfSharp.Pdf.Annotations.PdfTextAnnotation
                link.Elements.SetName("/Subtype", "/Link")
                link.Elements("/Rect") = New PdfArray(Doc, New PdfReal(w.BoundingBox.Left), New PdfReal(w.BoundingBox.Bottom), New PdfReal(w.BoundingBox.Right), New PdfReal(w.BoundingBox.Top))
                Dim action As New PdfDictionary(Doc)
                action.Elements.SetName("/S", "/URI")
                action.Elements.SetString("/URI", If(address.Contains("://"), address, "http://" & address))
                link.Elements("/A") = action
                Doc.Pages(i).Annotations.Add(link)
                count += 1
            Next
        Next
        Return count
    End Function
    Public Function GetPageRotation(ByVal nPage As Integer) As Integer
        Return Doc.Pages(nPage).Rotate
    End Function
    ' Colours are JavaScript colour arrays: {"RGB", r, g, b} with parts from 0 to 1, {"G", grey}.
    Public ReadOnly Property Color() As Object
        Get
            Return New AcroJSColor
        End Get
    End Property

    ' Stamps the text on pages nStart..nEnd. Alignments: 0 left, 1 centre, 2 right, 3 top,
    ' 4 bottom; the values shift it right and up in points; nScale sizes the font.
    Public Sub AddWatermarkFromText(ByVal cText As String, Optional ByVal nTextAlign As Integer = 1, Optional ByVal cFont As String = "Helvetica",
                                    Optional ByVal nFontSize As Double = 24, Optional ByVal aColor As Object = Nothing, Optional ByVal nStart As Integer = 0,
                                    Optional ByVal nEnd As Integer = -1, Optional ByVal bOnTop As Boolean = True, Optional ByVal bOnScreen As Boolean = True,
                                    Optional ByVal bOnPrint As Boolean = True, Optional ByVal nHorizAlign As Integer = 1, Optional ByVal nVertAlign As Integer = 1,
                                    Optional ByVal nHorizValue As Double = 0, Optional ByVal nVertValue As Double = 0, Optional ByVal bPercentage As Boolean = False,
                                    Optional ByVal nScale As Double = 1, Optional ByVal bFixedPrint As Boolean = False, Optional ByVal nRotation As Double = 0,
                                    Optional ByVal nOpacity As Double = 1)
        DejaVuFonts.Use()
        Dim bold = cFont.Contains("Bold"), italic = cFont.Contains("Italic") OrElse cFont.Contains("Oblique")
        Dim font As New XFont(cFont.Split("-"c)(0), nFontSize * If(nScale > 0, nScale, 1), If(bold, If(italic, XFontStyleEx.BoldItalic, XFontStyleEx.Bold), If(italic, XFontStyleEx.Italic, XFontStyleEx.Regular)))
        Dim brush As New XSolidBrush(XColor.FromArgb(CInt(255 * nOpacity), ToColor(aColor)))
        Stamp(nStart, nEnd, bOnTop, nHorizAlign, nVertAlign, nHorizValue, nVertValue, nRotation,
              Function(g) g.MeasureString(cText, font), Sub(g, x, y) g.DrawString(cText, font, brush, x, y, XStringFormats.TopLeft))
    End Sub

    ' Stamps page nSourcePage of the PDF cDIPath on pages nStart..nEnd, placed as the text is.
    Public Sub AddWatermarkFromFile(ByVal cDIPath As String, Optional ByVal nSourcePage As Integer = 0, Optional ByVal nStart As Integer = 0,
                                    Optional ByVal nEnd As Integer = -1, Optional ByVal bOnTop As Boolean = True, Optional ByVal bOnScreen As Boolean = True,
                                    Optional ByVal bOnPrint As Boolean = True, Optional ByVal nHorizAlign As Integer = 1, Optional ByVal nVertAlign As Integer = 1,
                                    Optional ByVal nHorizValue As Double = 0, Optional ByVal nVertValue As Double = 0, Optional ByVal bPercentage As Boolean = False,
                                    Optional ByVal nScale As Double = 1, Optional ByVal bFixedPrint As Boolean = False, Optional ByVal nRotation As Double = 0,
                                    Optional ByVal nOpacity As Double = 1)
        Dim form = XPdfForm.FromFile(cDIPath)
        form.PageIndex = nSourcePage
        Dim scale = If(nScale > 0, nScale, 1)
        Stamp(nStart, nEnd, bOnTop, nHorizAlign, nVertAlign, nHorizValue, nVertValue, nRotation,
              Function(g) New XSize(form.PointWidth * scale, form.PointHeight * scale),
              Sub(g, x, y) g.DrawImage(form, x, y, form.PointWidth * scale, form.PointHeight * scale))
        ' PDFsharp paints a form at full opacity, so the stamp's own content stream sets the asked
        ' opacity, for fills and strokes, just before it paints the form.
        Dim alpha As New PdfSharp.Pdf.Advanced.PdfExtGState(Doc) With {.NonStrokeAlpha = nOpacity, .StrokeAlpha = nOpacity}
        For i As Integer = nStart To If(nEnd < 0, nStart, nEnd)
            Dim page = Doc.Pages(i)
            Dim name = page.Resources.AddExtGState(alpha)
            Dim stream = page.Contents.Elements.GetDictionary(If(bOnTop, page.Contents.Elements.Count - 1, 0)).Stream
            Dim ops = Text.Encoding.ASCII.GetString(stream.Value)
            stream.Value = Text.Encoding.ASCII.GetBytes(ops.Insert(ops.LastIndexOf("/", ops.LastIndexOf(" Do")), name & " gs "))
        Next
    End Sub

    Private Sub Stamp(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal bOnTop As Boolean, ByVal nHorizAlign As Integer, ByVal nVertAlign As Integer,
                      ByVal nHorizValue As Double, ByVal nVertValue As Double, ByVal nRotation As Double,
                      ByVal measure As Func(Of XGraphics, XSize), ByVal draw As Action(Of XGraphics, Double, Double))
        If nEnd < 0 Then nEnd = nStart
        m_doc.Changed()
        For i As Integer = nStart To nEnd
            Dim page = Doc.Pages(i)
            Using g = XGraphics.FromPdfPage(page, If(bOnTop, XGraphicsPdfPageOptions.Append, XGraphicsPdfPageOptions.Prepend))
                Dim size = measure(g)
                Dim x = If(nHorizAlign = 0, 0R, If(nHorizAlign = 2, page.Width.Point - size.Width, (page.Width.Point - size.Width) / 2)) + nHorizValue
                Dim y = If(nVertAlign = 3, 0R, If(nVertAlign = 4, page.Height.Point - size.Height, (page.Height.Point - size.Height) / 2)) - nVertValue
                g.RotateAtTransform(-nRotation, New XPoint(x + size.Width / 2, y + size.Height / 2))
                draw(g, x, y)
            End Using
        Next
    End Sub

    Friend Shared Function ToColor(ByVal aColor As Object) As XColor
        Dim parts = If(TryCast(aColor, Array), New Object() {"G", 0})
        Dim c = Function(i As Integer) CInt(255 * CDbl(parts.GetValue(i)))
        Select Case CStr(parts.GetValue(0))
            Case "RGB" : Return XColor.FromArgb(c(1), c(2), c(3))
            Case "G" : Return XColor.FromArgb(c(1), c(1), c(1))
            Case Else : Return XColors.Black
        End Select
    End Function

    ' The word's quads: one quad, its corners top left, top right, bottom left, bottom right (x, y
    ' each), the top and bottom those of the word's line. Nothing past the last word.
    Public Function getPageNthWordQuads(ByVal nPage As Integer, ByVal nWord As Integer) As Object
        Dim words = m_doc.PageWords(nPage)
        If nWord < 0 OrElse nWord >= words.Count Then Return Nothing
        Dim b = words(nWord).BoundingBox
        Dim line = m_doc.LineBounds(nPage, words(nWord))
        Dim top = line(0), bottom = line(1)
        Return New Object() {New Object() {b.Left, top, b.Right, top, b.Left, bottom, b.Right, bottom}}
    End Function

    ' A new annotation; it is written to its page when setProps is given a Type and a page.
    Public Function addAnnot(Optional ByVal oProps As Object = Nothing) As Object
        Dim annot As New AcroJSAnnot With {.Doc = m_doc}
        If oProps IsNot Nothing Then annot.setProps(oProps)
        Return annot
    End Function
    ' The annotations of a page, or of all pages; Nothing when there are none.
    Public Function getAnnots(Optional ByVal nPage As Integer = -1) As Object
        Dim found As New List(Of Object)
        For i As Integer = If(nPage < 0, 0, nPage) To If(nPage < 0, Doc.PageCount - 1, nPage)
            For Each a As PdfSharp.Pdf.Annotations.PdfAnnotation In Doc.Pages(i).Annotations
                found.Add(AcroJSAnnot.FromPdf(m_doc, i, a))
            Next
        Next
        Return If(found.Count = 0, Nothing, found.ToArray())
    End Function
    Public Function GetAnnot(ByVal nPage As Integer, ByVal cName As String) As Object
        Dim all = TryCast(getAnnots(nPage), Object())
        Return If(all, New Object() {}).FirstOrDefault(Function(a) CType(a, AcroJSAnnot).Name = cName)
    End Function
    ' The annotation list is read from the pages each time.
    Public Sub syncAnnotScan()
    End Sub

    Public Function getPageNumWords(ByVal nPage As Integer) As Integer
        Return m_doc.PageWords(nPage).Count
    End Function
    Public Function getPageNthWord(ByVal nPage As Integer, ByVal nWord As Integer, Optional ByVal bStrip As Boolean = True) As String
        ' Unstripped, the word keeps its punctuation and the space that follows it.
        Dim w = m_doc.PageWords(nPage)(nWord).Text
        Return If(bStrip, w.Trim(".,;:!?""'()".ToCharArray()), w & " ")
    End Function
End Class

' The JavaScript app object: what answers is this stand-in and the machine it runs on.
Public Class AcroJSApp
    Public ReadOnly Property viewerVersion() As String
        Get
            Return GetType(PdfDocument).Assembly.GetName().Version.ToString()
        End Get
    End Property
    Public ReadOnly Property formsVersion() As String
        Get
            Return viewerVersion
        End Get
    End Property
    Public ReadOnly Property viewerType() As String
        Get
            Return GetType(PdfDocument).Assembly.GetName().Name
        End Get
    End Property
    Public ReadOnly Property viewerVariation() As String
        Get
            Return GetType(AcroJSApp).Assembly.GetName().Name
        End Get
    End Property
    Public ReadOnly Property language() As String
        Get
            Return Globalization.CultureInfo.CurrentUICulture.ThreeLetterWindowsLanguageName
        End Get
    End Property
    Public ReadOnly Property platform() As String
        Get
            Return Environment.OSVersion.Platform.ToString()
        End Get
    End Property
End Class

' A bookmark of the JavaScript object; the root has no outline item of its own.
Public Class AcroJSBookmark
    Private ReadOnly m_doc As AcroPDDoc
    Private ReadOnly m_item As PdfOutline

    Friend Sub New(ByVal doc As AcroPDDoc, ByVal item As PdfOutline)
        m_doc = doc
        m_item = item
    End Sub

    Private ReadOnly Property Items() As PdfOutlineCollection
        Get
            Return If(m_item Is Nothing, m_doc.Document.Outlines, m_item.Outlines)
        End Get
    End Property

    Public Property Name() As String
        Get
            Return If(m_item Is Nothing, "", m_item.Title)
        End Get
        Set(ByVal value As String)
            m_item.Title = value
        End Set
    End Property
    Public Property Open() As Boolean
        Get
            Return m_item IsNot Nothing AndAlso m_item.Opened
        End Get
        Set(ByVal value As Boolean)
            If m_item IsNot Nothing Then m_item.Opened = value
        End Set
    End Property
    ' The children in order; reading them fails when there are none.
    Public ReadOnly Property Children() As Object
        Get
            If Items.Count = 0 Then Throw New InvalidOperationException("The bookmark has no children.")
            Return Items.Cast(Of PdfOutline)().Select(Function(o) CObj(New AcroJSBookmark(m_doc, o))).ToArray()
        End Get
    End Property
    ' The text colour, as a colour array ["RGB", r, g, b].
    Public Property Color() As Object
        Get
            Dim c = If(m_item Is Nothing, XColors.Black, m_item.TextColor)
            Return New Object() {"RGB", c.R / 255.0, c.G / 255.0, c.B / 255.0}
        End Get
        Set(ByVal value As Object)
            m_item.TextColor = AcroJSObject.ToColor(value)
        End Set
    End Property
    ' The text style: 0 normal, 1 italic, 2 bold, 3 bold italic.
    Public Property Style() As Integer
        Get
            Return If(m_item Is Nothing, 0, CInt(m_item.Style))
        End Get
        Set(ByVal value As Integer)
            m_item.Style = CType(value, PdfOutlineStyle)
        End Set
    End Property
    ' Goes to the bookmark's page: the document's current page, which its page view shows.
    Public Sub execute()
        If m_item Is Nothing OrElse m_item.DestinationPage Is Nothing Then Return
        m_doc.CurrentPage = Array.IndexOf(m_doc.Document.Pages.Cast(Of PdfPage)().ToArray(), m_item.DestinationPage)
    End Sub
    Public ReadOnly Property Parent() As Object
        Get
            If m_item Is Nothing Then Return Nothing
            Return New AcroJSBookmark(m_doc, m_item.Parent)
        End Get
    End Property

    Public Sub createChild(ByVal cName As String, Optional ByVal cExpr As String = "", Optional ByVal nIndex As Integer = 0)
        Dim o As New PdfOutline With {.Title = cName}
        If nIndex >= Items.Count Then Items.Add(o) Else Items.Insert(Math.Max(nIndex, 0), o)
        SetDestination(o, cExpr)
    End Sub
    Public Sub setAction(ByVal cScript As String)
        SetDestination(m_item, cScript)
    End Sub
    Public Sub remove()
        If m_item.Parent IsNot Nothing Then m_item.Parent.Outlines.Remove(m_item) Else m_doc.Document.Outlines.Remove(m_item)
    End Sub

    ' Of the script, "this.pageNum = n" (zero-based) gives the page the bookmark goes to.
    Private Sub SetDestination(ByVal o As PdfOutline, ByVal cExpr As String)
        Dim m = Regex.Match(If(cExpr, ""), "pageNum\s*=\s*(-?\d+)")
        If Not m.Success Then Return
        Dim n = CInt(m.Groups(1).Value)
        If n >= 0 AndAlso n < m_doc.Document.PageCount Then o.DestinationPage = m_doc.Document.Pages(n)
    End Sub
End Class

Public Class AcroJSColor
    Public ReadOnly black As Object() = {"G", 0}
    Public ReadOnly white As Object() = {"G", 1}
    Public ReadOnly red As Object() = {"RGB", 1, 0, 0}
    Public ReadOnly green As Object() = {"RGB", 0, 1, 0}
    Public ReadOnly blue As Object() = {"RGB", 0, 0, 1}
    Public ReadOnly yellow As Object() = {"RGB", 1, 1, 0}
End Class

' Fonts for drawing come from the DejaVu TrueType fonts (Debian's fonts-dejavu-core): Times is
' DejaVu Serif, Courier DejaVu Sans Mono, any other family DejaVu Sans.
Public Class DejaVuFonts
    Implements IFontResolver
    Private Const Folder As String = "/usr/share/fonts/truetype/dejavu/"

    Friend Shared Sub Use()
        If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New DejaVuFonts
    End Sub

    Public Function ResolveTypeface(ByVal familyName As String, ByVal bold As Boolean, ByVal italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
        Dim family = If(familyName.StartsWith("Times", StringComparison.OrdinalIgnoreCase), "DejaVuSerif", If(familyName.StartsWith("Courier", StringComparison.OrdinalIgnoreCase), "DejaVuSansMono", "DejaVuSans"))
        Dim slant = If(family = "DejaVuSerif", "Italic", "Oblique")
        Dim style = If(bold, "Bold", "") & If(italic, slant, "")
        Return New FontResolverInfo(family & If(style = "", "", "-" & style))
    End Function

    Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
        Return File.ReadAllBytes(Folder & faceName & ".ttf")
    End Function
End Class

' An annotation and, through getProps/setProps, its properties. Type is the PDF subtype (Text,
' Highlight, Underline, StrikeOut, FreeText, ...); Point, PopupRect, Rect and quads are in points.
Public Class AcroJSAnnot
    Friend Doc As AcroPDDoc
    Private m_written As PdfSharp.Pdf.Annotations.PdfAnnotation
    Private m_page As Integer = -1

    Public Type, contents, author, Subject, Name, State, NoteIcon, TextFont, Alignment As String
    Public page As Integer = -1
    Public Point, PopupRect, Rect, quads, StrokeColor, FillColor As Object
    Public TextSize, Rotate As Double
    Public Width As Double = 1
    Public opacity As Double = 1
    Public Delay, Lock, Locked, [ReadOnly], PopupOpen, Hidden, noView, toggleNoView, Read As Boolean

    Public Function getProps() As Object
        Dim copy = CType(MemberwiseClone(), AcroJSAnnot)
        copy.m_written = Nothing
        Return copy
    End Function

    Public Sub setProps(ByVal oProps As Object)
        Dim p = CType(oProps, AcroJSAnnot)
        For Each f In GetType(AcroJSAnnot).GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
            f.SetValue(Me, f.GetValue(p))
        Next
        If Not Delay Then Write()
    End Sub

    Public Sub destroy()
        If m_written IsNot Nothing Then Doc.Document.Pages(m_page).Annotations.Remove(m_written)
        m_written = Nothing
    End Sub

    Private Sub Write()
        If String.IsNullOrEmpty(Type) OrElse page < 0 OrElse page >= Doc.Document.PageCount Then Return
        destroy()
        If String.IsNullOrEmpty(Name) Then Name = Guid.NewGuid().ToString()
        Dim a As New PdfSharp.Pdf.Annotations.PdfTextAnnotation
        a.Elements.SetName("/Subtype", "/" & Type)
        If contents IsNot Nothing Then a.Elements.SetString("/Contents", contents)
        If author IsNot Nothing Then a.Elements.SetString("/T", author)
        If Subject IsNot Nothing Then a.Elements.SetString("/Subj", Subject)
        a.Elements.SetString("/NM", Name)
        If NoteIcon IsNot Nothing Then a.Elements.SetName("/Name", "/" & NoteIcon)
        Dim box = Bounds()
        a.Elements("/Rect") = New PdfArray(Doc.Document, box.Select(Function(v) CType(New PdfReal(v), PdfItem)).ToArray())
        If TypeOf quads Is Array Then a.Elements("/QuadPoints") = Numbers(Flat(quads))
        ' A colour array {"T"} (transparent), or one of no colour space, paints nothing.
        Dim stroke = AcroJSObject.ToPdfColour(Doc.Document, StrokeColor), fill = AcroJSObject.ToPdfColour(Doc.Document, FillColor)
        If Type = "FreeText" Then
            ' A free text's fill is its background (/C); its stroke colour is that of its text and
            ' border, which /DA holds with its font and size.
            If fill IsNot Nothing Then a.Elements("/C") = fill
            a.Elements.SetString("/DA", AcroJSObject.Appearance(Doc.Document, TextFont, TextSize, StrokeColor))
            a.Elements.SetInteger("/Q", CInt(Val(Alignment)))
        Else
            If stroke IsNot Nothing Then a.Elements("/C") = stroke
            If fill IsNot Nothing Then a.Elements("/IC") = fill
        End If
        Dim border As New PdfDictionary(Doc.Document)
        border.Elements.SetReal("/W", Width)
        a.Elements("/BS") = border
        If Rotate <> 0 Then a.Elements.SetInteger("/Rotate", CInt(Rotate))
        If opacity <> 1 Then a.Elements.SetReal("/CA", opacity)
        ' Flags: hidden 2, no view 32, read-only 64, locked 128, toggle no view 256.
        Dim flags = If(Hidden, 2, 0) Or If(noView, 32, 0) Or If([ReadOnly], 64, 0) Or If(Lock OrElse Locked, 128, 0) Or If(toggleNoView, 256, 0)
        If flags <> 0 Then a.Elements.SetInteger("/F", flags)
        If PopupOpen Then a.Elements.SetBoolean("/Open", True)
        If Not String.IsNullOrEmpty(State) Then
            a.Elements.SetString("/State", State)
            a.Elements.SetString("/StateModel", "Review")
        End If
        Doc.Document.Pages(page).Annotations.Add(a)
        m_written = a
        m_page = page
    End Sub

    ' Left, bottom, right, top: Rect if given, else around the quads, else a 20-point box at Point.
    Private Function Bounds() As Double()
        If TypeOf Rect Is Array Then Return CType(Rect, Array).Cast(Of Object)().Select(Function(v) CDbl(v)).ToArray()
        If TypeOf quads Is Array Then
            Dim q = Flat(quads).Cast(Of Object)().Select(Function(v) CDbl(v)).ToArray()
            Dim xs = q.Where(Function(v, i) i Mod 2 = 0), ys = q.Where(Function(v, i) i Mod 2 = 1)
            Return {xs.Min(), ys.Min(), xs.Max(), ys.Max()}
        End If
        Dim pt = If(TypeOf Point Is Array, CType(Point, Array).Cast(Of Object)().Select(Function(v) CDbl(v)).ToArray(), New Double() {0, 0})
        Return {pt(0), pt(1) - 20, pt(0) + 20, pt(1)}
    End Function

    ' The numbers of a list of quads (or of one quad), in order.
    Private Shared Function Flat(ByVal values As Object) As Array
        Return CType(values, Array).Cast(Of Object)().SelectMany(Function(v) If(TypeOf v Is Array, Flat(v).Cast(Of Object)(), {v})).ToArray()
    End Function

    Private Function Numbers(ByVal values As Array) As PdfArray
        Return New PdfArray(Doc.Document, values.Cast(Of Object)().Select(Function(v) CType(New PdfReal(CDbl(v)), PdfItem)).ToArray())
    End Function

    ' An annotation as the file holds it: its rectangle, point (top left), colour, icon and quads
    ' (one 8-number list a quad) come back as they were set.
    Friend Shared Function FromPdf(ByVal doc As AcroPDDoc, ByVal nPage As Integer, ByVal a As PdfSharp.Pdf.Annotations.PdfAnnotation) As AcroJSAnnot
        Dim values = Function(key As String) AcroJSObject.NumberValues(a.Elements.GetArray(key))
        Dim rect = values("/Rect"), quads = values("/QuadPoints")
        Dim colour = Function(key As String) AcroJSObject.FromPdfColour(values(key))
        Dim icon = a.Elements.GetName("/Name")
        Dim flags = a.Elements.GetInteger("/F")
        Dim read As New AcroJSAnnot With {.Doc = doc, .m_written = a, .m_page = nPage, .page = nPage,
            .Type = a.Elements.GetName("/Subtype").TrimStart("/"c), .contents = a.Elements.GetString("/Contents"),
            .author = a.Elements.GetString("/T"), .Subject = a.Elements.GetString("/Subj"), .Name = a.Elements.GetString("/NM"),
            .Rect = rect, .Point = If(rect Is Nothing, Nothing, New Object() {rect(0), rect(3)}),
            .StrokeColor = colour("/C"), .FillColor = colour("/IC"),
            .NoteIcon = If(icon = "", Nothing, icon.TrimStart("/"c)),
            .quads = If(quads Is Nothing, Nothing, Enumerable.Range(0, quads.Length \ 8).Select(Function(q) CObj(quads.Skip(q * 8).Take(8).ToArray())).ToArray()),
            .Width = If(a.Elements.GetDictionary("/BS")?.Elements.ContainsKey("/W"), a.Elements.GetDictionary("/BS").Elements.GetReal("/W"), 1),
            .Rotate = a.Elements.GetInteger("/Rotate"), .opacity = If(a.Elements.ContainsKey("/CA"), a.Elements.GetReal("/CA"), 1),
            .Hidden = (flags And 2) <> 0, .noView = (flags And 32) <> 0, .ReadOnly = (flags And 64) <> 0, .Lock = (flags And 128) <> 0, .Locked = (flags And 128) <> 0,
            .toggleNoView = (flags And 256) <> 0, .PopupOpen = a.Elements.GetBoolean("/Open"),
            .State = If(a.Elements.ContainsKey("/State"), a.Elements.GetString("/State"), Nothing)}
        If read.Type = "FreeText" Then
            Dim da = AcroJSObject.FromAppearance(a.Elements.GetString("/DA"))
            read.FillColor = read.StrokeColor
            read.TextFont = da.Item1
            read.TextSize = da.Item2
            read.StrokeColor = da.Item3
            read.Alignment = CStr(a.Elements.GetInteger("/Q"))
        End If
        Return read
    End Function
End Class
