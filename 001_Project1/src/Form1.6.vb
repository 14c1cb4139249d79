Imports GardeVel
Imports System.Environment
Imports System.Runtime.InteropServices

Partial Friend Class Form1
	Inherits System.Windows.Forms.Form

    Private Sub Command48_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command48.Click
        ' With Resume Next every failing statement falls through. Err.Number is only looked at
        ' after the conversion, so later failures pass silently.
        On Error Resume Next

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Acrobat is closed before sample.pdf is regenerated, because OpenPDF at the end of these
        ' handlers leaves the file open in it.
        oPDFmaker.CloseAcrobat()

        Dim i As Short
        Dim CommentList() As Object
        Dim CommentDoc As Document
        Dim msg As String
        Dim infile, outfile, SheetName As String

        infile = AppPath & "\sample.pdf"
        outfile = AppPath & "\sample.xls"
        SheetName = "October"

        ' infile receives the PDF that is reopened below, and outfile is the source workbook. The
        ' names are the reverse of their roles.
        oPDFmaker.CreatePDFfromExcel(infile, outfile, 1, SheetName, chkSecurity.Checked)

        ' A failed conversion leaves Err.Number non-zero, which counts as True here. A missing
        ' Excel is the likely cause shown to the user.
        If Err.Number Then
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Excel must be installed on this machine.", MsgBoxStyle.Information, "Message")
        Else
            ' Element 0 names the color space and elements 1 to 3 hold components from 0 to 1.
            Dim RGB(3) As Object

            ' Nothing here is taken to mean Acrobat could not be automated. All annotation work is
            ' skipped in that case.
            CommentDoc = oPDFmaker.OpenDocument(infile)
            If CommentDoc Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
            Else
                ' 1,0,0 is red, 0,1,0 below is green and 1,0,1 is magenta.
                RGB(0) = "RGB" : RGB(1) = 1 : RGB(2) = 0 : RGB(3) = 0
                CommentDoc.CreateComment(1, "Hello World!", RGB, "Sample Vendor", "Message", 50, 50, NoteIconType.pdoNoteIconComment, "Comment1", False, False, False, NoteStateType.pdoNoteStateNone, 0, 1)
                RGB(1) = 0 : RGB(2) = 1 : RGB(3) = 0
                CommentDoc.CreateComment(2, "Another comment.", RGB, "Sample Vendor", "Message", 50, 50, NoteIconType.pdoNoteIconHelp, "Comment2", False, False, False, NoteStateType.pdoNoteStateNone, 0, 1)
                RGB(1) = 1 : RGB(2) = 0 : RGB(3) = 1
                CommentDoc.CreateComment(3, "Last comment.", RGB, "Sample Vendor", "Message", 50, 50, NoteIconType.pdoNoteIconKey, "Comment3", False, False, False, NoteStateType.pdoNoteStateNone, 0, 1)
                ' The first save keeps all three comments before some are removed further down.
                CommentDoc.Save(SaveType.pdoSaveChangesOnly)

                ' GetAnnotations fills CommentList and returns the count. The loop reads indices 0
                ' to i-1, and a count of zero shows no box.
                i = CommentDoc.GetAnnotations(CommentList)
                If i Then
                    Dim J As Integer
                    J = 0

                    msg = ""
                    While J < i
                        msg = msg & CommentList(J) & vbCrLf
                        J = J + 1
                    End While
                    MsgBox(msg, MsgBoxStyle.OkOnly, CStr(i) & " annots before removal")
                End If

                i = CommentDoc.RemoveAnnotations(2)

                ' The same listing runs again so the two message boxes can be compared before and
                ' after RemoveAnnotations.
                i = CommentDoc.GetAnnotations(CommentList)
                If i Then
                    Dim J As Integer
                    J = 0

                    msg = ""
                    While J < i
                        msg = msg & CommentList(J) & vbCrLf
                        J = J + 1
                    End While
                    MsgBox(msg, MsgBoxStyle.OkOnly, CStr(i) & " annots after removal")
                End If

                CommentDoc.Save(SaveType.pdoSaveChangesOnly)
                CommentDoc.CloseDoc()

                ' Collect only after CloseDoc, then let Acrobat open the saved file.
                oPDFmaker.GarbageCollect()
                oPDFmaker.OpenPDF(infile)
            End If
        End If

        ' There is no Exit Sub in this handler, so every path reaches this reset.
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
	
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
		On Error Resume Next
		
		Dim outfile As String
		Dim infile, pgList As String
		
		System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
		
		outfile = AppPath & "\debug.ps"
		infile = AppPath & "\debug.doc"
		' In Word page-range syntax this selects pages 1, 3, 6, 7, 8 and 10.
		pgList = "1, 3, 6-8, 10"
		oPDFmaker.CreatePSfromWord(outfile, infile, "", "", pgList, "")
		
		If Err.Number Then
			' The cursor is reset here because Exit Sub skips the reset further down.
			System.Windows.Forms.Cursor.Current = Cursors.Default
			MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error")
			MsgBox("Word must be installed on this machine to use this function.", MsgBoxStyle.Information)
			Exit Sub
		End If
		
		System.Windows.Forms.Cursor.Current = Cursors.Default
		
		oPDFmaker.GarbageCollect()
		
		MsgBox("PostScript file created.", MsgBoxStyle.Information, "Message")
	End Sub
	
	Private Sub Command50_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command50.Click
        On Error Resume Next

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        oPDFmaker.CloseAcrobat()

        Dim AnnotType As FreeTextAnnotType
        Dim AnnotDoc As Document
        Dim infile, outfile, SheetName As String

        infile = AppPath & "\sample.pdf"
        outfile = AppPath & "\sample.xls"
        SheetName = "October"

        oPDFmaker.CreatePDFfromExcel(infile, outfile, 1, SheetName, chkSecurity.Checked)

        If Err.Number Then
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Excel must be installed on this machine.", MsgBoxStyle.Information, "Message")
        Else
            Dim RGB(3) As Object
            Dim Rect(3) As Object

            AnnotDoc = oPDFmaker.OpenDocument(infile)
            If AnnotDoc Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
            Else
                ' 1,1,0.855 is a pale yellow. The same Rect of 100 by 100 points is reused on
                ' pages 1, 2 and 3.
                RGB(0) = "RGB" : RGB(1) = 1 : RGB(2) = 1 : RGB(3) = 0.855
                Rect(0) = 100 : Rect(1) = 700 : Rect(2) = 200 : Rect(3) = 600
                AnnotDoc.CreateFreeTextAnnot(1, Rect, "Free Text with yellow border.", RGB, "Sample Vendor", "Message", "Comment1", False, False, AlignType.pdoAlignLeft, Nothing, FontType.pdoTimesRoman, 8, 0, 0)
                RGB(1) = 0 : RGB(2) = 1 : RGB(3) = 0
                AnnotDoc.CreateFreeTextAnnot(2, Rect, "Read-only Free Text with no border.", RGB, "Sample Vendor", "Message", "Comment2", True, True, AlignType.pdoAlignLeft, RGB, FontType.pdoTimesRoman, 8, 0, 0)
                RGB(1) = 1 : RGB(2) = 0 : RGB(3) = 1
                ' Nothing passes no color for the third annotation.
                AnnotDoc.CreateFreeTextAnnot(3, Rect, "Free Text with thick border rotated 90 degrees.", Nothing, "Sample Vendor", "Message", "Comment3", False, False, AlignType.pdoAlignLeft, Nothing, FontType.pdoTimesRoman, 8, 5, RotationType.pdo_90)

                ' The name and page must match the CreateFreeTextAnnot call for Comment1 on page
                ' 1. The edits reach the document only through SetFreeTextAnnotProperties.
                AnnotType = AnnotDoc.GetFreeTextAnnotProperties("Comment1", 1)
                AnnotType.author = "John Doe"
                AnnotType.contents = "Hello World!"
                AnnotType.Subject = "Test Note"
                AnnotDoc.SetFreeTextAnnotProperties("Comment1", 1, AnnotType)

                AnnotDoc.Save(SaveType.pdoSaveChangesOnly)
                AnnotDoc.CloseDoc()

                oPDFmaker.GarbageCollect()
                oPDFmaker.OpenPDF(infile)
            End If
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub Command51_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command51.Click
        On Error Resume Next

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        oPDFmaker.CloseAcrobat()

        Dim AnnotType As TextAnnotType
        Dim AnnotDoc As Document
        Dim infile, outfile, SheetName As String

        infile = AppPath & "\sample.pdf"
        outfile = AppPath & "\sample.xls"
        SheetName = "October"

        oPDFmaker.CreatePDFfromExcel(infile, outfile, 1, SheetName, chkSecurity.Checked)

        If Err.Number Then
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Excel must be installed on this machine.", MsgBoxStyle.Information, "Message")
        Else
            Dim RGB(3) As Object

            AnnotDoc = oPDFmaker.OpenDocument(infile)
            If AnnotDoc Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
            Else
                RGB(0) = "RGB" : RGB(1) = 1 : RGB(2) = 0 : RGB(3) = 0
                AnnotDoc.CreateTextAnnot(1, "Popup Text Annotation.", RGB, "Sample Vendor", "Message", 50, 50, NoteIconType.pdoNoteIconComment, "Comment1", False, False, True, NoteStateType.pdoNoteStateNone, 0, 0.5)
                RGB(1) = 0 : RGB(2) = 1 : RGB(3) = 0
                AnnotDoc.CreateTextAnnot(2, "Read-only Text Annotation.", RGB, "Sample Vendor", "Message", 50, 50, NoteIconType.pdoNoteIconInsert, "Comment2", True, True, False)
                RGB(1) = 1 : RGB(2) = 1 : RGB(3) = 0.8
                AnnotDoc.CreateTextAnnot(3, "Text Annotation.", RGB, "Sample Vendor", "Message", 50, 50, NoteIconType.pdoNoteIconParagraph, "Comment3", False, False, False, NoteStateType.pdoNoteStateNone, 5)

                ' The name and page must match the CreateTextAnnot call for Comment1 on page 1.
                ' The edits are written back by SetTextAnnotProperties.
                AnnotType = AnnotDoc.GetTextAnnotProperties("Comment1", 1)
                AnnotType.author = "John Doe"
                AnnotType.contents = "Hello World!"
                AnnotType.Subject = "Test Note"
                AnnotDoc.SetTextAnnotProperties("Comment1", 1, AnnotType)

                AnnotDoc.Save(SaveType.pdoSaveChangesOnly)
                AnnotDoc.CloseDoc()

                oPDFmaker.GarbageCollect()
                oPDFmaker.OpenPDF(infile)
            End If
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
	
	Private Sub Command52_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command52.Click
		On Error Resume Next
		
		Dim infile, outfile As String
		
		oPDFmaker.CloseAcrobat()
		infile = AppPath & "\blank.pdf"
		outfile = AppPath & "\blank.xls"
		oPDFmaker.CreatePDFfromExcel(infile, outfile, 1, "A1:G50")
		
		If Err.Number Then
			MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
			MsgBox("Excel must be installed on this machine.", MsgBoxStyle.Information, "Message")
		End If
		
		If Err.Number = 0 Then
			Dim RGB(3) As Object
			Dim Rect(3), BtnJS, PhoneJS As Object
			Dim FormDoc As Document
			Dim fldName() As String
			
			FormDoc = oPDFmaker.OpenDocument(infile)
			If FormDoc Is Nothing Then
				MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
			Else
				'Create a text field at bottom of page
				Rect(0) = 10 : Rect(1) = 765 : Rect(2) = 570 : Rect(3) = 715
				FormDoc.CreateTextField("Field1", 1, Rect, AlignType.pdoAlignLeft, FieldBorderType.pdoFieldBorderSolid, 10, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, True, Nothing, 2, False, False, False, False, Nothing, "", Nothing, FontType.pdoTimesRoman, 24, "")
				FormDoc.SetColor(ColorType.pdoLightGray, RGB)
				Dim fld As Field
				fld = FormDoc.GetField("Field1")
				fld.FillColor = RGB
				fld.TextFont = FormDoc.GetFont(FontType.pdoCourier)
				fld.BorderStyle = fld.GetBorderStyle(BorderStyleType.pdoBeveled)
				fld.ReadOnly = True
				FormDoc.SetColor(ColorType.pdoBlack, RGB)
				
				'Create a push button that opens a file dialog
				'when clicked
				Rect(1) = Rect(1) - 70 : Rect(2) = Rect(2) - 300 : Rect(3) = Rect(3) - 70
				' The script finds Field1 by name, so renaming Field1 breaks the button. Field1 is
				' set read-only, so this script is its only way of getting a value.
				BtnJS = "var f = this.getField('Field1');" & "f.browseForFileToSubmit();"
				' Rect is now [10, 695, 270, 645], which makes the button 260 by 50 points. Its
				' top sits 20 points below the bottom edge of Field1, which runs from 765 to 715.
				FormDoc.CreateButtonField("Button1", 1, Rect, "File Dialog", FieldBorderType.pdoFieldBorderSolid, 50, 50, True, FieldDisplayType.pdoFieldDisplayNoPrint, RGB, 2, False, Nothing, "", Nothing, FontType.pdoTimesRoman, 20, "Button Field", FieldTriggerType.pdoMouseUp, BtnJS)
				
				'Create a field that only accepts 7 or 10 digit phone 
				'numbers, which will be auto-formatted to phone format.
				'Note that the Field1 field must be created before 
				'executing the following statements, because
				'they reference the Field1 field.
				PhoneJS = "re7Digit = /^(\d{3})(\d{4})$/;" & "re10Digit = /^(\d{3})(\d{3})(\d{4})$/;" & "if (re7Digit.test(event.value))" & " event.value = RegExp.$1 + '-' + RegExp.$2;" & " else if (re10Digit.test(event.value))" & " event.value = '1-' + RegExp.$1 + '-' + RegExp.$2 + '-' + RegExp.$3;"

				' 7 digit phone field title and entry box.
				Rect(1) = Rect(1) - 50 : Rect(3) = Rect(3) - 50
				' The array switches to the "G" gray space, where only element 1 is a component.
				' At 1 it gives white.
				RGB(0) = "G" : RGB(1) = 1 : RGB(2) = 0 : RGB(3) = 0
				' Label1 occupies [10, 645, 270, 595]. Each later 50-point step equals the row
				' height, so Field2, Label2 and Field3 stack directly below with no gap.
				FormDoc.CreateTextField("Label1", 1, Rect, AlignType.pdoAlignLeft, FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "7 Digit Phone Number", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, 0, False, False, True, False, RGB, "", Nothing, FontType.pdoTimesRoman, 24, "Enter phone number (7 or 10 digits)")
				Rect(1) = Rect(1) - 50 : Rect(3) = Rect(3) - 50
				FormDoc.CreateTextField("Field2", 1, Rect, AlignType.pdoAlignLeft, FieldBorderType.pdoFieldBorderSolid, 12, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, 2, False, False, False, False, Nothing, "", Nothing, FontType.pdoTimesRoman, 24, "")

				' 10 digit phone field title and entry box.
				Rect(1) = Rect(1) - 50 : Rect(3) = Rect(3) - 50
				FormDoc.CreateTextField("Label2", 1, Rect, AlignType.pdoAlignLeft, FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "10 Digit Phone Number", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, 0, False, False, True, False, RGB, "", Nothing, FontType.pdoTimesRoman, 24, "Enter phone number (7 or 10 digits)")
				Rect(1) = Rect(1) - 50 : Rect(3) = Rect(3) - 50
				FormDoc.CreateTextField("Field3", 1, Rect, AlignType.pdoAlignLeft, FieldBorderType.pdoFieldBorderSolid, 12, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, 2, False, False, False, False, Nothing, "", Nothing, FontType.pdoTimesRoman, 24, "Enter phone number (7 or 10 digits)")
				
				'Add the PhoneJS script to the Format (onKeyPress) of both
				'new phone fields.
				FormDoc.GetField("Field2").SetFieldAction(FieldTriggerType.pdoKeystroke, PhoneJS)
				' Both phone fields share one script. Seven digits such as 5551234 become
				' 555-1234, and ten digits such as 2125551234 become 1-212-555-1234. Any other
				' input fails both patterns and is left unchanged.
				FormDoc.GetField("Field3").SetFieldAction(FieldTriggerType.pdoKeystroke, PhoneJS)
				
				'Create a digital signature field
				FormDoc.NewPage(0)
				Rect(0) = 10 : Rect(1) = 365 : Rect(2) = 270 : Rect(3) = 315
				' The signature field is 260 by 50 points and is visible on screen but not
				' printed.
				FormDoc.CreateSignatureField("SigField1", 1, Rect, FieldBorderType.pdoFieldBorderSolid, FieldDisplayType.pdoFieldDisplayNoPrint, Nothing, 0, False, False, Nothing, "", Nothing, 10, "Signature Field")
				
				'The following locks the digital signature to fields on the form.
				'If you omit this step and the document contains no digital 
				'signatures, the entire form will be locked after Acrobat applies 
				'to it the first digital signature (without locks).
				ReDim fldName(2)
				' ReDim fldName(2) gives indices 0 to 2, so adding a name means raising the bound.
				' Each name must match a field created above, or the lock list refers to nothing.
				fldName(0) = "Field1" : fldName(1) = "Button1" : fldName(2) = "SigField1"
				FormDoc.GetField("SigField1").SetSignatureFieldLocks(fldName, LockType.pdoExclude)
				
				'The following locks the entire document.
				'If you want to lock only the fields referenced by the 
				'digital signature, omit this step.
				FormDoc.SetRequired(True, "SigField1", LockType.pdoExclude)
				'The PFX file name must be fully qualified.
				FormDoc.GetField("SigField1").SignDocument("C:\Documents and Settings\Sample User\Application Data\Adobe\Acrobat\7.0\Security\SampleUser.pfx", "password")
				'*** Use the above statement if you have a password on your PFX file.
				
				'Save the form
				FormDoc.Save(SaveType.pdoSaveChangesOnly)
				' The document is closed only after Save. Closing first would drop the form and
				' signature changes.
				FormDoc.CloseDoc()
				
				'The following statement is only necessary if you want to
				'view the PDF or perform additional manipulations on it.
				'Do not execute the following statement on a multi-page PDF in a loop.
				'It will not only eat up all available memory, it will on occasion
				'generate an internal memory error in Acrobat.
				oPDFmaker.GarbageCollect()
				'Open the PDF in Acrobat
				oPDFmaker.OpenPDF(infile)
			End If
		End If
	End Sub
	
	Private Sub Command53_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command53.Click
		On Error Resume Next
		
		Dim infile, outfile As String
		
		System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
		
		oPDFmaker.CloseAcrobat()
		infile = AppPath & "\debug.pdf"
		outfile = AppPath & "\debug.doc"
		oPDFmaker.CreatePDFfromWord(infile, outfile)
		
		If Err.Number Then
			MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
			MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
		End If
		
		If Err.Number = 0 Then
			
			Dim RGB(3) As Object
			Dim wmDoc As Document
			
			wmDoc = oPDFmaker.OpenDocument(infile)
			If wmDoc Is Nothing Then
				MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
			Else
				RGB(0) = "RGB" : RGB(1) = 0 : RGB(2) = 0 : RGB(3) = 1
				wmDoc.AddWatermarkFromText("This is a watermark", False, 0, AlignType.pdoAlignCenter, FontType.pdoHelveticaBold, 20, RGB, 1, 3, True, True, True, 1, 1, 0, 0, False, 1, False, 45, 0.25)
				' A failed watermark does not stop the save below, and this message is the only
				' sign of the failure.
				If Err.Number Then
					MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error")
				End If
				wmDoc.Save(SaveType.pdoSaveChangesOnly)
				wmDoc.CloseDoc()
				
				oPDFmaker.GarbageCollect()
				oPDFmaker.OpenPDF(infile)
			End If
		End If
		
		System.Windows.Forms.Cursor.Current = Cursors.Default
	End Sub
	
	Private Sub Command54_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command54.Click
		On Error Resume Next
		
		Dim infile, outfile As String
		
		System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
		
		oPDFmaker.CloseAcrobat()
		infile = AppPath & "\debug.pdf"
		outfile = AppPath & "\debug.doc"
		oPDFmaker.CreatePDFfromWord(infile, outfile)
		
		If Err.Number Then
			MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
			MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
		End If
		
		If Err.Number = 0 Then
			
			Dim RGB(3) As Object
			Dim wmDoc As Document
			
			wmDoc = oPDFmaker.OpenDocument(infile)
			If wmDoc Is Nothing Then
				MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
			Else
				RGB(0) = "RGB" : RGB(1) = 0 : RGB(2) = 0 : RGB(3) = 1
				' PDF units are 1/72 inch, so these offsets are 2 inches and minus 1 inch.
				wmDoc.AddWatermarkFromFile(AppPath & "\wmark.pdf", 1, 1, 3, True, True, True, 1, 1, 2 * 72, -72, False, 1, False, 45, 0.25)
				' A missing or unreadable wmark.pdf shows only this message, and the document is
				' still saved.
				If Err.Number Then
					MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error")
				End If
				wmDoc.Save(SaveType.pdoSaveChangesOnly)
				wmDoc.CloseDoc()
				
				oPDFmaker.GarbageCollect()
				oPDFmaker.OpenPDF(infile)
			End If
		End If
		
		System.Windows.Forms.Cursor.Current = Cursors.Default
	End Sub
End Class
