' Stand-in for the word processor (Word.Application). A document is its text: paragraphs end
' with a carriage return, a page break is a form feed, and tables are rows of tab-separated
' cells. Documents open from and save to plain text files and print to a PostScript file that
' the Distiller stand-in turns into a PDF; fonts, pictures and layout are not kept.
Imports System.IO
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Text

<ProgId("Word.Application")>
Public Class WordApplication
    Public ReadOnly Documents As New WordDocuments()
    Public DisplayAlerts As Integer
    Public Visible As Boolean
    Public ActivePrinter As String = "PostScript file"

    Public Function InchesToPoints(ByVal Inches As Single) As Single
        Return Inches * 72
    End Function

    Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing)
        Documents.Clear()
    End Sub
End Class

Public Class WordDocuments
    Inherits List(Of WordDocument)

    ' Documents here carry no passwords; any given is accepted.
    Public Function Open(ByVal FileName As Object, Optional ByVal ConfirmConversions As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing,
                         Optional ByVal AddToRecentFiles As Object = Nothing, Optional ByVal PasswordDocument As Object = Nothing,
                         Optional ByVal PasswordTemplate As Object = Nothing, Optional ByVal Revert As Object = Nothing,
                         Optional ByVal WritePasswordDocument As Object = Nothing) As WordDocument
        Dim doc As New WordDocument(CStr(FileName))
        doc.Text.Append(String.Join(vbCr, File.ReadAllLines(CStr(FileName))))
        MyBase.Add(doc)
        Return doc
    End Function

    Public Shadows Function Add(Optional ByVal Template As Object = Nothing, Optional ByVal NewTemplate As Object = Nothing) As WordDocument
        Dim doc As New WordDocument("Document" & (Count + 1))
        MyBase.Add(doc)
        Return doc
    End Function
End Class

Public Class WordDocument
    Public FullName As String
    Friend ReadOnly Text As New StringBuilder()
    Friend PageNumbers As WordPageNumbers
    Public ReadOnly PageSetup As New WordPageSetup()
    Public ReadOnly Shapes As New WordShapes()

    Public Sub New(ByVal strName As String)
        FullName = strName
    End Sub

    Public ReadOnly Property Content() As WordRange
        Get
            Return New WordRange(Me, 0)
        End Get
    End Property
    ' Only "\EndOfDoc", the empty place at the end of the text, is kept.
    Public ReadOnly Property Bookmarks(ByVal Index As Object) As WordBookmark
        Get
            Return New WordBookmark With {.Range = New WordRange(Me, Text.Length)}
        End Get
    End Property
    Public ReadOnly Property Sections(ByVal Index As Integer) As WordSection
        Get
            Return New WordSection With {.Doc = Me}
        End Get
    End Property

    ' The printed lines, 60 to a page, a page break filling its page; with page numbers one of
    ' the 60 lines of each page holds "Page n".
    Public ReadOnly Property Lines() As List(Of String)
        Get
            Dim perPage = PostScript.LinesPerPage - If(PageNumbers Is Nothing, 0, 1)
            Dim pages As New List(Of List(Of String)) From {New List(Of String)}
            Dim body = Text.ToString()
            If body.EndsWith(vbCr) Then body = body.Substring(0, body.Length - 1)
            For Each para In body.Split(ControlChars.Cr)
                Dim parts = para.Split(ChrW(12))
                For i As Integer = 0 To parts.Length - 1
                    If i > 0 Then pages.Add(New List(Of String))
                    If i = 0 OrElse parts(i) <> "" Then
                        If pages.Last().Count = perPage Then pages.Add(New List(Of String))
                        pages.Last().Add(parts(i))
                    End If
                Next
            Next
            Dim result As New List(Of String)
            For n As Integer = 1 To pages.Count
                Dim page = pages(n - 1)
                If PageNumbers IsNot Nothing Then
                    Dim number = If(n = 1 AndAlso Not PageNumbers.FirstPage, "", "Page " & n)
                    If PageNumbers.InFooter Then
                        Do While page.Count < perPage : page.Add("") : Loop
                        page.Add(number)
                    Else
                        page.Insert(0, number)
                    End If
                End If
                If n < pages.Count Then
                    Do While page.Count < PostScript.LinesPerPage : page.Add("") : Loop
                End If
                result.AddRange(page)
            Next
            Return result
        End Get
    End Property

    Public Sub SaveAs(ByVal FileName As String, ParamArray args() As Object)
        FullName = FileName
        File.WriteAllText(FileName, Text.ToString().Replace(vbCr, vbCrLf))
    End Sub

    ' Range 4 with Pages such as "2", "1-3" or "1, 3, 6" prints those pages.
    Public Sub PrintOut(Optional ByVal Background As Object = Nothing, Optional ByVal Outputfilename As String = "", Optional ByVal Range As Integer = 0,
                        Optional ByVal Pages As String = "", Optional ByVal PrintToFile As Object = Nothing)
        Dim printed As IList(Of String) = Lines
        If Range = 4 AndAlso Pages <> "" Then
            Dim all = printed
            printed = New List(Of String)
            For Each part In Pages.Split(","c)
                Dim bounds = part.Split("-"c)
                Dim first = CInt(bounds(0)), last = CInt(bounds(bounds.Length - 1))
                printed = printed.Concat(all.Skip((first - 1) * PostScript.LinesPerPage).Take((last - first + 1) * PostScript.LinesPerPage)).ToList()
            Next
        End If
        PostScript.WriteText(Outputfilename, FullName, printed)
    End Sub

    Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
    End Sub
