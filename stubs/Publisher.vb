' Stand-in for the desktop publishing program (Publisher.Application). A publication here is a
' text file; printing writes its lines to a PostScript file.
Imports System.IO
Imports System.Runtime.InteropServices

<ProgId("Publisher.Application")>
Public Class PublisherApplication
    Public ActiveDocument As PublisherDocument

    Public Function Open(ByVal Filename As String, ParamArray args() As Object) As PublisherDocument
        ActiveDocument = New PublisherDocument With {.FullName = Filename, .Lines = File.ReadAllLines(Filename)}
        Return ActiveDocument
    End Function

    Public Sub Quit()
        ActiveDocument = Nothing
    End Sub
End Class

Public Class PublisherDocument
    Public FullName As String
    Friend Lines As String()
    Public ActivePrinter As String = "PostScript file"

    Public Sub PrintOut(Optional ByVal From As Object = Nothing, Optional ByVal [To] As Object = Nothing, Optional ByVal PrintToFile As String = "")
        PostScript.WriteText(PrintToFile, FullName, Lines)
    End Sub

    Public Sub Close()
    End Sub
End Class
