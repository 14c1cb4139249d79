''' <summary>
''' Copying this structure copies only references in the Object fields, so StrokeColor, FillColor
''' and Rect stay shared.
''' </summary>
Public Structure FreeTextAnnotType
  Dim Name As String
  Dim contents As String
  Dim Alignment As Short
  Dim StrokeColor As Object
  Dim FillColor As Object
  Dim TextFont As String
  Dim TextSize As Short
  Dim page As Short
  Dim Rect As Object
  Dim author As String
  Dim Subject As String
  Dim Width As Short
  Dim Locked As Boolean
  Dim Read_Only As Boolean
  Dim Rotate As Short

End Structure
