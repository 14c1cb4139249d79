' Appends content to the Word document held in m_objDoc through late-bound automation calls, which
' Option Strict Off lets compile without Word type information. Println adds one formatted
' paragraph per call, and AddPageNumber puts page numbers in the first section's header or footer.
' The table routines reduce their source to a shape the shared table builders take: a recordset
' becomes one tab-delimited string for AddTextTable, and a delimited file becomes a
' two-dimensional array for AddTwoDArrayTable. AddTextFile reads a file into a one-dimensional
' array for AddOneDArray. Every routine relies on m_objDoc already referring to a document, and
' the functions report status as a Short, with 1 meaning success and negative values failure.
Option Strict Off
Option Explicit On

Partial Public Class NewDocument


#Region "Variables"

	' document object

	'paragraph object
#End Region


#Region "Text"

    ''' <summary>
    ''' Appends strText as a new paragraph at the end of the document, styled with the given
    ''' alignment, color, size and text style, and leaves the shared oPara pointing at that
    ''' paragraph; the overload below does the same and also sets a font name.
    ''' </summary>
    Public Sub Println(strText As String, intTextJustify As TextJustifyType, intTextStyle As TextStyleType, intColor As Integer, intSize As Integer)
        ' Any failing automation call is skipped silently and the following steps still run, so a
        ' bad argument or a missing document never reaches the caller as an error.
        On Error Resume Next

        ' intTextJustify - pick one from below
        '--------------------------------
        'pdoLeft				0	Left Justify text
        'pdoCenter				1	Center text
        'pdoRight				2	Right Justify text

        ' intColor - if the number is > 16777215 then the color is ignored
        '----------------------------------

        ' ensure the Justification settings are within range
        If intTextJustify < 0 OrElse intTextJustify > 2 Then intTextJustify = TextJustifyType.pdoLeft

        ' all text is now added as a paragraph object (oPara) to a new line in the document
        oPara = m_objDoc.Content.Paragraphs.Add
        ' The text goes in before any formatting, so the range used by the font calls below covers
        ' strText.
        oPara.Range.Text = strText
        ' The enum value is passed straight to Word, where 0, 1 and 2 give left, center and right
        ' alignment; the range check above forces anything else to left.
        oPara.Alignment = intTextJustify

        ' firstly set the color
        If intColor > -1 And intColor < 16777216 Then
            ' Only 0 to 16777215 is applied; for example 255 sets the color, while -1 or 16777216
            ' leaves the paragraph's current color.
            oPara.Range.Font.Color = intColor
        End If

        ' secondly check for a size being passed in the > 0 then use it
        ' if not use 12 to differentiate from standard text
        If intSize > 0 Then
            oPara.Range.Font.Size = intSize
        Else
            ' A size of 0 or less, such as a 0 passed to mean "default", becomes 12 points.
            oPara.Range.Font.Size = 12
        End If

        ' set the text style as not all combinations are available then it
        ' is best to use the seperate routine at the end - SetParaTextStyle
        SetParaTextStyle(oPara, intTextStyle)

        ' ensure that the spacing after is set to 0 or else you can end up with
        ' .5 blank lines if you have a string of println statements one after the other
        oPara.Format.SpaceAfter = 0

        ' add line break
        oPara.Range.InsertParagraphAfter()

        ' clear the paragraph object held in the variable
        oPara.Reset()
        oPara.Format.Reset()

        ' clear the paragraph font so you don't have to do it before every print
        ' statement - makes life easier
        oPara.Range.Font.Reset()
    End Sub

    ''' <summary>
    ''' Same steps as the overload above, with strFont applied as the font name before color and
    ''' size when it holds more than blanks.
    ''' </summary>
    Public Sub Println(strText As String, intTextJustify As TextJustifyType, intTextStyle As TextStyleType, intColor As Integer, intSize As Integer, strFont As String)
        ' As above, errors are ignored so each later formatting step still runs.
        On Error Resume Next

        ' intTextJustify - pick one from below
        '--------------------------------
        'pdoLeft				0	Left Justify text
        'pdoCenter				1	Center text
        'pdoRight				2	Right Justify text

        ' intColor - if the number is > 16777215 then the color is ignored
        '----------------------------------

        ' ensure the Justification settings are within range, default to left
        If intTextJustify < 0 OrElse intTextJustify > 2 Then intTextJustify = TextJustifyType.pdoLeft

        ' all text is now added as a paragraph object (oPara) to a new line in the document
        oPara = m_objDoc.Content.Paragraphs.Add
        oPara.Range.Text = strText
        oPara.Alignment = intTextJustify

        ' the font name is entered as it appears in MS Word excluding any suffixes e.g. Italic
        ' times new roman will be entered as a font name not times new roman italic which does
        ' not exist
        If Trim(strFont) <> "" Then
            ' Skipped when strFont is empty or only spaces, so the paragraph keeps the font it
            ' already had.
            oPara.Range.Font.Name = strFont
        End If

        ' firstly set the color
        If intColor > -1 AndAlso intColor < 16777216 Then
            ' Same range rule as the first overload: 0 to 16777215 is applied, and anything else
            ' leaves the color as it is.
            oPara.Range.Font.Color = intColor
        End If

        ' secondly check for a size being passed in the > 0 then use it if not use 12 to 
        ' differentiate from the default standard text size
        If intSize > 0 Then
            oPara.Range.Font.Size = intSize
        Else
            ' Non-positive sizes fall back to 12 points, matching the first overload.
            oPara.Range.Font.Size = 12
        End If

        ' set the text style as not all combinations are available then it
        '  is best to use the seperate routine at the end - SetParaTextStyle
        SetParaTextStyle(oPara, intTextStyle)

        ' ensure that the spacing after is set to 0 or else you can end up with
        ' .5 blank lines if you have a string of println statements one after the other
        oPara.Format.SpaceAfter = 0

        ' add a line break
        oPara.Range.InsertParagraphAfter()

        ' clear the paragraph object held in the variable
        oPara.Reset()
        oPara.Format.Reset()

        ' clear the paragraph font so you don't have to do it before every print
        ' statement - makes life easier
        oPara.Range.Font.Reset()
    End Sub
#End Region


#Region "Page Number"

    ''' <summary>
    ''' Adds a page-number field to the primary header or footer of the document's first section,
    ''' and FirstPage is passed through to decide whether the number shows on the first page. There
    ''' is no error handler here, so any automation failure goes to the caller.
    ''' </summary>
    Public Sub AddPageNumber(blnInFooter As Boolean, intPageNoAlignment As PageNoAlignmentType, blnFirstPage As Boolean)

        ' Page number alignment can either be
        '------------------------------------
        'pdoLeft				0	On Left
        'pdoInside				1	Inside
        'pdoCenter				2	Center
        'pdoOutside				3	Outside
        'pdoRight				4	On Right

        ' ensure that the pageno alignment is within range otherwise set it to
        ' the default value of right
        If intPageNoAlignment < 0 OrElse intPageNoAlignment > 4 Then
            ' Out-of-range values such as -1 or 5 fall back to right alignment instead of reaching
            ' Word.
            intPageNoAlignment = PageNoAlignmentType.pdoRight
        End If

        ' Place the page number in either the footer or the header
        If blnInFooter = True Then
            With m_objDoc.Sections(1)
                ' Index 1 selects the primary footer, and only section 1 is addressed here.
                .Footers(1).PageNumbers.Add(PageNumberAlignment:=intPageNoAlignment, FirstPage:=blnFirstPage)
            End With
        Else
            With m_objDoc.Sections(1)
                ' Same call against the primary header of section 1 when blnInFooter is False.
                .Headers(1).PageNumbers.Add(PageNumberAlignment:=intPageNoAlignment, FirstPage:=blnFirstPage)
            End With
        End If
    End Sub

	'Add adorecordset table
	Function AddADORecordsetTable(ByVal objRecd As Object, Optional ByVal blnIncludeHeadings As Boolean = False, Optional ByVal lngTableType As TableType = TableType.pdoTableFormatProfessional, Optional ByVal blnBold As Boolean = False, Optional ByVal strFont As String = "Times New Roman", Optional ByVal intSize As Integer = 12, Optional ByVal intSpaceAfter As Integer = 10, Optional ByVal lngParagraphAlign As ParagraphAlignType = ParagraphAlignType.pdoAlignParagraphLeft, Optional ByVal intColumnWidth As Integer = 0, Optional ByVal blnBorders As Boolean = False, Optional ByVal blnShading As Boolean = False, Optional ByVal blnFont As Boolean = False, Optional ByVal blnColor As Boolean = False, Optional ByVal blnHeadingRows As Boolean = False, Optional ByVal blnLastRow As Boolean = False, Optional ByVal blnFirstColumn As Boolean = False, Optional ByVal blnLastColumn As Boolean = False, Optional ByVal blnAutoFit As Boolean = False) As Short
		'********************************************************************************************************
		'Purpose:   This routine addes a adodb recordset to the current document in Microsoft Word.
		'Inputs:    objRecd       - ADO Recordset Object.
		'           IncludeHeadings   - Set to True to include the fieldnames in the table.
		'           lngTableType     - Sets the format of the table as either Grid, Simple or Professional.
		'           strFont      - The name of any font that is resident in Word.
		'           intSize       - The Font size required.
		'           intSpaceAfter    - The size of the space required after the text object.
		'           lngParagraphAlign  - Horizontal alignment of the text within the paragraph specified as Left, Right or Centered.
		'               pdoAlignParagraphLeft
		'               pdoAlignParagraphCenter
		'               pdoAlignParagraphRight
		'           intColumnWidth   - Set the column width off the text in 8ths of an inch. Defualt = 0
		'           blnBorders     - Set whether or not to display the table borders. Defualt = False
		'           blnShading     - Set whether or not to apply shading to the table.  Defualt = False
		'           blnFont      - Set whether or not to apply the font to the table. Defualt = False
		'           blnColor      - Set whether or not to apply the color to the table. Defualt = False
		'           blnHeadingRows  - Set whether or not to apply special formatting to the table heading. Defualt = False
		'           blnLastRow    - Set whether or not to apply special formatting to the last row of the table. Defualt = False
		'           blnFirstColumn  - Set whether or not to apply special formatting to the first column of the table. Defualt = False
		'           blnLastColumn   - Set whether or not to apply special formatting to the last column of the table. Defualt = False
		'           blnAutofit    - Automatically fit the table to the contents of the table.
		'                 Only applies to tables of type  pdoTableFormatClassic1 
		'                 and pdoTableFormatClassic3 Default = false
		'Returns:   1 on success, -1 if the table could not be added, -2 on error.
		'Calls:     AddTextTable - Creates and formats a table in the opened word document.
		'********************************************************************************************************
		Dim lngErrorCode As Short
		' Loop index over field positions, running from 0 to lngNumFields.
		Dim intcounter As Short
		' Holds the last field index, one less than the field count, not the count itself.
		Dim lngNumFields As Short
		Dim strFullString As String
		Dim strHeadings As String
		
		On Error GoTo Errorhandler
		
		' GetString reads from the current record onward, so the cursor is moved to the start to
		' include every row.
		objRecd.MoveFirst()
		' Format 2 with -1 rows turns all remaining records into one string with fields separated
		' by tabs, and leaves the cursor at the end of the recordset.
		strFullString = objRecd.GetString(2, -1, vbTab)
		If blnIncludeHeadings = True Then
			lngNumFields = objRecd.Fields.Count - 1
			strHeadings = ""
			For intcounter = 0 To lngNumFields
                ' Each field name is followed by a tab except the last, which ends the heading row
                ' with CR LF; for fields ID and Name this gives "ID", tab, "Name", CR LF.
                strHeadings &= objRecd(intcounter).Name & IIf(intcounter = lngNumFields, vbCrLf, vbTab)
            Next intcounter
			' The heading row is placed in front of the data so it becomes the first row of the
			' table.
			strFullString = strHeadings & strFullString
		End If
		' The whole table is built by AddTextTable from the delimited string; only its return code
		' is checked here.
		lngErrorCode = AddTextTable(strFullString, lngTableType, blnBold, strFont, intSize, intSpaceAfter, lngParagraphAlign, intColumnWidth, blnBorders, blnShading, blnFont, blnColor, blnHeadingRows, blnLastRow, blnFirstColumn, blnLastColumn, blnAutoFit)
		' Any result other than 1 from AddTextTable is reported as -1, whatever the failure was.
		If lngErrorCode <> 1 Then
			AddADORecordsetTable = -1
			Exit Function
		End If
		' Rewinds the recordset that GetString left at its end, so the caller can read it again
		' from the first record.
		objRecd.MoveFirst()
		AddADORecordsetTable = 1
		Exit Function
		
