' Stand-ins for the programs the library drives only through a printer: Visio
' (Visio.Application), AutoCAD (AutoCAD.Application), Access (Access.Application), the
' Crystal Reports runtime (CrystalRuntime.Application) and the PDF maker add-in for Word
' (AdobePDFMakerX.Word). Their documents here are text files. Printing to the PDF printer (the
' names the library gives it, "Adobe PDF" or "Acrobat Distiller"; it is the default printer
' until SetDefaultPrinter, in stubs/Management.vb, names another) opens its "Save PDF File As" dialog and writes the answered PDF through the
' Distiller stand-in; any other printer prints to file, and its "Print To File" dialog names the
' PostScript file. The dialogs take their answers from the helper pdfosend.exe (stubs/Dialogs.vb).
Imports System.IO
Imports System.Linq
Imports System.Runtime.InteropServices

' A text document that prints its lines.
Public Class PrintedDocument
    Public FullName As String
    Public Printer As String = ""

    Public Sub Print()
        Spool(Printer, FullName, File.ReadAllLines(FullName))
    End Sub

    Friend Shared Sub Spool(ByVal strPrinter As String, ByVal strTitle As String, ByVal lines As IList(Of String))
        If strPrinter = "" Then strPrinter = System.Management.Printers.DefaultPrinter
        If strPrinter = "Adobe PDF" OrElse strPrinter = "Acrobat Distiller" Then
            PdfDistiller.TextToPDF(Dialogs.Answer("save pdf file as")(1), strTitle, lines)
        Else
            PostScript.WriteText(Dialogs.Answer("print to file")(1), strTitle, lines)
        End If
    End Sub

    Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
    End Sub
End Class

Public Class PrintedDocuments(Of T As {PrintedDocument, New})
    Inherits List(Of T)

    Public Function Open(ByVal FileName As String, Optional ByVal [ReadOnly] As Object = Nothing) As T
        If Not File.Exists(FileName) Then Throw New FileNotFoundException("File not found.", FileName)
        Dim doc As New T With {.FullName = FileName}
        Add(doc)
        Return doc
    End Function
End Class

<ProgId("Visio.Application")>
Public Class VisioApplication
    Public ReadOnly Documents As New PrintedDocuments(Of PrintedDocument)()
    Public Visible As Boolean
    Public Sub Quit()
        Documents.Clear()
    End Sub
End Class

<ProgId("AutoCAD.Application")>
Public Class AcadApplication
    Public ReadOnly Documents As New PrintedDocuments(Of AcadDocument)()
    Public ReadOnly Property Application() As AcadApplication
        Get
            Return Me
        End Get
    End Property
    Public Sub Quit()
        Documents.Clear()
    End Sub
End Class

' A drawing; each layout name plots the whole drawing.
Public Class AcadDocument
    Inherits PrintedDocument
    Public ActiveLayout As Object
    Public ReadOnly Property Layouts(ByVal Index As Object) As Object
        Get
            Return CStr(Index)
        End Get
    End Property
    Public ReadOnly Property Plot() As AcadDocument
        Get
            Return Me
        End Get
    End Property
    Public Function PlotToDevice(Optional ByVal plotConfig As Object = Nothing) As Boolean
        If plotConfig IsNot Nothing Then Printer = CStr(plotConfig)
        Print()
        Return True
    End Function
End Class

<ProgId("Access.Application")>
Public Class AccessApplication
    Friend Database As String
    Public Printer As Object
    Public ReadOnly DoCmd As New AccessDoCmd With {.App = Me}
    Public ReadOnly Property Printers(ByVal Index As Object) As Object
        Get
            Return CStr(Index)
        End Get
    End Property
    Public Sub OpenCurrentDatabase(ByVal filepath As String, Optional ByVal Exclusive As Boolean = False, Optional ByVal bstrPassword As String = "")
        If Not File.Exists(filepath) Then Throw New FileNotFoundException("File not found.", filepath)
        Database = filepath
    End Sub
    Public Sub CloseCurrentDatabase()
        Database = Nothing
    End Sub
    Public Sub Quit(Optional ByVal Option1 As Object = Nothing)
        Database = Nothing
    End Sub
End Class

' Opening a report in print view (0) prints the database text under the report's name.
Public Class AccessDoCmd
    Friend App As AccessApplication
    Public Sub OpenReport(ByVal ReportName As String, Optional ByVal View As Integer = 0, Optional ByVal FilterName As Object = Nothing,
                          Optional ByVal WhereCondition As Object = Nothing, Optional ByVal WindowMode As Object = Nothing)
        If View = 0 Then PrintedDocument.Spool(CStr(App.Printer), ReportName, File.ReadAllLines(App.Database))
    End Sub
    Public Sub Close(Optional ByVal ObjectType As Object = Nothing, Optional ByVal ObjectName As Object = Nothing, Optional ByVal Save As Object = Nothing)
    End Sub
End Class

<ProgId("CrystalRuntime.Application")>
Public Class CrystalApplication
    Public Function OpenReport(ByVal pFileName As String, Optional ByVal OpenMethod As Object = Nothing) As CrystalReport
        If Not File.Exists(pFileName) Then Throw New FileNotFoundException("File not found.", pFileName)
        Return New CrystalReport With {.FullName = pFileName}
    End Function
    Public Function CanClose() As Boolean
        Return True
    End Function
End Class

Public Class CrystalReport
    Inherits PrintedDocument
    Public Sub SelectPrinter(ByVal pDriverName As String, ByVal pPrinterName As String, ByVal pPortName As String)
        Printer = pPrinterName
    End Sub
    Public Sub PrintOut(Optional ByVal promptUser As Object = Nothing, Optional ByVal numberOfCopy As Object = Nothing, Optional ByVal collated As Object = Nothing,
                        Optional ByVal startPageN As Object = Nothing, Optional ByVal stopPageN As Object = Nothing)
        Print()
    End Sub
End Class

<ProgId("AdobePDFMakerX.Word")>
Public Class PDFMakerWord
    ' Converts the Word document (its printed lines, as the Word stand-in prints them, distilled
    ' to <temp>/pdfmaker/<name>.pdf) and opens the result in the viewer as its active document.
    Public Function LaunchDocument(ByVal strDocument As String, ByVal nOptions As Integer) As Integer
        If Not File.Exists(strDocument) Then Return 1
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "pdfmaker")).FullName
        Dim name = Path.GetFileNameWithoutExtension(strDocument.Split("/"c, "\"c).Last())
        Dim pdf = Path.Combine(folder, name & ".pdf")
        PdfDistiller.TextToPDF(pdf, strDocument, New WordApplication().Documents.Open(strDocument).Lines)
        Return If(New AcroAVDoc().Open(pdf, ""), 0, 1)
    End Function
End Class
