Imports GardeVel
Namespace Global.Common
    ''' <summary>
    ''' A module holds a single copy of these fields for the whole program, and each is Nothing
    ''' until assigned.
    ''' </summary>
    Module Globals
        Public Value1 As String
        Public Value2 As String
        Public Value3 As String
    End Module
End Namespace
