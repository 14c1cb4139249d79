Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports GardeVel
Partial Friend Class Form1
	Inherits System.Windows.Forms.Form
	
	Private Sub Command67_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command67.Click
		''' Replace existing text
		
        On Error Resume Next
        
        ' With errors resumed and no early exit, the reset to the default cursor at the end is
        ' always reached.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		
		Dim sPDFfile As String
		Dim sDOCfile As String
		Dim oDOCfile As GardeVel.Document
		Dim lNumInserted As Integer
		Dim avCoord As Object
		Dim startOrEnd() As Object
		Dim bClosed As Boolean
		
		' Close Acrobat before beginning operation
		bClosed = oPDFmaker.CloseAcrobat(True)
		
		'Declare document and source file paths
		sPDFfile = AppPath & "\debug.pdf"
		sDOCfile = AppPath & "\debug.doc"
		
		' Create the PDF from the Word document
		oPDFmaker.CreatePDFfromWord(sPDFfile, sDOCfile)
		If Err.Number <> 0 Then
            MsgBox(Err.Number & " : " & (Err.Description), MsgBoxStyle.Exclamation, "Error Message")
			MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
		End If
		
		
		' Two slots: index 0 holds the alignment letter and index 1 the item index, both passed to
		' FindAndOverwriteText.
		ReDim startOrEnd(1)
		
		
		' Err keeps the value set by CreatePDFfromWord, because the MsgBox calls and the ReDim do
		' not clear it. This test therefore skips opening the PDF whenever creation failed, and an
		' old debug.pdf is never edited.
		If Err.Number = 0 Then
			
			' Open the PDF
			oDOCfile = oPDFmaker.OpenDocument(sPDFfile)
			
			If oDOCfile Is Nothing Then
				MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
			Else
				
				
				'Select starting point
				startOrEnd(0) = "T" ' Align at Top (or B for Bottom,
				startOrEnd(1) = 0 ' First item in the list. (or Integer for other items)
				
				avCoord = oDOCfile.GetTextCoordinates("the debugger", 3)
				' The result is indexed only when it is an array; any other result shows nothing.
				If IsArray(avCoord) Then
					MsgBox("X=" & avCoord(0) & ", Y=" & avCoord(1), 0, "X and Y coordinates")
				End If
				
				
				
				'' 'New Word Processor Methods
				
				' Replace the text
				lNumInserted = oDOCfile.FindAndOverwriteText("debugger", "replace this text", 3, 3, False, 0, 0, Nothing, startOrEnd, False, 3)
				
				' Save the document
				oDOCfile.Save(SaveType.pdoSaveChangesOnly)
				
				' Close the document
				oDOCfile.CloseDoc()
				' Clean up and save temporary files
				oPDFmaker.GarbageCollect()
				
				'Display new PDF file
				oPDFmaker.OpenPDF(sPDFfile, 3)
			End If
		End If
		
		'Return control to the command buttons
        
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	Private Sub Command68_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command68.Click
		''' Insert a comment
		
        On Error Resume Next
        
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		
		Dim sPDFfile As String
		Dim sDOCfile As String
		Dim oDOCfile As GardeVel.Document
		Dim lNumInserted As Integer
		Dim bClosed As Boolean
		
		' Close Acrobat before beginning operation
		bClosed = oPDFmaker.CloseAcrobat(True)
		
		'Declare document and source file paths
		sPDFfile = AppPath & "\debug.pdf"
		sDOCfile = AppPath & "\debug.doc"
		
		' Create the PDF from the Word document
		oPDFmaker.CreatePDFfromWord(sPDFfile, sDOCfile)
		If Err.Number <> 0 Then
            MsgBox(Err.Number & " : " & (Err.Description), MsgBoxStyle.Exclamation, "Error Message")
			MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
		End If
		
		' Err still holds any failure from CreatePDFfromWord, so the PDF is opened only when
		' creation succeeded.
		If Err.Number = 0 Then
			
			' Open the PDF
			oDOCfile = oPDFmaker.OpenDocument(sPDFfile)
			
			If oDOCfile Is Nothing Then
				MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
			Else
				
				
				'' 'New Word Processor Methods
				
				' Insert the comment
				lNumInserted = oDOCfile.FindAndCommentText("the debugger", "replace this text", 3, 3, False, NoteIconType.pdoNoteIconNote, Nothing, "John Doe", "Subject", 0, False, False, AlignType.pdoAlignLeft, NoteStateType.pdoNoteStateNone, True)
				
				' Save the document
				oDOCfile.Save(SaveType.pdoSaveChangesOnly)
				
				' Close the document
				oDOCfile.CloseDoc()
				' Clean up and save temporary files
				oPDFmaker.GarbageCollect()
				
				'Display new PDF file
				oPDFmaker.OpenPDF(sPDFfile, 3)
			End If
		End If
		
		'Return control to the command buttons
        
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	Private Sub Command69_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command69.Click
		''' Open a Form, Fill out Fields, Save
        On Error Resume Next
		Dim oDOCfile As GardeVel.Document
		Dim sPDFfile As String
		' Close Acrobat if it is running

		oPDFmaker.CloseAcrobat()
		' The form is filled in a copy so fields.pdf stays blank. FileCopy overwrites copy.pdf, so
		' each click starts again from the empty form.
		FileSystem.FileCopy(AppPath & "\fields.pdf", AppPath & "\copy.pdf")
		
		'Declare document and source file paths
		sPDFfile = AppPath & "\copy.pdf"
		
		' Open PDF
		oDOCfile = oPDFmaker.OpenDocument(sPDFfile)
		
		If oDOCfile Is Nothing Then
			MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
		Else
			
			
			' Fill out field elements
			oDOCfile.GetField("form1[0].#subform[0].TextField1[0]").Value = "John Doe"
			' Field names are full form paths and must match exactly. With errors resumed, a name
			' that does not match leaves that field unset and the other assignments still run.
			oDOCfile.GetField("form1[0].#subform[0].TextField2[0]").Value = "27560"
			oDOCfile.GetField("form1[0].#subform[0].TextField3[0]").Value = "123 Main St"
			oDOCfile.GetField("form1[0].#subform[0].TextField4[0]").Value = "New York"
			' Gives a two-digit month and day, zero padded, and a four-digit year, joined by
			' slashes.
			oDOCfile.GetField("form1[0].#subform[0].DateTimeField1[0]").Value = Format(Now, "MM/dd/yyyy")
			oDOCfile.GetField("form1[0].#subform[0].ListBox1[0]").Value = "White"
            oDOCfile.GetField("form1[0].#subform[0].NumericField1[0]").Value = "42"
			oDOCfile.GetField("form1[0].#subform[0].State[0]").Value = "NY"
			oDOCfile.GetField("form1[0].#subform[0].email[0]").Value = "johndoe@mail.com"
            oDOCfile.GetField("form1[0].#subform[0].CheckBox1[0]").SetCheckBox(0, True)
            oDOCfile.GetField("form1[0].#subform[0].RadioButtonList[0]").SetCheckBox(0, True)
			
			
			' Save document
			oDOCfile.Save(SaveType.pdoSaveChangesOnly)
			
			' Close the document
			oDOCfile.CloseDoc()
			
			' Free block
			oPDFmaker.GarbageCollect()
			
			' Display file
			oPDFmaker.OpenPDF(sPDFfile)
		End If
		
	End Sub
	
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		''' Combining File Types
		Dim sPostScriptFiles(3) As String
        On Error Resume Next
		
        
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		' Close Acrobat if it is running
		oPDFmaker.CloseAcrobat()
		
		Dim ExcelSheetName As String
		Dim sPDFfile As String
		Dim AuthorKeyword As String
		
		'Declare final document path
		sPDFfile = AppPath & "\multiple.pdf"
		
		
		' Create PostScript from a Powerpoint file
		Dim sFilesPath As String
		sFilesPath = AppPath & "\file.ps"
		Dim sDOCfile As String
		sDOCfile = AppPath & "\file.ppt"
		
		oPDFmaker.CreatePSfromPowerPoint(sFilesPath, sDOCfile)
		' Each failed step restores the cursor and leaves the sub. PostScript files written by
		' earlier steps stay on disk and no merge is attempted.
		If Err.Number <> 0 Then
			'Return control to command buttons
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            MsgBox(Err.Number & " : " & (Err.Description), MsgBoxStyle.Exclamation, "Error")
			MsgBox("Powerpoint must be installed on this machine to use this function.", MsgBoxStyle.Information, Nothing)
			Exit Sub
		End If
		
		
		
		
		
		'create PostScript from an Excel file
		Dim sFilesPath3 As String
		sFilesPath3 = AppPath & "\sample.ps"
		Dim sDOCfile3 As String
		sDOCfile3 = AppPath & "\sample.xls"
		ExcelSheetName = "October"
		oPDFmaker.CreatePSfromExcel(sFilesPath3, sDOCfile3, 1, ExcelSheetName)
		If Err.Number <> 0 Then
			'Return control to command buttons
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            MsgBox(Err.Number & " : " & (Err.Description), MsgBoxStyle.Exclamation, "Error")
			MsgBox("Excel must be installed on this machine to use this function.", MsgBoxStyle.Information, Nothing)
			Exit Sub
		End If
		
		' Create PostScript from a Word file using selective pages
		Dim sFilesPath1 As String
		sFilesPath1 = AppPath & "\debug.ps"
		Dim sDOCfile1 As String
		sDOCfile1 = AppPath & "\debug.doc"
        Dim sPoints1 As String
		' Pages 1, 3, 6 to 8 and 10, six pages in all, go into debug.ps.
		sPoints1 = "1, 3, 6-8, 10"
		
        oPDFmaker.CreatePSfromWord(sFilesPath1, sDOCfile1, "", "", sPoints1, "")
		If Err.Number <> 0 Then
			'Return control to command buttons
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            MsgBox(Err.Number & " : " & (Err.Description), MsgBoxStyle.Exclamation, "Error")
			MsgBox("Word must be installed on this machine to use this function.", MsgBoxStyle.Information, Nothing)
			Exit Sub
		End If
		
		
        
        
        'Create PostScript file from text file
        Dim sFilesPath2 As String
		sFilesPath2 = AppPath & "\file2.ps"
		Dim sDOCfile2 As String
		sDOCfile2 = AppPath & "\file.txt"
		oPDFmaker.CreatePSfromTextFile(sFilesPath2, sDOCfile2)
		If Err.Number <> 0 Then
			'Return control to command buttons
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            MsgBox(Err.Number & " : " & (Err.Description), MsgBoxStyle.Exclamation, "Error")
			MsgBox("Word must be installed on this machine to use this function.", MsgBoxStyle.Information, Nothing)
			Exit Sub
		End If


        ' sPostScriptFiles was declared with upper bound 3, giving exactly these four slots;
        ' another source file needs a larger bound.
        sPostScriptFiles(0) = sFilesPath
        sPostScriptFiles(1) = sFilesPath3
        sPostScriptFiles(2) = sFilesPath1
        sPostScriptFiles(3) = sFilesPath2

        oPDFmaker.CreatePDFfromMultiPS(sPDFfile, sPostScriptFiles, chkSecurity.Checked)
		If Err.Number <> 0 Then
			'Return control to command buttons
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            MsgBox(Err.Number & " : " & (Err.Description), MsgBoxStyle.Exclamation, "Error")
			
            Exit Sub
        Else



            If chkSecurity.Checked Then
                AuthorKeyword = "opensezme"
            End If
            'Return control to command buttons
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            'Clean up and save temporary files
            oPDFmaker.GarbageCollect()

            'Display new PDF file
            oPDFmaker.OpenPDF(sPDFfile)
        End If
		
	End Sub
	
	Private Sub Command70_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command70.Click
		''' Add a Signature Field
        On Error Resume Next
		Dim oDOCfile As GardeVel.Document
		Dim sPDFfile As String
		
		
		' Close Acrobat if it is running
		
		oPDFmaker.CloseAcrobat()
		
		Dim sDOCfile As String
		
		'Declare document and source file paths
		
		sPDFfile = AppPath & "\blank.pdf"
		' blank.pdf is rebuilt from its source on every click, as in the other field buttons, so
		' fields added by another button on an earlier run do not carry over.
		sDOCfile = AppPath & "\blank.doc"
		
		' Create PDF from a Word file
		oPDFmaker.CreatePDFfromWord(sPDFfile, sDOCfile)
		If Err.Number <> 0 Then
            MsgBox(Err.Number & " : " & (Err.Description), MsgBoxStyle.Exclamation, "Error Message")
			MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
		End If
		
		
		If Err.Number = 0 Then
			' Open the document
			oDOCfile = oPDFmaker.OpenDocument(sPDFfile)
			
			If oDOCfile Is Nothing Then
				MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
			Else
				
				' Add a signature field
				'' 'New Form Methods
				oDOCfile.CreateSignatureField("MyField", 1, New Object(){10, 765, 270, 715}, FieldBorderType.pdoFieldBorderSolid, FieldDisplayType.pdoFieldDisplayVisible, Nothing, 2, False, False, Nothing, "", Nothing, 10, "Signature Field", "Lemon", FieldTriggerType.pdoMouseUp, "app.alert('I was clicked.', 1, 0);", 0)
				
				' Save the document
				oDOCfile.Save(SaveType.pdoSaveChangesOnly)
				
				' Close the document
				oDOCfile.CloseDoc()
				
				' Free block
				oPDFmaker.GarbageCollect()
				
				' Display the document
				oPDFmaker.OpenPDF(sPDFfile)
			End If
		End If
	End Sub
	
	Private Sub Command71_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command71.Click
		''' Add a radio button field
        On Error Resume Next
		Dim oDOCfile As GardeVel.Document
		Dim sPDFfile As String
		
		
		' Close Acrobat if it is running
		oPDFmaker.CloseAcrobat()
		
		Dim sExcelFile As String
		
		' Declare document and source file paths
		sPDFfile = AppPath & "\blank.pdf"
		sExcelFile = AppPath & "\blank.xls"
		
		
		'Create PDF from an Excel file
		oPDFmaker.CreatePDFfromExcel(sPDFfile, sExcelFile, 1, "A1:G50")
		If Err.Number <> 0 Then
            MsgBox(Err.Number & " : " & (Err.Description), MsgBoxStyle.Exclamation, "Error Message")
			MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
		End If
		
		If Err.Number = 0 Then
			
			' Open the PDF
			oDOCfile = oPDFmaker.OpenDocument(sPDFfile)
			
			If oDOCfile Is Nothing Then
				MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
			Else
				
				' Declare Field variables
				Dim rctRadio(3) As Object
				Dim iCounter As Integer
				Dim afieldobject As GardeVel.Field
				Dim lColor() As Object
				Dim lExport(3) As String

				lColor = New Object(3) {}
				' Spacing between the radio buttons; changing it moves the second, third and
				' fourth buttons but never the first.
				iCounter = 40
				
				' Create radio buttons as a group. Position and export name can be stored in arrays
				' Create radio group
				
				rctRadio(0) = 200
				rctRadio(1) = 520
				rctRadio(2) = 220
				rctRadio(3) = 500
                lExport(0) = "Lemon"
                lExport(1) = "Apple"
                lExport(2) = "Orange"
                lExport(3) = "Tomato"
				' All four calls use the name MyField, so each adds one widget to the same radio
				' group. Each rectangle is left, top, right, bottom and 20 by 20, e.g. 200, 520,
				' 220, 500.
				oDOCfile.CreateRadioButtonField("MyField", 1, rctRadio, lExport, FieldBorderType.pdoFieldBorderSolid, lExport(0), FieldDisplayType.pdoFieldDisplayVisible, Nothing, 2, False, False, Nothing, "", Nothing, 8, "Select a fruit", Nothing, False, 1, "app.alert('I was clicked.', 1, 0);", 0, 4)
				
				' Add additional radio buttons with different sizes and export names
				rctRadio(0) = 200 + iCounter
				' With iCounter at 40 the four buttons sit around the point 210, 470. The first is
				' centred at 210, 510, this one 40 right and 40 down at 250, 470, the next at 210,
				' 430 and the last at 170, 470.
				rctRadio(1) = 520 - iCounter
				rctRadio(2) = 220 + iCounter
				rctRadio(3) = 500 - iCounter
				oDOCfile.CreateRadioButtonField("MyField", 1, rctRadio, lExport, FieldBorderType.pdoFieldBorderSolid, lExport(1), FieldDisplayType.pdoFieldDisplayVisible, Nothing, 2, False, False, Nothing, "", Nothing, 8, "Select a fruit", lExport(1), False, 10, "", 0, 4)
				
				' Add additional radio buttons with different sizes and export names
				rctRadio(0) = 200
				rctRadio(1) = 520 - (2 * iCounter)
				rctRadio(2) = 220
				rctRadio(3) = 500 - (2 * iCounter)
				oDOCfile.CreateRadioButtonField("MyField", 1, rctRadio, lExport, FieldBorderType.pdoFieldBorderSolid, lExport(2), FieldDisplayType.pdoFieldDisplayVisible, Nothing, 2, False, False, Nothing, "", Nothing, 8, "Select a fruit", Nothing, False, 10, "", 0, 4)
				
				' Add additional radio buttons with different sizes and export names
				rctRadio(0) = 200 - iCounter
				rctRadio(1) = 520 - iCounter
				rctRadio(2) = 220 - iCounter
				rctRadio(3) = 500 - iCounter
				oDOCfile.CreateRadioButtonField("MyField", 1, rctRadio, lExport, FieldBorderType.pdoFieldBorderSolid, lExport(3), FieldDisplayType.pdoFieldDisplayVisible, Nothing, 2, False, False, Nothing, "", Nothing, 8, "Select a fruit", Nothing, False, 10, "", 0, 4)
				
				' Set default for the group
				afieldobject = oDOCfile.GetField("MyField")
				lColor(0) = "RGB"
				' Components run from 0 to 1, not 0 to 255; 0, 0.7, 1 is a light blue.
				lColor(1) = 0
				lColor(2) = 0.7
				lColor(3) = 1
				afieldobject.FillColor = lColor
				' Tomato is the export name passed with the fourth button, so that button starts
				' selected; the value has to match one of the names in lExport.
				afieldobject.Value = "Tomato"
				
				
				' Save document
				oDOCfile.Save(SaveType.pdoSaveChangesOnly)
				
				' Close document
				oDOCfile.CloseDoc()
				
				' Clean up and save temporary files
				oPDFmaker.GarbageCollect()
				
				' Display new PDF file
				oPDFmaker.OpenPDF(sPDFfile)
			End If
		End If
		
	End Sub
	
	Private Sub Command72_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command72.Click
		''' Add a list box field
        On Error Resume Next
        Dim oDOCfile As GardeVel.Document
        Dim sPDFfile As String, iCounter As Integer, iNum As Integer, sSql As String
        Dim oCmd As OleDb.OleDbCommand, oConn As OleDb.OleDbConnection, oRs As OleDb.OleDbDataReader, avExport() As String, iCount As Integer, iRow As Integer
		
		
		' Close Acrobat if it is running
		oPDFmaker.CloseAcrobat()
		
		Dim sExcelFile As String
		
		' Declare document and source file paths
		sPDFfile = AppPath & "\blank.pdf"
		sExcelFile = AppPath & "\blank.xls"
		
		
		'Create PDF from an Excel file
		oPDFmaker.CreatePDFfromExcel(sPDFfile, sExcelFile, 1, "A1:G50")
		If Err.Number <> 0 Then
            MsgBox(Err.Number & " : " & (Err.Description), MsgBoxStyle.Exclamation, "Error Message")
			MsgBox("Excel must be installed on this machine.", MsgBoxStyle.Information, "Message")
		End If
		
		If Err.Number = 0 Then
			' Open the PDF
			oDOCfile = oPDFmaker.OpenDocument(sPDFfile)
			
			If oDOCfile Is Nothing Then
				MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
			Else
				
				' Retrieve the export names from a table
				
				' Create connection to database
				sSql = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "\Author.mdb" & ";Persist Security Info=False"
				oConn = New OleDb.OleDbConnection(sSql)
				oConn.Open()
				sSql = "select count(*) from Authors"
				oCmd = New OleDb.OleDbCommand(sSql, oConn)
				iNum = CInt(oCmd.ExecuteScalar())
				
				' Get data values for export names
				oCmd.CommandText = "Select Author From Authors"
				oRs = oCmd.ExecuteReader()
				iCount = oRs.FieldCount - 1
                ' Sized from the row count read just above, so iNum authors fill indices 0 to iNum
                ' - 1. With an empty table the bound is -1 and the array is empty, fewer than the
                ' two export names the list box needs.
                ReDim avExport(iNum - 1)
				While oRs.Read()
                    ' Only the Author column is selected, so iCount is 0 and this runs once per
                    ' row; with more columns each one would overwrite the same slot, leaving the
                    ' last column.
                    For iCounter = 0 To iCount
                        avExport(iRow) = oRs(iCounter).ToString
                    Next
					
					
					' iRow starts at 0 as a new local and moves to the next slot once per row
					' read.
					iRow = iRow + 1
				End While
				oRs.Close()
				oConn.Close()
				oRs = Nothing
				oConn = Nothing
				
				'Create array for rectangle and fill color values
				' Declare Field variables
				Dim rctListBox() As Object
				Dim lColor() As Object
				
				
				ReDim rctListBox(3)
				ReDim lColor(3)
				
				
				'For listbox field, you must assign at least two export names to avoid error
				'Create listbox field
				rctListBox(0) = 10
				' Left, top, right, bottom: the list box is 260 wide and 200 high, from 750 down
				' to 550.
				rctListBox(1) = 750
				rctListBox(2) = 270
				rctListBox(3) = 550
				oDOCfile.CreateListBoxField("ListBox", 1, rctListBox, avExport, FieldBorderType.pdoFieldBorderSolid, True, "Twain, Mark", FieldDisplayType.pdoFieldDisplayVisible, Nothing, False, 2, False, False, Nothing, "", Nothing, 0, 24, "Click on item and press ENTER to see scrollbar", Nothing, 0, "var f = this.getField('ListBox');var s = this.getField('Label1');var a = f.currentValueIndices;s.value = f.getItemAt(a, false);", 0, Nothing)
				
				' Add a value change event for the listbox that updates a text field with the user's selection to the listbox
				Dim afieldobject1 As GardeVel.Field
				afieldobject1 = oDOCfile.GetField("ListBox")
				' The script looks up Label1 only when it runs in the viewer, so Label1 can be
				' created further down. Renaming that field breaks this script and the one passed
				' to CreateListBoxField.
				afieldobject1.SetFieldAction(2, "var s = this.getField('Label1');s.value = 'Select an author';")
				
				
				'Add new item to the list box
				afieldobject1.ClearItems()
                ' Items are cleared first so the names from the table are not listed twice after
                ' being passed to CreateListBoxField.
                afieldobject1.SetItems(avExport)
				afieldobject1.InsertItem("King, Stephen", "King, Stephen", -1)
				
				' Set the backgound color for the listbox
				lColor(0) = "RGB"
				' 0, 1, 1 on the same 0 to 1 scale is cyan.
				lColor(1) = 0
				lColor(2) = 1
				lColor(3) = 1
				afieldobject1.FillColor = lColor
				
				' Set the default font type
				afieldobject1.TextFont = afieldobject1.GetFont(2)
				
				' Set the listbox field value
				afieldobject1.Value = "Peacock, Margaret"
				
				
				'Create a text field that updates with the selection in the list box field
				lColor(0) = "G"
				' Under "G" the first component is a gray level, 1 being white.
				lColor(1) = 1
				lColor(2) = 0
				lColor(3) = 0
				' Moving both x edges by 270 places the label at 280 to 540, beside the list box
				' at 10 to 270 and 10 points apart, with the same top 750 and bottom 550.
				rctListBox(0) = rctListBox(0) + (270)
				rctListBox(2) = rctListBox(2) + (270)
				oDOCfile.CreateTextField("Label1", 1, rctListBox, 0, 0, 0, False, 0, "", 0, True, False, Nothing, 0, False, False, True, False, lColor, "", Nothing, 0, 24, "", "Select an author", 10, "", 0)
				
				' Create a button to click and display all the export names and item values
				lColor(0) = "RGB"
				lColor(1) = 1
				lColor(2) = 1
				lColor(3) = 0.8
				' The button spans 10 to 200 across and 530 down to 480, 20 points below the list
				' box bottom at 550.
				rctListBox(0) = 10
				rctListBox(1) = 530
				rctListBox(2) = 200
				rctListBox(3) = 480
				oDOCfile.CreateButtonField("Button", 1, rctListBox, "Display Items", 1, 50, 50, True, 0, lColor, 2, False, Nothing, "", Nothing, 0, 20, "", 1, "var f = this.getField('ListBox');for (var i=0; i < f.numItems; i++) app.alert('Export Name: ' + f.getItemAt(i,true) + '  Item Name: ' + f.getItemAt(i,false));", 0)
				
				
				' Save the document
				oDOCfile.Save(SaveType.pdoSaveChangesOnly)
				
				' Close the document
				oDOCfile.CloseDoc()
				
				' Clean up and save temporary files
				oPDFmaker.GarbageCollect()
				
				' Display new PDF file
				oPDFmaker.OpenPDF(sPDFfile)
			End If
		End If
		
		
	End Sub
	
	Private Sub Command73_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command73.Click
		''' Add a combo box field
        On Error Resume Next
		Dim oDOCfile As GardeVel.Document
		Dim sPDFfile As String
		
		
		' Close Acrobat if it is running
		oPDFmaker.CloseAcrobat()
		
		Dim sExcelFile As String
		
		' Declare document and source file paths
		sPDFfile = AppPath & "\blank.pdf"
		sExcelFile = AppPath & "\blank.xls"
		
		
		'Create PDF from an Excel file
		oPDFmaker.CreatePDFfromExcel(sPDFfile, sExcelFile, 1, "A1:G50")
		
        If Err.Number <> 0 Then
            MsgBox(Err.Number & " : " & (Err.Description), MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Excel must be installed on this machine.", MsgBoxStyle.Information, "Message")
        End If
		
		If Err.Number = 0 Then
			' Open the PDF
			oDOCfile = oPDFmaker.OpenDocument(sPDFfile)
			
			If oDOCfile Is Nothing Then
				MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
			Else
				
				' Declare Field variables
				Dim rctCombo(3) As Object
				Dim lExport(3) As String
				Dim afieldobject As GardeVel.Field
				Dim vExportName() As String
				Dim lColor() As Object
				ReDim vExportName(3)
				ReDim lColor(3)
				
				' Create combo box field
				rctCombo(0) = 10
				' Left, top, right, bottom: the combo box is 190 wide and 50 high.
				rctCombo(1) = 765
				rctCombo(2) = 200
				rctCombo(3) = 715
				lExport(0) = "Lemon"
				lExport(1) = "Apple"
				lExport(2) = "Orange"
				lExport(3) = "Tomato"
				' Export names pair with lExport by index, Lem with Lemon and so on, which the
				' Display Items button lists side by side.
				vExportName(0) = "Lem"
				vExportName(1) = "Apl"
				vExportName(2) = "Org"
				vExportName(3) = "Tom"
				oDOCfile.CreateComboBoxField("ComboBox", 1, rctCombo, lExport, FieldBorderType.pdoFieldBorderSolid, True, 0, "Apple", False, FieldDisplayType.pdoFieldDisplayVisible, True, Nothing, 1, False, False, Nothing, "", Nothing, 0, 24, "Select a fruit", "Orange", 8, "var f = this.getField('ComboBox');var s = this.getField('Label1');var a = f.currentValueIndices;s.value = f.getItemAt(a, false);", 0, vExportName)
				
				
				afieldobject = oDOCfile.GetField("ComboBox")
				afieldobject.Value = "Orange"
				afieldobject.TextFont = oDOCfile.GetFont(2)
				lColor(0) = "G"
				lColor(1) = 1
				lColor(2) = 0
				lColor(3) = 0
				
				
				'Create a text field that updates with the selection in the combo box field
				rctCombo(0) = rctCombo(0) + (240)
				' With the line above, moving both x edges by 240 places the label at 250 to 440,
				' 50 points right of the combo box at 10 to 200, with the same top 765 and bottom
				' 715.
				rctCombo(2) = rctCombo(2) + (240)
				oDOCfile.CreateTextField("Label1", 1, rctCombo, 0, 0, 0, False, 0, "", 0, True, False, Nothing, 0, False, False, True, False, lColor, "", Nothing, 0, 24, "", "Select a fruit", 10, "", 0)
				
				
				' Create a button to click and display all the export names and item values
				lColor(0) = "RGB"
				lColor(1) = 1
				lColor(2) = 1
				lColor(3) = 0.8
				' The button spans 10 to 200 across and 665 down to 615, 100 points below the
				' combo box bottom at 715.
				rctCombo(0) = 10
				rctCombo(1) = 665
				rctCombo(2) = 200
				rctCombo(3) = 615
				oDOCfile.CreateButtonField("Button", 1, rctCombo, "Display Items", 1, 50, 50, True, 0, lColor, 2, False, Nothing, "", Nothing, 0, 20, "", 1, "var f = this.getField('ComboBox');for (var i=0; i < f.numItems; i++) app.alert('Export Name: ' + f.getItemAt(i,true) + '  Item Name: ' + f.getItemAt(i,false));", 0)
				
				
				
				' Save the document
				oDOCfile.Save(SaveType.pdoSaveChangesOnly)
				' NumItems and Value are read while the document is still open, before CloseDoc.
				MsgBox((afieldobject.NumItems) & " items added.", MsgBoxStyle.OkOnly, "Total Items")
				
				MsgBox("Selected item " & afieldobject.Value, MsgBoxStyle.OkOnly, "Selected Item")
				
				
				' Close the document
				oDOCfile.CloseDoc()
				
				' Clean up and save temporary files
				oPDFmaker.GarbageCollect()
				
				' Display new PDF file
				oPDFmaker.OpenPDF(sPDFfile)
			End If
		End If
		
		
	End Sub
End Class