End Class

' The text from Start to the end of the document.
Public Class WordRange
    Private ReadOnly m_doc As WordDocument
    Private ReadOnly m_start As Integer
    Public ReadOnly Font As New WordFont()

    Friend Sub New(ByVal doc As WordDocument, ByVal start As Integer)
        m_doc = doc
        m_start = start
    End Sub

    Public Property Text() As String
        Get
            Return m_doc.Text.ToString(m_start, m_doc.Text.Length - m_start)
        End Get
        Set(ByVal value As String)
            m_doc.Text.Length = m_start
            m_doc.Text.Append(value.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr))
        End Set
    End Property
    Public ReadOnly Property Paragraphs() As WordParagraphs
        Get
            Return New WordParagraphs With {.Doc = m_doc}
        End Get
    End Property
    Public ReadOnly Property Find() As WordFind
        Get
            Return New WordFind With {.Doc = m_doc}
        End Get
    End Property

    Public Sub InsertAfter(ByVal Text As String)
        m_doc.Text.Append(Text)
    End Sub
    Public Sub InsertParagraphAfter()
        m_doc.Text.Append(vbCr)
    End Sub
    ' Type 7 is a page break; other breaks end the line.
    Public Sub InsertBreak(Optional ByVal Type As Integer = 7)
        m_doc.Text.Append(If(Type = 7, ChrW(12), vbCr))
    End Sub
    ' The cells stay apart by two spaces on each printed row.
    Public Sub ConvertToTable(Optional ByVal Separator As Object = Nothing, Optional ByVal NumRows As Object = Nothing, Optional ByVal NumColumns As Object = Nothing,
                              Optional ByVal InitialColumnWidth As Object = Nothing, Optional ByVal Format As Object = Nothing, Optional ByVal ApplyBorders As Object = Nothing,
                              Optional ByVal ApplyShading As Object = Nothing, Optional ByVal ApplyFont As Object = Nothing, Optional ByVal ApplyColor As Object = Nothing,
                              Optional ByVal ApplyHeadingRows As Object = Nothing, Optional ByVal ApplyLastRow As Object = Nothing, Optional ByVal ApplyFirstColumn As Object = Nothing,
                              Optional ByVal ApplyLastColumn As Object = Nothing, Optional ByVal AutoFit As Object = Nothing)
        Dim table = Text.Replace(vbTab, "  ")
        Text = table
    End Sub
End Class

Public Class WordParagraphs
    Friend Doc As WordDocument
    ' A new paragraph at the end of the document.
    Public Function Add(Optional ByVal Range As Object = Nothing) As WordParagraph
        Return New WordParagraph With {.Range = New WordRange(Doc, Doc.Text.Length)}
    End Function
End Class

Public Class WordParagraph
    Public Range As WordRange
    Public Alignment As Integer
    Public ReadOnly Format As New WordParagraphFormat()
    Public Sub Reset()
    End Sub
End Class

Public Class WordParagraphFormat
    Public SpaceAfter As Single
    Public Sub Reset()
    End Sub
End Class

Public Class WordBookmark
    Public Range As WordRange
End Class

