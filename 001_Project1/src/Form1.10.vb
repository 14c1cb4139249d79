Option Strict Off
Option Explicit On

Imports GardeVel

Partial Friend Class Form1
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Converts form.doc into form.pdf, adds labels, input fields, buttons and a radio group, saves
    ''' it, lists the field names and opens the result.
    ''' </summary>
    Private Sub Command74_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command74.Click
        ' From here on no runtime error stops the method, so the Err.Number checks below are the
        ' only way a failure is noticed.
        On Error Resume Next

        'Change to hourglass cursor
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim myDoc As GardeVel.Document
        Dim FileName As String
        Dim DocFileName As String
        Dim i As Short
        Dim myFCoordinates As Object
        Dim myColor(3) As Object
        Dim myValues(1) As String
        Dim myFieldNames As Object
        Dim strFieldNames As String
        Dim iFieldCount As Short
        FileName = AppPath & "\form.pdf"
        DocFileName = AppPath & "\form.doc"

        'In case Acrobat is open, close it
        oPDFmaker.CloseAcrobat()

        'Creates a PDF document from an existing Word document
        oPDFmaker.CreatePDFfromWord(FileName, DocFileName)
        ' Under Option Strict Off any nonzero error number converts to True.
        If Err.Number Then 'If an error occurs
            'Display error number
            MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
        End If

        'Add textfields and checkboxes
        Dim MyArray(3) As Object
        ReDim MyArray(3)

        ' Err is not cleared after the conversion, so an error from CreatePDFfromWord is still set
        ' here and skips all field creation.
        If Err.Number = 0 Then
            'Open Document
            myDoc = oPDFmaker.OpenDocument(FileName)

            ' A Nothing document means the PDF could not be opened, so every later field call
            ' would fail silently.
            If myDoc Is Nothing Then
                MsgBox("Unable to create object. You must have " & _
                "Adobe Acrobat Standard or Professional installed.")
                Exit Sub
            End If

            ' This colour array is shared by the labels, both buttons, the document foreground
            ' colour and the radio labels, so changing it changes all of them.
            myColor(0) = "G"
            myColor(1) = 1
            myColor(2) = 0
            myColor(3) = 0

            'Locate Label1
            myFCoordinates = myDoc.GetTextCoordinates("Label1")
            ' The rectangle is x1, y1, x2, y2 taken from the label's position. For a label at
            ' (100, 700) it is 100, 700, 360, 650, a box 260 wide and 50 high.
            MyArray(0) = myFCoordinates(0)
            MyArray(1) = myFCoordinates(1)
            MyArray(2) = myFCoordinates(0) + 260
            MyArray(3) = myFCoordinates(1) - 50

            'Create textfield
            myDoc.CreateTextField("Label1", 1, MyArray, 0, FieldBorderType.pdoFieldBorderInset, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThick, False, False, True, False, myColor, "", Nothing, FontType.pdoCourier, 24, "", "Enter Number", FieldTriggerType.pdoNone, "", 0)

            'Locate Label2
            myFCoordinates = myDoc.GetTextCoordinates("Label2")
            MyArray(0) = myFCoordinates(0)
            MyArray(1) = myFCoordinates(1)
            MyArray(2) = myFCoordinates(0) + 260
            MyArray(3) = myFCoordinates(1) - 50

            'Create textfield
            myDoc.CreateTextField("Label2", 1, MyArray, 0, FieldBorderType.pdoFieldBorderInset, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThick, False, False, True, False, myColor, "", Nothing, FontType.pdoCourier, 24, "", "Enter Number", FieldTriggerType.pdoNone, "", 0)

            'Locate Label3
            myFCoordinates = myDoc.GetTextCoordinates("Label3")
            MyArray(0) = myFCoordinates(0)
            MyArray(1) = myFCoordinates(1)
            MyArray(2) = myFCoordinates(0) + 260
            MyArray(3) = myFCoordinates(1) - 50

            'Create textfield
            myDoc.CreateTextField("Label3", 1, MyArray, 0, FieldBorderType.pdoFieldBorderInset, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThick, False, False, True, False, myColor, "", Nothing, FontType.pdoCourier, 24, "", "Result", FieldTriggerType.pdoNone, "", 0)

            'Locate TextBox1
            myFCoordinates = myDoc.GetTextCoordinates("TextBox1")
            'Found TextBox field
            MyArray(0) = myFCoordinates(0)
            MyArray(1) = myFCoordinates(1)
            ' The input fields are 150 wide instead of 260, still 50 high.
            MyArray(2) = myFCoordinates(0) + 150
            MyArray(3) = myFCoordinates(1) - 50

            'Create textfield
            myDoc.CreateTextField("Field1", 1, MyArray, 0, FieldBorderType.pdoFieldBorderSolid, 10, False, 0, CStr(2), FieldDisplayType.pdoFieldDisplayNoPrint, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThick, False, False, False, False, Nothing, "", Nothing, FontType.pdoCourier, 24, "Enter number", Nothing, FieldTriggerType.pdoKeystroke, "var txtField = event.target; txtField.fillColor = color.red; txtField.textColor = color.white;", 0)
            ' Actions can only be set once the field exists. The name must match the one given to
            ' CreateTextField. The keystroke script set at creation turns the field red while
            ' typing, and this blur script turns it back to white.
            myDoc.GetField("Field1").SetFieldAction(FieldTriggerType.pdoOnBlur, "var txtField = event.target; txtField.fillColor = color.white; txtField.textColor = color.black;")
            ' event.change holds the inserted text and must be one digit, or empty for a deletion, so
            ' a multi-digit paste is refused. The check runs only while willCommit is false, which is during
            ' typing and not on commit.
            myDoc.GetField("Field1").SetFieldAction(FieldTriggerType.pdoKeystroke, "var re = /^\d?$/;if (event.willCommit == false) { if (re.test(event.change) == false) { app.beep(); event.rc = false; } }")

            'Locate TextBox2
            myFCoordinates = myDoc.GetTextCoordinates("TextBox2")
            'Found TextBox field
            MyArray(0) = myFCoordinates(0)
            MyArray(1) = myFCoordinates(1)
            MyArray(2) = myFCoordinates(0) + 150
            MyArray(3) = myFCoordinates(1) - 50

            'Create textfield
            myDoc.CreateTextField("Field2", 1, MyArray, 0, FieldBorderType.pdoFieldBorderSolid, 10, False, 1, CStr(3), FieldDisplayType.pdoFieldDisplayNoPrint, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThick, False, False, False, False, Nothing, "", Nothing, FontType.pdoCourier, 24, "Enter number", Nothing, FieldTriggerType.pdoKeystroke, "var txtField = event.target; txtField.fillColor = color.red; txtField.textColor = color.white;", 0)
            myDoc.GetField("Field2").SetFieldAction(FieldTriggerType.pdoOnBlur, "var txtField = event.target; txtField.fillColor = color.white; txtField.textColor = color.black;")
            myDoc.GetField("Field2").SetFieldAction(FieldTriggerType.pdoKeystroke, "var re = /^\d?$/;if (event.willCommit == false) { if (re.test(event.change) == false) { app.beep(); event.rc = false; } }")

            'Locate TextBox3
            myFCoordinates = myDoc.GetTextCoordinates("TextBox3")
            'Found TextBox field
            MyArray(0) = myFCoordinates(0)
            MyArray(1) = myFCoordinates(1)
            MyArray(2) = myFCoordinates(0) + 150
            MyArray(3) = myFCoordinates(1) - 50

            'Create textfield
            myDoc.CreateTextField("Field3", 1, MyArray, 0, FieldBorderType.pdoFieldBorderSolid, 10, False, 2, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThick, False, False, True, False, Nothing, "", Nothing, FontType.pdoCourier, 24, "Enter text here", Nothing, FieldTriggerType.pdoCalculate, "var f1 = this.getField('Field1');var f2 = this.getField('Field2');var f = this.getField('Radio');if(f.isBoxChecked(0)) event.value = f1.value + f2.value;else event.value = f1.value - f2.value;", 0)

            ' The foreground colour is set only after the three labels and three input fields
            ' exist.
            myDoc.SetColor(ColorType.pdoBlack, myColor)

            'Locate Button1
            myFCoordinates = myDoc.GetTextCoordinates("Button1")
            MyArray(0) = myFCoordinates(0)
            MyArray(1) = myFCoordinates(1)
            MyArray(2) = myFCoordinates(0) + 150
            MyArray(3) = myFCoordinates(1) - 50

            'Add Pushbutton
            myDoc.CreateButtonField("Button1", 1, MyArray, "Calculate", FieldBorderType.pdoFieldBorderSolid, 50, 50, True, FieldDisplayType.pdoFieldDisplayVisible, myColor, FieldLineWidthType.pdoFieldLineWidthThick, False, Nothing, "", Nothing, FontType.pdoCourier, 20, "Button Field", FieldTriggerType.pdoMouseUp, "this.calculateNow();", 0)

            'Locate Button2
            myFCoordinates = myDoc.GetTextCoordinates("Button2")
            MyArray(0) = myFCoordinates(0)
            MyArray(1) = myFCoordinates(1)
            MyArray(2) = myFCoordinates(0) + 150
            MyArray(3) = myFCoordinates(1) - 50

            'Add Pushbutton
            myDoc.CreateButtonField("Button2", 1, MyArray, "Submit", FieldBorderType.pdoFieldBorderSolid, 50, 50, True, FieldDisplayType.pdoFieldDisplayVisible, myColor, FieldLineWidthType.pdoFieldLineWidthThick, False, Nothing, "", Nothing, FontType.pdoCourier, 20, "Button Field", FieldTriggerType.pdoMouseUp, "this.submitForm('http://www.website.com/langerhans.asp', false, true);", 0)

            'create radiobutton fields
            myColor(0) = "G"
            myColor(1) = 1
            ' The order Add, Subtract gives the radio values. The Field3 script tests
            ' isBoxChecked(0), which is the widget created first with the value Add.
            ReDim myValues(1)
            myValues(0) = "Add"
            myValues(1) = "Subtract"

            'Locate Label4
            myFCoordinates = myDoc.GetTextCoordinates("Label4")
            MyArray(0) = myFCoordinates(0)
            MyArray(1) = myFCoordinates(1)
            MyArray(2) = myFCoordinates(0) + 40
            ' Label4 and Label5 are 40 wide and 20 high.
            MyArray(3) = myFCoordinates(1) - 20
            'Create textfield
            myDoc.CreateTextField("Label4", 1, MyArray, 2, FieldBorderType.pdoFieldBorderInset, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThick, False, False, True, False, myColor, "", Nothing, FontType.pdoCourier, 24, "", "+", FieldTriggerType.pdoNone, "", 0)
            'Calculate radio button location
            MyArray(0) = MyArray(0) + 40
            MyArray(2) = MyArray(2) + 40

            'Create button
            myDoc.CreateRadioButtonField("Radio", 1, MyArray, myValues, FieldBorderType.pdoFieldBorderSolid, myValues(0), FieldDisplayType.pdoFieldDisplayVisible, Nothing, FieldLineWidthType.pdoFieldLineWidthThick, False, False, Nothing, "", Nothing, 8, "", myValues(0), False, FieldTriggerType.pdoNone, "", 0, GlyphStyleType.pdoCircle)

            'Locate Label5
            myFCoordinates = myDoc.GetTextCoordinates("Label5")
            MyArray(0) = myFCoordinates(0)
            MyArray(1) = myFCoordinates(1)
            MyArray(2) = myFCoordinates(0) + 40
            MyArray(3) = myFCoordinates(1) - 20
            'Create textfield
            myDoc.CreateTextField("Label5", 1, MyArray, 2, FieldBorderType.pdoFieldBorderInset, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThick, False, False, True, False, myColor, "", Nothing, FontType.pdoCourier, 24, "", "-", FieldTriggerType.pdoNone, "", 0)
            'Calculate radio button location
            MyArray(0) = MyArray(0) + 40
            ' This second call uses the same name "Radio", so it adds a widget to the group rather
            ' than a new field. It must stay after the Add widget so index 0 still means Add.
            MyArray(2) = MyArray(2) + 40

            'Create button
            myDoc.CreateRadioButtonField("Radio", 1, MyArray, myValues, FieldBorderType.pdoFieldBorderSolid, myValues(1), FieldDisplayType.pdoFieldDisplayVisible, Nothing, FieldLineWidthType.pdoFieldLineWidthThick, False, False, Nothing, "", Nothing, 8, "", Nothing, False, FieldTriggerType.pdoNone, "", 0, GlyphStyleType.pdoCross)

            'Read all fieldnames in the document
            iFieldCount = myDoc.GetFieldsArray(myFieldNames)
            ' strFieldNames starts as Nothing, which concatenates as an empty string.
            For i = 0 To UBound(myFieldNames)
                strFieldNames = strFieldNames & myFieldNames(i) & vbCrLf
            Next i
            'Display fieldnames
            MsgBox(strFieldNames, MsgBoxStyle.OkOnly, CStr(iFieldCount) & " fields created")

            'Save and close
            myDoc.Save(0)
            'Close the document
            myDoc.CloseDoc()

            'Clean up variables
            oPDFmaker.GarbageCollect()
            '*** The GarbageCollect function releases all object data ***
            '*** including the Document object. The setting of an       ***
            '*** object to Nothing is no longer necessary               ***

            'Open created PDF in Adobe Acrobat or Acrobat Reader

            oPDFmaker.OpenPDF(FileName)
        End If
        'Change back to normal cursor
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

	''' <summary>
	''' Converts debug.doc into debug.pdf, attaches two files and opens the result.
	''' </summary>
	Private Sub Command75_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command75.Click
        On Error Resume Next

        'Change to hourglass cursor
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim aDoc As GardeVel.Document
        Dim success As Boolean
        Dim FileName As String
        Dim DocFileName As String
        FileName = AppPath & "\debug.pdf"
        DocFileName = AppPath & "\debug.doc"

        'In case Acrobat is open, close it
        oPDFmaker.CloseAcrobat()

        'Creates a PDF document from an existing Word document
        oPDFmaker.CreatePDFfromWord(FileName, DocFileName)
        If Err.Number Then 'If an error occurs
            'Display error number
            MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
        End If

        ' As in Command74_Click, an uncleared error from the conversion skips the attachment step.
        If Err.Number = 0 Then
            'Open Document
            aDoc = oPDFmaker.OpenDocument(FileName)

            If aDoc Is Nothing Then
                MsgBox("Unable to create object. You must have " & _
                "Adobe Acrobat Standard or Professional installed.")
                Exit Sub
            End If

            'Adds 1 or more attachment files to the document
            success = aDoc.AttachFile("File1", AppPath & "\file.ppt")
            success = aDoc.AttachFile("File2", AppPath & "\file.txt")
            ' Only the result of the second AttachFile call is tested here.
            If success Then 'Must save in order to take effect
                aDoc.Save(0)
            Else 'An error occurs in trying to attach the file
                MsgBox("Unable to attach file." + vbCrLf + Err.Description, MsgBoxStyle.Critical)
            End If

            'Close the document
            aDoc.CloseDoc()

            'Clean up variables
            oPDFmaker.GarbageCollect()
            '*** The GarbageCollect function releases all object data ***
            '*** including the Document object. The setting of an       ***
            '*** object to Nothing is no longer necessary               ***

            'Open created PDF in Adobe Acrobat or Acrobat Reader

            oPDFmaker.OpenPDF(FileName)
        End If
        'Change back to normal cursor
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        On Error Resume Next

        'Change to hourglass cursor
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim FileName As String
        Dim TextFileName As String
		Dim FilePassword As String
		
		FileName = AppPath & "\file.pdf"
        TextFileName = AppPath & "\file.txt"

        'In case Acrobat is open, close it
        oPDFmaker.CloseAcrobat()

        'Create the actual PDF document from a text file
        oPDFmaker.CreatePDFfromTextFile(FileName, TextFileName, chkSecurity.Checked)
		
		' The protection choice is passed into the creation call itself, so it cannot be changed
		' afterwards in this method.
		If Err.Number Then'If an error occurs
            'Change back to normal cursor
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            'Display error number
            MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error")
			MsgBox("Word must be installed on this machine to use this function.", MsgBoxStyle.Information)
            Exit Sub
		End If
		
		If chkSecurity.Checked Then
            FilePassword = "opensezme"
		Else
			FilePassword = ""
		End If
		
		'Change back to normal cursor
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        'Clean up variables
        oPDFmaker.GarbageCollect()

        'Loads and displays a PDF document in Acrobat Reader
		oPDFmaker.OpenPDF(FileName,4)
	End Sub
	
	Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
		On Error Resume Next

		'Change to hourglass cursor
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim FileName As String
        Dim TextFileName As String
		
		FileName = AppPath & "\file.ps"
        TextFileName = AppPath & "\file.txt"
		
        'Create a PostScript file from a text file
        oPDFmaker.CreatePSfromTextFile(FileName, TextFileName)
		
        If Err.Number Then'If an error occurs
            'Change back to normal cursor
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            'Display error number
            MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error")
			MsgBox("Word must be installed on this machine to use this function.", MsgBoxStyle.Information)
            Exit Sub
		End If
        'Change back to normal cursor
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        'Clean up variables
        oPDFmaker.GarbageCollect() 
        MsgBox("PostScript file created.", MsgBoxStyle.Information, "Message")

    End Sub

    Private Sub Form1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Every click handler uses this instance. It exists only from Load until Dispose in
        ' Form1_Closed.
        oPDFmaker = New GardeVel.CreatePDF
        ' This is set before the title is built, so the title shows this path rather than the
        ' default.
        oPDFmaker.TempFilePath = My.Settings.TempFilePath


		AppName = "PDF Maker Class .NET Demo"
		Me.Text = AppName & " - Acrobat Version: " & oPDFmaker.AcrobatVersion & ", Print Driver: " & oPDFmaker.PrinterName & ", Temporary File Path: " & oPDFmaker.TempFilePath

        ' The handlers append "\name" to this path, so it must not end with a backslash.
        AppPath = My.Settings.AppPath
	End Sub
	
	Private Sub Form1_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        ' After Dispose the instance must not be used again, so no handler may run after the form
        ' closes.
        oPDFmaker.Dispose()
	End Sub

	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		oPDFmaker.CloseAcrobat()
	End Sub
End Class
