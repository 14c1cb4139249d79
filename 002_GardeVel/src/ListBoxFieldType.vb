''' <summary>
''' Fields that are never set keep their defaults: Nothing for strings and objects, 0 for numbers
''' including Display, and False for flags.
''' </summary>
Public Structure ListBoxFieldType
  Dim Name As  String
  Dim Rect As Object
  'Specifies the border style for a field, which can be one of the following: // dpdfmcBorderStyleSolid - A solid border // dpdfmcBorderStyleDashed  - A dashed border //dpdfmcBorderStyleInset - A beveled border // dpdfmcBorderStyleUnderline - An underlined border // dpdfmcBorderStyleBeveled - A beveled border
  Dim BorderStyle As Short
  Dim CommitOnSelChange As Boolean
  Dim DefaultValue As String
  Dim Display As Short 'Specifies the visibility of a field. One of: 0 - Visible 1 - Hidden 2 - Print (only) 3 - NoView (not displayed safer)
  Dim FillColor As Object 'Specifies the fill color of the background of a field.
  Dim MultipleSelection As Boolean 'Specifies whether that allows multiple item selection.
  Dim LineWidth As Short 'Specifies the thickness of the border of a field.
  Dim Read_Only As Boolean 'Specifies whether a field is read-only
  Dim Required As Boolean 'Specifies whether a field is required
  Dim StrokeColor As Object 'Specifies the border color of a field.
  Dim SubmitName As String 'Specifies the submit name of a field.Specifies the URL in the common gateway interface (CGI) form to which the form is to be submitted.
  Dim TextColor As Object 'Specifies the color of the text in a field.
  Dim TextFont As String 'Specifies the text font for the appearance string. This property is used
  Dim TextSize As Short 'Specifies the text size for the appearance string.
  Dim UserName As String 'Specifies a user-friendly name for a field.
  ''' <summary>
  ''' Value, Rect and the colour fields are Object, so copies of this structure share whatever those
  ''' fields refer to.
  ''' </summary>
  Dim Value As Object 'Retrieves or specifies the values of a field.
  Dim Rotation As Short
End Structure