Public Class WordFont
    Public Name As String
    Public Size As Single
    Public Bold As Integer
    Public Italic As Integer
    Public Underline As Integer
    Public StrikeThrough As Integer
    Public Color As Integer
    Public ColorIndex As Integer
    Public Animation As Integer
    Public Emboss As Integer
    Public Engrave As Integer
    Public Shadow As Integer
    Public Sub Reset()
        Name = Nothing : Size = 0 : Bold = 0 : Italic = 0 : Underline = 0 : StrikeThrough = 0 : Color = 0
    End Sub
End Class

' Find and replace over the whole document; Replace 2 replaces every match, 1 the first.
Public Class WordFind
    Friend Doc As WordDocument
    Public Text As String
    Public ReadOnly Replacement As New WordReplacement()
    Public Sub ClearFormatting()
    End Sub
    Public Function Execute(Optional ByVal FindText As Object = Nothing, Optional ByVal MatchCase As Boolean = False, Optional ByVal MatchWholeWord As Boolean = False,
                            Optional ByVal ReplaceWith As Object = Nothing, Optional ByVal Replace As Integer = 0) As Boolean
        Dim what = If(FindText Is Nothing, Text, CStr(FindText))
        Dim [with] = If(ReplaceWith Is Nothing, Replacement.Text, CStr(ReplaceWith))
        ' A whole word has no word character just before or after it.
        Dim pattern = If(MatchWholeWord, "(?<!\w)" & RegularExpressions.Regex.Escape(what) & "(?!\w)", RegularExpressions.Regex.Escape(what))
        Dim re As New RegularExpressions.Regex(pattern, If(MatchCase, RegularExpressions.RegexOptions.None, RegularExpressions.RegexOptions.IgnoreCase))
        Dim body = Doc.Text.ToString()
        If Not re.IsMatch(body) Then Return False
        If Replace > 0 Then
            body = re.Replace(body, [with].Replace("$", "$$"), If(Replace = 2, -1, 1))
            Doc.Text.Clear().Append(body)
        End If
        Return True
    End Function
End Class

Public Class WordReplacement
    Public Text As String = ""
    Public Sub ClearFormatting()
    End Sub
End Class

Public Class WordPageSetup
    Public PaperSize As Integer
    Public Orientation As Integer
    Public TopMargin, BottomMargin, LeftMargin, RightMargin, HeaderDistance, FooterDistance As Single
End Class

' Pictures are placed on the page, which is not kept; each is counted. An embedded object is made
' by its program's class (ProgId ClassType) and anchored to the given range.
Public Class WordShapes
    Public Count As Integer
    Public Function AddOLEObject(Optional ByVal ClassType As String = "", Optional ByVal FileName As Object = Nothing, Optional ByVal LinkToFile As Object = Nothing,
                                 Optional ByVal DisplayAsIcon As Object = Nothing, Optional ByVal IconFileName As Object = Nothing, Optional ByVal IconIndex As Object = Nothing,
                                 Optional ByVal IconLabel As Object = Nothing, Optional ByVal Left As Object = Nothing, Optional ByVal Top As Object = Nothing,
                                 Optional ByVal Width As Object = Nothing, Optional ByVal Height As Object = Nothing, Optional ByVal Anchor As Object = Nothing) As WordOLEShape
        Dim obj As GraphChart = CType(CreateObject(ClassType), GraphChart)
        obj.Anchor = CType(Anchor, WordRange)
        Count += 1
        Return New WordOLEShape With {.object = obj}
    End Function
    Public Function AddPicture(ByVal FileName As String, Optional ByVal LinkToFile As Object = Nothing, Optional ByVal SaveWithDocument As Object = Nothing,
                               Optional ByVal Left As Object = Nothing, Optional ByVal Top As Object = Nothing, Optional ByVal Width As Object = Nothing,
                               Optional ByVal Height As Object = Nothing, Optional ByVal Anchor As Object = Nothing) As Object
        If Not File.Exists(FileName) Then Throw New FileNotFoundException("The file could not be found.", FileName)
        Count += 1
        Return FileName
    End Function
End Class

Public Class WordSection
    Friend Doc As WordDocument
    Public ReadOnly Property Headers(ByVal Index As Integer) As WordHeaderFooter
        Get
            Return New WordHeaderFooter With {.Doc = Doc, .InFooter = False}
        End Get
    End Property
    Public ReadOnly Property Footers(ByVal Index As Integer) As WordHeaderFooter
        Get
            Return New WordHeaderFooter With {.Doc = Doc, .InFooter = True}
        End Get
    End Property
End Class

