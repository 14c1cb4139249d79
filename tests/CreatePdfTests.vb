<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class AuthoringTests

    <Fact>
    Public Sub TextFileBecomesPdfHoldingItsText()
        Dim pdf = OutFile("file.pdf")
        Maker().CreatePDFfromTextFile(pdf, Path.Combine(Samples, "file.txt"), False)
        Assert.Contains("Sample text file", PdfText(pdf))
    End Sub

End Class
