Option Strict Off
Option Explicit On
Partial Friend Class Form1
	Inherits System.Windows.Forms.Form
	
	Private Sub Command24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command24.Click
		Dim oDoc As GardeVel.Document
		
		Dim strWordDocument, strPDFFile As String
		' Four elements, indexes 0 to 3. Index 0 holds the colour space name and indexes 1 to 3
		' hold the components.
		Dim varComment(3) As Object
		
		' From here on, failures do not throw. Err keeps the most recent error until something
		' clears it, and nothing here clears it. So each later Err.Number test also sees errors
		' from earlier steps, including CloseAcrobat.
		On Error Resume Next
		
		Cursor.Current = Cursors.WaitCursor
		
		' If this call fails, the handler keeps going, but Err stays set. The conversion is then
		' reported as failed and the comments are skipped.
		oPDFmaker.CloseAcrobat()
		
		strPDFFile = AppPath & "\debug.pdf"
		strWordDocument = AppPath & "\debug.doc"
		
		'Convert a Word document into a PDF file. You must have Word
		'and Adobe Acrobat Standard or Professional installed for this function to work.
		oPDFmaker.CreatePDFfromWord(strPDFFile, strWordDocument)
		
		' Any nonzero Err.Number counts as True. This branch only reports the error. The test
		' below is what skips the document step.
		If Err.Number Then
			MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
			MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
		End If
		
		If Err.Number = 0 Then
			'Open the PDF file that you created and add
			'a few notes to test everything out
			oDoc = oPDFmaker.OpenDocument(strPDFFile)
			
			' A failed open under Resume Next leaves oDoc as Nothing. This test is the only guard
			' before the document is used.
			If oDoc Is Nothing Then
				MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
			Else
				'Add a few notes to the document.
				'Notice we are adding the note to page 1
				
				varComment(0) = "RGB"
				' The red, green and blue components are on a 0 to 1 scale. For example, (1, 0, 0)
				' is pure red.
				varComment(1) = 0.55
				varComment(2) = 0.36
				varComment(3) = 0.76
				
				' The three comments go on pages 1, 2 and 3, one call per page.
				oDoc.CreateComment(1, "Hello World!", varComment, "Demo Software", "Message", 50, 50, GardeVel.NoteIconType.pdoNoteIconComment, "Comment1", False, False, True, GardeVel.NoteStateType.pdoNoteStateAccepted, 1, 0.5)
				
				' Only indexes 1 to 3 are reset. Index 0 still holds "RGB" from above, so the
				' array can be reused as is.
				varComment(1) = 0
				varComment(2) = 1
				varComment(3) = 0
				oDoc.CreateComment(2, "Locked, read-only comment.", varComment, "Demo Software", "Message", 50, 50, GardeVel.NoteIconType.pdoNoteIconParagraph, "Comment2", True, True, False, GardeVel.NoteStateType.pdoNoteStateCompleted, 0, 0.5)
				
				varComment(1) = 1
				varComment(2) = 0
				varComment(3) = 1
				oDoc.CreateComment(3, "Last comment.", varComment, "Demo Software", "Message", 50, 50, GardeVel.NoteIconType.pdoNoteIconNewParagraph, "Comment3", False, False, False, GardeVel.NoteStateType.pdoNoteStateRejected, 0, 1)
				
				oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
				oDoc.CloseDoc()
				
				' This runs after the document is saved and closed, and before the file is opened
				' for viewing.
				oPDFmaker.GarbageCollect()
				
				'Open the PDF file so that you can see the results
				oPDFmaker.OpenPDF(strPDFFile)
			End If
		End If
		
		' No path in this handler exits early, so this line always runs and the wait cursor is
		' always reset.
		Cursor.Current = Cursors.Default
	End Sub
	
	Private Sub Command25_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command25.Click
		Dim strResultPDFfile, strWordfile As String
		
		On Error Resume Next
		
		oPDFmaker.CloseAcrobat()
		
		strWordfile = AppPath & "\debug.doc"
		strResultPDFfile = AppPath & "\new.pdf"
		
		'Word may not be installed but direct conversion from a word document
		'to a PDF file will still work.
		oPDFmaker.CreatePDFFromFile(strWordfile, strResultPDFfile)
		oPDFmaker.GarbageCollect()
		
		' This single test covers both CreatePDF and GarbageCollect, because Err is not cleared
		' between them.
		If Err.Number Then
			MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
		Else
			oPDFmaker.OpenPDF(strResultPDFfile)
		End If
	End Sub
	
	Private Sub Command26_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command26.Click
		Dim strResultPDFfile, strCRfile As String
		
		On Error Resume Next
		
		oPDFmaker.CloseAcrobat()
		
		strCRfile = AppPath & "\chart.rpt"
		strResultPDFfile = AppPath & "\chart.pdf"
		
		oPDFmaker.CreatePDFfromCrystalReport(strResultPDFfile, strCRfile)
		
		If Err.Number Then
			' Exit Sub skips the reset at the end of the handler, so the cursor is reset here
			' first.
			Cursor.Current = Cursors.Default
			MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error")
			MsgBox("Crystal Reports must be installed on this machine to use this function.", MsgBoxStyle.Information)
			Exit Sub
		End If
		
		oPDFmaker.GarbageCollect()
		
		' The conversion error already exited above, so this test can only see a failure from
		' GarbageCollect.
		If Err.Number Then
			MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
		Else
			oPDFmaker.OpenPDF(strResultPDFfile)
		End If
	End Sub
	
	Private Sub Command27_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command27.Click
		Dim strResultPDFfile, strAutoCad As String
		' Three elements, indexes 0 to 2.
		Dim intPageNumbers(2) As Short
		Dim strPassword As String
		
		On Error Resume Next
		
		oPDFmaker.CloseAcrobat()
		
		strResultPDFfile = AppPath & "\HelloWorld.pdf"
		strAutoCad = AppPath & "\HelloWorld.dwg"
		' These page numbers start at 0. The comment and bookmark demos number pages from 1.
		intPageNumbers(0) = 0
		intPageNumbers(1) = 1
		intPageNumbers(2) = 2
		
		' Only the G_ form, which goes through the distiller, takes the security flag.
		If chkSecurity.Checked Then
			oPDFmaker.G_CreatePDFfromMultiAutoCAD(strResultPDFfile, strAutoCad, intPageNumbers, True)
		Else
			oPDFmaker.CreatePDFfromMultiAutoCAD(strResultPDFfile, strAutoCad, intPageNumbers)
		End If
		
		If Err.Number Then
			Cursor.Current = Cursors.Default
			MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error")
			MsgBox("AutoCAD must be installed on this machine to use this function.", MsgBoxStyle.Information)
			Exit Sub
		End If
		
		'You may want to set the security of the file
		'using the SetSecurity() function. The security
		'on the PDF file can be set when AutoCAD creates
		'the PDF file from a .dwg file. Use the next line
		'of code to set a password that the user will have
		'to know in order to view the PDF file.
		If chkSecurity.Checked Then
			strPassword = "opensezme"
		End If
		
		' The check below also covers any CloseAcrobat error, because the conversion test above
		' exits only on an error that is still set at that point.
		oPDFmaker.GarbageCollect()
		
		If Err.Number Then
			MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
		Else
			'Open the new PDF file
			oPDFmaker.OpenPDF(strResultPDFfile)
		End If
	End Sub
	
	Private Sub Command28_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command28.Click
		Dim strResultPDFfile, strWebAddress As String
		
		On Error Resume Next
		
		oPDFmaker.CloseAcrobat()
		
		strWebAddress = "http://www.support.microsoft.com/winxp"
		strResultPDFfile = AppPath & "\webpage.pdf"
		
		'Convert a web page into a PDF file
		oPDFmaker.CreatePDFfromWebPage(strWebAddress, strResultPDFfile)
		oPDFmaker.GarbageCollect()
		
		If Err.Number Then
			MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
		Else
			oPDFmaker.OpenPDF(strResultPDFfile)
		End If
	End Sub
	
	Private Sub Command29_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command29.Click
		Dim strURL As String
		
		strURL = "http://www.pdfvendor.example"
		' With the default shell execute behaviour, Process.Start on a URL opens the default
		' browser.
		Process.Start(strURL)
	End Sub
	
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Dim strWebAddress As String
		Dim intAnswer As MsgBoxResult
		
		' With YesNo buttons the only answers are Yes and No. Yes goes to the first address and No
		' goes to the second.
		intAnswer = MsgBox("Order PDF Maker Class .NET using PayPal or check/money order and save 10% or order through RegNow and pay the full price. Click the Yes Button to buy through PayPal or the No Button to go to RegNow.", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Purchase PDF Maker Class .NET")
		
		If intAnswer = MsgBoxResult.Yes Then
			strWebAddress = "https://www.paypal.com/xclick/business=seller%40mail.example&item_name=PDF+Maker+Class+.NET+Single+Developer+License&amount=90.95&currency_code=USD"
		Else
			strWebAddress = "https://www.regnow.com/softsell/nph-softsell.cgi?item=4459-43"
		End If
		
		Process.Start(strWebAddress)
	End Sub
	
	Private Sub Command30_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command30.Click
		Dim strResultPDFfile, strImageFile As String
		
		On Error Resume Next
		
		' This handler calls Exit Sub nowhere, so the cursor is reset on every path.
		Cursor.Current = Cursors.WaitCursor
		
		oPDFmaker.CloseAcrobat()
		
		strResultPDFfile = AppPath & "\image.pdf"
		strImageFile = AppPath & "\image1.jpg"
		
		'Convert a image file into a PDF file. You must have Adobe Acrobat
		'Standard or Professional installed for this function to work.
		oPDFmaker.CreatePDFfromImageFile(strResultPDFfile, strImageFile, "My PDF file", "Jane Sample", "Cute girl", "keywords go here")
		
		' The cursor is reset before the error check so that any message box appears with the
		' normal cursor.
		Cursor.Current = Cursors.Default
		
		oPDFmaker.GarbageCollect()
		
		If Err.Number Then
			MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
		Else
			' This runs only when no error was recorded, so it always works on a file that was
			' created without a reported failure.
			oPDFmaker.ReduceFileSize(strResultPDFfile, "", GardeVel.VersionType.pdoVersion6, "open", "password", "reduce file size", "save as")
			oPDFmaker.OpenPDF(strResultPDFfile)
		End If
	End Sub
	
	Private Sub Command31_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command31.Click
		Dim oDoc As GardeVel.Document
		
		Dim strResultPDFfile, strText As String
		Dim varWatermarkColor(3) As Object
		
		On Error Resume Next
		
		Cursor.Current = Cursors.WaitCursor
		
		oPDFmaker.CloseAcrobat()
		
		strResultPDFfile = AppPath & "\file.pdf"
		strText = AppPath & "\file.txt"
		
		'Convert a text file into a PDF file. You must have Adobe Acrobat
		'Standard or Professional installed for this function to work.
		oPDFmaker.CreatePDFfromTextFile(strResultPDFfile, strText)
		
		If Err.Number Then
			' The wait cursor was set above, and Exit Sub skips the reset at the end, so the
			' cursor is reset here first.
			Cursor.Current = Cursors.Default
			MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error")
			Exit Sub
		End If
		
		'Open the PDF file that you created and add
		'a watermark to test everything out
		oDoc = oPDFmaker.OpenDocument(strResultPDFfile)
		
		If oDoc Is Nothing Then
			MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
		Else
			'watermark color
			varWatermarkColor(0) = "RGB"
			' Pure red on the 0 to 1 RGB scale. Index 0 names the colour space.
			varWatermarkColor(1) = 1
			varWatermarkColor(2) = 0
			varWatermarkColor(3) = 0
			
			oDoc.AddWatermarkFromText("This header created with AddWatermarkFromText()    Page ", True, 0, GardeVel.AlignType.pdoAlignCenter, GardeVel.FontType.pdoHelvetica, 14, varWatermarkColor, 1, 0, True, True, True, 1, 1, -100, 360, False, 1, False, 0, 1)
			
			oPDFmaker.GarbageCollect()
			
			' Conversion errors already exited above, so this test sees errors from OpenDocument,
			' the watermark call or GarbageCollect.
			If Err.Number Then
				MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
			Else
				'save the file
				oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
				
				'Open the PDF file so that you can see the results
				oPDFmaker.OpenPDF(strResultPDFfile)
			End If
		End If
		
		Cursor.Current = Cursors.Default
	End Sub
	
	Private Sub Command32_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command32.Click
		' GetBookmarks fills this by reference. It is typed as System.Array so that its bounds can
		' be read whatever they are.
		Dim varBookmarks As System.Array
		Dim intBookmarks As Integer
		Dim oPDF As GardeVel.Document
		Dim bSuccess As Boolean
		
		Dim strPDFFile, strBookmarks As String
		
		' This handler has no On Error, so a failure in any library call propagates to the caller
		' and the cursor is not reset.
		Cursor.Current = Cursors.WaitCursor
		
		strPDFFile = AppPath & "\pdfmcls.pdf"
		
		'Use the next line if you have the PDF file
		'open in Acrobat and you would like to close
		'it. If the PDF file is not closed then the bookmarks
		'will not be retreived or changed.
		bSuccess = oPDFmaker.CloseAcrobat()
		
		' When this returns Nothing, intBookmarks stays 0 and strBookmarks stays Nothing. The
		' message box then shows empty text titled "0 bookmarks".
		oPDF = oPDFmaker.OpenDocument(strPDFFile)
		
		If oPDF Is Nothing Then
			MsgBox("Unable to get bookmarks.")
		Else
			'Get a list of the bookmarks and
			'concatenate them together so that you
			'can print them.
			intBookmarks = oPDF.GetBookmarks(varBookmarks)
			' The loop below only reads varBookmarks, so the document is closed before the text is
			' built.
			oPDF.CloseDoc()
			
			' LBound and UBound are used so that the loop works even if the returned array does
			' not start at 0. varBookmarks must come back as an array, because a Nothing would
			' throw here.
			For i As Integer = LBound(varBookmarks) To UBound(varBookmarks)
				strBookmarks = strBookmarks & varBookmarks(i) & vbCrLf
			Next
		End If
		
		Cursor.Current = Cursors.Default
		
		' The title uses the count returned by GetBookmarks, not the length of the array.
		MsgBox(strBookmarks, MsgBoxStyle.OkOnly, CStr(intBookmarks) & " bookmarks")
	End Sub
	
	Private Sub Command33_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command33.Click
		Dim oDoc As GardeVel.Document
		
		Dim vntBookmark(,) As Object
		Dim i As Integer
		Dim bSuccess As Boolean
		
		Dim strWordDocument, strPDFFile As String
		
		On Error Resume Next
		
		Cursor.Current = Cursors.WaitCursor
		bSuccess = oPDFmaker.CloseAcrobat()
		
		strPDFFile = AppPath & "\debug.pdf"
		strWordDocument = AppPath & "\debug.doc"
		
		'Convert a Word document into a PDF file. You must have Word
		'and Adobe Acrobat Standard or Professional installed for this function to work.
		oPDFmaker.CreatePDFfromWord(strPDFFile, strWordDocument)
		
		If Err.Number Then
			MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
			MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
		End If
		
		' 10 rows by 5 columns. Each row holds title, level, page, and two values that are 30 and
		' 500 in every row. This line runs even after a failed conversion, but the array is only
		' filled when there is no error.
		ReDim vntBookmark(9, 4)
		
		If Err.Number = 0 Then
			oDoc = oPDFmaker.OpenDocument(strPDFFile)
			
			If oDoc Is Nothing Then
				MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
			Else
				'Build the bookmark array
				vntBookmark(0, 0) = "A"
				' Rows are listed in tree order, parent before children.
				vntBookmark(1, 0) = "A.1"
				vntBookmark(2, 0) = "A.1.1"
				vntBookmark(3, 0) = "A.1.2"
				vntBookmark(4, 0) = "A.2"
				vntBookmark(5, 0) = "A.2.1"
				vntBookmark(6, 0) = "A.2.2"
				vntBookmark(7, 0) = "A.2.2.1"
				vntBookmark(8, 0) = "B"
				vntBookmark(9, 0) = "B.1"
				
				' Levels match the depth of the dotted titles. For example, "A" is level 1,
				' "A.1.1" is level 3 and "A.2.2.1" is level 4.
				vntBookmark(0, 1) = 1
				vntBookmark(1, 1) = 2
				vntBookmark(2, 1) = 3
				vntBookmark(3, 1) = 3
				vntBookmark(4, 1) = 2
				vntBookmark(5, 1) = 3
				vntBookmark(6, 1) = 3
				vntBookmark(7, 1) = 4
				vntBookmark(8, 1) = 1
				vntBookmark(9, 1) = 2
				
				' Pages run from 1 to 10, one page per bookmark.
				vntBookmark(0, 2) = 1
				vntBookmark(1, 2) = 2
				vntBookmark(2, 2) = 3
				vntBookmark(3, 2) = 4
				vntBookmark(4, 2) = 5
				vntBookmark(5, 2) = 6
				vntBookmark(6, 2) = 7
				vntBookmark(7, 2) = 8
				vntBookmark(8, 2) = 9
				vntBookmark(9, 2) = 10
				
				vntBookmark(0, 3) = 30
				vntBookmark(1, 3) = 30
				vntBookmark(2, 3) = 30
				vntBookmark(3, 3) = 30
				vntBookmark(4, 3) = 30
				vntBookmark(5, 3) = 30
				vntBookmark(6, 3) = 30
				vntBookmark(7, 3) = 30
				vntBookmark(8, 3) = 30
				vntBookmark(9, 3) = 30
				
				vntBookmark(0, 4) = 500
				vntBookmark(1, 4) = 500
				vntBookmark(2, 4) = 500
				vntBookmark(3, 4) = 500
				vntBookmark(4, 4) = 500
				vntBookmark(5, 4) = 500
				vntBookmark(6, 4) = 500
				vntBookmark(7, 4) = 500
				vntBookmark(8, 4) = 500
				vntBookmark(9, 4) = 500
				
				'create the bookmarks
				i = oDoc.CreateBookmarksFromArray(vntBookmark)
				
				'set the view to fit-to-page
				bSuccess = oDoc.SetPageView(GardeVel.PageViewStyle.pdoPageViewBookmarks)
				
				oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
				oDoc.CloseDoc()
				
				' This call takes the file path rather than oDoc, and it runs after the document
				' has been saved and closed.
				oPDFmaker.SetPageZoom(strPDFFile, GardeVel.ZoomType.pdoNoVary, 200)
				oPDFmaker.GarbageCollect()
				
				'Open the PDF file so that you can see the results
				'You can set the bookmark to be opened. By default bookmarks
				'can not be opened.
				'Use the next line to open a specific bookmark.
				oPDFmaker.OpenPDF(strPDFFile, "A.2")
			End If
		End If
		
		Cursor.Current = Cursors.Default
	End Sub
	
	Private Sub Command34_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command34.Click
		Dim oDoc As GardeVel.Document
		
		Dim vntBookmark(,) As Object
		Dim i As Integer
		Dim bSuccess As Boolean
		
		Dim strWordDocument, strPDFFile As String
		
		On Error Resume Next
		
		Cursor.Current = Cursors.WaitCursor
		
		bSuccess = oPDFmaker.CloseAcrobat()
		
		strPDFFile = AppPath & "\debug.pdf"
		strWordDocument = AppPath & "\debug.doc"
		
		'Convert a Word document into a PDF file. You must have Word
		'and Adobe Acrobat Standard or Professional installed for this function to work.
		oPDFmaker.CreatePDFfromWord(strPDFFile, strWordDocument)
		
		If Err.Number Then
			MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
			MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
		End If
		
		' 10 rows by 4 columns: title, page, and the same two constant columns as the level-based
		' version, with no level column.
		ReDim vntBookmark(9, 3)
		
		If Err.Number = 0 Then
			oDoc = oPDFmaker.OpenDocument(strPDFFile)
			
			If oDoc Is Nothing Then
				MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
			Else
				'Build the bookmark array
				vntBookmark(0, 0) = "A"
				' Depth is carried by leading spaces, one per level below the top, matching the
				' dotted name. For example, "   A.2.2.1" has three spaces.
				vntBookmark(1, 0) = " A.1"
				vntBookmark(2, 0) = "  A.1.1"
				vntBookmark(3, 0) = "  A.1.2"
				vntBookmark(4, 0) = " A.2"
				vntBookmark(5, 0) = "  A.2.1"
				vntBookmark(6, 0) = "  A.2.2"
				vntBookmark(7, 0) = "   A.2.2.1"
				vntBookmark(8, 0) = "B"
				vntBookmark(9, 0) = " B.1"
				
				' With no level column, column 1 is the page number.
				vntBookmark(0, 1) = 1
				vntBookmark(1, 1) = 2
				vntBookmark(2, 1) = 3
				vntBookmark(3, 1) = 4
				vntBookmark(4, 1) = 5
				vntBookmark(5, 1) = 6
				vntBookmark(6, 1) = 7
				vntBookmark(7, 1) = 8
				vntBookmark(8, 1) = 9
				vntBookmark(9, 1) = 10
				
				vntBookmark(0, 2) = 30
				vntBookmark(1, 2) = 30
				vntBookmark(2, 2) = 30
				vntBookmark(3, 2) = 30
				vntBookmark(4, 2) = 30
				vntBookmark(5, 2) = 30
				vntBookmark(6, 2) = 30
				vntBookmark(7, 2) = 30
				vntBookmark(8, 2) = 30
				vntBookmark(9, 2) = 30
				
				vntBookmark(0, 3) = 500
				vntBookmark(1, 3) = 500
				vntBookmark(2, 3) = 500
				vntBookmark(3, 3) = 500
				vntBookmark(4, 3) = 500
				vntBookmark(5, 3) = 500
				vntBookmark(6, 3) = 500
				vntBookmark(7, 3) = 500
				vntBookmark(8, 3) = 500
				vntBookmark(9, 3) = 500
				
				'create the bookmarks
				i = oDoc.CreateBookmarksFromArray2(vntBookmark, True)
				
				'set the view to fit-to-page
				bSuccess = oDoc.SetPageView(GardeVel.PageViewStyle.pdoPageViewBookmarks)
				
				oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
				oDoc.CloseDoc()
				
				oPDFmaker.GarbageCollect()
				
				'Open the PDF file so that you can see the results
				'You can set the bookmark to be opened. By default bookmarks
				'can not be opened.
				oPDFmaker.OpenPDF(strPDFFile)
			End If
		End If
		
		Cursor.Current = Cursors.Default
	End Sub
	
	Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
		Dim oDoc As GardeVel.Document
		
		' Two columns only: title and page.
		Dim bookmark(9, 1) As Object
		Dim intResult As Integer
		Dim rgb(3) As Object
		Dim bSuccess As Boolean
		
		Dim strWordDocument, strPDFFile As String
		
		On Error Resume Next
		
		Cursor.Current = Cursors.WaitCursor
		
		bSuccess = oPDFmaker.CloseAcrobat()
		
		strPDFFile = AppPath & "\debug.pdf"
		strWordDocument = AppPath & "\debug.doc"
		
		'Convert a Word document into a PDF file. You must have Word
		'and Adobe Acrobat Standard or Professional installed for this function to work.
		oPDFmaker.CreatePDFfromWord(strPDFFile, strWordDocument)
		
		If Err.Number Then
			MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
			MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
		End If
		
		If Err.Number = 0 Then
			oDoc = oPDFmaker.OpenDocument(strPDFFile)
			
			If oDoc Is Nothing Then
				MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
			Else
				'Build the bookmark array
				bookmark(0, 0) = "A"
				bookmark(1, 0) = " A.1"
				bookmark(2, 0) = "  A.1.1"
				bookmark(3, 0) = "  A.1.2"
				bookmark(4, 0) = " A.2"
				bookmark(5, 0) = "  A.2.1"
				bookmark(6, 0) = "  A.2.2"
				bookmark(7, 0) = "   A.2.2.1"
				bookmark(8, 0) = "B"
				bookmark(9, 0) = " B.1"
				
				bookmark(0, 1) = 1
				bookmark(1, 1) = 2
				bookmark(2, 1) = 3
				bookmark(3, 1) = 4
				bookmark(4, 1) = 5
				bookmark(5, 1) = 6
				bookmark(6, 1) = 7
				bookmark(7, 1) = 8
				bookmark(8, 1) = 9
				bookmark(9, 1) = 10
				
				'Create the array
				intResult = oDoc.CreateBookmarksFromArray2(bookmark)
				
				'Set the color of the bookmark
				rgb(0) = "RGB"
				' Red on the 0 to 1 scale. Index 0 names the colour space.
				rgb(1) = 1
				rgb(2) = 0
				rgb(3) = 0
				intResult = oDoc.SetBookmarkColor(rgb, "a", False, False, True)
				
				' Index 0 still holds "RGB" from above, so only the components change. The result
				' is pure blue.
				rgb(1) = 0
				rgb(2) = 0
				rgb(3) = 1
				intResult = oDoc.SetBookmarkColor(rgb, "b", False, False, True)
				
				'set the view to fit-to-page
				bSuccess = oDoc.SetPageView(GardeVel.PageViewStyle.pdoPageViewBookmarks)
				
				oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
				oDoc.CloseDoc()
				
				oPDFmaker.GarbageCollect()
				
				'Open the PDF file so that you can see the results
				'You can set the bookmark to be opened. By default bookmarks
				'can not be opened.
				oPDFmaker.OpenPDF(strPDFFile)
			End If
		End If
		
		Cursor.Current = Cursors.Default
	End Sub
	
	Private Sub Command36_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command36.Click
		Dim oDoc As GardeVel.Document
		
		Dim bookmark(9, 1) As Object
		Dim intResult As Integer
		Dim bSuccess As Boolean
		
		Dim strWordDocument, strPDFFile As String
		
		On Error Resume Next
		
		Cursor.Current = Cursors.WaitCursor
		
		bSuccess = oPDFmaker.CloseAcrobat()
		
		strPDFFile = AppPath & "\debug.pdf"
		strWordDocument = AppPath & "\debug.doc"
		
		'Convert a Word document into a PDF file. You must have Word
		'and Adobe Acrobat Standard or Professional installed for this function to work.
		oPDFmaker.CreatePDFfromWord(strPDFFile, strWordDocument)
		
		If Err.Number Then
			MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
			MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
		End If
		
		If Err.Number = 0 Then
			oDoc = oPDFmaker.OpenDocument(strPDFFile)
			
			If oDoc Is Nothing Then
				MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
			Else
				'Build the bookmark array
				bookmark(0, 0) = "A"
				bookmark(1, 0) = " A.1"
				bookmark(2, 0) = "  A.1.1"
				bookmark(3, 0) = "  A.1.2"
				bookmark(4, 0) = " A.2"
				bookmark(5, 0) = "  A.2.1"
				bookmark(6, 0) = "  A.2.2"
				bookmark(7, 0) = "   A.2.2.1"
				bookmark(8, 0) = "B"
				bookmark(9, 0) = " B.1"
				
				bookmark(0, 1) = 1
				bookmark(1, 1) = 2
				bookmark(2, 1) = 3
				bookmark(3, 1) = 4
				bookmark(4, 1) = 5
				bookmark(5, 1) = 6
				bookmark(6, 1) = 7
				bookmark(7, 1) = 8
				bookmark(8, 1) = 9
				bookmark(9, 1) = 10
				
				'Create the array
				intResult = oDoc.CreateBookmarksFromArray2(bookmark)
				
				'Set the styles of the bookmarks
				intResult = oDoc.SetBookmarkStyle(GardeVel.BookmarkStyleType.pdoBookmarkBold, "a", False, False, True)
				intResult = oDoc.SetBookmarkStyle(GardeVel.BookmarkStyleType.pdoBookmarkItalic, "b", False, False, True)
				
				'set the view to fit-to-page
				bSuccess = oDoc.SetPageView(GardeVel.PageViewStyle.pdoPageViewBookmarks)
				
				oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
				oDoc.CloseDoc()
				
				oPDFmaker.GarbageCollect()
				
				'Open the PDF file so that you can see the results
				'You can set the bookmark to be opened. By default bookmarks
				'can not be opened.
				oPDFmaker.OpenPDF(strPDFFile)
			End If
		End If
		
		Cursor.Current = Cursors.Default
	End Sub
	
	Private Sub Command37_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command37.Click
		Dim oDoc As GardeVel.Document
		
		Dim bookmark(9, 1) As Object
		Dim intResult As Integer
		Dim bSuccess As Boolean
		
		Dim strWordDocument, strPDFFile As String
		
		On Error Resume Next
		
		Cursor.Current = Cursors.WaitCursor
		
		bSuccess = oPDFmaker.CloseAcrobat()
		
		strPDFFile = AppPath & "\debug.pdf"
		strWordDocument = AppPath & "\debug.doc"
		
		'Convert a Word document into a PDF file. You must have Word
		'and Adobe Acrobat Standard or Professional installed for this function to work.
		oPDFmaker.CreatePDFfromWord(strPDFFile, strWordDocument)
		
		If Err.Number Then
			MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
			MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
		End If
		
		If Err.Number = 0 Then
			oDoc = oPDFmaker.OpenDocument(strPDFFile)
			
			If oDoc Is Nothing Then
				MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
			Else
				'Build the bookmark array
				bookmark(0, 0) = "A"
				bookmark(1, 0) = " A.1"
				bookmark(2, 0) = "  A.1.1"
				bookmark(3, 0) = "  A.1.2"
				bookmark(4, 0) = " A.2"
				bookmark(5, 0) = "  A.2.1"
				bookmark(6, 0) = "  A.2.2"
				bookmark(7, 0) = "   A.2.2.1"
				bookmark(8, 0) = "B"
				bookmark(9, 0) = " B.1"
				
				bookmark(0, 1) = 1
				bookmark(1, 1) = 2
				bookmark(2, 1) = 3
				bookmark(3, 1) = 4
				bookmark(4, 1) = 5
				bookmark(5, 1) = 6
				bookmark(6, 1) = 7
				bookmark(7, 1) = 8
				bookmark(8, 1) = 9
				bookmark(9, 1) = 10
				
				'Create the array
				intResult = oDoc.CreateBookmarksFromArray2(bookmark)
				
				' Both renames run on the bookmarks just created by CreateBookmarksFromArray2,
				' before the document is saved.
				intResult = oDoc.SetBookmarkName("Bookmark A.2", "a.2", False, True, False)
				intResult = oDoc.SetBookmarkName("Bookmark B.1", "b.1", False, True, False)
				
				'set the view to fit-to-page
				bSuccess = oDoc.SetPageView(GardeVel.PageViewStyle.pdoPageViewBookmarks)
				
				oDoc.Save(GardeVel.SaveType.pdoSaveChangesOnly)
				oDoc.CloseDoc()
				
				oPDFmaker.GarbageCollect()
				
				'Open the PDF file so that you can see the results
				'You can set the bookmark to be opened. By default bookmarks
				'can not be opened.
				oPDFmaker.OpenPDF(strPDFFile)
			End If
		End If
		
		Cursor.Current = Cursors.Default
	End Sub
End Class
