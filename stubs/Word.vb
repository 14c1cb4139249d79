' Stand-in for the word processor (Word.Application): opens a text file, holds typed text and
' prints it to a PostScript file that the Distiller stand-in turns into a PDF.
Imports System.IO
Imports System.Linq
Imports System.Runtime.InteropServices

<ProgId("Word.Application")>
Public Class WordApplication
    Public ReadOnly Documents As New WordDocuments()
    Public DisplayAlerts As Integer
    Public Visible As Boolean
    Public ActivePrinter As String = "PostScript file"

    Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing)
        Documents.Clear()
    End Sub
End Class

Public Class WordDocuments
    Inherits List(Of WordDocument)

    Public Function Open(ByVal FileName As Object, ParamArray args() As Object) As WordDocument
        Dim doc As New WordDocument(CStr(FileName))
        doc.Lines.AddRange(File.ReadAllLines(CStr(FileName)))
        Add(doc)
        Return doc
    End Function
End Class

Public Class WordDocument
    Public ReadOnly FullName As String
    Public ReadOnly Lines As New List(Of String)
    Public ReadOnly Content As New WordRange()

    Public Sub New(ByVal strName As String)
        FullName = strName
    End Sub

    ' Range 4 with Pages such as "2" or "1-3" prints those pages of 60 lines.
    Public Sub PrintOut(Optional ByVal Background As Object = Nothing, Optional ByVal Outputfilename As String = "", Optional ByVal Range As Integer = 0,
                        Optional ByVal Pages As String = "", Optional ByVal PrintToFile As Object = Nothing)
        Dim printed As IList(Of String) = Lines
        If Range = 4 AndAlso Pages <> "" Then
            Dim bounds = Pages.Split("-"c)
            Dim first = CInt(bounds(0)), last = CInt(bounds(bounds.Length - 1))
            printed = Lines.Skip((first - 1) * PostScript.LinesPerPage).Take((last - first + 1) * PostScript.LinesPerPage).ToList()
        End If
        PostScript.WriteText(Outputfilename, FullName, printed)
    End Sub

    Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
    End Sub
End Class

Public Class WordRange
    Public ReadOnly Font As New WordFont()
End Class

Public Class WordFont
    Public Sub Reset()
    End Sub
End Class
