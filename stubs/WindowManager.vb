' Stand-in for the window manager calls FindWindow and SendMessage (user32), which Mono does not
' have, over the windows that the viewer stand-in keeps (stubs/Acrobat.vb): its main window while
' it has documents open or is shown, and one window for each open document. Captions and class
' names match without regard to case, as on Windows; 0 means no window.
Public Module WindowManager

    Public Const MainWindow As Integer = 1

    Public Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
        Dim windows As New List(Of Tuple(Of Integer, String, String))
        If AcroApp.Shown OrElse AcroApp.Docs.Count > 0 Then windows.Add(Tuple.Create(MainWindow, "AcrobatSDIWindow", AcroApp.Caption))
        For Each d In AcroApp.Docs
            windows.Add(Tuple.Create(d.Handle, "AcrobatDocument", d.Caption))
        Next
        For Each w In windows
            If (lpClassName Is Nothing OrElse String.Equals(w.Item2, lpClassName, StringComparison.OrdinalIgnoreCase)) AndAlso
               (lpWindowName Is Nothing OrElse String.Equals(w.Item3, lpWindowName, StringComparison.OrdinalIgnoreCase)) Then Return w.Item1
        Next
        Return 0
    End Function

    ' WM_CLOSE (16) or WM_DESTROY (2) to the main window closes the viewer with all its documents,
    ' to a document's window that document; other messages are not handled. Returns 0.
    Public Function SendMessage(ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Object) As Integer
        If wMsg = 16 OrElse wMsg = 2 Then
            If hWnd = MainWindow Then
                Call New AcroApp().Exit()
            Else
                Dim d = AcroApp.Docs.Find(Function(x) x.Handle = hWnd)
                If d IsNot Nothing Then d.Close(True)
            End If
        End If
        Return 0
    End Function

End Module
