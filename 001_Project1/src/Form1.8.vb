Option Strict Off
Option Explicit On
Imports GardeVel
Imports ADODB
Partial Friend Class Form1
    Inherits System.Windows.Forms.Form
    Public WithEvents Button2 As System.Windows.Forms.Button

    Private Sub Command59_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command59.Click
        ' With Resume Next a failing call does not stop the handler. Only the Err test after
        ' CreatePDFfromWord and the Nothing test after OpenDocument catch failures, so errors from
        ' later calls such as Save go unreported.
        On Error Resume Next

        Dim pdf As String
        Dim doc As String
        Dim doc1 As Document

        Cursor.Current = Cursors.WaitCursor

        ' Each handler ends by showing the PDF with OpenPDF. Closing Acrobat first keeps that
        ' earlier view from still holding the file this handler is about to rebuild.
        oPDFmaker.CloseAcrobat()

        pdf = AppPath & "\debug.pdf"
        doc = AppPath & "\debug.doc"

        'Create a PDF from MS Word
        oPDFmaker.CreatePDFfromWord(pdf, doc)
        If Err.Number <> 0 Then
            MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Message")
        End If

        ' This branch runs only when creating the PDF from Word set no error, so a failed
        ' conversion never goes on to open a stale or missing PDF.
        If Err.Number = 0 Then
            'Open the PDF
            doc1 = oPDFmaker.OpenDocument(pdf)
            If doc1 Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat " & _
                        "Standard or Professional installed.")
            Else
                'Set page rotation
                doc1.SetPageRotations(1, 3, RotationType.pdo_90)
                doc1.SetPageRotations(5, 5, RotationType.pdo180)
                doc1.SetPageRotations(8, 10, RotationType.pdo270)

                'Save and close PDF
                doc1.Save(SaveType.pdoSaveChangesOnly)
                ' The document is saved and closed before OpenPDF, so the viewer shows the saved
                ' result.
                doc1.CloseDoc()

                oPDFmaker.GarbageCollect()

                'Show the PDF file
                oPDFmaker.OpenPDF(pdf)
            End If
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        On Error Resume Next

        Dim pdf As String
        Dim ps As String
        Dim xls As String
        Dim worksheet As String
        Dim usepassword As String

        Cursor.Current = Cursors.WaitCursor

        'Close acrobat
        oPDFmaker.CloseAcrobat()

        'Initialize variables
        ps = AppPath & "\sample.ps"
        pdf = AppPath & "\sample.pdf"
        xls = AppPath & "\sample.xls"
        worksheet = "October"

        'Create the postscipt file header from an Excel spreadsheet
        oPDFmaker.CreatePSfromExcel(ps, xls, 1, worksheet)
        If Err.Number <> 0 Then
            ' The cursor is reset here because Exit Sub skips the reset further down.
            Cursor.Current = Cursors.Default
            MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error")
            MsgBox("Excel must be installed on this machine to use this function.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        'Create a PDF from this PS header
        oPDFmaker.CreatePDFfromPS(pdf, ps, chkSecurity.Checked)
        If chkSecurity.Checked Then usepassword = "opensezme"
        Cursor.Current = Cursors.Default

        '"Garbage" collection saves time when saving & closing the PDF
        '(very small files you don't need to worry about it)
        oPDFmaker.GarbageCollect()

        'Show the pdf
        oPDFmaker.OpenPDF(pdf)

    End Sub

    Private Sub Command60_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command60.Click
        On Error Resume Next

        Dim pdf As String
        Dim doc1 As Document

        pdf = AppPath & "\wmark.pdf"

        doc1 = oPDFmaker.OpenDocument(pdf)
        If doc1 Is Nothing Then
            MsgBox("Unable to create object. You must have Adobe Acrobat " & _
                    "Standard or Professional installed.")
            Exit Sub
        End If

        'Send the PDF to the printer
        doc1.PrintDocument(True, 0, 0, True, False, False, False, False)

        doc1.CloseDoc()
    End Sub

    Private Sub Command61_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command61.Click
        On Error Resume Next

        Dim pdf As String
        Dim doc As String
        Dim j As Integer
        Dim doc1 As Document
        Dim b As Boolean
        Dim arr(,) As Object

        Cursor.Current = Cursors.WaitCursor

        b = oPDFmaker.CloseAcrobat()

        pdf = AppPath & "\debug.pdf"
        doc = AppPath & "\debug.doc"

        'Create a PDF from MS Word
        oPDFmaker.CreatePDFfromWord(pdf, doc)
        If Err.Number <> 0 Then
            MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Message")
        End If

        If Err.Number = 0 Then
            'Open the PDF
            doc1 = oPDFmaker.OpenDocument(pdf)
            If doc1 Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat " & _
                        "Standard or Professional installed.")
            Else
                ' Only a return value of 1 counts as success. In any other case arr is not used
                ' and the PDF is closed without saving.
                j = oPDFmaker.ExcelToTwoDArray(AppPath & "\bmarks.xls", 1, 2, 1, 11, 5, arr, False, "", "")
                If j = 1 Then
                    'Create bookmarks
                    j = doc1.CreateBookmarksFromArray(arr)
                    b = doc1.SetPageView(PageViewStyle.pdoPageViewBookmarks)

                    doc1.Save(SaveType.pdoSaveChangesOnly)
                    doc1.CloseDoc()
                    oPDFmaker.GarbageCollect()
                    oPDFmaker.OpenPDF(pdf, "A.2")
                Else
                    ' On failure the document is closed unsaved, so the PDF stays as Word produced
                    ' it.
                    doc1.CloseDoc()
                    MsgBox("Error occurred in function ExcelToTwoDArray()", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Error")
                End If
            End If
        End If

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub Command62_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command62.Click
        On Error Resume Next

        Dim pdf As String
        Dim doc As String
        Dim doc1 As Document

        Cursor.Current = Cursors.WaitCursor

        oPDFmaker.CloseAcrobat()

        pdf = AppPath & "\blank.pdf"
        doc = AppPath & "\blank.doc"

        'Create a PDF from MS Word
        oPDFmaker.CreatePDFfromWord(pdf, doc)
        If Err.Number <> 0 Then
            MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Message")
        End If

        Dim rect(3) As Object
        Dim Items(0) As String
        Dim color(3) As Object

        If Err.Number = 0 Then
            'Open the PDF
            doc1 = oPDFmaker.OpenDocument(pdf)
            If doc1 Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat " & _
                        "Standard or Professional installed.")
            Else
                ' rect holds two corners: 10,765 and 35,745 give a box 25 wide and 20 tall.
                rect(0) = 10
                rect(1) = 765
                rect(2) = 35
                rect(3) = 745
                ' "Lemon" is also passed as the export value below; keep the two in step.
                Items(0) = "Lemon"

                '-------------------------------------------------------------------------
                doc1.CreateCheckBoxField("MyField", 1, rect, Items, 1, "", 0, Nothing, 2, False, False, Nothing, "", _
                                                    Nothing, 10, "Select a fruit", "Lemon", 0, "app.alert('I was clicked.', 1, 0);", 0, 0)

                'Fill the field
                Dim myField As GardeVel.Field = doc1.GetField("MyField")

                ' Color arrays start with a color-space tag. "RGB" is followed by red, green and
                ' blue from 0 to 1, so 0, 1, 1 gives cyan.
                color(0) = "RGB"
                color(1) = 0 : color(2) = 1 : color(3) = 1
                myField.FillColor = color

                '-------------------------------------------------------------------

                'Save and close PDF
                doc1.Save(SaveType.pdoSaveChangesOnly)
                doc1.CloseDoc()

                oPDFmaker.GarbageCollect()

                'Show the pdf
                oPDFmaker.OpenPDF(pdf)
            End If
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Command63_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command63.Click
        On Error Resume Next

        Dim pdf As String
        Dim doc As String
        Dim j As Integer
        Dim doc1 As Document
        Dim b As Boolean
        Dim arr(,) As Object

        Cursor.Current = Cursors.WaitCursor

        b = oPDFmaker.CloseAcrobat()

        pdf = AppPath & "\debug.pdf"
        doc = AppPath & "\debug.doc"

        'Create a PDF from MS Word
        oPDFmaker.CreatePDFfromWord(pdf, doc)
        If Err.Number <> 0 Then
            MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Message")
        End If

        If Err.Number = 0 Then
            'Open the PDF
            doc1 = oPDFmaker.OpenDocument(pdf)
            If doc1 Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat " & _
                        "Standard or Professional installed.")
            Else
                ' bmarks.txt is read as tab-separated columns; a return of 1 is required before
                ' arr is used.
                j = oPDFmaker.TextFileToArray(AppPath & "\bmarks.txt", arr, vbTab, False)
                If j = 1 Then
                    'Create bookmarks
                    j = doc1.CreateBookmarksFromArray(arr)
                    b = doc1.SetPageView(PageViewStyle.pdoPageViewBookmarks)

                    doc1.Save(SaveType.pdoSaveChangesOnly)
                    doc1.CloseDoc()
                    oPDFmaker.GarbageCollect()
                    oPDFmaker.OpenPDF(pdf, "A.2")
                Else
                    doc1.CloseDoc()
                    MsgBox("Error occurred in function TextFileToArray()", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Error")
                End If
            End If
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Command64_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command64.Click
        On Error Resume Next

        Dim pdf As String
        Dim doc As String
        Dim doc1 As Document

        oPDFmaker.CloseAcrobat()

        pdf = AppPath & "\blank.pdf"
        doc = AppPath & "\blank.doc"

        'Create a PDF from MS Word
        oPDFmaker.CreatePDFfromWord(pdf, doc)
        If Err.Number <> 0 Then
            MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Message")
        End If

        'NOTE: CreateTextField, as well as CreateCheckBoxField,
        'CreateRadioButtonField....etc., all return the index of the
        'created field.  This is handy if you would like to create
        'an invisible array to reference your fields.  For your reference,
        'look at the CreateButtonField(), CreateCheckBoxField(),
        'CreateListBoxField(), and of course this one!

        If Err.Number = 0 Then
            'Open the PDF
            doc1 = oPDFmaker.OpenDocument(pdf)
            If doc1 Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat " & _
                        "Standard or Professional installed.")
                Exit Sub
            End If

            'Text field variables
            Dim rect(3) As Object
            Dim color(3) As Object

            '---------------------------------------------------------
            '-----CREATE THE SECOND GROUP OF FIELDS FOR OUR BUTTONS---

            'Create the first label for our addition and subtraction buttons
            rect(0) = 10
            ' The label box spans x 10–270 and y 765–715, which makes it 50 tall.
            rect(1) = 765
            rect(2) = 270
            rect(3) = 715
            ' A "G" color array is gray with a single level in color(1); 1 is white, and color(2)
            ' and color(3) are ignored for this space.
            color(0) = "G" : color(1) = 1 : color(2) = 0 : color(3) = 0
            doc1.CreateTextField("Label1", 1, rect, 0, 0, 0, 0, 0, "", 0, True, False, Nothing, 0, False, False, True, False, _
                                            color, "", Nothing, 0, 24, "", "Enter Number", 10, "", 0)

            'Create the second label for our addition and subtraction buttons
            rect(1) = rect(1) - 70 : rect(3) = rect(3) - 70
            ' Each row moves down 70, leaving a 20-unit gap under a 50-tall box. Label2 spans
            ' 695–645 and Label3 spans 625–575.
            doc1.CreateTextField("Label2", 1, rect, 0, 0, 0, 0, 0, "", 0, True, False, Nothing, 0, False, False, True, False, _
                                            color, "", Nothing, 0, 24, "", "Enter Number", 10, "", 0)

            'Create the text field where the results of the addition or subtraction are displayed
            rect(1) = rect(1) - 70 : rect(3) = rect(3) - 70
            doc1.CreateTextField("Label3", 1, rect, 0, 0, 0, 0, 0, "", 0, True, False, Nothing, 0, False, False, True, False, _
                                            color, "", Nothing, 0, 24, "", "Result", 10, "", 0)


            '--------------------------------------------------------------
            '-----CREATE THE FIRST GROUP OF FIELDS THAT CAN BE INPUTTED----

            'Create the first text field for adding or subtracting
            rect(0) = 200
            ' The top row is reset to 765/715 so Field1–Field3 line up beside Label1–Label3, at x
            ' 200–370.
            rect(1) = 765
            rect(2) = 370
            rect(3) = 715
            ' Field1 and Field2 each get a keystroke script. While typing (willCommit false),
            ' /^\d?$/ accepts a change only if it is one digit or empty (a deletion); anything else beeps and is
            ' rejected. The names Field1 and Field2 must match those read by Field3's calculate
            ' script.
            doc1.CreateTextField("Field1", 1, rect, 0, 1, 10, 0, 0, "2", 2, True, False, Nothing, 2, False, False, _
                                            False, False, Nothing, "", Nothing, 0, 24, "Enter number", "4", 4, _
                                            "var txtField = event.target; txtField.fillColor = color.red; txtField.textColor = color.white;", 0)

            'Format the field so the text will turn white when entered
            doc1.GetField("Field1").SetFieldAction(5, "var txtField = event.target; txtField.fillColor = color.transparent; txtField.textColor = color.black;")

            'Non Calc Now only accepts numbers (it tests and warns when non numbers entered)
            doc1.GetField("Field1").SetFieldAction(6, _
                            "var re = /^\d?$/;if (event.willCommit == false) { if (re.test(event.change) == false) { app.beep(); event.rc = false; } }")

            'Create the second text field for adding or subtracting
            rect(1) = rect(1) - 70 : rect(3) = rect(3) - 70
            doc1.CreateTextField("Field2", 1, rect, 0, 1, 10, 0, 1, "2", 2, True, False, Nothing, 2, False, False, _
                                            False, False, Nothing, "", Nothing, 0, 24, "Enter number", "2", 4, _
                                            "var txtField = event.target; txtField.fillColor = color.red; txtField.textColor = color.white;", 0)

            'Format the field so that the text will turn white when entered
            doc1.GetField("Field2").SetFieldAction(5, "var txtField = event.target; txtField.fillColor = color.transparent; txtField.textColor = color.black;")

            'Non Calc Now only accepts numbers (it tests and warns when non numbers entered)
            doc1.GetField("Field2").SetFieldAction(6, _
                            "var re = /^\d?$/;if (event.willCommit == false) { if (re.test(event.change) == false) { app.beep(); event.rc = false; } }")

            'Create the third text field for the results
            rect(1) = rect(1) - 70 : rect(3) = rect(3) - 70
            ' The script adds Field1 and Field2 when widget 0 of the "Radio" group is checked and
            ' subtracts otherwise. Renaming any of the three fields breaks it without any error.
            doc1.CreateTextField("Field3", 1, rect, 0, 1, 10, 0, 2, "", 0, True, False, Nothing, 2, False, False, True, False, Nothing, "", Nothing, 0, 24, "Enter text here", Nothing, 8, _
                                            "var f1 = this.getField('Field1');var f2 = this.getField('Field2');var f = this.getField('Radio');if(f.isBoxChecked(0)) event.value = f1.value + f2.value;else event.value = f1.value - f2.value;", 0)

            '--------------------------------------------------------------
            '----CREATE THE BUTTON FIELD THAT WILL TELL OUR FIELDS TO-----
            '---CALCULATE AND PUT THE RESULT INTO OUR RESULTS FIELD-----

            rect(1) = rect(1) - 70 : rect(3) = rect(3) - 70

            'Set the color that will be used by our button field
            doc1.SetColor(ColorType.pdoGray, color)

            ' After a further 70 step, Button1 sits at y 555–505. calculateNow makes Field3's
            ' calculate script run.
            doc1.CreateButtonField("Button1", 1, rect, "Calculate", 1, 50, 50, True, 0, color, 2, False, Nothing, "", Nothing, 0, 20, "Button Field", 1, _
                                                    "this.calculateNow();", 0)

            '----CREATE THE BUTTON FIELD THAT WILL SHOOT US OFF TO A----
            '------- NEW URL WITH OUR ADDITION!!------------------------

            rect(0) = rect(0) + 180 : rect(2) = rect(2) + 180

            ' Shifting x by 180 puts Button2 at 380–550, on the same row as Button1.
            doc1.CreateButtonField("Button2", 1, rect, "Submit", 1, 50, 50, True, 0, color, 2, False, Nothing, "", Nothing, 0, 20, "Button Field", 1, _
                                                    "this.submitForm('http://www.website.com/langerhans.asp', false, true);", 0)


            '******TO CALCULATE PROPERLY CENTER YOUR MOUSE OVER THE*****
            '*****BUTTON WHEN YOU CLICK IT.  YOU MUST ROLL OVER OR*****
            '*****CENTER YOUR MOUSE WHEN YOU CLICK IT TO TELL THE******
            '*****BUTTON TO FIRE ITS JAVA SCRIPT COMMANDS******

            '-------------------------------------------------------------------------
            '-----CREATE THE THIRD GROUP OF FIELDS - OUR RADIO BUTTONS 
            '-----THIS IS SPECIFIC BECAUSE WE NEED TO GIVE AN EXPORT VALUE
            '-----AND THE NAME OF THE GROUP

            color(0) = "G" : color(1) = 1
            ' The radio row sits at y 755–735, 20 tall, with each piece 50 wide.
            rect(0) = 370 : rect(1) = 755 : rect(2) = 420 : rect(3) = 735

            Dim Items(1) As String
            Items(0) = "Add" : Items(1) = "Subtract"

            doc1.CreateTextField("Label4", 1, rect, 2, 0, 0, 0, 0, "", 0, True, False, Nothing, 0, False, False, _
                                            True, False, color, "", Nothing, 0, 24, "", "+", 10, "", 0)

            ' Each step moves right by 40. Label4 starts at 370, the first radio at 410, Label5 at
            ' 450 and the second radio at 490.
            rect(0) = rect(0) + 40 : rect(2) = rect(2) + 40

            'Create the radio button field
            doc1.CreateRadioButtonField("Radio", 1, rect, Items, 1, Items(0), 0, Nothing, 2, False, False, Nothing, "", _
                                                Nothing, 8, "", Items(0), False, 10, "", 0, 4)

            rect(0) = rect(0) + 40 : rect(2) = rect(2) + 40

            doc1.CreateTextField("Label5", 1, rect, 2, 0, 0, 0, 0, "", 0, True, False, Nothing, 0, False, False, _
                                            True, False, color, "", Nothing, 0, 24, "", "-", 10, "", 0)

            rect(0) = rect(0) + 40 : rect(2) = rect(2) + 40
            ' Reusing the name "Radio" adds a second widget to the same group. Creation order
            ' decides the index, so widget 0 (Add) must be created first for Field3's
            ' isBoxChecked(0) test to mean addition.
            doc1.CreateRadioButtonField("Radio", 1, rect, Items, 1, Items(1), 0, Nothing, 2, False, False, Nothing, "", _
                                                Nothing, 8, "", Nothing, False, 10, "", 0, 3)


            '---------------------------------------------------------------
            '*** Now let's show that all the form fields we created above are
            'present by referencing the GetFieldsArray() function
            '(for debugging purposes only).
            Dim s As String
            Dim sItem As Object
            Dim i As Integer

            ' sItem is filled as a zero-based array of field names. The loop and the title count
            ' both rely on UBound, so 11 names give a count of UBound + 1 = 11.
            doc1.GetFieldsArray(sItem)

            For i = 0 To UBound(sItem)
                ' sItem is indexed late-bound, which compiles only because Option Strict is Off.
                s = s & sItem(i) & vbCrLf
            Next

            MsgBox(s, MsgBoxStyle.OkOnly, UBound(sItem) + 1 & " fields created")

            '--------------------------------------------------------------
            doc1.Save(SaveType.pdoSaveChangesOnly)
            doc1.CloseDoc()

            oPDFmaker.GarbageCollect()

            'Show the pdf
            oPDFmaker.OpenPDF(pdf)
        End If
    End Sub

    Private Sub Command65_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command65.Click
        On Error Resume Next
        Dim pdf, doc As String
        Dim sConn As String
        Dim cn As Connection
        Dim i As Integer
        Dim rs As Recordset
        Dim doc1 As Document
        Dim b As Boolean
        Dim arr(,) As Object

        Cursor.Current = Cursors.WaitCursor

        b = oPDFmaker.CloseAcrobat()

        pdf = AppPath & "\debug.pdf"
        doc = AppPath & "\debug.doc"

        'Create a PDF from MS Word
        oPDFmaker.CreatePDFfromWord(pdf, doc)
        If Err.Number <> 0 Then
            MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Message")
        End If

        If Err.Number = 0 Then
            'Open the PDF
            doc1 = oPDFmaker.OpenDocument(pdf)
            If doc1 Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat " & _
                        "Standard or Professional installed.")
            Else
                'Connect to the database
                sConn = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & _
                                                "\bmarks.mdb;Persist Security Info=False"

                'Create a new Connection object
                cn = New Connection
                ' The Jet 4.0 provider named in sConn is a 32-bit-only component, so this handler
                ' works only when the process runs as 32-bit.
                cn.CursorLocation = 3   'Use adUseClient constant

                'Open the connection to the specified source
                cn.Open(sConn, "", "", -1)

                'Next we'll create a Recordset
                rs = New Recordset
                rs.CursorType = 0   'Use adOpenForwardOnly constant
                rs.CursorLocation = 3   'Use adUseClient constant
                rs.LockType = 1  'Use adLockReadOnly constant

                'Set the recordsets source to the Bookmarks table and set
                'its active connection to the recently created Connection
                'object
                rs.Source = "Select * From Bookmarks"
                ' rs needs an open connection, so cn.Open must come before rs.Open.
                rs.ActiveConnection = cn

                'Open the recordset
                rs.Open()

                'Pass the Recordset object to the RecordsetToArray() function and
                'process the recordset one record at a time (just had to show off!)
                i = oPDFmaker.RecordsetToArray(rs, arr, False)

                ' The recordset and connection are closed only after RecordsetToArray has filled
                ' arr, and the bookmark step below reads only arr. Closing rs before cn releases
                ' them in dependency order.
                rs.Close()
                cn.Close()

                'Release the objects from memory
                rs = Nothing
                cn = Nothing

                ' As with the Excel and text sources, only 1 counts as success.
                If i = 1 Then
                    'Create bookmarks
                    i = doc1.CreateBookmarksFromArray(arr)
                    b = doc1.SetPageView(PageViewStyle.pdoPageViewBookmarks)

                    doc1.Save(SaveType.pdoSaveChangesOnly)
                    doc1.CloseDoc()
                    oPDFmaker.GarbageCollect()
                    oPDFmaker.OpenPDF(pdf, "A.2")
                Else
                    doc1.CloseDoc()
                    MsgBox("Error occurred in function RecordsetToArray()", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Error")
                End If
            End If
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Command66_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command66.Click
        On Error Resume Next

        Dim pdf As String
        Dim doc As String
        Dim j As Integer
        Dim doc1 As Document
        Dim b As Boolean

        Cursor.Current = Cursors.WaitCursor
        b = oPDFmaker.CloseAcrobat(True)

        pdf = AppPath & "\debug.pdf"
        doc = AppPath & "\debug.doc"

        'Create a PDF from MS Word
        oPDFmaker.CreatePDFfromWord(pdf, doc)
        If Err.Number <> 0 Then
            MsgBox(CStr(Err.Number) & " : " & Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Message")
        End If

        Dim rgb(3) As Object

        If Err.Number = 0 Then
            'Open the PDF
            doc1 = oPDFmaker.OpenDocument(pdf)
            If doc1 Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat " & _
                            "Standard or Professional installed.")
            Else
                ' rgb(0) stays "RGB" for all three calls; only the components change between them.
                rgb(0) = "RGB" : rgb(1) = 0 : rgb(2) = 0 : rgb(3) = 1

                'Create bookmarks from the document outline
                j = doc1.CreateBookmarksFromOutline(3)

                ' The three calls pass 1, 2 and 3 as their last argument, alongside the 3 given to
                ' CreateBookmarksFromOutline. The colors are blue (0,0,1), red (1,0,0), and 0,
                ' 0.5, 0.3.
                j = doc1.SetBookmarkProperty(rgb, BookmarkStyleType.pdoBookmarkBold, 1)
                ' Each call must receive its own values before it runs, because the same array is
                ' reused.
                rgb(1) = 1 : rgb(2) = 0 : rgb(3) = 0
                j = doc1.SetBookmarkProperty(rgb, BookmarkStyleType.pdoBookmarkItalic, 2)
                rgb(1) = 0 : rgb(2) = 0.5 : rgb(3) = 0.3
                j = doc1.SetBookmarkProperty(rgb, BookmarkStyleType.pdoBookmarkNormal, 3)
                b = doc1.SetPageView(PageViewStyle.pdoPageViewBookmarks)

                'Save and close PDF
                doc1.Save(SaveType.pdoSaveChangesOnly)
                doc1.CloseDoc()

                oPDFmaker.GarbageCollect()

                'Show the pdf
                oPDFmaker.OpenPDF(pdf)
            End If
        End If

        Cursor.Current = Cursors.Default
    End Sub


End Class