' Errors raised by the recordset or by AddTextTable land here; the cursor is rewound and -2 is
' returned.
Errorhandler: 
		If Not (objRecd.BOF And objRecd.EOF) Then objRecd.MoveFirst()
		AddADORecordsetTable = -2
	End Function

#End Region


    ' This file opens a text file with any lineends appears in a word document
    ' as a line break
    Public Function AddTextFile(strTextFile As String, Optional blnBold As Boolean = False, Optional strFont As String = "Times New Roman", Optional intSize As Integer = 12, Optional intSpaceAfter As Integer = 10, Optional lngParagraphAlign As ParagraphAlignType = ParagraphAlignType.pdoAlignParagraphLeft, Optional lngColor As ColorType = ColorType.pdoTransparent, Optional blnItalic As Boolean = False, Optional blnUnderline As Boolean = False, Optional lngAnimation As AnimationType = AnimationType.pdoAnimationNone, Optional blnEmboss As Boolean = False, Optional blnEngrave As Boolean = False, Optional blnShadow As Boolean = False, Optional blnStrikeThrough As Boolean = False) As Short

        'Parameters
        'strTextFile    - String, location and file name of text file to read.
        'Bold           - Boolean's accepted
        'Font           - Font name as defined in MS Word
        'Size           - Integer from 0-99 (more size than needed)
        'SpaceAfter     - Integer from 0-99 (more size than needed)
        'Returns
        '1 if the file was added, -1 otherwise
        Dim varArray As Object

        ' Errors raised by either helper are turned into a -1 return rather than passed to the
        ' caller.
        On Error GoTo ErrorHandler

        ' convert the text file into a one dimensional array
        ' each line in the file is an element in the array
        AddTextFile = TextFileToOneDArray(strTextFile, varArray)
        If AddTextFile <> 1 Then
            AddTextFile = -1
            Exit Function
        End If

        ' write the array out to the word document as a series of single lines of text
        AddTextFile = AddOneDArray(varArray, blnBold, strFont, intSize, intSpaceAfter, lngParagraphAlign, lngColor, blnItalic, blnUnderline, lngAnimation, blnEmboss, blnEngrave, blnShadow, blnStrikeThrough)
        AddTextFile = 1
        Exit Function

