<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class AuthoringTests

    <Fact>
    Public Sub TextFileBecomesPdfHoldingItsText()
        Dim pdf = OutFile("file.pdf")
        Maker().CreatePDFfromTextFile(pdf, Path.Combine(Samples, "file.txt"), False)
        Assert.Contains("Sample text file", PdfText(pdf))
    End Sub

    <Fact>
    Public Sub ExcelNamedRangeBecomesPdfHoldingThatSheetsCells()
        Dim pdf = OutFile("sample.pdf")
        Maker().CreatePDFfromExcel(pdf, Path.Combine(Samples, "sample.xls"), 1, "October", False)
        Dim text = PdfText(pdf)
        Assert.Contains("9030", text)
        Assert.DoesNotContain("12876", text)
    End Sub

    <Fact>
    Public Sub ExcelSheetByNumberPrintsToPostScriptItsOwnRange()
        Dim ps = OutFile("sheet2.ps")
        Maker().CreatePSfromExcel(ps, Path.Combine(Samples, "sample.xls"), 2, "November")
        Assert.Contains("12876", File.ReadAllText(ps))
    End Sub

    <Fact>
    Public Sub ImageFileBecomesOnePagePdfHoldingTheImageAndProperties()
        Dim pdf = OutFile("image.pdf")
        Maker().CreatePDFfromImageFile(pdf, Path.Combine(Samples, "image1.jpg"), "My PDF file", "Jane Sample", "Cute girl", "keywords go here")
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            Assert.Equal(1, doc.NumberOfPages)
            Assert.Single(doc.GetPage(1).GetImages())
            Assert.Equal("My PDF file|Jane Sample", doc.Information.Title & "|" & doc.Information.Author)
        End Using
    End Sub

    <Fact>
    Public Sub PowerPointAndPublisherFilesBecomePdfsHoldingTheirText()
        Dim ppt = OutFile("file-ppt.pdf"), pub = OutFile("file-pub.pdf")
        Maker().CreatePDFfromPowerPoint(ppt, Path.Combine(Samples, "file.ppt"), False)
        Maker().CreatePDFfromPub(pub, Path.Combine(Samples, "file.pub"), False)
        Assert.Contains("Quarterly review", PdfText(ppt))
        Assert.Contains("Company newsletter", PdfText(pub))
    End Sub

    <Fact>
    Public Sub WordPageListPrintsOnlyThosePages()
        Dim pdf = OutFile("pages.pdf")
        Maker().CreatePDFfromWord(pdf, Path.Combine(Samples, "debug.doc"), "", "", "1, 3, 6-8, 10", False)
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            Assert.Equal(New String() {"1", "3", "6", "7", "8", "10"}, doc.GetPages().Select(Function(p) p.GetWords().ElementAt(3).Text).ToArray())
        End Using
    End Sub

    ' Visio, AutoCAD, Access and Crystal print to the PDF printer, whose save dialog the helper pdfosend answers.
    <Fact>
    Public Sub VisioDrawingBecomesPdfHoldingItsText()
        Dim pdf = OutFile("bflowcht.pdf")
        Maker().CreatePDFfromVisio(pdf, Path.Combine(Samples, "bflowcht.vsd"))
        Assert.Contains("Start -> Read order", PdfText(pdf))
    End Sub

    <Fact>
    Public Sub AccessReportsBecomeOnePdfPageEach()
        Dim pdf = OutFile("Report.pdf")
        Err.Clear()
        Maker().CreatePDFfromMultiAccessReport(pdf, Path.Combine(Samples, "Author.mdb"), New String() {"Authors", "Sales"})
        ' Form1 reads Err after the call: switching the default printer leaves no error behind.
        Assert.Equal(0, Err.Number)
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            Assert.Equal(2, doc.NumberOfPages)
            Assert.Contains("Jacobs, Russell", doc.GetPage(2).Text)
        End Using
    End Sub

    <Fact>
    Public Sub CrystalReportBecomesPdfHoldingItsText()
        Dim pdf = OutFile("chart.pdf")
        Maker().CreatePDFfromCrystalReport(pdf, Path.Combine(Samples, "chart.rpt"))
        Assert.Contains("Sales by region", PdfText(pdf))
    End Sub

    <Fact>
    Public Sub AutoCadLayoutsBecomeOnePdfPageEach()
        Dim pdf = OutFile("HelloWorld.pdf")
        Maker().CreatePDFfromMultiAutoCAD(pdf, Path.Combine(Samples, "HelloWorld.dwg"), New Short() {0, 1})
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            Assert.Equal(2, doc.NumberOfPages)
            Assert.Contains("HELLO WORLD", doc.GetPage(2).Text)
        End Using
    End Sub

    ' As Form1's Command12: sheet 2's range A1:E131 ends in empty rows, which print as empty pages.
    <Fact>
    Public Sub EmptyPrintedPagesAreValidEmptyPages()
        Dim pdf = OutFile("sheets.pdf")
        Maker().CreatePDFfromMultiExcel(pdf, Path.Combine(Samples, "sample.xls"), New Short() {1, 2, 3}, New String() {"October", "A1:E131", "Print_Area"}, "", "", "", False, False)
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            Assert.Equal(New String() {"", ""}, {doc.GetPage(3).Text, doc.GetPage(4).Text})
        End Using
        ' qpdf finds no broken stream (exit code 0: no errors or warnings).
        Using qpdf = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("qpdf", "--check """ & pdf.Replace("\", "/") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim report = qpdf.StandardOutput.ReadToEnd() & qpdf.StandardError.ReadToEnd()
            qpdf.WaitForExit()
            Assert.True(qpdf.ExitCode = 0, report)
        End Using
    End Sub

    <Fact>
    Public Sub WordDocumentBecomesPdfHoldingItsText()
        Dim pdf = OutFile("debug.pdf")
        Maker().CreatePDFfromWord(pdf, Path.Combine(Samples, "debug.doc"))
        Assert.Contains("Debug document", PdfText(pdf))
    End Sub

End Class

Public Class MergeTests

    ' As Form1's Command7: PostScript files from several programs become one PDF.
    <Fact>
    Public Sub PostScriptFilesBecomeOnePdfInOrder()
        Dim ps1 = OutFile("text.ps"), ps2 = OutFile("slides.ps"), pdf = OutFile("multips.pdf")
        Maker().CreatePSfromTextFile(ps1, Path.Combine(Samples, "file.txt"))
        Maker().CreatePSfromPowerPoint(ps2, Path.Combine(Samples, "file.ppt"))
        Maker().CreatePDFfromMultiPS(pdf, New String() {ps1, ps2})
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            Assert.Equal(2, doc.NumberOfPages)
            Assert.Contains("Sample text file", doc.GetPage(1).Text)
            Assert.Contains("Quarterly review", doc.GetPage(2).Text)
        End Using
    End Sub

    <Fact>
    Public Sub MultiPdfHoldsEveryPageOfEachFileInOrder()
        Dim pdf = OutFile("merged.pdf")
        Maker().CreatePDFfromMultiPDF(pdf, New String() {PagesPdf("first", 2), PagesPdf("second", 1)})
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            Assert.Equal(New String() {"first page 1", "first page 2", "second page 1"}, doc.GetPages().Select(Function(p) String.Join(" ", p.GetWords().Select(Function(w) w.Text))).ToArray())
        End Using
    End Sub

    ' As Form1's Command20: an inserted file's filled field and bookmarks come along with its pages.
    <Fact>
    Public Sub InsertedPdfBringsItsFormFieldAndBookmarks()
        Dim src = PagesPdf("withform", 2)
        Dim oDoc = Maker().OpenDocument(src)
        FormFieldTests.AddField(oDoc, "Name", 700, "Filled")
        oDoc.CreateBookmarksFromArray(New Object(,) {{"A", 1, 1, 30, 500}, {"A.1", 2, 2, 30, 500}})
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Dim pdf = OutFile("mergedform.pdf")
        Maker().CreatePDFfromMultiPDF(pdf, New String() {PagesPdf("front", 1), src})
        oDoc = Maker().OpenDocument(pdf)
        Assert.Equal("Filled", oDoc.GetField("Name").Value)
        oDoc.CloseDoc()
        Assert.Equal("A>2[A.1>3]", BookmarkTests.Outline(pdf))
    End Sub

    ' Pages from a start page run to the source's last page, whatever the target's length.
    <Fact>
    Public Sub InsertedPagesFromAStartPageRunToTheSourcesEnd()
        Dim pdf = PagesPdf("target", 1)
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.InsertPages(PagesPdf("source", 3), 0, 2)
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Assert.Equal("target page 1|source page 2|source page 3", String.Join("|", PdfText(pdf).Split(CChar(vbLf))))
        File.WriteAllText(OutFile("notapdf.pdf"), "plain text")
        Assert.Null(Maker().OpenDocument(OutFile("notapdf.pdf")))
    End Sub

End Class

Public Class PageTests

    <Fact>
    Public Sub RotationsTakeOneBasedPagesAndAreSaved()
        Dim pdf = PagesPdf("rotate", 4)
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.SetPageRotations(1, 2, GardeVel.RotationType.pdo_90)
        oDoc.SetPageRotations(4, 4, GardeVel.RotationType.pdo180)
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            Assert.Equal(New Integer() {90, 90, 0, 180}, doc.GetPages().Select(Function(p) p.Rotation.Value).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub WordCountsPerPageArePassedBack()
        Dim oDoc = Maker().OpenDocument(PagesPdf("words", 2))
        Dim varPages As Object = Nothing, aryPage As Array = Nothing
        Assert.Equal(6, oDoc.GetPagesWordCount(varPages))
        Assert.Equal(3, oDoc.GetPagesWordCount(aryPage, 2))
        oDoc.CloseDoc()
        Assert.Equal("3 3|3", String.Join(" ", CType(varPages, Object())) & "|" & String.Join(" ", CType(aryPage, Object())))
    End Sub

    ' As Form1's "Save File As Type" button: HTML holds each page's lines; a picture type is refused.
    <Fact>
    Public Sub SaveAsHtmlHoldsThePagesAndPictureTypesAreRefused()
        Dim pdf = PagesPdf("saveas", 2), htm = OutFile("saveas.htm")
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.SaveAs(htm, GardeVel.PDFFileType.pdoHTML4)
        Assert.ThrowsAny(Of Exception)(Sub() oDoc.SaveAs(OutFile("saveas.jpg"), GardeVel.PDFFileType.pdoJPEG))
        oDoc.CloseDoc()
        Assert.Contains("<div><p>saveas page 1</p></div>" & vbLf & "<div><p>saveas page 2</p></div>", File.ReadAllText(htm))
    End Sub

    ' As Form1's "Save PDF file as different file type": the viewer's Save As dialog, answered by the helper.
    <Fact>
    Public Sub SavedAsWordTheFileHoldsEachPagesTextApartByFormFeeds()
        Dim pdf = PagesPdf("asword", 2), doc = OutFile("asword.doc")
        Maker().SaveFileAs(pdf, doc, "", 6, "open", "password", "save as")
        Assert.Equal("asword page 1" & vbCrLf & vbFormFeed & "asword page 2", File.ReadAllText(doc))
    End Sub

    <Fact>
    Public Sub ReducedFileIsSmallerAndSavedAtTheAskedVersion()
        Dim pdf = OutFile("reduce.pdf")
        Maker().CreatePDFfromImageFile(pdf, Path.Combine(Samples, "image1.jpg"), "My PDF file", "Jane Sample", "Cute girl", "keywords go here")
        Dim before = New FileInfo(pdf).Length
        Maker().ReduceFileSize(pdf, "", GardeVel.VersionType.pdoVersion5, "open", "password", "reduce file size", "save as")
        Assert.InRange(New FileInfo(pdf).Length, 0, before - 1)
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            Assert.Equal(1.4D, doc.Version)
            Assert.Single(doc.GetPage(1).GetImages())
            Assert.Equal("My PDF file|Jane Sample", doc.Information.Title & "|" & doc.Information.Author)
            ' The metadata is one compressed stream that the catalog references.
            Assert.Equal(1, Text.RegularExpressions.Regex.Matches(File.ReadAllText(pdf, Text.Encoding.GetEncoding("ISO-8859-1")), "/Type/Metadata/Subtype/XML/Length \d+/Filter/FlateDecode").Count)
        End Using
    End Sub

    <Fact>
    Public Sub PropertiesSetOnTheDocumentAreReadBackAfterSaving()
        Dim pdf = PagesPdf("properties", 1)
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.Author = "Jane Sample"
        oDoc.Title = "Quarterly report"
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        oDoc = Maker().OpenDocument(pdf)
        Assert.Equal("Jane Sample|Quarterly report|1", oDoc.Author & "|" & oDoc.Title & "|" & oDoc.NumPages)
        oDoc.CloseDoc()
    End Sub

    ' As Form1's Document Properties: the dates are those the file holds, or none where it holds none.
    <Fact>
    Public Sub DatesAreThoseTheFileHolds()
        Dim pdf = OutFile("dated.pdf")
        Using builder As New UglyToad.PdfPig.Writer.PdfDocumentBuilder()
            builder.AddPage(UglyToad.PdfPig.Content.PageSize.A4)
            builder.DocumentInformation.CreationDate = "D:20200102030405"
            builder.DocumentInformation.ModifiedDate = "D:20210304050607"
            File.WriteAllBytes(pdf, builder.Build())
        End Using
        Dim oDoc = Maker().OpenDocument(pdf)
        Assert.Equal(New Date(2020, 1, 2, 3, 4, 5) & "|" & New Date(2021, 3, 4, 5, 6, 7), oDoc.CreationDate & "|" & oDoc.ModDate)
        oDoc.CloseDoc()
        oDoc = Maker().OpenDocument(Path.Combine(Samples, "blank.pdf"))
        Assert.Equal(Date.MinValue & "|" & Date.MinValue, oDoc.CreationDate & "|" & oDoc.ModDate)
        oDoc.CloseDoc()
    End Sub

    ' As Form1's Document Properties on a PDF it has just made: the distiller dates it.
    <Fact>
    Public Sub DistilledPdfCarriesTheTimeItWasMadeAsBothDates()
        Dim before = Date.Now.AddSeconds(-1)
        Dim oDoc = Maker().OpenDocument(PagesPdf("distilled", 1))
        Assert.Equal(oDoc.CreationDate, oDoc.ModDate)
        Assert.InRange(CDate(oDoc.CreationDate), before, Date.Now)
        oDoc.CloseDoc()
    End Sub

End Class

Public Class WatermarkTests

    ' As Form1's "Add watermark from text" button, on pages 1 to 2 of 3.
    <Fact>
    Public Sub TextWatermarkIsStampedOnTheChosenPagesOnly()
        Dim pdf = PagesPdf("watermark", 3)
        Dim oDoc = Maker().OpenDocument(pdf)
        Dim rgb() As Object = {"RGB", 0, 0, 1}
        oDoc.AddWatermarkFromText("Draft copy", False, 0, GardeVel.AlignType.pdoAlignCenter, GardeVel.FontType.pdoHelveticaBold, 20, rgb, 1, 2, True, True, True, 1, 1, 0, 0, False, 1, False, 45, 0.25)
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            Assert.Equal(New Boolean() {True, True, False}, doc.GetPages().Select(Function(p) p.Text.Contains("Draft")).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub FileWatermarkBringsTheOtherPdfsText()
        Dim mark = Path.Combine(Samples, "wmark.pdf")
        Dim pdf = PagesPdf("stamped", 2)
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.AddWatermarkFromFile(mark, 1, 2, 2, True, True, True, 1, 1, 2 * 72, -72, False, 1, False, 45, 0.25)
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            Assert.Equal(New Boolean() {False, True}, doc.GetPages().Select(Function(p) p.Text.Contains("CONFIDENTIAL")).ToArray())
        End Using
    End Sub

End Class

Public Class AnnotationTests

    ' As Form1's "FindAndHighlightText" button: every word of each match gets a highlight.
    <Fact>
    Public Sub FoundPhraseIsHighlightedWordByWordOnEveryPage()
        Dim pdf = OutFile("highlight.pdf")
        Maker().CreatePDFfromWord(pdf, Path.Combine(Samples, "debug.doc"))
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.FindAndHighlightText("CLR debugging services", 0, 0, False, Nothing, "Elvis Presley", "Subject Here", True, True, False, "", False, "", False, False, False)
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            Assert.All(doc.GetPages(), Sub(p) Assert.Equal(3, p.ExperimentalAccess.GetAnnotations().Count(Function(a) a.Type = UglyToad.PdfPig.Annotations.AnnotationType.Highlight)))
        End Using
    End Sub

    <Fact>
    Public Sub TextAnnotationsAreListedByTheirNames()
        Dim pdf = PagesPdf("notes", 2)
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.CreateTextAnnot(1, "Popup Text Annotation.", Nothing, "Sample Vendor", "Message", 50, 50, GardeVel.NoteIconType.pdoNoteIconComment, "Comment1", False, False, True)
        oDoc.CreateTextAnnot(2, "Text Annotation.", Nothing, "Sample Vendor", "Message", 50, 50, GardeVel.NoteIconType.pdoNoteIconInsert, "Comment2", True, True, False)
        Dim names As Array = Nothing
        Assert.Equal(2, oDoc.GetAnnotations(names))
        Assert.Equal(New Object() {"Comment1", "Comment2"}, names)
        oDoc.CloseDoc()
    End Sub

End Class

Public Class FormFieldTests

    Friend Shared Sub AddField(ByVal oDoc As GardeVel.Document, ByVal strName As String, ByVal intTop As Integer, ByVal varValue As Object)
        Dim rect() As Object = {50, intTop, 150, intTop - 50}
        oDoc.CreateTextField(strName, 1, rect, GardeVel.AlignType.pdoAlignCenter, GardeVel.FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "", GardeVel.FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, GardeVel.FieldLineWidthType.pdoFieldLineWidthThin, False, False, True, False, Nothing, "", Nothing, GardeVel.FontType.pdoHelvetica, 24, "", varValue, GardeVel.FieldTriggerType.pdoNone, "", GardeVel.RotationType.pdo__0)
    End Sub

    ' As Form1's "Export form fields to text file" button: fields are made, saved, then exported.
    <Fact>
    Public Sub TextFieldsAreSavedInThePdfAndExportedAsText()
        Dim pdf = PagesPdf("form", 1), txt = OutFile("fields.txt")
        Dim oDoc = Maker().OpenDocument(pdf)
        AddField(oDoc, "Label1", 765, "Enter Number")
        AddField(oDoc, "Result", 695, Nothing)
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.ExportAsText(True, Nothing, txt)
        oDoc.CloseDoc()
        Assert.Equal(New String() {"Label1" & vbTab & "Result", "Enter Number" & vbTab}, File.ReadAllLines(txt))
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            Dim form As UglyToad.PdfPig.AcroForms.AcroForm = Nothing
            Assert.True(doc.TryGetForm(form))
            Assert.Equal(New String() {"Label1", "Result"}, form.Fields.Select(Function(f) f.Information.PartialName).ToArray())
        End Using
    End Sub

    Private Shared Function Terminal(ByVal fields As IEnumerable(Of UglyToad.PdfPig.AcroForms.Fields.AcroFieldBase)) As IEnumerable(Of UglyToad.PdfPig.AcroForms.Fields.AcroFieldBase)
        Return fields.SelectMany(Function(f) If(TypeOf f Is UglyToad.PdfPig.AcroForms.Fields.AcroNonTerminalField, Terminal(CType(f, UglyToad.PdfPig.AcroForms.Fields.AcroNonTerminalField).Children), {f}))
    End Function

    ' As Form1's Button6: a form read from a stream is filled and saved as a new file.
    <Fact>
    Public Sub FormOpenedFromStreamIsFilledAndSavedAsNewFile()
        Dim pdf = OutFile("new.pdf")
        Using stream = File.OpenRead(Path.Combine(Samples, "fields.pdf"))
            Dim oDoc = Maker().OpenDocument(stream)
            oDoc.GetField("form1[0].#subform[0].TextField1[0]").Value = "John Doe"
            oDoc.GetField("form1[0].#subform[0].TextField2[0]").Value = "27560"
            oDoc.Save(GardeVel.SaveType.pdoSaveEntireFile, pdf)
            oDoc.CloseDoc()
        End Using
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            Dim form As UglyToad.PdfPig.AcroForms.AcroForm = Nothing
            Assert.True(doc.TryGetForm(form))
            Assert.Equal(New String() {"John Doe", "27560"}, Terminal(form.Fields).OfType(Of UglyToad.PdfPig.AcroForms.Fields.AcroTextField)().Select(Function(f) f.Value).ToArray())
        End Using
    End Sub

    ' As Form1's "Export form fields to FDF file" button.
    <Fact>
    Public Sub FdfExportHoldsEveryFieldWithItsValue()
        Dim pdf = PagesPdf("fdf", 1), fdf = OutFile("fields.fdf")
        Dim oDoc = Maker().OpenDocument(pdf)
        AddField(oDoc, "Label1", 765, "Enter Number")
        AddField(oDoc, "Result", 695, Nothing)
        oDoc.ExportAsFDF(True, True, Nothing, False, fdf, False)
        oDoc.CloseDoc()
        Assert.Contains("/Fields [ << /T (Label1) /V (Enter Number) >> << /T (Result) /V () >> ]", File.ReadAllText(fdf))
    End Sub

    <Fact>
    Public Sub XfdfExportHoldsOnlyTheNamedFields()
        Dim pdf = PagesPdf("xfdf", 1), xfdf = OutFile("fields.xfdf")
        Dim oDoc = Maker().OpenDocument(pdf)
        AddField(oDoc, "Field1", 765, "one")
        AddField(oDoc, "Field2", 695, "two")
        oDoc.ExportAsXFDF(True, True, New Object() {"Field2"}, xfdf)
        oDoc.CloseDoc()
        Dim ns As Xml.Linq.XNamespace = "http://ns.adobe.com/xfdf/"
        Assert.Equal(New String() {"Field2=two"}, Xml.Linq.XDocument.Load(xfdf).Descendants(ns + "field").Select(Function(f) f.Attribute("name").Value & "=" & f.Value).ToArray())
    End Sub

End Class

Public Class BookmarkTests

    Friend Shared Function Outline(ByVal pdf As String) As String
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            Dim marks As UglyToad.PdfPig.Outline.Bookmarks = Nothing
            Assert.True(doc.TryGetBookmarks(marks))
            Return Tree(marks.Roots)
        End Using
    End Function

    ' The tree of titles, each as "title>page", children in brackets.
    Private Shared Function Tree(ByVal nodes As IEnumerable(Of UglyToad.PdfPig.Outline.BookmarkNode)) As String
        Return String.Join(",", nodes.Select(Function(n) n.Title & ">" & CType(n, UglyToad.PdfPig.Outline.DocumentBookmarkNode).PageNumber & If(n.Children.Count > 0, "[" & Tree(n.Children) & "]", "")))
    End Function

    <Fact>
    Public Sub ArrayBecomesNestedBookmarksGoingToTheirPages()
        Dim pdf = PagesPdf("bookmarks", 5)
        Dim rows(,) As Object = {{"A", 1, 1, 30, 500}, {"A.1", 2, 2, 30, 500}, {"A.1.1", 3, 3, 30, 500}, {"B", 1, 4, 30, 500}, {"B.1", 2, 5, 30, 500}}
        Dim oDoc = Maker().OpenDocument(pdf)
        Assert.Equal(5, oDoc.CreateBookmarksFromArray(rows))
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Assert.Equal("A>1[A.1>2[A.1.1>3]],B>4[B.1>5]", Outline(pdf))
    End Sub

End Class

Public Class OutlineTests

    ' A one-page PDF of the given lines, through the text-file job.
    Private Shared Function LinesPdf(ByVal strName As String, ByVal ParamArray lines() As String) As String
        Dim txt = OutFile(strName & ".txt"), pdf = OutFile(strName & ".pdf")
        File.WriteAllLines(txt, lines)
        Maker().CreatePDFfromTextFile(pdf, txt, False)
        Return pdf
    End Function

    Private Shared Function Annotations(ByVal strPDF As String) As List(Of UglyToad.PdfPig.Annotations.Annotation)
        Using doc = UglyToad.PdfPig.PdfDocument.Open(strPDF)
            Return doc.GetPage(1).ExperimentalAccess.GetAnnotations().ToList()
        End Using
    End Function

    ' A match that follows another at once is found too, for highlights and underlines alike.
    <Fact>
    Public Sub AdjacentMatchesAreAllMarked()
        Dim pdf = LinesPdf("adjacent", "red fox red fox")
        Dim oDoc = Maker().OpenDocument(pdf)
        Assert.Equal(2, oDoc.FindAndHighlightText("red fox", 0, 0, False, Nothing, "", "", False, False, False, "", False, "", False, False, False))
        Assert.Equal(2, oDoc.FindAndUnderlineText("red fox", 0, 0, False, Nothing, "", "", False, False, False, "", False, "", False, False, False))
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Assert.Equal(8, Annotations(pdf).Count)
    End Sub

    ' Each overload has its own climb; here a level is two spaces, or two numbers, wide.
    <Fact>
    Public Sub ShallowerBookmarkReturnsToItsParentHoweverWideALevelIs()
        Dim indented(,) As Object = {{"A", 1}, {"  A.1", 1}, {"    A.1.1", 1}, {"  A.2", 1}, {"B", 1}}
        Dim numbered(,) As Object = {{"A", 1, 1}, {"A.1", 3, 1}, {"A.1.1", 5, 1}, {"A.2", 3, 1}, {"B", 1, 1}}
        Dim scripted = CType(indented.Clone(), Object(,))
        For i = 0 To UBound(scripted)
            scripted(i, 1) = "this.pageNum = 0;"
        Next
        For Each create In New Func(Of GardeVel.Document, Integer)() {
                Function(d) d.CreateBookmarksFromArray(numbered), Function(d) d.CreateBookmarksFromArray(numbered, True),
                Function(d) d.CreateBookmarksFromArray2(indented), Function(d) d.CreateBookmarksFromArray2(indented, True),
                Function(d) d.CreateBookmarksFromArray3(scripted), Function(d) d.CreateBookmarksFromArray3(scripted, True)}
            Dim pdf = PagesPdf("wide", 1)
            Dim oDoc = Maker().OpenDocument(pdf)
            Assert.Equal(5, create(oDoc))
            oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
            oDoc.CloseDoc()
            Assert.Equal("A>1[A.1>1[A.1.1>1],A.2>1],B>1", BookmarkTests.Outline(pdf))
        Next
    End Sub

    ' As Form1's SetBookmarkColor and SetBookmarkStyle buttons.
    <Fact>
    Public Sub BookmarkColourAndStyleAreWrittenToTheOutline()
        Dim pdf = PagesPdf("styled", 2)
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.CreateBookmarksFromArray2(New Object(,) {{"A", 1}, {" A.1", 2}, {"B", 2}})
        oDoc.SetBookmarkColor(New Object() {"RGB", 1, 0, 0}, "b", False, False, True)
        oDoc.SetBookmarkStyle(GardeVel.BookmarkStyleType.pdoBookmarkBold, "a", False, False, True)
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Dim raw = File.ReadAllText(pdf, Text.Encoding.GetEncoding("ISO-8859-1"))
        Assert.Equal(1, Text.RegularExpressions.Regex.Matches(raw, "/C\s*\[1 0 0\]").Count)
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(raw, "/F 2\b").Count)
    End Sub

    ' As Form1's BookmarksToArray button: one row a bookmark, with its depth and (zero-based) page.
    <Fact>
    Public Sub BookmarksToArrayHasOneRowPerBookmarkWithItsPage()
        Dim pdf = PagesPdf("toarray", 3)
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.CreateBookmarksFromArray(New Object(,) {{"A", 1, 1, 30, 500}, {"A.1", 2, 2, 30, 500}, {"B", 1, 3, 30, 500}})
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Dim arr As Object = Nothing
        Maker().BookmarksToArray(pdf, arr)
        Assert.Equal(New String() {"A 1 0", "A.1 2 1", "B 1 2"}, Enumerable.Range(0, arr.GetLength(0)).Select(Function(r) arr(r, 0) & " " & arr(r, 1) & " " & arr(r, 2)).ToArray())
    End Sub

    <Fact>
    Public Sub NumberedHeadingsBecomeBookmarksAndADocumentWithoutSavesNoOutline()
        Dim pdf = LinesPdf("outline", "1. Introduction", "Some text.", "2. Results", "More text.")
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.CreateBookmarksFromOutline(1)
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Dim names As Array = Nothing
        oDoc = Maker().OpenDocument(pdf)
        Assert.Equal(2, oDoc.GetBookmarks(names))
        oDoc.CloseDoc()
        Dim plain = LinesPdf("nooutline", "No headings here.")
        oDoc = Maker().OpenDocument(plain)
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Assert.DoesNotContain("/Outlines", File.ReadAllText(plain, Text.Encoding.GetEncoding("ISO-8859-1")))
    End Sub

    ' As Form1's FindAndOverwriteText and FindAndCommentText: the annotation lies over the found word.
    <Fact>
    Public Sub OverwriteAndCommentArePlacedAtTheFoundWords()
        Dim pdf = LinesPdf("overwrite", "Start the debugger now.")
        Dim oDoc = Maker().OpenDocument(pdf)
        Assert.Equal(1, oDoc.FindAndOverwriteText("debugger", "replace this text", 1, 1, False, 0, 0, Nothing, Nothing, False, 3))
        oDoc.FindAndCommentText("the debugger", "a note", 1, 1, False, GardeVel.NoteIconType.pdoNoteIconNote, Nothing, "John Doe", "Subject", 0, False, False, GardeVel.AlignType.pdoAlignLeft, GardeVel.NoteStateType.pdoNoteStateNone, True)
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Dim word = PdfWord(pdf, "debugger"), the = PdfWord(pdf, "the")
        Dim annots = Annotations(pdf)
        Assert.Equal(word.Left, annots.Single(Function(a) a.Type = UglyToad.PdfPig.Annotations.AnnotationType.FreeText).Rectangle.Left, 1)
        Assert.InRange(annots.Single(Function(a) a.Type = UglyToad.PdfPig.Annotations.AnnotationType.Text).Rectangle.Left, the.Left - 1, word.Right)
    End Sub

    ' As Form1's "Create form from template": fields go where the template's words are.
    <Fact>
    Public Sub TextCoordinatesAreThoseOfTheTemplatesWord()
        Dim pdf = OutFile("form.pdf")
        Maker().CreatePDFfromWord(pdf, Path.Combine(Samples, "form.doc"))
        Dim oDoc = Maker().OpenDocument(pdf)
        Dim coords = oDoc.GetTextCoordinates("TextBox2")
        oDoc.CloseDoc()
        Dim word = PdfWord(pdf, "TextBox2")
        Assert.Equal(word.Left, CDbl(coords(0)), 1)
        Assert.Equal(word.Top, CDbl(coords(1)), 0)
    End Sub

    Private Shared Function PdfWord(ByVal strPDF As String, ByVal strWord As String) As UglyToad.PdfPig.Core.PdfRectangle
        Using doc = UglyToad.PdfPig.PdfDocument.Open(strPDF)
            Return doc.GetPage(1).GetWords().First(Function(w) w.Text = strWord).BoundingBox
        End Using
    End Function

End Class

Public Class ViewerFieldTests

    Private Shared Function PdfSource(ByVal strPDF As String) As String
        Return File.ReadAllText(strPDF, Text.Encoding.GetEncoding("ISO-8859-1"))
    End Function

    ' As Form1's Radio Button Demo: four widgets of one group, the value on the Tomato widget.
    <Fact>
    Public Sub RadioGroupHoldsOneFieldAndItsValueChecksTheMatchingWidget()
        Dim pdf = PagesPdf("radio", 1)
        Dim oDoc = Maker().OpenDocument(pdf)
        Dim fruits As Object() = {"Lemon", "Apple", "Orange", "Tomato"}
        For i As Integer = 0 To 3
            oDoc.CreateRadioButtonField("MyField", 1, New Object() {200, 520 - 30 * i, 220, 500 - 30 * i}, fruits, GardeVel.FieldBorderType.pdoFieldBorderSolid, fruits(i), GardeVel.FieldDisplayType.pdoFieldDisplayVisible, Nothing, 2, False, False, Nothing, "", Nothing, 8, "Select a fruit", Nothing, False, 10, "", 0, 4)
        Next
        oDoc.GetField("MyField").Value = "Tomato"
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Dim raw = PdfSource(pdf)
        Assert.Single(Text.RegularExpressions.Regex.Matches(raw, "/T\s*\(MyField\)").Cast(Of Object)())
        Assert.Equal(New String() {"/Off", "/Off", "/Off", "/Tomato"}, Text.RegularExpressions.Regex.Matches(raw, "/AS\s*(/\w+)").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Groups(1).Value).ToArray())
    End Sub

    ' As Form1's Fill form fields with data: the form's own check box and radio button keep their
    ' appearance streams, and the first widget's own "on" state is the value set.
    <Fact>
    Public Sub FormsCheckBoxAndRadioKeepTheirAppearancesWhenChecked()
        Dim pdf = OutFile("filled.pdf")
        File.Copy(Path.Combine(Samples, "fields.pdf"), pdf, True)
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.GetField("form1[0].#subform[0].CheckBox1[0]").SetCheckBox(0, True)
        oDoc.GetField("form1[0].#subform[0].RadioButtonList[0]").SetCheckBox(0, True)
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Dim raw = PdfSource(pdf)
        Assert.Matches("/AP<</N<</Yes \d+ 0 R/Off \d+ 0 R>>>>", raw)
        Assert.Matches("/AP<</N<</1 \d+ 0 R/Off \d+ 0 R>>>>", raw)
        Assert.Equal(New String() {"/Yes", "/1", "/Off"}, Text.RegularExpressions.Regex.Matches(raw, "/AS(/\w+)").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Groups(1).Value).ToArray())
        Assert.Matches("/V/Yes\b", raw)
        Assert.Matches("/V/1\b", raw)
    End Sub

    ' As the Calculated Fields Demo: the second call adds a widget to the group with no value, so
    ' no widget shows on.
    <Fact>
    Public Sub RadioGroupWithoutValueShowsEveryWidgetOff()
        Dim pdf = PagesPdf("novalue", 1)
        Dim oDoc = Maker().OpenDocument(pdf)
        Dim values As Object() = {"Add", "Subtract"}
        oDoc.CreateRadioButtonField("Radio", 1, New Object() {200, 520, 220, 500}, values, GardeVel.FieldBorderType.pdoFieldBorderSolid, "Add", GardeVel.FieldDisplayType.pdoFieldDisplayVisible, Nothing, 2, False, False, Nothing, "", Nothing, 8, "", "Add", False, GardeVel.FieldTriggerType.pdoNone, "", 0, GardeVel.GlyphStyleType.pdoCircle)
        oDoc.CreateRadioButtonField("Radio", 1, New Object() {200, 490, 220, 470}, values, GardeVel.FieldBorderType.pdoFieldBorderSolid, "Subtract", GardeVel.FieldDisplayType.pdoFieldDisplayVisible, Nothing, 2, False, False, Nothing, "", Nothing, 8, "", Nothing, False, GardeVel.FieldTriggerType.pdoNone, "", 0, GardeVel.GlyphStyleType.pdoCross)
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Dim raw = PdfSource(pdf)
        Assert.Equal(New String() {"/Off", "/Off"}, Text.RegularExpressions.Regex.Matches(raw, "/AS(/\w+)").Cast(Of Text.RegularExpressions.Match)().Select(Function(m) m.Groups(1).Value).ToArray())
        Assert.DoesNotMatch("/V/", raw)
    End Sub

    ' As Form1's Create form fields (Command52): SetColor fills the caller's one-dimensional
    ' four-slot array, and the field is saved with that colour.
    <Fact>
    Public Sub ColourSetThroughSetColorIsSavedOnTheField()
        Dim pdf = PagesPdf("setcolor", 1)
        Dim oDoc = Maker().OpenDocument(pdf)
        FormFieldTests.AddField(oDoc, "Field1", 700, "")
        Dim RGB(3) As Object
        oDoc.SetColor(GardeVel.ColorType.pdoLightGray, RGB)
        oDoc.GetField("Field1").FillColor = RGB
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Assert.Matches("/MK<<[^>]*/BG\[0.75\]", PdfSource(pdf))
    End Sub

    ' A grey colour takes one number, whatever slots the caller's array has: as a border colour
    ' and as the text colour in /DA.
    <Fact>
    Public Sub FourSlotGreyIsSavedAsOneNumber()
        Dim pdf = PagesPdf("grey", 1)
        Dim oDoc = Maker().OpenDocument(pdf)
        FormFieldTests.AddField(oDoc, "Label1", 700, "")
        Dim field = oDoc.GetField("Label1")
        field.StrokeColor = New Object() {"G", 1, 0, 0}
        field.TextColor = New Object() {"G", 1, 0, 0}
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Dim raw = PdfSource(pdf)
        Assert.Matches("/BC\[1\]", raw)
        Assert.Matches("/DA\(/Helvetica 24 Tf 1 g\)", raw)
    End Sub

    ' As the Radio Button Demo: the created group's unchecked widgets paint their background and
    ' border, and each widget's on state is its export value.
    <Fact>
    Public Sub CreatedRadioWidgetsShowTheirColoursAndBorderWhenOff()
        Dim pdf = PagesPdf("radiolook", 1)
        Dim oDoc = Maker().OpenDocument(pdf)
        Dim fruits As Object() = {"Lemon", "Apple"}
        For i As Integer = 0 To 1
            oDoc.CreateRadioButtonField("MyField", 1, New Object() {200, 520 - 30 * i, 220, 500 - 30 * i}, fruits, GardeVel.FieldBorderType.pdoFieldBorderSolid, fruits(i), GardeVel.FieldDisplayType.pdoFieldDisplayVisible, Nothing, 2, False, False, Nothing, "", Nothing, 8, "Select a fruit", Nothing, False, 10, "", 0, 4)
        Next
        oDoc.GetField("MyField").FillColor = New Object() {"RGB", 0, 0.7, 1}
        oDoc.GetField("MyField").Value = "Apple"
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Dim raw = PdfSource(pdf)
        Dim looks = Text.RegularExpressions.Regex.Matches(raw, "/AP<</N<</(\w+) (\d+) 0 R/Off (\d+) 0 R>>>>").Cast(Of Text.RegularExpressions.Match)().ToList()
        Assert.Equal(New String() {"Lemon", "Apple"}, looks.Select(Function(m) m.Groups(1).Value).ToArray())
        Dim content = Function(strObject As String) Text.RegularExpressions.Regex.Match(raw, "\b" & strObject & " 0 obj.*?stream\r?\n(.*?)endstream", Text.RegularExpressions.RegexOptions.Singleline).Groups(1).Value
        Dim off = content(looks(0).Groups(3).Value)
        Assert.Contains("0 0.7 1 rg 0 0 20 20 re f", off)
        Assert.Matches("0 G 2 w [\d.]+ [\d.]+ [\d.]+ [\d.]+ re S", off)
        Assert.Contains("Tj", content(looks(1).Groups(2).Value))
    End Sub

    ' As the Calculated Fields Demo: a created field keeps its text appearance and its script.
    <Fact>
    Public Sub CreatedTextFieldIsSavedWithItsAppearanceAndCalculationScript()
        Dim pdf = PagesPdf("calculated", 1)
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.CreateTextField("Result", 1, New Object() {50, 600, 250, 560}, GardeVel.AlignType.pdoAlignRight, GardeVel.FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "", GardeVel.FieldDisplayType.pdoFieldDisplayVisible, False, False, Nothing, GardeVel.FieldLineWidthType.pdoFieldLineWidthThin, False, False, False, False, Nothing, "", New Object() {"RGB", 1, 0, 0}, GardeVel.FontType.pdoCourier, 24, "The sum", "5", GardeVel.FieldTriggerType.pdoCalculate, "event.value = 2 + 3;", GardeVel.RotationType.pdo__0)
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Dim raw = PdfSource(pdf)
        Assert.Contains("/DA(/Courier 24 Tf 1 0 0 rg)", raw)
        Assert.Matches("/DR<</Font<<[^>]*/Courier \d+ 0 R", raw)
        Assert.Matches("/BaseFont/Courier\b", raw)
        Assert.Contains("/AA<</C<</S/JavaScript/JS(event.value = 2 + 3;)>>>>", raw)
        Assert.Matches("/CO\[\d+ 0 R\]", raw)
        Assert.Contains("/TU(The sum)", raw)
        Assert.Contains("/Q 2", raw)
    End Sub

    ' As the Calculated Fields Demo's button, whose highlight mode is read back by its name.
    <Fact>
    Public Sub ButtonHighlightIsReadAsItsMode()
        Dim oDoc = Maker().OpenDocument(PagesPdf("button", 1))
        oDoc.CreateButtonField("Button1", 1, New Object() {50, 600, 150, 550}, "Calculate", GardeVel.FieldBorderType.pdoFieldBorderSolid, 50, 50, True, GardeVel.FieldDisplayType.pdoFieldDisplayVisible, Nothing, GardeVel.FieldLineWidthType.pdoFieldLineWidthMedium, False, Nothing, "", Nothing, GardeVel.FontType.pdoHelvetica, 20, "Button Field", GardeVel.FieldTriggerType.pdoMouseUp, "this.calculateNow();", GardeVel.RotationType.pdo__0)
        Dim field = oDoc.GetField("Button1")
        Assert.Equal("invert", field.Highlight)
        field.Highlight = "push"
        Assert.Equal("push", field.Highlight)
        oDoc.CloseDoc()
    End Sub

    ' As the List and Combo Box Demos: items replace the list, and export values are kept with their names.
    <Fact>
    Public Sub ListItemsAreSetReplacedAndCountedWithTheirExportValues()
        Dim pdf = PagesPdf("list", 1)
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.CreateTextField("Names", 1, New Object() {50, 700, 200, 600}, GardeVel.AlignType.pdoAlignLeft, GardeVel.FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "", GardeVel.FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, GardeVel.FieldLineWidthType.pdoFieldLineWidthThin, False, False, True, False, Nothing, "", Nothing, GardeVel.FontType.pdoHelvetica, 12, "", Nothing, GardeVel.FieldTriggerType.pdoNone, "", GardeVel.RotationType.pdo__0)
        Dim field = oDoc.GetField("Names")
        field.SetItems(New Object() {"Old"})
        field.SetItems(New Object() {"Jacobs", "Metzger"})
        Assert.Equal(2S, field.NumItems)
        oDoc.CloseDoc()
    End Sub

    ' As Form1's Text Field Demo: a page is added after the last one, of the first page's size.
    <Fact>
    Public Sub NewPageIsAddedAtTheEndOfTheDocument()
        Dim pdf = PagesPdf("newpage", 1)
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.NewPage(0)
        Assert.Equal(2, oDoc.NumPages)
        oDoc.CloseDoc()
    End Sub

    ' As Form1's "Print a PDF file": the asked pages are spooled, each page's lines on a printed page.
    <Fact>
    Public Sub PrintedDocumentSpoolsTheAskedPages()
        Dim pdf = PagesPdf("printed", 3)
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.PrintDocument(False, 2, 3, True, True, False, False, True)
        oDoc.CloseDoc()
        Dim spooled = File.ReadAllText(Path.Combine(Path.GetTempPath(), "printed.print.ps"))
        Assert.Contains("(printed page 2) show", spooled)
        Assert.DoesNotContain("(printed page 1)", spooled)
    End Sub

    ' As Form1's Excel job, which then makes links of the web addresses.
    <Fact>
    Public Sub WebAddressesBecomeLinks()
        Dim txt = OutFile("links.txt"), pdf = OutFile("links.pdf")
        File.WriteAllLines(txt, {"See www.example.com for more."})
        Maker().CreatePDFfromTextFile(pdf, txt, False)
        Maker().CreateLinksInPDF(pdf, "")
        Assert.Matches("/URI\s*\(http://www\.example\.com\)", PdfSource(pdf))
    End Sub

    ' As Form1's Command54: the stamp is painted (its form's Do) where the graphics state's fill and
    ' stroke opacity are those asked.
    <Fact>
    Public Sub FileWatermarkIsPaintedAtItsOpacity()
        Dim pdf = PagesPdf("faded", 1)
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.AddWatermarkFromFile(Path.Combine(Samples, "wmark.pdf"), 1, 1, 1, True, True, True, 1, 1, 0, 0, False, 1, False, 45, 0.25)
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Dim raw = PdfSource(pdf)
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            Dim ops = doc.GetPage(1).Operations.ToList()
            Dim paint = ops.FindLastIndex(Function(o) TypeOf o Is UglyToad.PdfPig.Graphics.Operations.InvokeNamedXObject)
            Dim setAt = ops.FindLastIndex(paint, Function(o) TypeOf o Is UglyToad.PdfPig.Graphics.Operations.SpecialGraphicsState.SetGraphicsStateParametersFromDictionary)
            Assert.DoesNotContain(ops.Skip(setAt).Take(paint - setAt), Function(o) TypeOf o Is UglyToad.PdfPig.Graphics.Operations.SpecialGraphicsState.Pop)
            Dim name = CType(ops(setAt), UglyToad.PdfPig.Graphics.Operations.SpecialGraphicsState.SetGraphicsStateParametersFromDictionary).Name.Data
            Dim number = Text.RegularExpressions.Regex.Match(raw, "/" & name & " (\d+) 0 R").Groups(1).Value
            Dim state = Text.RegularExpressions.Regex.Match(raw, "\n" & number & " 0 obj\s*<<[^>]*>>").Value
            Assert.Matches("/ca 0\.25\b", state)
            Assert.Matches("/CA 0\.25\b", state)
        End Using
    End Sub

    ' As Form1's Document Properties: IDs in hex, as the file holds them on every opening.
    <Fact>
    Public Sub IdentifiersAreHexAndStayAcrossOpenings()
        Dim pdf = PagesPdf("ids", 1)
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        oDoc = Maker().OpenDocument(pdf)
        Dim first = oDoc.PermanentID & "|" & oDoc.InstanceID
        oDoc.CloseDoc()
        oDoc = Maker().OpenDocument(pdf)
        Assert.Equal(first, oDoc.PermanentID & "|" & oDoc.InstanceID)
        Assert.Matches("^[0-9A-F]+\|[0-9A-F]+$", first)
        oDoc.CloseDoc()
    End Sub

    ' As Form1's Create FreeText Annotation (Comment3) and FindAndOverwriteText: the fill is the
    ' background, the colour, font and size those of the text, and they read back so.
    <Fact>
    Public Sub FreeTextIsSavedWithItsBackgroundTextAppearanceAndFlags()
        Dim pdf = PagesPdf("freetext", 1)
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.CreateFreeTextAnnot(1, New Object() {100, 700, 200, 600}, "replace this text", Nothing, "", "", "Comment3", True, True, GardeVel.AlignType.pdoAlignLeft, Nothing, GardeVel.FontType.pdoTimesRoman, 8, 5, GardeVel.RotationType.pdo_90)
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Dim raw = PdfSource(pdf)
        Assert.Matches("/C\s*\[1\]", raw)
        Assert.Contains("/DA(/Times-Roman 8 Tf 0 g)", raw)
        Assert.Matches("/BS\s*<</W 5>>", raw)
        Assert.Matches("/F 192\b", raw)
        oDoc = Maker().OpenDocument(pdf)
        Assert.ThrowsAny(Of Exception)(Sub() oDoc.GetFreeTextAnnotProperties("Missing", 1))
        Dim props = oDoc.GetFreeTextAnnotProperties("Comment3", 1)
        oDoc.CloseDoc()
        Assert.Equal("G 1|G 0|Times-Roman|8|5|90|True|True", String.Join(" ", CType(props.FillColor, Object())) & "|" & String.Join(" ", CType(props.StrokeColor, Object())) & "|" &
                     props.TextFont & "|" & props.TextSize & "|" & props.Width & "|" & props.Rotate & "|" & props.Locked & "|" & props.Read_Only)
    End Sub

    ' As Form1's annotation buttons: a note read back and set again keeps its place and colour.
    <Fact>
    Public Sub AnnotationReadBackKeepsRectangleAndColourWhenSetAgain()
        Dim pdf = PagesPdf("noteagain", 1)
        Dim oDoc = Maker().OpenDocument(pdf)
        oDoc.CreateTextAnnot(1, "Popup Text Annotation.", New Object() {"RGB", 1, 0, 0}, "Sample Vendor", "Message", 50, 500, GardeVel.NoteIconType.pdoNoteIconComment, "Comment1", False, False, True)
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Dim before = Text.RegularExpressions.Regex.Match(PdfSource(pdf), "/Rect\s*\[[^\]]*\]").Value
        oDoc = Maker().OpenDocument(pdf)
        Assert.ThrowsAny(Of Exception)(Sub() oDoc.GetTextAnnotProperties("Missing", 1))
        Dim props = oDoc.GetTextAnnotProperties("Comment1", 1)
        props.contents = "Edited"
        oDoc.SetTextAnnotProperties("Comment1", 1, props)
        oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
        oDoc.CloseDoc()
        Dim raw = PdfSource(pdf)
        Assert.Contains("Edited", raw)
        Assert.Contains(before, raw)
        Assert.Matches("/C\s*\[1 0 0\]", raw)
    End Sub

End Class

Public Class DataTests

    <Fact>
    Public Sub XmlFileBecomesArrayOfItsRowsWithHeadings()
        Dim arr As Object = New Object(0, 0) {}
        Assert.Equal(1S, Maker().XMLFileToArray(Path.Combine(Samples, "portfolio.xml"), arr, True))
        Assert.Equal(New Object() {"symbol", "name", "shares", "price"}, Enumerable.Range(0, 4).Select(Function(c) arr(0, c)).ToArray())
        Assert.Equal(New Object() {"CORK", "Cork Supplies", "300", "6.80"}, Enumerable.Range(0, 4).Select(Function(c) arr(3, c)).ToArray())
    End Sub

    <Fact>
    Public Sub DsnTableBecomesDelimitedTextFile()
        Dim txt = OutFile("authors.txt")
        Assert.Equal(1S, Maker().DatabaseTableToTextFile("GardeVel", "Select Author, [Year Born] From Authors Order By Au_ID", txt, "", "", True, ";", True))
        Assert.Equal(New String() {"""Author"";""Year Born""", """Jacobs, Russell"";""1950""", """Metzger, Philip W."";""1947""", """Boddie, John"";""1958"""}, File.ReadAllLines(txt))
    End Sub

    ' As Form1's "Create bookmarks from ADO" button: an ADO recordset of a Jet database becomes bookmarks.
    <Fact>
    Public Sub JetRecordsetBecomesBookmarks()
        Dim pdf = PagesPdf("adobookmarks", 4)
        Dim cn As New ADODB.Connection
        cn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(Samples, "bmarks.mdb") & ";Persist Security Info=False", "", "", -1)
        Dim rs As New ADODB.Recordset With {.Source = "Select * From Bookmarks", .ActiveConnection = cn}
        rs.Open()
        Dim arr As Object = Nothing
        Assert.Equal(1S, Maker().RecordsetToArray(rs, arr, False))
        rs.Close()
        cn.Close()
        Dim oDoc = Maker().OpenDocument(pdf)
        Assert.Equal(4, oDoc.CreateBookmarksFromArray(arr))
        Dim names As Array = Nothing
        Assert.Equal(4, oDoc.GetBookmarks(names))
        Assert.Equal(New String() {"Introduction", "Background", "Results", "Summary"}, names)
        oDoc.CloseDoc()
    End Sub

    <Fact>
    Public Sub MissingDsnReportsMinusOne()
        Assert.Equal(-1S, Maker().DatabaseTableToTextFile("NoSuchSource", "Select 1", OutFile("none.txt")))
    End Sub

End Class

Public Class NewDocumentTests

    ' Built as Form1's report button builds its first pages.
    <Fact>
    Public Sub ReportHoldsPrintedTextTableAndPageNumbersOnItsPages()
        Dim pdf = OutFile("report.pdf")
        Maker()
        Dim nd As New GardeVel.NewDocument(False, 1, 1, 1, 1)
        nd.AddPageNumber(False, GardeVel.NewDocument.PageNoAlignmentType.pdoRight, True)
        nd.Println("Print Example", GardeVel.NewDocument.TextJustifyType.pdoCenter, GardeVel.NewDocument.TextStyleType.pdoNormal, RGB(255, 0, 0), 20, "MS Sans Serif")
        nd.Print("This ", GardeVel.NewDocument.TextStyleType.pdoBold, RGB(150, 30, 100), 12, "Courier New")
        nd.Print("is text.")
        nd.NewLine()
        nd.AddPageBreak()
        Dim data(,) As Object = {{"Employee", "Age"}, {"John Stevens", 28}, {"Susan Smith", DBNull.Value}}
        nd.TwoDArrayToTable(data, GardeVel.NewDocument.TableType.pdoTableFormatGrid1, False, "Arial", 12, 0, 0, 0, True, True, True, True, True, False, False, False, True)
        nd.Save(pdf)
        nd.Close()
        Assert.ThrowsAny(Of Exception)(Sub() nd.TwoDArrayToTable(data, GardeVel.NewDocument.TableType.pdoTableFormatGrid1, False, "Arial", 12, 0, 0, 0, True, True, True, True, True, False, False, False, True))
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            Dim pages = doc.GetPages().Select(Function(p) String.Join(" ", p.GetWords().Select(Function(w) w.Text))).ToArray()
            Assert.Equal(New String() {"Page 1 Print Example This is text.", "Page 2 Employee Age John Stevens 28 Susan Smith"}, pages)
        End Using
    End Sub

    ' As the report button's chart and text-file pages: every line of the file, and the chart's title and data.
    <Fact>
    Public Sub ReportHoldsEveryLineOfTheTextFileAndTheChartsData()
        Dim pdf = OutFile("chart.pdf"), txt = OutFile("lines.txt")
        File.WriteAllLines(txt, Enumerable.Range(1, 5).Select(Function(i) "Line " & i))
        Maker()
        Dim nd As New GardeVel.NewDocument(False, 1, 1, 1, 1)
        Dim data(,) As Object = {{"", "1999", "2000"}, {"Widgets", 75323, 34902}}
        nd.AddChart(data, GardeVel.NewDocument.ChartType.pdo3DColumn, "Annual Sales", "Dollars ($)", 100, 100, 350, 200, 8, 10, False)
        nd.AddPageBreak()
        Assert.Equal(1S, nd.AddTextFile(txt, False, "Times New Roman", 12, 10, 0, 0, False, False, 0, False, False, False, False))
        nd.Save(pdf)
        nd.Close()
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            Assert.Equal(New String() {"Annual Sales 1999 2000 Widgets 75323 34902", "Line 1 Line 2 Line 3 Line 4 Line 5"}, doc.GetPages().Select(Function(p) String.Join(" ", p.GetWords().Select(Function(w) w.Text))).ToArray())
        End Using
    End Sub

    ' As Form1's form letters button: the placeholders of the database's letter are replaced as whole words.
    <Fact>
    Public Sub FormLetterFromDatabaseHasItsPlaceholdersReplaced()
        Dim pdf = OutFile("report0.pdf")
        Dim cn As New Project1.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(Samples, "Author.mdb"))
        cn.Open()
        Dim dr = New Project1.OleDb.OleDbCommand("Select A.*, B.* From Customers A, Forms B Where B.ID = 1", cn).ExecuteReader()
        dr.Read()
        Maker()
        Dim nd As New GardeVel.NewDocument(1, 1, 1, 1)
        nd.Println(dr("Body"))
        For Each name In {"Name", "Company", "Address1", "Address2", "City", "State", "Zip"}
            nd.FindAndReplace("{" & name & "}", dr(If(name = "Name", "CustName", name)), False, True)
        Next
        cn.Close()
        nd.Save(pdf)
        nd.Close()
        Assert.Contains("Dear Jane Sample, thank you for the order from Sample Supplies. It ships to 12 Main Street Suite 4, Springfield, IL 62701.", String.Join(" ", PdfText(pdf).Split({" "c, vbLf}, StringSplitOptions.RemoveEmptyEntries)))
    End Sub

