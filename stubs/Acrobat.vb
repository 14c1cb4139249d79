' Stand-in for the PDF viewer/editor's automation objects (AcroExch.App, AcroExch.AVDoc,
' AcroExch.PDDoc, AcroExch.PDBookmark, AcroExch.Rect and a document's JavaScript object).
' Documents are opened, edited and saved with PDFsharp; text is read back with PdfPig.
Imports System.IO
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO

<ProgId("AcroExch.App")>
Public Class AcroApp
    Friend Shared Docs As New List(Of AcroAVDoc)
    ' Whether the main window is shown; it is also there while documents are open.
    Friend Shared Shown As Boolean
    Friend Const Caption As String = "Adobe Acrobat Professional"
    Public Function Show() As Boolean
        Shown = True
        Return True
    End Function
    Public Function Hide() As Boolean
        Shown = False
        Return True
    End Function
    Public Function [Exit]() As Boolean
        Shown = False
        Return CloseAllDocs()
    End Function
    Public Function CloseAllDocs() As Boolean
        For Each d In Docs.ToArray()
            d.Close(True)
        Next
        Return True
    End Function
    Public Function GetNumAVDocs() As Integer
        Return Docs.Count
    End Function
    Public Function GetActiveDoc() As Object
        Return Docs.LastOrDefault()
    End Function
    ' The file types of the Save As dialog, in the order of its list.
    Private Shared ReadOnly SaveAsTypes() As String = {"pdf", "eps", "html-3-20", "html-4-01-css-1-00", "jpeg", "jp2k", "doc", "png", "ps", "rtf", "accesstext", "plain-text", "tiff", "xml-1-00", "xdp"}
    ' Carries out a menu command on the active document, with the answers given to the dialogs it
    ' opens (stubs/Dialogs.vb): SaveAs (file, then type by its place in the list), ReduceFileSize
    ' (the version it stays readable by, 0 for 4.0 to 4 for 8.0, then the file to save as) and Open
    ' (file, then password). Other commands are not carried out.
    ' PDFsharp writes the XMP metadata that it makes at each save uncompressed: here it is
    ' compressed (zlib), and the cross-reference offsets after it are moved to match.
    Private Shared Function CompressMetadata(ByVal bytes As Byte()) As Byte()
        Dim latin = System.Text.Encoding.GetEncoding("ISO-8859-1")
        Dim text = latin.GetString(bytes)
        Dim m = Regex.Match(text, "/Type/Metadata/Subtype/XML/Length (\d+)>>\s*stream\n")
        If Not m.Success Then Return bytes
        Dim length = CInt(m.Groups(1).Value), start = m.Index + m.Length
        Dim zipped As New MemoryStream
        zipped.Write(New Byte() {&H78, &HDA}, 0, 2)
        Using deflate As New Compression.DeflateStream(zipped, Compression.CompressionLevel.Optimal, True)
            deflate.Write(bytes, start, length)
        End Using
        ' The Adler-32 checksum of the uncompressed data ends a zlib stream.
        Dim a As Long = 1, b As Long = 0
        For i As Integer = start To start + length - 1
            a = (a + bytes(i)) Mod 65521
            b = (b + a) Mod 65521
        Next
        zipped.Write(BitConverter.GetBytes(CUInt(b * 65536 + a)).Reverse().ToArray(), 0, 4)
        Dim head = latin.GetBytes(m.Value.Replace("/Length " & length, "/Length " & zipped.Length & "/Filter/FlateDecode"))
        Dim shift = head.Length + zipped.Length - m.Length - length
        Dim xref = text.LastIndexOf(vbLf & "xref" & vbLf) + 1
        Dim tail = Regex.Replace(text.Substring(xref), "(?m)^(\d{10})(?= \d{5} n)", Function(e) If(CLng(e.Value) > m.Index, (CLng(e.Value) + shift).ToString("D10"), e.Value))
        tail = Regex.Replace(tail, "startxref\s*\d+", "startxref" & vbLf & (xref + shift))
        Return bytes.Take(m.Index).Concat(head).Concat(zipped.ToArray()).Concat(bytes.Skip(start + length).Take(xref - start - length)).Concat(latin.GetBytes(tail)).ToArray()
    End Function
    Public Function MenuItemExecute(ByVal strMenuItem As String) As Boolean
        Dim active = CType(GetActiveDoc(), AcroAVDoc)
        Select Case strMenuItem
            Case "SaveAs"
                Dim answer = Dialogs.Answer("save as", "save as8")
                Dim type = If(answer.Length > 2 AndAlso answer(2) <> "", CInt(answer(2)), 0)
                CType(active.PDDoc.GetJSObject(), AcroJSObject).SaveAs(answer(1), "com.adobe.acrobat." & SaveAsTypes(type))
            Case "ReduceFileSize"
                Dim version = CInt(Dialogs.Answer("reduce file size", "reduce file size8")(1))
                Dim doc = active.PDDoc.Document
                doc.Version = 13 + version
                doc.Options.NoCompression = False
                doc.Options.CompressContentStreams = True
                doc.Options.FlateEncodeMode = PdfFlateEncodeMode.BestCompression
                ' Streams other than page contents (forms, appearances, fonts) are compressed too;
                ' PDFsharp drops the objects that nothing references when it saves.
                For Each o In doc.Internals.GetAllObjects().OfType(Of PdfDictionary)()
                    If o.Stream IsNot Nothing AndAlso Not o.Stream.IsFiltered() Then o.Stream.Zip()
                Next
                Dim target = Dialogs.Answer("save as", "save as8")(1)
                active.PDDoc.Save(1, target)
                File.WriteAllBytes(target, CompressMetadata(File.ReadAllBytes(target)))
            Case "Open"
                Dim strFile = Dialogs.Answer("open")(1)
                Dim d As New AcroPDDoc
                If Not d.Open(strFile, Dialogs.Answer("password")(1)) Then Return False
                Return New AcroAVDoc().Attach(d)
            Case "Web2PDF:OpnURL"
                ' Web capture: the page at the answered address, read with System.Net (file: and
                ' http: addresses), becomes a PDF of its text, titled with the address.
                Dim address = Dialogs.Answer("create pdf from web page")(1)
                Dim text As String
                Using web As New Net.WebClient()
                    text = web.DownloadString(address)
                End Using
                text = Net.WebUtility.HtmlDecode(System.Text.RegularExpressions.Regex.Replace(System.Text.RegularExpressions.Regex.Replace(text, "<(script|style)[\s\S]*?</\1>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase), "<[^>]*>", ""))
                Dim pdf = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".pdf")
                PdfDistiller.TextToPDF(pdf, address, text.Split({vbCrLf, vbLf}, StringSplitOptions.None).Select(Function(l) l.Trim()).Where(Function(l) l <> "").ToList())
                Return New AcroAVDoc With {.Title = address}.Open(pdf, "")
            Case Else
                Return False
        End Select
        Return True
    End Function
End Class

<ProgId("AcroExch.AVDoc")>
Public Class AcroAVDoc
    Friend PDDoc As AcroPDDoc
    ' The document's window: its handle and the title its caption shows (the file's name).
    Private Shared s_lastHandle As Integer = WindowManager.MainWindow
    Friend Handle As Integer
    Friend Title As String
    Public Function Open(ByVal strFile As String, ByVal strTitle As String) As Boolean
        Dim d As New AcroPDDoc
        If Not d.Open(strFile) Then Return False
        Return Attach(d)
    End Function
    Friend Function Attach(ByVal d As AcroPDDoc) As Boolean
        PDDoc = d
        If String.IsNullOrEmpty(Title) Then Title = d.FileName.Split("/"c, "\"c).Last()
        s_lastHandle += 1
        Handle = s_lastHandle
        AcroApp.Docs.Add(Me)
        Return True
    End Function
    ' Below version 8 "Adobe Acrobat Professional - [name.pdf]", from 8 "name.pdf - Adobe Acrobat Professional".
    Friend ReadOnly Property Caption() As String
        Get
            If Val(New AcroJSApp().viewerVersion) < 8 Then Return AcroApp.Caption & " - [" & Title & "]"
            Return Title & " - " & AcroApp.Caption
        End Get
    End Property
    Public Function IsValid() As Boolean
        Return PDDoc IsNot Nothing AndAlso PDDoc.Document IsNot Nothing
    End Function
    Public Function GetPDDoc() As Object
        Return PDDoc
    End Function
    Public Function BringToFront() As Boolean
        Return IsValid()
    End Function
    Public Function GetAVPageView() As Object
        Return New AcroAVPageView With {.Doc = PDDoc}
    End Function
    ' Closes the view; with bNoSave False the document is saved to its file first.
    Public Function Close(Optional ByVal bNoSave As Boolean = True) As Boolean
        If PDDoc Is Nothing Then Return False
        If Not bNoSave AndAlso PDDoc.FileName <> "" Then PDDoc.Save(1, PDDoc.FileName)
        PDDoc.Close()
        PDDoc = Nothing
        AcroApp.Docs.Remove(Me)
        Return True
    End Function
    ' Finds the text on any page at or after the current one and makes that page current.
    Public Function FindText(ByVal strText As String, ByVal bCaseSensitive As Boolean, ByVal bWholeWordsOnly As Boolean, ByVal bReset As Boolean) As Boolean
        If Not IsValid() Then Return False
        Dim pages = PDDoc.PageTexts()
        Dim cmp = If(bCaseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
        For i As Integer = If(bReset, 0, PDDoc.CurrentPage) To pages.Count - 1
            If pages(i).IndexOf(strText, cmp) >= 0 Then
                PDDoc.CurrentPage = i
                Return True
            End If
        Next
        Return False
    End Function
    Public Function PrintPages(ByVal nFirstPage As Integer, ByVal nLastPage As Integer, ByVal nPSLevel As Integer, ByVal bBinaryOk As Integer, ByVal bShrinkToFit As Integer) As Boolean
        Return PrintPagesSilent(nFirstPage, nLastPage, nPSLevel, bBinaryOk, bShrinkToFit)
    End Function
    Public Function PrintPagesSilent(ByVal nFirstPage As Integer, ByVal nLastPage As Integer, ByVal nPSLevel As Integer, ByVal bBinaryOk As Integer, ByVal bShrinkToFit As Integer) As Boolean
        If Not IsValid() Then Return False
        PDDoc.Print(nFirstPage, nLastPage)
        Return True
    End Function
End Class

Public Class AcroAVPageView
    Friend Doc As AcroPDDoc
    Public Function GetDoc() As Object
        Return Doc
    End Function
    ' Zoom types and scale belong to the screen, which is not kept here.
    Public Function ZoomTo(ByVal nType As Integer, ByVal nScale As Integer) As Boolean
        Return Doc IsNot Nothing
    End Function
    Public Function GetPageNum() As Integer
        Return Doc.CurrentPage
    End Function
    Public Function GetPage() As Object
        Return Doc.AcquirePage(Doc.CurrentPage)
    End Function
    Public Function [GoTo](ByVal nPage As Integer) As Boolean
        If nPage < 0 OrElse nPage >= Doc.GetNumPages() Then Return False
        Doc.CurrentPage = nPage
        Return True
    End Function
End Class

<ProgId("AcroExch.PDDoc")>
Public Class AcroPDDoc
    Friend Document As PdfDocument
    Friend FileName As String = ""
    Friend CurrentPage As Integer
    Private m_flags As Integer

    Public Function Create() As Boolean
        Changed()
        Document = New PdfDocument
        FileName = ""
        Return True
    End Function
    ' A PDF opens as it is; an image file (JPEG, PNG) opens as a new one-page PDF holding it.
    Public Function Open(ByVal strFile As String, Optional ByVal strPassword As String = "") As Boolean
        Changed()
        Try
            If IsImage(strFile) Then
                Document = New PdfDocument
                Dim image = PdfSharp.Drawing.XImage.FromFile(strFile)
                Dim page = Document.AddPage()
                page.Width = PdfSharp.Drawing.XUnit.FromPoint(image.PointWidth)
                page.Height = PdfSharp.Drawing.XUnit.FromPoint(image.PointHeight)
                Using g = PdfSharp.Drawing.XGraphics.FromPdfPage(page)
                    g.DrawImage(image, 0, 0, image.PointWidth, image.PointHeight)
                End Using
                FileName = strFile
                CurrentPage = 0
                Return True
            End If
            Dim bytes = File.ReadAllBytes(strFile)
            Document = PdfReader.Open(New MemoryStream(bytes), strPassword, PdfDocumentOpenMode.Modify)
            KeepFileIdentity(bytes)
            FileName = strFile
            CurrentPage = 0
            Return True
        Catch
            Return False
        End Try
    End Function
    Private Shared Function IsImage(ByVal strFile As String) As Boolean
        Dim head(3) As Byte
        Using f = File.OpenRead(strFile)
            f.Read(head, 0, 4)
        End Using
        Return (head(0) = &HFF AndAlso head(1) = &HD8) OrElse (head(0) = &H89 AndAlso head(1) = &H50)
    End Function

    Public Function Close() As Boolean
        Document = Nothing
        Return True
    End Function
    Public Function GetNumPages() As Integer
        If Document Is Nothing Then Return -1
        Return Document.PageCount
    End Function
    ' The document information entries: Title, Author, Subject, Keywords, Creator, Producer.
    Public Function SetInfo(ByVal szInfoKey As String, ByVal szBuffer As String) As Boolean
        Document.Info.Elements.SetString("/" & InfoKey(szInfoKey), szBuffer)
        Return True
    End Function
    Public Function GetInfo(ByVal szInfoKey As String) As String
        Return Document.Info.Elements.GetString("/" & InfoKey(szInfoKey))
    End Function
    Private Shared Function InfoKey(ByVal szInfoKey As String) As String
        Return If(String.Equals(szInfoKey, "Keywords", StringComparison.OrdinalIgnoreCase), "Keywords", szInfoKey)
    End Function
    Public Function GetFileName() As String
        Return FileName
    End Function
    Public Function GetFlags() As Integer
        Return m_flags
    End Function
    Public Function SetFlags(ByVal nFlags As Integer) As Boolean
        m_flags = nFlags
        Return True
    End Function
    ' The two parts of the file identifier (the trailer's /ID) and the document's dates, in hex and
    ' as the file held them when it was opened (empty where it held none).
    Private m_ids As String() = {"", ""}
    Private m_dates As New Dictionary(Of String, Object) From {{"/CreationDate", Nothing}, {"/ModDate", Nothing}}
    Public Function GetPermanentID() As String
        Return m_ids(0)
    End Function
    Public Function GetInstanceID() As String
        Return m_ids(1)
    End Function
    Friend Function FileDate(ByVal strKey As String) As Object
        Return m_dates(strKey)
    End Function
    Private Sub KeepFileIdentity(ByVal bytes As Byte())
        ' The last trailer's /ID [<hex> <hex>], as the file holds it.
        Dim ids = System.Text.RegularExpressions.Regex.Matches(System.Text.Encoding.GetEncoding("ISO-8859-1").GetString(bytes), "/ID\s*\[\s*<([0-9A-Fa-f]*)>\s*<([0-9A-Fa-f]*)>")
        m_ids = If(ids.Count = 0, {"", ""}, {ids(ids.Count - 1).Groups(1).Value.ToUpperInvariant(), ids(ids.Count - 1).Groups(2).Value.ToUpperInvariant()})
        ' PDFsharp sets /ModDate to the time of opening: the dates the file holds are put back
        ' (or none, where it held none), so that opening changes neither.
        Dim held As New Dictionary(Of String, String)
        Using pig = UglyToad.PdfPig.PdfDocument.Open(bytes)
            held("/CreationDate") = pig.Information.CreationDate
            held("/ModDate") = pig.Information.ModifiedDate
        End Using
        For Each k In held.Keys
            If held(k) Is Nothing Then Document.Info.Elements.Remove(k) Else Document.Info.Elements.SetString(k, held(k))
        Next
        m_dates = held.Keys.ToDictionary(Function(k) k, Function(k) If(held(k) Is Nothing, Nothing, CObj(Document.Info.Elements.GetDateTime(k, Date.MinValue))))
    End Sub
    Public Function GetPageMode() As Integer
        Select Case Document.PageMode
            Case PdfPageMode.UseThumbs : Return 2
            Case PdfPageMode.UseOutlines : Return 3
            Case PdfPageMode.FullScreen : Return 4
            Case Else : Return 1
        End Select
    End Function
    ' PDPageMode: 1 none, 2 thumbnails, 3 bookmarks, 4 full screen.
    Public Function SetPageMode(ByVal nPageMode As Integer) As Boolean
        Select Case nPageMode
            Case 2 : Document.PageMode = PdfPageMode.UseThumbs
            Case 3 : Document.PageMode = PdfPageMode.UseOutlines
            Case 4 : Document.PageMode = PdfPageMode.FullScreen
            Case Else : Document.PageMode = PdfPageMode.UseNone
        End Select
        Return True
    End Function
    ' Inserts pages nStartPage .. nStartPage+nNumPages-1 of the source after page nInsertPageAfter
    ' (-1 puts them first). The form fields of the inserted pages become fields of this document,
    ' with the source form's default appearance and fonts; with bBookmarks, the source's
    ' bookmarks are added to the outline, going to the inserted pages.
    Public Function InsertPages(ByVal nInsertPageAfter As Integer, ByVal iPDDocSource As Object, ByVal nStartPage As Integer, ByVal nNumPages As Integer, ByVal bBookmarks As Integer) As Boolean
        Changed()
        Dim src As PdfDocument = CType(iPDDocSource, AcroPDDoc).ForImport()
        Dim last = Math.Min(nStartPage + nNumPages, src.PageCount) - 1
        If last < nStartPage Then Return True
        ' The source form's /DA and /DR travel in the first page's resources, which PDFsharp copies
        ' into this document with the page (and the fonts they name); they are taken off again below.
        Dim srcForm = src.Internals.Catalog.Elements.GetDictionary("/AcroForm")
        If srcForm IsNot Nothing Then
            Dim carried As New PdfDictionary(src)
            For Each key In {"/DA", "/DR"}
                If srcForm.Elements.ContainsKey(key) Then carried.Elements(key) = srcForm.Elements(key)
            Next
            src.Pages(nStartPage).Resources.Elements(CarriedForm) = carried
        End If
        Dim copies As New Dictionary(Of PdfPage, PdfPage)
        For i As Integer = nStartPage To last
            copies(src.Pages(i)) = Document.InsertPage(nInsertPageAfter + 1 + i - nStartPage, src.Pages(i))
        Next
        Dim first = copies(src.Pages(nStartPage))
        Dim form = first.Resources.Elements.GetDictionary(CarriedForm)
        first.Resources.Elements.Remove(CarriedForm)
        For Each page In copies.Values
            Dim annots = page.Elements.GetArray("/Annots")
            If annots Is Nothing Then Continue For
            For Each annot In annots.Elements
                Dim field = TryCast(If(TryCast(annot, Advanced.PdfReference)?.Value, annot), PdfDictionary)
                If field Is Nothing OrElse field.Elements.GetName("/Subtype") <> "/Widget" Then Continue For
                While field.Elements.GetDictionary("/Parent") IsNot Nothing
                    field = field.Elements.GetDictionary("/Parent")
                End While
                Dim fields = AcroJSObject.AcroForm(Document).Elements.GetArray("/Fields")
                If Not fields.Elements.Contains(field.Reference) Then fields.Elements.Add(field.Reference)
            Next
        Next
        Dim target = Document.Internals.Catalog.Elements.GetDictionary("/AcroForm")
        If form IsNot Nothing AndAlso target IsNot Nothing Then
            If Not target.Elements.ContainsKey("/DA") AndAlso form.Elements.ContainsKey("/DA") Then target.Elements("/DA") = form.Elements("/DA")
            Dim fonts = form.Elements.GetDictionary("/DR")?.Elements.GetDictionary("/Font")
            If fonts IsNot Nothing Then
                Dim targetFonts = AcroJSObject.FormFonts(Document)
                For Each key In fonts.Elements.Keys
                    If Not targetFonts.Elements.ContainsKey(key) Then targetFonts.Elements(key) = fonts.Elements(key)
                Next
            End If
        End If
        If bBookmarks <> 0 Then CopyOutlines(src.Outlines, Document.Outlines, copies)
        Return True
    End Function
    Private Const CarriedForm As String = "/GardeVelCarriedForm"
    Private Shared Sub CopyOutlines(ByVal items As PdfOutlineCollection, ByVal into As PdfOutlineCollection, ByVal copies As Dictionary(Of PdfPage, PdfPage))
        For Each o As PdfOutline In items
            Dim copy As New PdfOutline With {.Title = o.Title, .TextColor = o.TextColor, .Style = o.Style, .Opened = o.Opened}
            into.Add(copy)
            If o.DestinationPage IsNot Nothing AndAlso copies.ContainsKey(o.DestinationPage) Then copy.DestinationPage = copies(o.DestinationPage)
            CopyOutlines(o.Outlines, copy.Outlines, copies)
        Next
    End Sub
    Public Function DeletePages(ByVal nStartPage As Integer, ByVal nEndPage As Integer) As Boolean
        If nStartPage < 0 OrElse nEndPage >= Document.PageCount OrElse nStartPage > nEndPage Then Return False
        Changed()
        For i As Integer = nEndPage To nStartPage Step -1
            Document.Pages.RemoveAt(i)
        Next
        Return True
    End Function
    Public Function Save(ByVal nType As Integer, ByVal strFullPath As String) As Boolean
        If Document Is Nothing OrElse Document.PageCount = 0 Then Return False
        Document.Info.ModificationDate = Date.Now
        File.WriteAllBytes(strFullPath, Snapshot())
        Return True
    End Function
    Public Function GetJSObject() As Object
        Return New AcroJSObject(Me)
    End Function
    Public Function OpenAVDoc(ByVal strTitle As String) As Object
        Dim av As New AcroAVDoc With {.Title = strTitle}
        av.Attach(Me)
        Return av
    End Function
    Public Function AcquirePage(ByVal nPage As Integer) As Object
        If nPage < 0 OrElse nPage >= GetNumPages() Then Return Nothing
        Return New AcroPDPage With {.Doc = Me, .Number = nPage}
    End Function
    ' The words of a page that lie in the rectangle (PDF units, origin bottom left).
    Public Function CreateTextSelect(ByVal nPage As Integer, ByVal iAcroRect As Object) As Object
        Dim r = CType(iAcroRect, AcroRect)
        Dim words = PageWords(nPage).Where(Function(w) w.BoundingBox.Left >= Math.Min(r.Left, r.Right) AndAlso w.BoundingBox.Right <= Math.Max(r.Left, r.Right) AndAlso
                                               w.BoundingBox.Bottom >= Math.Min(r.Top, r.bottom) AndAlso w.BoundingBox.Top <= Math.Max(r.Top, r.bottom))
        Return New AcroTextSelect With {.Words = words.Select(Function(w) w.Text).ToList()}
    End Function

    ' The document as PDF bytes. PDFsharp lets a saved document change no more, so it is opened
    ' again from those bytes to stay editable.
    Friend Function Snapshot() As Byte()
        ' A document without bookmarks keeps no outline entry (an empty one is left unwritten).
        If Document.Outlines.Count = 0 Then Document.Internals.Catalog.Elements.Remove("/Outlines")
        ' PDFsharp makes new metadata at each save; the file's own is let go, so that it is dropped.
        Document.Internals.Catalog.Elements.Remove("/Metadata")
        Dim ms As New MemoryStream
        Document.Save(ms, False)
        Dim bytes = ms.ToArray()
        Document = PdfReader.Open(New MemoryStream(bytes), PdfDocumentOpenMode.Modify)
        Return bytes
    End Function
    Friend Function ForImport() As PdfDocument
        Return PdfReader.Open(New MemoryStream(Snapshot()), PdfDocumentOpenMode.Import)
    End Function
    Friend Function ReadBack() As UglyToad.PdfPig.PdfDocument
        Return UglyToad.PdfPig.PdfDocument.Open(Snapshot())
    End Function
    ' The words of each page, read back for all pages at once and kept until the pages change.
    Private m_words As New Dictionary(Of Integer, List(Of UglyToad.PdfPig.Content.Word))
    Friend Sub Changed()
        m_words.Clear()
        m_lineBounds.Clear()
    End Sub
    ' The top and bottom of each line of a page (its words grouped by baseline, as in PageLines),
    ' kept until the pages change.
    Private m_lineBounds As New Dictionary(Of Integer, Dictionary(Of Double, Double()))
    Friend Function LineBounds(ByVal nPage As Integer, ByVal word As UglyToad.PdfPig.Content.Word) As Double()
        If Not m_lineBounds.ContainsKey(nPage) Then
            m_lineBounds(nPage) = PageWords(nPage).GroupBy(Function(w) Math.Round(w.BoundingBox.Bottom)).ToDictionary(Function(g) g.Key, Function(g) New Double() {g.Max(Function(w) w.BoundingBox.Top), g.Min(Function(w) w.BoundingBox.Bottom)})
        End If
        Return m_lineBounds(nPage)(Math.Round(word.BoundingBox.Bottom))
    End Function
    Friend Function PageWords(ByVal nPage As Integer) As List(Of UglyToad.PdfPig.Content.Word)
        If m_words.Count = 0 Then
            Using pig = ReadBack()
                For Each p In pig.GetPages()
                    m_words(p.Number - 1) = p.GetWords().ToList()
                Next
            End Using
        End If
        Return m_words(nPage)
    End Function
    ' The lines of each page: its words grouped by baseline, top to bottom.
    Friend Function PageLines() As List(Of List(Of String))
        Return Enumerable.Range(0, GetNumPages()).Select(Function(i) PageWords(i).GroupBy(Function(w) Math.Round(w.BoundingBox.Bottom)).OrderByDescending(Function(g) g.Key) _
            .Select(Function(g) String.Join(" ", g.OrderBy(Function(w) w.BoundingBox.Left).Select(Function(w) w.Text))).ToList()).ToList()
    End Function
    ' There is no printer here: the pages' lines are spooled as PostScript, a page to each printed
    ' page, to <temp>/<name>.print.ps.
    Friend Sub Print(ByVal nFirstPage As Integer, ByVal nLastPage As Integer)
        Dim pages = PageLines()
        Dim lines As New List(Of String)
        For i As Integer = Math.Max(nFirstPage, 0) To Math.Min(nLastPage, pages.Count - 1)
            lines.AddRange(pages(i).Concat(Enumerable.Repeat("", Math.Max(0, PostScript.LinesPerPage - pages(i).Count))))
        Next
        Dim name = FileName.Split("/"c, "\"c).Last()
        PostScript.WriteText(Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(name) & ".print.ps"), name, lines)
    End Sub
    Friend Function PageTexts() As List(Of String)
        Return Enumerable.Range(0, GetNumPages()).Select(Function(i) String.Join(vbLf, PageWords(i).Select(Function(w) w.Text))).ToList()
    End Function
End Class

Public Class AcroPDPage
    Friend Doc As AcroPDDoc
    Friend Number As Integer
    Public Function GetNumber() As Integer
        Return Number
    End Function
    Public Function GetRotate() As Integer
        Return Doc.Document.Pages(Number).Rotate
    End Function
    Public Function SetRotate(ByVal nRotate As Integer) As Boolean
        Doc.Document.Pages(Number).Rotate = nRotate
        Return True
    End Function
    Public Function GetSize() As Object
        Dim p = Doc.Document.Pages(Number)
        Return New AcroPoint With {.x = CInt(p.Width.Point), .y = CInt(p.Height.Point)}
    End Function
End Class

Public Class AcroPoint
    Public x As Integer
    Public y As Integer
End Class

Public Class AcroTextSelect
    Friend Words As List(Of String)
    Public Function GetNumText() As Integer
        Return Words.Count
    End Function
    Public Function GetText(ByVal nTextIndex As Integer) As String
        Return Words(nTextIndex) & " "
    End Function
    Public Function Destroy() As Boolean
        Return True
    End Function
End Class

<ProgId("AcroExch.Rect")>
Public Class AcroRect
    Public Left As Short
    Public Right As Short
    Public Top As Short
    Public bottom As Short
End Class

<ProgId("AcroExch.PDBookmark")>
Public Class AcroPDBookmark
    Private m_item As PdfOutline
    Private m_doc As AcroPDDoc
    ' Finds the first bookmark, at any depth, with this title.
    Public Function GetByTitle(ByVal iPDDoc As Object, ByVal strTitle As String) As Boolean
        m_doc = CType(iPDDoc, AcroPDDoc)
        m_item = FindOutline(m_doc.Document.Outlines, strTitle)
        Return m_item IsNot Nothing
    End Function
    Private Shared Function FindOutline(ByVal items As PdfOutlineCollection, ByVal strTitle As String) As PdfOutline
        For Each o As PdfOutline In items
            If o.Title = strTitle Then Return o
            Dim found = FindOutline(o.Outlines, strTitle)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function
    Public Function IsValid() As Boolean
        Return m_item IsNot Nothing
    End Function
    Public Function GetTitle() As String
        Return m_item.Title
    End Function
    Public Function SetTitle(ByVal strTitle As String) As Boolean
        If m_item Is Nothing Then Return False
        m_item.Title = strTitle
        Return True
    End Function
    Public Function Destroy() As Boolean
        If m_item Is Nothing Then Return False
        If m_item.Parent IsNot Nothing Then m_item.Parent.Outlines.Remove(m_item) Else m_doc.Document.Outlines.Remove(m_item)
        m_item = Nothing
        Return True
    End Function
    ' Goes to the bookmark's page in the view.
    Public Function Perform(ByVal iAVDoc As Object) As Boolean
        If m_item Is Nothing OrElse m_item.DestinationPage Is Nothing Then Return False
        Dim av = CType(iAVDoc, AcroAVDoc)
        av.PDDoc.CurrentPage = Array.IndexOf(av.PDDoc.Document.Pages.Cast(Of PdfPage)().ToArray(), m_item.DestinationPage)
        Return True
    End Function
End Class
