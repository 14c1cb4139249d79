' One CreatePDF for the whole run, made as Form1_Load makes it, so a run counts as one use.
Public Module Jobs
    Public ReadOnly Samples As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "../../../../001_Project1/samples"))
    Private m_maker As GardeVel.CreatePDF

    Public Function Maker() As GardeVel.CreatePDF
        If m_maker Is Nothing Then
            Dim strTemp = Path.Combine(Path.GetTempPath(), "gardevel-tests")
            ' A fresh folder each run: Mono's MkDir reports an existing folder with another error than 75.
            If Directory.Exists(strTemp) Then Directory.Delete(strTemp, True)
            m_maker = New GardeVel.CreatePDF
            m_maker.TempFilePath = strTemp
        End If
        Return m_maker
    End Function

    Public Function OutFile(ByVal strName As String) As String
        Return Path.Combine(Maker().TempFilePath, strName)
    End Function

    Public Function PdfText(ByVal strPDF As String) As String
        Using doc = UglyToad.PdfPig.PdfDocument.Open(strPDF)
            Return String.Join(vbLf, doc.GetPages().Select(Function(p) p.Text))
        End Using
    End Function
End Module