Public Class WordHeaderFooter
    Friend Doc As WordDocument
    Friend InFooter As Boolean
    Public ReadOnly Property PageNumbers() As WordPageNumbers
        Get
            Return New WordPageNumbers With {.Doc = Doc, .InFooter = InFooter}
        End Get
    End Property
End Class

Public Class WordPageNumbers
    Friend Doc As WordDocument
    Friend InFooter As Boolean
    Friend FirstPage As Boolean
    ' Numbers every page; with FirstPage False the first page has none.
    Public Function Add(Optional ByVal PageNumberAlignment As Integer = 2, Optional ByVal FirstPage As Boolean = True) As Object
        Me.FirstPage = FirstPage
        Doc.PageNumbers = Me
        Return Me
    End Function
End Class

' An embedded object; its OLEFormat is the shape itself, holding the object.
Public Class WordOLEShape
    Public [object] As Object
    Public ReadOnly Property OLEFormat() As WordOLEShape
        Get
            Return Me
        End Get
    End Property
End Class

' Stand-in for the chart program (MSGraph.Chart) embedded in a Word document: it keeps its title
' and datasheet, and when it quits types them into the document at its anchor, the title on one
' line and each datasheet row on the next ones (cells two spaces apart), as the Word stand-in
' keeps text only. Chart type, fonts and axes are taken and not drawn.
<ProgId("MSGraph.Chart")>
Public Class GraphChart
    Friend Anchor As WordRange
    Public ChartType As Integer
    Public HasTitle As Boolean
    Public ReadOnly ChartArea As New GraphPart()
    Public ReadOnly ChartTitle As New GraphPart()
    Public ReadOnly DataSheet As New GraphDataSheet()
    Private ReadOnly m_axes As New Dictionary(Of Integer, GraphPart)

    Public ReadOnly Property Application() As GraphChart
        Get
            Return Me
        End Get
    End Property
    Public ReadOnly Property Axes(ByVal Type As Integer) As GraphPart
        Get
            If Not m_axes.ContainsKey(Type) Then m_axes(Type) = New GraphPart()
            Return m_axes(Type)
        End Get
    End Property

    Public Sub Update()
    End Sub

    Public Sub Quit()
        If Anchor Is Nothing Then Return
        If HasTitle Then Anchor.InsertAfter(ChartTitle.Text & vbCr)
        For Each row In DataSheet.Rows()
            Anchor.InsertAfter(row & vbCr)
        Next
        Anchor = Nothing
    End Sub
End Class

' A chart's area, title or axis: its text, font and whether it has a title.
Public Class GraphPart
    Public Text As String
    Public HasTitle As Boolean
    Public AutoScaleFont As Boolean
    Public ReadOnly Font As New WordFont()
    Public ReadOnly Property AxisTitle() As GraphPart
        Get
            Return Me
        End Get
    End Property
    Public Property Caption() As String
        Get
            Return Text
        End Get
        Set(ByVal value As String)
            Text = value
        End Set
    End Property
End Class

' The chart's datasheet: cells by row and column, from 1.
Public Class GraphDataSheet
    Private ReadOnly m_cells As New Dictionary(Of Tuple(Of Integer, Integer), Object)

    Public ReadOnly Property Cells() As GraphDataSheet
        Get
            Return Me
        End Get
    End Property
    Default Public Property Item(ByVal Row As Integer, ByVal Column As Integer) As Object
        Get
            Return New GraphCell With {.Sheet = Me, .Row = Row, .Column = Column}
        End Get
        Set(ByVal value As Object)
            m_cells(Tuple.Create(Row, Column)) = value
        End Set
    End Property

    Public Sub Clear()
        m_cells.Clear()
    End Sub

    ' Each row from 1 to the last one used, its cells from column 1 to the last one used.
    Friend Function Rows() As IEnumerable(Of String)
        If m_cells.Count = 0 Then Return New String() {}
        Dim last = m_cells.Keys.Max(Function(k) k.Item2)
        Return Enumerable.Range(1, m_cells.Keys.Max(Function(k) k.Item1)).Select(Function(r) String.Join("  ", Enumerable.Range(1, last).Select(Function(c) If(m_cells.ContainsKey(Tuple.Create(r, c)), CStr(m_cells(Tuple.Create(r, c))), ""))))
    End Function
End Class

Public Class GraphCell
    Friend Sheet As GraphDataSheet
    Friend Row, Column As Integer
    Public WriteOnly Property Value() As Object
        Set(ByVal value As Object)
            Sheet(Row, Column) = value
        End Set
    End Property
End Class
