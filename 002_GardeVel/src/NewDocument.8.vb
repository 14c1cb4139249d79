' Appends content to the end of the Word document held in m_objDoc. AddChart embeds a Microsoft
' Graph chart and fills its datasheet from a two-dimensional array. AddTextTable writes
' tab-separated text and converts it into a formatted table. AddDatabaseTable runs a query through
' ADO, turns the rows into tab-separated text and passes it to AddTextTable. The table methods
' return 1 on success and negative codes on failure, while AddChart returns nothing and stops
' silently on any error.
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Partial Public Class NewDocument

   ''' <summary>
   ''' Row 0 of the array holds the column headings and column 0 holds the row labels, with values
   ''' from index 1 onward, so element (0,0) is never read. intChart values below 1 fall back to a
   ''' line chart.
   ''' </summary>
   Public Sub AddChart(ByVal arrArray As Array, ByVal intChart As ChartType, ByVal strTitle As String, ByVal strAxisTitle As String, ByVal intLeft As Integer, ByVal intTop As Integer, ByVal intWidth As Integer, ByVal intHeight As Integer, ByVal intChartFontSize As Integer, ByVal intChartTitleFontSize As Integer, ByVal blnAutoScaleFont As Boolean)

      ' Any failure jumps straight to the release step, so the caller gets no sign that the chart
      ' was not built.
      On Error GoTo ExitProcedure

      Dim objRange As Object
      Dim objParagraph As Object
      Dim objShape As Object
      Dim objChart As Object
      Dim objData As Object

      Dim i As Integer
      Dim j As Integer

      ' The shape is anchored to the end of the document, and that position is taken before an
      ' extra empty paragraph is appended.
      objRange = m_objDoc.Bookmarks("\EndOfDoc").Range

      objParagraph = m_objDoc.Content.Paragraphs.Add

      If intChart < 1 Then intChart = ChartType.pdoLine

      ' Embeds a new Microsoft Graph object at the given position and size; OLEFormat.object then
      ' exposes its chart for automation.
      objShape = m_objDoc.Shapes.AddOLEObject(Left:=intLeft, Top:=intTop, Width:=intWidth, Height:=intHeight, ClassType:="MSGraph.Chart", DisplayAsIcon:=False, Anchor:=objRange)

      objChart = objShape.OLEFormat.object

      With objChart

         'Set size.

         .ChartArea.Font.Size = intChartFontSize

         .Application.Update()

         .ChartType = intChart

         ' The length of the trimmed title is used as a truth value, so a title made only of
         ' spaces leaves the chart untitled.
         If Len(Trim(strTitle)) Then

            .HasTitle = True
            .ChartTitle.Text = strTitle

            With .ChartTitle.Font

               .Size = intChartTitleFontSize

            End With

         End If

         If Len(Trim(strAxisTitle)) Then

            ' Axis 2 is the value axis in Graph's axis numbering.
            .Axes(2).HasTitle = True
            .Axes(2).AxisTitle.Caption = strAxisTitle

         End If

         .ChartArea.AutoScaleFont = blnAutoScaleFont

         objData = .Application.DataSheet

         ' Clearing the datasheet keeps any data already in the new Graph object from mixing with
         ' the array values.
         objData.Cells.Clear()

         ' Row labels run down column 1 from row 2, which leaves the top-left cell empty.
         For i = 1 To UBound(arrArray, 1)

            objData.Cells(i + 1, 1) = CStr(arrArray(i, 0))

         Next i

         ' Column headings run across row 1 from column 2.
         For i = 1 To UBound(arrArray, 2)

            objData.Cells(1, i + 1) = CStr(arrArray(0, i))

         Next i

         ' Each value (i, j) lands one row and one column further on. For an array with upper
         ' bounds 2 and 3, the labels fill cells (2,1) to (3,1), the headings fill (1,2) to (1,4),
         ' and the values fill (2,2) to (3,4).
         For i = 1 To UBound(arrArray, 1)

            For j = 1 To UBound(arrArray, 2)

               objData.Cells(i + 1, j + 1).Value = arrArray(i, j)

            Next j

         Next i

         objData = Nothing

         .Application.Update()
         ' The update pushes the datasheet into the embedded chart before the Graph server is
         ' closed.
         .Application.Quit()

      End With

      objChart = Nothing
      objShape = Nothing

' Reached after success and after any error; the object references are only cleared here.
ExitProcedure:

      'Release memory and return.

      If Not objChart Is Nothing Then objChart = Nothing
      If Not objShape Is Nothing Then objShape = Nothing

   End Sub

   ''' <summary>
   ''' Returns 1 on success, -1 if the connection fails to open, -2 if the query fails, -3 if
   ''' AddTextTable does not return 1, and -4 for any later run-time error. Unlike AddTextTable,
   ''' heading-row formatting is off by default.
   ''' </summary>
   Public Function AddDatabaseTable(ByVal strDSN As String, ByVal strSQL As String, Optional ByVal strUserID As String = "", Optional ByVal strPassword As String = "", Optional ByVal blnIncludeHeadings As Boolean = False, Optional ByVal lngTableType As TableType = TableType.pdoTableFormatProfessional, Optional ByVal blnBold As Boolean = False, Optional ByVal strFont As String = "Times New Roman", Optional ByVal intSize As Integer = 12, Optional ByVal intSpaceAfter As Integer = 10, Optional ByVal lngParagraphAlign As ParagraphAlignType = ParagraphAlignType.pdoAlignParagraphLeft, Optional ByVal intColumnWidth As Integer = 0, Optional ByVal blnBorders As Boolean = False, Optional ByVal blnShading As Boolean = False, Optional ByVal blnFont As Boolean = False, Optional ByVal blnColor As Boolean = False, Optional ByVal blnHeadingRows As Boolean = False, Optional ByVal blnLastRow As Boolean = False, Optional ByVal blnFirstColumn As Boolean = False, Optional ByVal blnLastColumn As Boolean = False, Optional ByVal blnAutoFit As Boolean = False) As Short

      ''Purpose - Queries the database for the results specified by the SQL statement, converts the file to
      ''   tabbed text, and adds the text as a table.
      ''Parameters - strDSN - Datasource name
      ''   strSQL - SQL statement
      ''   strUserID - Datasource userid
      ''   strPassword - Datasource password
      ''   blnIncludeHeadings - Indicates to include column headings in the table
      ''   lngTableType - Same as the AddTextTable function
      ''   blnBold - Same as the other AddTextTable function
      ''   strFont   - Same as the AddTextTable function
      ''   intSize   - Same as the AddTextTable function
      ''   intSpaceAfter   - Same as the AddTextTable function
      ''   lngParagraphAlign - Same as the AddTextTable function
      ''   intColumnWidth - Same as the AddTextTable function
      ''   blnBorders   - Same as the AddTextTable function
      ''   blnShading   - Same as the AddTextTable function
      ''   blnFont - Same as the AddTextTable function
      ''   blnColor   - Same as the AddTextTable function
      ''   blnHeadingRows - Same as the AddTextTable function
      ''   blnLastRow - Same as the AddTextTable function
      ''   blnFirstColumn - Same as the AddTextTable function
      ''   blnLastColumn - Same as the AddTextTable function
      ''   blnAutoFit - Same as the AddTextTable function
      ''Returns - return code

      On Error Resume Next

      Dim objConnection As Object
      Dim objRecordset As Object

      Dim strConnect As String
      Dim strText As String
      Dim strHeadings As String

      Dim iReturn As Short
      Dim i As Short       'Counter

      'Create the connection and recordset objects...

      objConnection = CreateObject("ADODB.Connection")

      'Open the connection...

      strConnect = "DSN=" & strDSN & ";UID=" & strUserID & ";PWD=" & strPassword & ";"
      ' The connection string is built from the data source name and credentials, and empty
      ' credentials still add blank UID and PWD entries. Under Resume Next, a failed open only
      ' sets Err, which the check below turns into -1.
      objConnection.Open(strConnect)

      'Trap errors opening the connection...

      If Err.Number Then

         AddDatabaseTable = -1
         Exit Function

      End If

      objRecordset = CreateObject("ADODB.Recordset")

      With objRecordset

         ' Uses a client-side cursor, and the query opens forward-only and read-only, which is
         ' enough for the single pass that GetString makes.
         .CursorLocation = 3
         .CacheSize = 20

         'Open the recordset...

         .Open(strSQL, objConnection, 0, 1)

      End With

      'Trap errors opening the recordset...

      If Err.Number Then

         objConnection.Close()
         objConnection = Nothing

         AddDatabaseTable = -2
         Exit Function

      End If

      ' From here on errors jump to ErrorTrap, which closes both objects and returns -4. GetString
      ' then returns every row as text, with columns separated by tabs.
      On Error GoTo ErrorTrap

      'Convert to tabbed text...

      strText = objRecordset.GetString(2, -1, vbTab)

      'Add headings if indicated and move the string into the tabbed text string...

      If blnIncludeHeadings Then

         ' iReturn is reused to hold the index of the last field, so the loop covers every column.
         iReturn = objRecordset.Fields.Count - 1
         strHeadings = ""

         For i = 0 To iReturn

            ' Names are joined by tabs and the last one ends with a line break, so fields ID and
            ' Name give ID, tab, Name, CRLF.
            strHeadings = strHeadings & objRecordset(i).Name & IIf(i = iReturn, vbCrLf, vbTab)

         Next i

         ' Putting the headings in front makes them the table's first row.
         strText = strHeadings & strText

      End If

      ' i is reused to hold AddTextTable's return code.
      i = AddTextTable(strText, lngTableType, blnBold, strFont, intSize, intSpaceAfter, lngParagraphAlign, intColumnWidth, blnBorders, blnShading, blnFont, blnColor, blnHeadingRows, blnLastRow, blnFirstColumn, blnLastColumn, blnAutoFit)
      If i <> 1 Then

         objRecordset.Close()
         objConnection.Close()

         objRecordset = Nothing
         objConnection = Nothing

         AddDatabaseTable = -3
         Exit Function

      End If

      objRecordset.Close()
      objConnection.Close()

      objRecordset = Nothing
      objConnection = Nothing

      AddDatabaseTable = 1

      Exit Function

