' Stand-in for the library's helper pdfosend.exe, which is not part of this source. The library
' starts it as "pdfosend.exe key~caption~value~...~" to answer the dialog that its next printer
' or viewer step opens. Here it leaves the answer, the caption and then each value on a line of
' its own, in the file <temp>/pdfosend/<key>, where the dialogs of the stand-ins
' (stubs/Dialogs.vb) take it.
Module PdfoSend
    Sub Main()
        Dim parts = Command().Split("~"c)
        Dim folder = Path.Combine(Path.GetTempPath(), "pdfosend")
        Directory.CreateDirectory(folder)
        Dim target = Path.Combine(folder, parts(0).Trim().ToLowerInvariant())
        ' Written under another name first, so a dialog never reads half an answer.
        Dim written = target & "." & Guid.NewGuid().ToString("N")
        File.WriteAllLines(written, parts.Skip(1).Take(parts.Length - 2))
        If File.Exists(target) Then File.Delete(target)
        File.Move(written, target)
    End Sub
End Module
