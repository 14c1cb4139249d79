' Stand-in for the ADO type library's constants: only the enums and members GardeVel names.
Namespace ADODB

    Public Enum CursorLocationEnum
        adUseClient = 3
    End Enum

    Public Enum CursorTypeEnum
        adOpenForwardOnly = 0
    End Enum

    Public Enum LockTypeEnum
        adLockReadOnly = 1
    End Enum

    Public Enum DataTypeEnum
        adChapter = 136
    End Enum

End Namespace
