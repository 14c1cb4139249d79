' Stand-in for COM activation, which Mono does not have: Interaction.CreateObject and
' Type.GetTypeFromProgID throw here. The library's unqualified CreateObject and
' Marshal.ReleaseComObject calls bind to these global members first.
Imports System.Reflection
Imports System.Runtime.InteropServices

Public Module ComActivation

    ' Makes the loaded class whose ProgId attribute or full name is strProgId.
    Public Function CreateObject(ByVal strProgId As String, Optional ByVal strServerName As String = "") As Object
        For Each asm As Assembly In AppDomain.CurrentDomain.GetAssemblies()
            Dim types() As Type
            Try
                types = asm.GetTypes()
            Catch ex As ReflectionTypeLoadException
                Continue For
            End Try
            For Each t As Type In types
                Dim attr As ProgIdAttribute = CType(Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute)), ProgIdAttribute)
                If (attr IsNot Nothing AndAlso String.Equals(attr.Value, strProgId, StringComparison.OrdinalIgnoreCase)) OrElse String.Equals(t.FullName, strProgId, StringComparison.OrdinalIgnoreCase) Then
                    Return Activator.CreateInstance(t)
                End If
            Next
        Next
        Throw New Exception("Cannot create ActiveX component.")
    End Function

End Module

' Objects made above are plain managed objects; only real COM objects are handed on.
Public NotInheritable Class Marshal
    Public Shared Function ReleaseComObject(ByVal o As Object) As Integer
        If o IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(o) Then Return System.Runtime.InteropServices.Marshal.ReleaseComObject(o)
        Return 0
    End Function
End Class
