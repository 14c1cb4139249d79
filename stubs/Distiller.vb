' Stand-in for the PostScript-to-PDF converter (PdfDistiller.PdfDistiller and
' PdfDistiller6): turns the PostScript written by the other stand-ins into a PDF that holds
' its text, written with PdfPig.
Imports System.IO
Imports System.Runtime.InteropServices
Imports UglyToad.PdfPig.Content
Imports UglyToad.PdfPig.Core
Imports UglyToad.PdfPig.Fonts.Standard14Fonts
Imports UglyToad.PdfPig.Writer

<ProgId("PdfDistiller.PdfDistiller")>
Public Class PdfDistiller
    Public bShowWindow As Integer
    Public bSpoolJobs As Integer

    ' Returns 1 when the PDF was written, 0 when the PostScript file is missing.
    Public Function FileToPDF(ByVal strInputPostScript As String, ByVal strOutputPDF As String, ByVal strJobOptions As String) As Short
        If Not File.Exists(strInputPostScript) Then Return 0
        Dim builder As New PdfDocumentBuilder()
        ' A distilled PDF carries the time it was made as its creation and modification dates.
        Dim made = "D:" & Date.Now.ToString("yyyyMMddHHmmsszzz", Globalization.CultureInfo.InvariantCulture).Replace(":", "'") & "'"
        builder.DocumentInformation.CreationDate = made
        builder.DocumentInformation.ModifiedDate = made
        Dim font = builder.AddStandard14Font(Standard14Font.Courier)
        For Each lines In PostScript.ReadPages(strInputPostScript)
            Dim page = builder.AddPage(PageSize.A4)
            ' PdfPig writes an empty content stream as a broken flate stream, so each page's
            ' content starts by setting the colour it draws in.
            page.ResetColor()
            For i As Integer = 0 To lines.Count - 1
                Dim s As String = New String(Array.ConvertAll(lines(i).ToCharArray(), Function(c) If(c < " "c OrElse c > "~"c, "?"c, c)))
                If s.Length > 0 Then page.AddText(s, 10, New PdfPoint(36, 800 - 12 * i), font)
            Next
        Next
        File.WriteAllBytes(strOutputPDF, builder.Build())
        Return 1
    End Function

    ' Prints the lines to a temporary PostScript file and distills it into strOutputPDF.
    Friend Shared Sub TextToPDF(ByVal strOutputPDF As String, ByVal strTitle As String, ByVal lines As IList(Of String))
        Dim ps = Path.GetTempFileName()
        PostScript.WriteText(ps, strTitle, lines)
        Call New PdfDistiller().FileToPDF(ps, strOutputPDF, "")
        File.Delete(ps)
    End Sub
End Class

<ProgId("PdfDistiller.PdfDistiller6")>
Public Class PdfDistiller6
    Inherits PdfDistiller

    Public Function FileToPDF2(ByVal strInputPostScript As String, ByVal strOutputPDF As String, ByVal strJobOptions As String, ByVal bApplySecurity As Boolean) As Short
        Return FileToPDF(strInputPostScript, strOutputPDF, strJobOptions)
    End Function
End Class