ErrorHandler:

        ' Reached only when one of the helpers raises an error.
        AddTextFile = -1
    End Function

    ' This file opens a text file and loops through the contents until an end of file character
    ' found. Embedded character returns cause the program to start a new line.
    Public Function TextFileToOneDArray(strTextFile As String, ByRef varArray As Object) As Short
        ' File number for the open text file, taken from FreeFile.
        Dim i As Short
        ' Next free index in varArray, which is also the number of lines read so far.
        Dim r As Integer

        ' open the file then keep looping for a line and
        ' assign it into the array until the eof character
        ' is found
        On Error Resume Next
        ' FreeFile gives a file number not already in use, so other open files are not disturbed.
        i = FreeFile()
        FileOpen(i, strTextFile, OpenMode.Input)
        ' Resume Next is on only around the open, so a missing or unreadable file is reported as
        ' -1 instead of going to the handler.
        If Err().Number <> 0 Then
            TextFileToOneDArray = -1
            Exit Function
        End If
        ' From here any read failure goes to the handler, which closes the file and returns -2.
        On Error GoTo ErrorHandler
        ' An empty file skips the loop, leaving varArray as it was passed and still returning 1.
        Do While Not EOF(i)
            ' The parameter is reused as the line buffer; it is passed by value, so the caller's
            ' path is unchanged.
            strTextFile = LineInput(i)
            ' The array grows by one element per line and keeps the lines already stored, so a
            ' three-line file ends with indexes 0 to 2.
            ReDim Preserve varArray(r)
            varArray(r) = strTextFile
            r = r + 1
        Loop
        FileClose(i)
        TextFileToOneDArray = 1
        Exit Function