End Class

Public Class ViewerWindowTests

    ' The PDF maker converts the file and opens it in the viewer, whose window the library waits for;
    ' the library takes the window's title from the path after its last backslash, as Form1 gives it.
    <Fact>
    Public Sub AnyFileBecomesPdfThroughTheViewersWindow()
        Dim pdf = OutFile("new.pdf")
        Maker().CreatePDFFromFile(Samples & "\debug.doc", pdf)
        Assert.Contains("Debug document", PdfText(pdf))
        For Each name In {"debug.v2.doc", "debug"}
            File.Copy(Path.Combine(Samples, "debug.doc"), OutFile(name), True)
            Maker().CreatePDFFromFile(Path.GetDirectoryName(pdf) & "\" & name, pdf)
            Assert.Contains("Debug document", PdfText(pdf))
        Next
    End Sub

    <Fact>
    Public Sub WebPageAtLocalAddressBecomesPdfOfItsText()
        Dim page = OutFile("page.htm"), pdf = OutFile("page.pdf")
        File.WriteAllText(page, "<html><head><title>T</title></head><body><p>Quarterly &amp; yearly figures</p></body></html>")
        Maker().CreatePDFfromWebPage(New Uri(page).AbsoluteUri, pdf)
        Assert.Contains("Quarterly & yearly figures", PdfText(pdf))
    End Sub

    <Fact>
    Public Sub CloseAcrobatClosesTheViewerLeftOpenAndThenFindsNone()
        Dim app = CreateObject("AcroExch.App"), av = CreateObject("AcroExch.AVDoc")
        av.Open(PagesPdf("leftopen", 1), "")
        Assert.True(Maker().IsAcrobatHidden())
        Assert.True(Maker().CloseAcrobat(True))
        Assert.Equal(0, app.GetNumAVDocs())
        Assert.False(Maker().CloseAcrobat(True))
    End Sub

End Class

Public Class TempPathTests

    <Fact>
    Public Sub ExistingFolderIsTakenAndUncreatableOneIsRefused()
        Dim old = Maker().TempFilePath
        Dim existing = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "gardevel-existing")).FullName
        Try
            Maker().TempFilePath = existing
            Assert.Equal(existing & "\", Maker().TempFilePath)
            Maker().TempFilePath = "/proc/no-such-folder/temp"
            Assert.Equal(existing & "\", Maker().TempFilePath)
        Finally
            Maker().TempFilePath = old
        End Try
    End Sub

End Class
