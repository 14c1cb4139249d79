''' <summary>
''' Copies are by value, but copies share the objects behind Rect and the colours. Unset strings are
''' Nothing.
''' </summary>
Public Structure ButtonFieldType
    Dim Name As String
    Dim Rect As Object
    Dim BorderStyle As Short
    Dim ButtonAlignX As Short
    Dim ButtonAlignY As Short
    Dim ButtonFitBounds As Boolean
    Dim Display As Short
    Dim FillColor As Object
    Dim LineWidth As Short
    Dim Read_Only As Boolean
    Dim StrokeColor As Object
    Dim SubmitName As String
    Dim TextColor As Object
    Dim TextFont As String
    Dim TextSize As Short
    Dim UserName As String
    Dim Rotation As Short
End Structure