ErrorHandler:
        ' Closes the file opened above so the number is released before the -2 return.
        FileClose(i)
        TextFileToOneDArray = -2
    End Function

    ' This routine allows comma delimited text files to be added to a MSWord document.
    '********************************************************************************************************
    'Purpose:   This function takes a comma delimited text file and adds the contents
    '           into a MS Word document using the AddTwoDArrayTable Function
    'Inputs:    strTextFile       - String, Location and file name of text file to read
    '           strDelimiter       - String, the text file delimiter text e.g. Comma, Tab, Space etc
    '           blnRemoveQuotes    - Boolean, To remove speech marks from string start and end
    '           lngTableType      - Sets the format of the table as either Grid, Simple or Professional.
    '           blnBold         - Boolean, Is the text Bold
    '           strFont         - String, The font name as stored in Word
    '           intSize         - Integer, The font size
    '           intSpaceAfter     - Integer - Size of space used after the embedded paragraph
    '           lngParagraphAlign   - Horizontal alignment of the text within the paragraph specified as Left, Right or Centered.
    '               pdoAlignParagraphLeft
    '               pdoAlignParagraphCenter
    '               pdoAlignParagraphRight
    '           intColumnWidth    - Set the column width off the text in 8ths of an inch. Defualt = 0
    '           blnBorders      - Set whether or not to display the table borders. Defualt = False
    '           blnShading      - Set whether or not to apply shading to the table.  Defualt = False
    '           blnFont       - Set whether or not to apply the font to the table. Defualt = False
    '           blnColor       - Set whether or not to apply the color to the table. Defualt = False
    '           blnHeadingRows   - Set whether or not to apply special formatting to the table heading. Defualt = False
    '           blnLastRow     - Set whether or not to apply special formatting to the last row of the table. Defualt = False
    '           blnFirstColumn   - Set whether or not to apply special formatting to the first column of the table. Defualt = False
    '           blnLastColumn    - Set whether or not to apply special formatting to the last column of the table. Defualt = False
    '           blnAutofit     - Automatically fit the table to the contents of the table.
    '                   Only applies to tables of type  pdoTableFormatClassic1 
    '                   and pdoTableFormatClassic3 Default = false
    'Returns:   1 on success, -1 if the file could not be opened, -2 otherwise
    'Calls:     AddTwoDArrayTable
    Public Function AddTextFileTable(strTextFile As String, Optional strDelimiter As String = "", Optional blnRemoveQuotes As Boolean = False, Optional lngTableType As TableType = TableType.pdoTableFormatProfessional, Optional blnBold As Boolean = False, Optional strFont As String = "Times New Roman", Optional intSize As Integer = 12, Optional intSpaceAfter As Integer = 10, Optional lngParagraphAlign As ParagraphAlignType = ParagraphAlignType.pdoAlignParagraphLeft, Optional intColumnWidth As Integer = 0, Optional blnBorders As Boolean = False, Optional blnShading As Boolean = False, Optional blnFont As Boolean = False, Optional blnColor As Boolean = False, Optional blnHeadingRows As Boolean = False, Optional blnLastRow As Boolean = False, Optional blnFirstColumn As Boolean = False, Optional blnLastColumn As Boolean = False, Optional blnAutoFit As Boolean = False) As Short
        ' Return value of AddTwoDArrayTable; only 1 counts as success.
        Dim lngErrorCode As Short
        Dim intFile As Short
        Dim strTest As String
        Dim strTextChar As String
        Dim strTextLine As String
        ' Number of delimiters seen so far in the current line; in the second pass it is the
        ' column index for the next field.
        Dim intCols As Short
        ' Largest delimiter count of any line, which becomes the upper bound of the array's second
        ' dimension.
        Dim intMaxCols As Short
        Dim intRow As Integer

        ' As in TextFileToOneDArray, errors are ignored only around the open, so a failed open
        ' returns -1.
        On Error Resume Next
        intFile = FreeFile()
        FileOpen(intFile, strTextFile, OpenMode.Input)
        If Err().Number <> 0 Then
            AddTextFileTable = -1
            Exit Function
        End If

        ' the default delimiter is a comma
        If Len(strDelimiter) = 0 Then
            ' An empty delimiter argument means comma-separated input.
            strDelimiter = ","
        End If

        On Error GoTo ErrorHandler

        ' How to calculate the maximum number of columns in the table
        Dim i As Integer

        ' Indexed as (row, column) and filled in the second pass below.
        Dim varFileDetails(,) As Object
        ' Collects the characters of the current field until a delimiter is reached; it starts out
        ' Nothing, which VB concatenation treats as an empty string.
        Dim strTemp As String
        intRow = 0
        intMaxCols = 0
        ' The first pass only measures the file, counting lines and the largest number of
        ' delimiters on any line so the array can be sized once.
        Do While Not EOF(intFile)
            strTextLine = LineInput(intFile)

            ' counts the number of columns in the row
            ' if greater than the max value the resets the max value
            intCols = 0
            'start first and compare and increment at 0
            For i = 1 To Len(strTextLine)
                strTextChar = Mid(strTextLine, i, 1)
                If strTextChar = strDelimiter Then
                    intCols = intCols + 1
                End If
            Next i
            ' For example, lines "a,b" and "c,d,e" give counts 1 and 2, so intMaxCols ends at 2.
            If intCols > intMaxCols Then
                intMaxCols = intCols
            End If
            intRow = intRow + 1
        Loop
        ' The file is closed so the second pass can start again at the first line; the array is
        ' then sized with rows 0 to intRow - 1 and columns 0 to intMaxCols, so the two lines above
        ' give a 2 by 3 array.
        FileClose(intFile)

        ' prepare the array to be input into to the table creation progarm
        ReDim varFileDetails(intRow - 1, intMaxCols)

        ' add the text to the array
        FileOpen(intFile, strTextFile, OpenMode.Input)
        ' The same file number is reused for the second pass, which fills the array field by
        ' field.
        intRow = 0
        Do While Not EOF(intFile)
            strTextLine = LineInput(intFile)

            ' A trailing delimiter is added when missing so the last field is flushed by the loop
            ' below; "a,b" becomes "a,b," while "a,b," is left as it is.
            If Right(strTextLine, 1) <> strDelimiter Then
                strTextLine = strTextLine & strDelimiter
            End If
            intCols = 0
            'start first and compare and increment at 0
            For i = 1 To Len(strTextLine)
                strTextChar = Mid(strTextLine, i, 1)
                ' A delimiter ends the field built up in strTemp, which is stored at the current
                ' column and then cleared for the next field.
                If strTextChar = strDelimiter Then

                    ' cleanup the string before entering into the array
                    strTest = strTemp
                    If blnRemoveQuotes = True Then
                        ' With blnRemoveQuotes set, only a field that both starts and ends with a
                        ' double quote is trimmed, so "x" becomes x while a field with only a
                        ' leading quote stays as it is.
                        If Left(strTest, 1) = Chr(34) And Right(strTest, 1) = Chr(34) Then
                            strTest = Mid(strTest, 2, Len(strTest) - 2)
                        End If
                    End If
                    ' Lines with fewer fields than intMaxCols + 1 leave their remaining cells
                    ' unset.
                    varFileDetails(intRow, intCols) = strTest
                    strTest = ""
                    intCols = intCols + 1
                    strTemp = ""
                Else
                    ' Any character other than the delimiter is added to the current field.
                    strTemp = strTemp & strTextChar
                End If
            Next i
            ' strTemp is empty here because every line now ends with a delimiter, so no text
            ' carries over into the next row.
            intRow = intRow + 1
        Loop
        FileClose(intFile)

        strTemp = Nothing

        ' assign the 2D array object to be inputed into the universal table
        ' creation function
        lngErrorCode = AddTwoDArrayTable(varFileDetails, lngTableType, blnBold, strFont, intSize, intSpaceAfter, lngParagraphAlign, intColumnWidth, blnBorders, blnShading, blnFont, blnColor, blnHeadingRows, blnLastRow, blnFirstColumn, blnLastColumn, blnAutoFit)
        ' The array is handed to AddTwoDArrayTable with every formatting option passed through,
        ' and any result other than 1 is reported as -2.
        If lngErrorCode = 1 Then
            AddTextFileTable = 1
        Else
            AddTextFileTable = -2
        End If
        Exit Function

