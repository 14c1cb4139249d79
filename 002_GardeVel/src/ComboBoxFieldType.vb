''' <summary>
''' Copies are by value, yet share the objects behind Rect, Value and the colour fields. Unset
''' strings are Nothing.
''' </summary>
Public Structure ComboBoxFieldType
    Dim Name As String
    Dim Rect As Object
    Dim BorderStyle As Short
    Dim CommitOnSelChange As Boolean
    Dim CalcOrderIndex As Short
    Dim Editable As Boolean
    Dim DoNotSpellCheck As Boolean
    Dim DefaultValue As String
    Dim Display As Short
    Dim FillColor As Object
    Dim MultipleSelection As Boolean
    Dim LineWidth As Short
    Dim Read_Only As Boolean
    Dim Required As Boolean
    Dim StrokeColor As Object
    Dim SubmitName As String
    Dim TextColor As Object
    Dim TextFont As String
    Dim TextSize As Short
    Dim UserName As String
    Dim Value As Object
    Dim Rotation As Short
End Structure
