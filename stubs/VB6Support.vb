' Stand-in for the VB6 compatibility library's CopyArray, which is not used here: only the
' member GardeVel calls, written from its callers.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        ''' <summary>
        ''' Returns a shallow copy of SourceArray, so the caller's array and the copy can change
        ''' apart. Nothing gives Nothing.
        ''' </summary>
        Public Function CopyArray(ByVal SourceArray As Array) As Array
            If SourceArray Is Nothing Then Return Nothing
            Return CType(SourceArray.Clone(), Array)
        End Function

    End Module

End Namespace
