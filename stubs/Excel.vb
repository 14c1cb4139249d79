' Stand-in for the spreadsheet program (Excel.Application). A workbook here is a text file:
' each line is a row of tab-separated cells, and a line "[Name]" starts the sheet of that
' name (without one the rows belong to "Sheet1"); a line "=Name A1:D20" defines a named range
' of the sheet it stands in. Ranges print to PostScript as text rows.
Imports System.IO
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

<ProgId("Excel.Application")>
Public Class ExcelApplication
    Public ReadOnly Workbooks As New ExcelWorkbooks()
    Public DisplayAlerts As Boolean
    Public Visible As Boolean
    Public ActivePrinter As String = "PostScript file"

    Public Sub Quit()
        Workbooks.Clear()
    End Sub
End Class

Public Class ExcelWorkbooks
    Inherits List(Of ExcelWorkbook)

    ' Workbooks here carry no passwords; any given is accepted.
    Public Function Open(ByVal Filename As String, Optional ByVal UpdateLinks As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing,
                         Optional ByVal Format As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal WriteResPassword As Object = Nothing) As ExcelWorkbook
        Dim book As New ExcelWorkbook With {.FullName = Filename, .Name = Path.GetFileName(Filename)}
        Dim sheet As ExcelWorksheet = Nothing
        For Each line In File.ReadAllLines(Filename)
            Dim m = Regex.Match(line, "^\[(.+)\]$")
            Dim def = Regex.Match(line, "^=(\S+)\s+(\S+)$")
            If def.Success AndAlso sheet IsNot Nothing Then
                sheet.Names(def.Groups(1).Value) = def.Groups(2).Value
                Continue For
            End If
            If m.Success OrElse sheet Is Nothing Then
                sheet = New ExcelWorksheet With {.Name = If(m.Success, m.Groups(1).Value, "Sheet1"), .Book = book}
                book.Sheets.Add(sheet)
                If m.Success Then Continue For
            End If
            sheet.Rows.Add(line.Split(ControlChars.Tab))
        Next
        Add(book)
        Return book
    End Function
End Class

Public Class ExcelWorkbook
    Public FullName As String
    Public Name As String
    Friend ReadOnly Sheets As New List(Of ExcelWorksheet)

    ' By one-based index or by name.
    Public ReadOnly Property Worksheets(ByVal Index As Object) As ExcelWorksheet
        Get
            If TypeOf Index Is String Then
                Dim found = Sheets.FirstOrDefault(Function(s) String.Equals(s.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                If found Is Nothing Then Throw New COMException("Subscript out of range", &H8002000B)
                Return found
            End If
            Return Sheets(CInt(Index) - 1)
        End Get
    End Property

    Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
    End Sub
End Class

Public Class ExcelWorksheet
    Public Name As String
    Friend Book As ExcelWorkbook
    Friend ReadOnly Rows As New List(Of String())
    Friend ReadOnly Names As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly PageSetup As New ExcelPageSetup()

    Public ReadOnly Property Cells(ByVal Row As Integer, ByVal Column As Integer) As ExcelRange
        Get
            Return New ExcelRange(Me, Row, Column, Row, Column)
        End Get
    End Property
    Public ReadOnly Property UsedRange() As ExcelRange
        Get
            Return New ExcelRange(Me, 1, 1, Rows.Count, If(Rows.Count = 0, 0, Rows.Max(Function(r) r.Length)))
        End Get
    End Property
    ' An address such as "A1:D20" or "B3", or a defined name.
    Public ReadOnly Property Range(ByVal Cell1 As String) As ExcelRange
        Get
            If Names.ContainsKey(Cell1) Then Cell1 = Names(Cell1)
            Dim m = Regex.Match(Cell1.Replace("$", ""), "^([A-Za-z]+)(\d+)(?::([A-Za-z]+)(\d+))?$")
            If Not m.Success Then Throw New COMException("Method 'Range' of object '_Worksheet' failed", &H800A03EC)
            Dim c1 = ColumnNumber(m.Groups(1).Value), r1 = CInt(m.Groups(2).Value)
            If Not m.Groups(3).Success Then Return New ExcelRange(Me, r1, c1, r1, c1)
            Return New ExcelRange(Me, r1, c1, CInt(m.Groups(4).Value), ColumnNumber(m.Groups(3).Value))
        End Get
    End Property
    Private Shared Function ColumnNumber(ByVal strLetters As String) As Integer
        For Each ch In strLetters.ToUpperInvariant()
            ColumnNumber = ColumnNumber * 26 + (AscW(ch) - AscW("A"c) + 1)
        Next
    End Function
    Friend Function CellText(ByVal Row As Integer, ByVal Column As Integer) As String
        If Row < 1 OrElse Row > Rows.Count OrElse Column < 1 OrElse Column > Rows(Row - 1).Length Then Return ""
        Return Rows(Row - 1)(Column - 1)
    End Function
End Class

Public Class ExcelPageSetup
    Public PrintGridlines As Boolean
    Public FirstPageNumber As Integer
End Class

Public Class ExcelRange
    Private ReadOnly m_sheet As ExcelWorksheet
    Private ReadOnly m_r1, m_c1, m_r2, m_c2 As Integer

    Friend Sub New(ByVal sheet As ExcelWorksheet, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer)
        m_sheet = sheet : m_r1 = r1 : m_c1 = c1 : m_r2 = r2 : m_c2 = c2
    End Sub

    ' A number reads as a Double, other text as a String, an empty cell as Nothing.
    Public ReadOnly Property Value() As Object
        Get
            Dim s = m_sheet.CellText(m_r1, m_c1)
            If s = "" Then Return Nothing
            Dim d As Double
            If Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return d
            Return s
        End Get
    End Property
    Public ReadOnly Property Text() As String
        Get
            Return m_sheet.CellText(m_r1, m_c1)
        End Get
    End Property

    ' Prints the range's rows, cells apart by two spaces, to the file PrToFilename.
    Public Sub PrintOut(Optional ByVal From As Object = Nothing, Optional ByVal [To] As Object = Nothing, Optional ByVal Copies As Object = Nothing, Optional ByVal Preview As Object = Nothing,
                        Optional ByVal ActivePrinter As Object = Nothing, Optional ByVal PrintToFile As Object = Nothing, Optional ByVal Collate As Object = Nothing, Optional ByVal PrToFilename As String = "")
        Dim lines As New List(Of String)
        For r As Integer = m_r1 To m_r2
            lines.Add(String.Join("  ", Enumerable.Range(m_c1, Math.Max(m_c2 - m_c1 + 1, 0)).Select(Function(c) m_sheet.CellText(r, c))).TrimEnd())
        Next
        PostScript.WriteText(PrToFilename, m_sheet.Book.Name & " - " & m_sheet.Name, lines)
    End Sub
End Class
