' Stand-in for the word processor (Word.Application): opens a text file, holds typed text and
' prints it to a PostScript file that the Distiller stand-in turns into a PDF.
Imports System.IO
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

    Public Sub PrintOut(Optional ByVal Background As Object = Nothing, Optional ByVal Outputfilename As String = "")
        PostScript.WriteText(Outputfilename, FullName, Lines)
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
