' One CreatePDF for the whole run, made as Form1_Load makes it, so a run counts as one use.
Public Module Jobs
    Public ReadOnly Samples As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "../../../../001_Project1/samples"))
    Private m_maker As GardeVel.CreatePDF

    Public Function Maker() As GardeVel.CreatePDF
        If m_maker Is Nothing Then
            Dim strTemp = Path.Combine(Path.GetTempPath(), "gardevel-tests")
            ' A fresh folder each run, so no output of an earlier run is read.
            If Directory.Exists(strTemp) Then Directory.Delete(strTemp, True)
            ' The trial prompt shown while it is made is answered No, as a user who does not buy
            ' yet; the use still counts.
            Dim answer As New System.Windows.Forms.Timer With {.Interval = 300}
            AddHandler answer.Tick, Sub() System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form)().ToList().ForEach(Sub(f) f.Close())
            answer.Start()
            m_maker = New GardeVel.CreatePDF
            answer.Stop()
            m_maker.TempFilePath = strTemp
        End If
        Return m_maker
    End Function

    Public Function OutFile(ByVal strName As String) As String
        Return Path.Combine(Maker().TempFilePath, strName)
    End Function

    ' A PDF of the given pages, each holding its own "Page n" line, made through the text-file job.
    Public Function PagesPdf(ByVal strName As String, ByVal intPages As Integer) As String
        Dim txt = OutFile(strName & ".txt")
        File.WriteAllLines(txt, Enumerable.Range(1, intPages * 60).Select(Function(i) If(i Mod 60 = 1, strName & " page " & (i \ 60 + 1), "")))
        Dim pdf = OutFile(strName & ".pdf")
        Maker().CreatePDFfromTextFile(pdf, txt, False)
        Return pdf
    End Function

    Public Function PdfText(ByVal strPDF As String) As String
        Using doc = UglyToad.PdfPig.PdfDocument.Open(strPDF)
            Return String.Join(vbLf, doc.GetPages().Select(Function(p) p.Text))
        End Using
    End Function
End Module
