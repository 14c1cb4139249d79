' Stand-in for the dialogs that the printers and the viewer open (Save PDF File As, Print To
' File, Save As, Reduce File Size, Open, Password and the like). Each takes its answer from the
' helper pdfosend.exe (stubs/pdfosend), which leaves it in <temp>/pdfosend/<key>; a dialog that
' gets no answer within a few seconds fails with a message that names it.
Imports System.IO

Public Module Dialogs

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "pdfosend")

    ' The answer to the first of the dialog keys given: the caption, then the values.
    Public Function Answer(ByVal ParamArray keys() As String) As String()
        Dim until = DateTime.Now.AddSeconds(10)
        Do
            For Each key In keys
                Dim f = Path.Combine(Folder, key)
                If File.Exists(f) Then
                    Dim lines = File.ReadAllLines(f)
                    File.Delete(f)
                    Return lines
                End If
            Next
            Threading.Thread.Sleep(100)
        Loop While DateTime.Now < until
        Throw New IOException("The """ & keys(0) & """ dialog got no answer.")
    End Function

End Module