ErrorTrap:

      ' Reached only after the recordset has opened, so both objects exist here.
      objRecordset.Close()
      objConnection.Close()

      objRecordset = Nothing
      objConnection = Nothing

      AddDatabaseTable = -4

   End Function

   ''' <summary>
   ''' Columns in strText are split on tabs and rows on paragraph breaks. Returns 1 when the table
   ''' is built and -1 if any step raises an error.
   ''' </summary>
   Public Function AddTextTable(ByVal strText As String, Optional ByVal lngTableType As TableType = TableType.pdoTableFormatProfessional, Optional ByVal blnBold As Boolean = False, Optional ByVal strFont As String = "Times New Roman", Optional ByVal intSize As Integer = 12, Optional ByVal intSpaceAfter As Integer = 10, Optional ByVal lngParagraphAlign As ParagraphAlignType = ParagraphAlignType.pdoAlignParagraphLeft, Optional ByVal intColumnWidth As Integer = 0, Optional ByVal blnBorders As Boolean = False, Optional ByVal blnShading As Boolean = False, Optional ByVal blnFont As Boolean = False, Optional ByVal blnColor As Boolean = False, Optional ByVal blnHeadingRows As Boolean = True, Optional ByVal blnLastRow As Boolean = False, Optional ByVal blnFirstColumn As Boolean = False, Optional ByVal blnLastColumn As Boolean = False, Optional ByVal blnAutoFit As Boolean = False) As Short

      On Error GoTo ErrorTrap

      Dim objRange As Object
      Dim objParagraph As Object

      ' The end-of-document range is taken before a new paragraph is added; writing strText into
      ' it places the text there and widens the range to cover it.
      objRange = m_objDoc.Bookmarks("\EndOfDoc").Range

      objParagraph = m_objDoc.Content.Paragraphs.Add

      objParagraph.Alignment = lngParagraphAlign

      With objParagraph.Format

         .SpaceAfter = 0

      End With

      With objRange

         .Text = strText

         .Font.Name = strFont
         .Font.Size = intSize
         .Font.Bold = blnBold

         With objParagraph.Format

            ' Spacing after the paragraph was zeroed above and is set to intSpaceAfter only once
            ' the text and font are in place.
            .SpaceAfter = intSpaceAfter

         End With

         ' Passes a tab as the separator and leaves the row and column counts for Word to work out
         ' from the text. The width, table format and each apply flag are forwarded in order.
         .ConvertToTable("" & vbTab, , , intColumnWidth, lngTableType, blnBorders, blnShading, blnFont, blnColor, blnHeadingRows, blnLastRow, blnFirstColumn, blnLastColumn, blnAutoFit)

      End With

      'Unselect and exit...

      objParagraph.Reset()

      ' After the table exists, the paragraph's manual alignment, spacing and font settings are
      ' cleared.
      objParagraph.Format.Reset()
      objParagraph.Range.Font.Reset()

      'Release memory and return...

      objParagraph = Nothing
      objRange = Nothing

      'Return...

      AddTextTable = 1

      Exit Function

ErrorTrap:

      objRange = Nothing

      ' objParagraph is still Nothing if the error came before the paragraph was added, so the
      ' reset runs only when it exists.
      If Not objParagraph Is Nothing Then

         objParagraph.Reset()
         objParagraph.Format.Reset()

         objParagraph.Range.Font.Reset()

         objParagraph = Nothing

      End If

      AddTextTable = -1

      Exit Function

   End Function

End Class
