' Stand-in for the presentation program (Powerpoint.Application). A presentation here is a
' text file; printing writes its lines to a PostScript file.
Imports System.IO
Imports System.Runtime.InteropServices

<ProgId("Powerpoint.Application")>
Public Class PowerPointApplication
    Public ReadOnly Presentations As New PowerPointPresentations()
    Public Visible As Integer
    Public WindowState As Integer

    Public Sub Quit()
        Presentations.Clear()
    End Sub
End Class

Public Class PowerPointPresentations
    Inherits List(Of PowerPointPresentation)

    Public Function Open(ByVal FileName As String, ParamArray args() As Object) As PowerPointPresentation
        Dim pres As New PowerPointPresentation With {.FullName = FileName, .Lines = File.ReadAllLines(FileName)}
        Add(pres)
        Return pres
    End Function
End Class

Public Class PowerPointPresentation
    Public FullName As String
    Friend Lines As String()
    Public ReadOnly PrintOptions As New PowerPointPrintOptions()

    Public Sub PrintOut(Optional ByVal From As Integer = -1, Optional ByVal [To] As Integer = -1, Optional ByVal PrintToFile As String = "", Optional ByVal Copies As Integer = 1, Optional ByVal Collate As Object = Nothing)
        PostScript.WriteText(PrintToFile, FullName, Lines)
    End Sub

    Public Sub Close()
    End Sub
End Class

Public Class PowerPointPrintOptions
    Public PrintInBackground As Integer
    Public PrintColorType As Integer
    Public ActivePrinter As String = "PostScript file"
End Class
