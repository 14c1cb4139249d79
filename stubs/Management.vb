' Stand-in for WMI (System.Management), a Windows service that Mono lacks: only the members
' GardeVel calls. The query "Select * from Win32_Printer" lists the printers that the printer
' stand-ins serve, and a printer's SetDefaultPrinter method makes it the default printer, the one
' they print to when no printer is named.
Namespace System.Management

    Public Module Printers
        ' The PDF printer under the two names the library gives it, then a printer that prints to
        ' a PostScript file (stubs/PrinterPrograms.vb).
        Public ReadOnly Names() As String = {"Adobe PDF", "Acrobat Distiller", "PostScript file"}
        Public DefaultPrinter As String = Names(0)
    End Module

    Public Class ManagementObjectSearcher
        Private ReadOnly m_query As String
        Public Sub New(ByVal queryString As String)
            m_query = queryString
        End Sub
        Public Function [Get]() As ManagementObjectCollection
            If Not String.Equals(m_query, "Select * from Win32_Printer", StringComparison.OrdinalIgnoreCase) Then Throw New NotSupportedException("Only the Win32_Printer query is served here.")
            Dim found As New ManagementObjectCollection
            For Each name In Printers.Names
                found.Add(New ManagementObject With {.Name = name})
            Next
            Return found
        End Function
    End Class

    Public Class ManagementObjectCollection
        Inherits List(Of ManagementObject)
    End Class

    ' A printer: its properties by name ("Name") and its methods.
    Public Class ManagementObject
        Friend Name As String
        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                If propertyName <> "Name" Then Throw New NotSupportedException("Only a printer's Name is served here.")
                Return Name
            End Get
        End Property
        Public Function InvokeMethod(ByVal methodName As String, ByVal args As Object) As Object
            If methodName <> "SetDefaultPrinter" Then Throw New NotSupportedException("Only SetDefaultPrinter is served here.")
            Printers.DefaultPrinter = Name
            Return 0
        End Function
    End Class

End Namespace
