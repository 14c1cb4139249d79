' Stand-ins for the programs the library drives only through a printer: Visio
' (Visio.Application), AutoCAD (AutoCAD.Application), Access (Access.Application), the
' Crystal Reports runtime (CrystalRuntime.Application) and the PDF maker add-in for Word
' (AdobePDFMakerX.Word). Their documents here are text files. There is no printer: what they
' print is spooled as PostScript text to <temp>/<name>.print.ps. The library names the PDF
' file to the PDF printer's save dialog through its helper PDFOSEND.EXE, which is not here, so
' these jobs stop with the library's own message about it.
Imports System.IO
Imports System.Runtime.InteropServices

' A text document that prints its lines.
Public Class PrintedDocument
    Public FullName As String
    Public Printer As String = "PostScript file"

    Public Sub Print()
        PostScript.WriteText(Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(FullName) & ".print.ps"), FullName, File.ReadAllLines(FullName))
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
        If View = 0 Then PostScript.WriteText(Path.Combine(Path.GetTempPath(), ReportName & ".print.ps"), ReportName, File.ReadAllLines(App.Database))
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
    ' Opens the document for conversion; the converted PDF is named through the printer's dialog.
    Public Function LaunchDocument(ByVal strDocument As String, ByVal nOptions As Integer) As Integer
        If Not File.Exists(strDocument) Then Return 1
        Call New PrintedDocument With {.FullName = strDocument}.Print()
        Return 0
    End Function
End Class