' Read or table errors after the open land here; the file is closed and -2 is returned.
ErrorHandler:
        FileClose(intFile)
        AddTextFileTable = -2
    End Function

    ''' <summary>
    ''' Appends strText as a plain paragraph: left aligned, no style, the current colour and 12
    ''' points.
    ''' </summary>
    Public Sub Println(strText As String)
        Println(strText, TextJustifyType.pdoLeft, TextStyleType.pdoNormal, -1, 0)
    End Sub

    ''' <summary>
    ''' Writes each element of varArray as its own paragraph at the end of the document, with the
    ''' font, alignment and spacing given; lngColor is passed to Word as its colour index. Returns
    ''' 1; an error is left to the caller's handler.
    ''' </summary>
    Private Function AddOneDArray(ByVal varArray As Object, ByVal blnBold As Boolean, ByVal strFont As String, ByVal intSize As Integer, ByVal intSpaceAfter As Integer, ByVal lngParagraphAlign As ParagraphAlignType, ByVal lngColor As ColorType, ByVal blnItalic As Boolean, ByVal blnUnderline As Boolean, ByVal lngAnimation As AnimationType, ByVal blnEmboss As Boolean, ByVal blnEngrave As Boolean, ByVal blnShadow As Boolean, ByVal blnStrikeThrough As Boolean) As Short
        Dim i As Integer
        For i = LBound(varArray) To UBound(varArray)
            oPara = m_objDoc.Content.Paragraphs.Add
            oPara.Range.Text = CStr(varArray(i))
            oPara.Alignment = lngParagraphAlign
            With oPara.Range.Font
                .Name = strFont
                .Size = intSize
                .Bold = blnBold
                .Italic = blnItalic
                .Underline = IIf(blnUnderline, 1, 0)
                .ColorIndex = lngColor
                .Animation = lngAnimation
                .Emboss = blnEmboss
                .Engrave = blnEngrave
                .Shadow = blnShadow
                .StrikeThrough = blnStrikeThrough
            End With
            oPara.Format.SpaceAfter = intSpaceAfter
            oPara.Range.InsertParagraphAfter()
        Next
        AddOneDArray = 1
    End Function

    ''' <summary>
    ''' Sets bold, italic, underline and strikethrough on objRange from one TextStyleType code,
    ''' each code being its own combination; 0 or an unknown code clears all four.
    ''' </summary>
    Private Sub SetTextStyle(ByVal objRange As Object, ByVal intTextStyle As TextStyleType)
        Dim blnBold, blnItalic, blnUnderline, blnStrike As Boolean
        Select Case intTextStyle
            Case TextStyleType.pdoBold : blnBold = True
            Case TextStyleType.pdoItalic : blnItalic = True
            Case TextStyleType.pdoUnderline : blnUnderline = True
            Case TextStyleType.pdoBoldUnderline : blnBold = True : blnUnderline = True
            Case TextStyleType.pdoBoldItalic : blnBold = True : blnItalic = True
            Case TextStyleType.pdoItalicUnderline : blnItalic = True : blnUnderline = True
            Case TextStyleType.pdoBoldItalicUnderline : blnBold = True : blnItalic = True : blnUnderline = True
            Case TextStyleType.pdoStrikethrough : blnStrike = True
            Case TextStyleType.pdoStrikethroughBold : blnStrike = True : blnBold = True
            Case TextStyleType.pdoStrikethroughBoldItalic : blnStrike = True : blnBold = True : blnItalic = True
        End Select
        objRange.Font.Bold = blnBold
        objRange.Font.Italic = blnItalic
        objRange.Font.Underline = IIf(blnUnderline, 1, 0)
        objRange.Font.StrikeThrough = blnStrike
    End Sub

    ''' <summary>
    ''' Applies SetTextStyle to the whole range of the paragraph objPara.
    ''' </summary>
    Private Sub SetParaTextStyle(ByVal objPara As Object, ByVal intTextStyle As TextStyleType)
        SetTextStyle(objPara.Range, intTextStyle)
    End Sub

End Class
