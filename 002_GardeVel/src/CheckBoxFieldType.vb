''' <summary>
''' Copies share the objects behind Rect, ExportValues, Value and the colours. Unset strings are
''' Nothing.
''' </summary>
Public Structure CheckBoxFieldType
    Dim Name As String
    Dim Rect As Object
    Dim BorderStyle As Short
    Dim ExportValues As Object
    Dim DefaultValue As String
    Dim Display As Short
    Dim FillColor As Object
    Dim LineWidth As Short
    Dim Read_Only As Boolean
    Dim Required As Boolean
    Dim StrokeColor As Object
    Dim SubmitName As String
    Dim TextColor As Object
    Dim TextSize As Short
    Dim UserName As String
    Dim Value As Object
    Dim Rotation As Short
    Dim Style As String
End Structure
