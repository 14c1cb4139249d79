' Stand-in for the PostScript output of the print driver: the authoring stand-ins write
' their text as a plain PostScript program, and the Distiller stand-in reads it back.
Imports System.IO
Imports System.Text

Public Module PostScript

    Public Const LinesPerPage As Integer = 60

    ' Writes the lines, LinesPerPage to a page, each as a (string) show.
    Public Sub WriteText(ByVal strPSFile As String, ByVal strTitle As String, ByVal lines As IList(Of String))
        Dim sb As New StringBuilder()
        Dim pages As Integer = Math.Max(1, CInt(Math.Ceiling(lines.Count / LinesPerPage)))
        sb.Append("%!PS-Adobe-3.0" & vbLf & "%%Title: " & strTitle & vbLf & "%%Pages: " & pages & vbLf)
        For p As Integer = 0 To pages - 1
            sb.Append("%%Page: " & (p + 1) & " " & (p + 1) & vbLf & "/Courier findfont 10 scalefont setfont" & vbLf)
            For i As Integer = p * LinesPerPage To Math.Min(lines.Count, (p + 1) * LinesPerPage) - 1
                Dim s As String = lines(i).Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")
                sb.Append("36 " & (800 - 12 * (i - p * LinesPerPage)) & " moveto (" & s & ") show" & vbLf)
            Next
            sb.Append("showpage" & vbLf)
        Next
        sb.Append("%%EOF" & vbLf)
        File.WriteAllText(strPSFile, sb.ToString(), Encoding.GetEncoding("ISO-8859-1"))
    End Sub

    ' Reads the pages of a PostScript file back as lists of the strings that it shows; a line
    ' "(file) prun" runs that file, adding its pages.
    Public Function ReadPages(ByVal strPSFile As String) As List(Of List(Of String))
        Dim pages As New List(Of List(Of String))
        For Each raw As String In File.ReadAllLines(strPSFile, Encoding.GetEncoding("ISO-8859-1"))
            If raw.StartsWith("(") AndAlso raw.EndsWith(") prun") Then
                pages.AddRange(ReadPages(raw.Substring(1, raw.Length - 7)))
                Continue For
            End If
            If raw.StartsWith("%%Page:") OrElse (pages.Count = 0 AndAlso raw.EndsWith(") show")) Then pages.Add(New List(Of String))
            Dim a As Integer = raw.IndexOf("("c)
            If a < 0 OrElse Not raw.EndsWith(") show") Then Continue For
            Dim sb As New StringBuilder()
            Dim i As Integer = a + 1
            While i < raw.Length - 6
                If raw(i) = "\"c AndAlso i + 1 < raw.Length - 6 Then i += 1
                sb.Append(raw(i))
                i += 1
            End While
            pages(pages.Count - 1).Add(sb.ToString())
        Next
        Return pages
    End Function

End Module
