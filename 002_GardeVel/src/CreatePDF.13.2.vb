Imports GardeVel.ModuleCreatePDF
Imports GardeVel.CreatePDFReg
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Drawing.Printing
Imports System.Security.AccessControl
Imports CrystalDecisions.Crystalreports.Engine
Imports CrystalDecisions.Shared
Imports Protection

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Compares one row from data1 with one from data2. sortKeys is a flat list of pairs: a column
    ''' index, then its direction. The first column whose values differ decides, giving -1, 0 or 1.
    ''' With keys (2, d, 5, d), column 5 is read only when column 2 is equal.
    ''' </summary>
    Private Function CompareRows(ByRef row1 As Short, ByRef data1 As Object, ByRef row2 As Short, _
                                 ByRef data2 As Object, ByRef sortKeys As Object) As Short
        Dim keyIndex As Short
        Dim result As Short
        Dim lastIndex As Short
        Dim firstIndex As Short

        result = 0
        firstIndex = LBound(sortKeys)
        lastIndex = UBound(sortKeys)
        ' Step 2 skips the direction entries, so every column entry must be followed by its
        ' direction.
        For keyIndex = firstIndex To lastIndex Step 2
            If data1(row1, sortKeys(keyIndex)) < data2(row2, sortKeys(keyIndex)) Then
                result = -1
                Exit For
            ElseIf data1(row1, sortKeys(keyIndex)) > data2(row2, sortKeys(keyIndex)) Then
                result = 1
                Exit For
            End If
        Next

        ' Exit For leaves keyIndex on the deciding key, so keyIndex + 1 is that key's direction.
        ' When all keys are equal, the direction is never read.
        If Not result = 0 Then
            ' Matching this direction value flips the sign for the deciding key only.
            If CStr(sortKeys(keyIndex + 1)) = BduSX.TextCodec.DecodeBase64Unicode("ZABlAGMA") Then
                result = -result
            End If
        End If

        CompareRows = result

    End Function

    ''' <summary>
    ''' Returns 0 when every pair passes, 1 when reading the array fails, 2 for a column outside
    ''' lowColumn to highColumn, and 3 for a missing or unrecognised direction.
    ''' </summary>
    Private Function ValidateSortKeys(ByRef lowColumn As Short, ByRef highColumn As Short, _
                                      ByRef sortKeys As Object) As Short

        ' Failing reads set Err instead of throwing, and the checks below turn that into a return
        ' code.
        On Error Resume Next

        Dim keyIndex As Short
        Dim column As Short
        Dim direction As String

        For keyIndex = LBound(sortKeys) To UBound(sortKeys) Step 2
            column = 1
            If Err.Number Then ValidateSortKeys = 1 : Err.Clear() : Exit Function

            If (column > highColumn) Or (column < lowColumn) Then ValidateSortKeys = 2 : Err.Clear() : Exit Function

            direction = CStr(sortKeys(keyIndex + 1))
            ' And binds tighter than Or, so this reads as: an error, or neither accepted direction
            ' value.
            If Not Err.Number = 0 Or Not direction = BduSX.TextCodec.DecodeBase64Unicode("YQBzAGMA") And _
              Not direction = BduSX.TextCodec.DecodeBase64Unicode("ZABlAGMA") Then ValidateSortKeys = 3 : Err.Clear() : Exit Function
        Next

        ValidateSortKeys = 0

    End Function



End Class
