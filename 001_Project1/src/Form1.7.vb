Option Strict Off
Option Explicit On

Imports GardeVel

Partial Friend Class Form1
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Builds the calculator form on a PDF made from blank.xls, exports its field data as plain
    ''' text and opens that file. Command56 and Command57 repeat the same layout and differ only in
    ''' the export step, so a layout change has to be made in all three.
    ''' </summary>
    Private Sub Command55_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command55.Click
        '--prepare
        On Error Resume Next
        ' Under On Error Resume Next a failing call does not leave the handler, so the cursor
        ' reset at the end is always reached.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        oPDFmaker.CloseAcrobat() '--if we have another program keeping Pdfmaker busy, this will throw an error. This traps that error.
        Dim strPDFfilename As String, strXLSfilename As String, strRangeName As String
        strPDFfilename = AppPath & "\blank.pdf"
        strXLSfilename = AppPath & "\blank.xls"
        ' Only cells A1:G100 of the first worksheet (the 1 argument) are rendered into blank.pdf.
        ' That file is overwritten on each run.
        strRangeName = "A1:G100"
        '--create PDF from Excel file
        oPDFmaker.CreatePDFfromExcel(strPDFfilename, strXLSfilename, 1, strRangeName, chkSecurity.Checked)

        ' Err is not cleared between CloseAcrobat and CreatePDFfromExcel, so an error from either
        ' call lands here and gets the Excel message.
        If Err().Number Then
            MsgBox(Err().Number & " : " & Err().Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Excel must be installed on this machine.", MsgBoxStyle.Information, "Message")
        End If

        ' rArray holds one field rectangle as four corner values, and each field call reads it at
        ' that moment. vNewField is the colour array passed to the labels and the button. sList
        ' holds the export values of the two radio buttons.
        Dim rArray(3) As Object, vNewField(3) As Object, sList(1) As String
        Dim oDoc As Document

        ' The form is built only when no error is pending. After a failure the handler shows the
        ' messages and then skips straight to the cursor reset.
        If Err().Number = 0 Then
            '--Open the PDF
            oDoc = oPDFmaker.OpenDocument(strPDFfilename)

            ' OpenDocument hands back Nothing when no document object could be made. That case
            ' gets only a message, and nothing is saved or exported.
            If oDoc Is Nothing Then '--TEST if we have an Acrobat SDK product installed
                MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
            Else

                '--make text box for 1st value
                rArray(0) = 10
                ' Indexes 1 and 3 are the top and bottom edges, so each box is 50 units tall (765
                ' to 715). Stepping both edges down by 70 leaves a 20-unit gap between rows.
                rArray(1) = 765
                rArray(2) = 270
                rArray(3) = 715
                ' This colour array is reused as the text colour of every label and, later, as the
                ' button's border colour.
                vNewField(0) = "G"
                vNewField(1) = 1
                vNewField(2) = 0
                vNewField(3) = 0
                oDoc.CreateTextField("Label1", 1, rArray, AlignType.pdoAlignCenter, FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThin, False, False, True, False, vNewField, "", Nothing, FontType.pdoHelvetica, 24, "", "Enter Number", FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                ' The second row spans 695 to 645, and the third, for the result, spans 625 to
                ' 575.
                rArray(1) = rArray(1) - 70
                rArray(3) = rArray(3) - 70

                oDoc.CreateTextField("Label2", 1, rArray, AlignType.pdoAlignCenter, FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThin, False, False, True, False, vNewField, "", Nothing, FontType.pdoHelvetica, 24, "", "Enter Number", FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(1) = rArray(1) - 70
                rArray(3) = rArray(3) - 70

                oDoc.CreateTextField("Label3", 1, rArray, AlignType.pdoAlignCenter, FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThin, False, False, True, False, vNewField, "", Nothing, FontType.pdoHelvetica, 24, "", "Result", FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                ' This starts the input column at 200 to 370, placed level with the three label
                ' rows.
                rArray(0) = 200
                rArray(1) = 765
                rArray(2) = 370
                rArray(3) = 715

                ' Field1 and Field2 are visible but not printable. The script on Field3 reads them
                ' by name, so renaming them breaks the calculation.
                oDoc.CreateTextField("Field1", 1, rArray, AlignType.pdoAlignCenter, FieldBorderType.pdoFieldBorderSolid, 10, False, 0, 2, FieldDisplayType.pdoFieldDisplayNoPrint, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthMedium, False, False, False, False, Nothing, "", Nothing, FontType.pdoHelvetica, 24, "", Nothing, FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(1) = rArray(1) - 70
                rArray(3) = rArray(3) - 70

                oDoc.CreateTextField("Field2", 1, rArray, AlignType.pdoAlignCenter, FieldBorderType.pdoFieldBorderSolid, 10, False, 1, 3, FieldDisplayType.pdoFieldDisplayNoPrint, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthMedium, False, False, False, False, Nothing, "", Nothing, FontType.pdoHelvetica, 24, "", Nothing, FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(1) = rArray(1) - 70
                rArray(3) = rArray(3) - 70
                ' The script reads the radio group by widget index. Index 0 is the first "Radio"
                ' widget created, which is "Add", so swapping the two radio calls would swap the
                ' operations. The script runs when Field3 gets focus.
                oDoc.CreateTextField("Field3", 1, rArray, AlignType.pdoAlignCenter, FieldBorderType.pdoFieldBorderSolid, 10, False, 2, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthMedium, False, False, True, False, Nothing, "", Nothing, FontType.pdoHelvetica, 24, "Enter text here", Nothing, FieldTriggerType.pdoOnFocus, "var f1 = this.getField('Field1');var f2 = this.getField('Field2');var f3 = this.getField('Field3');var f = this.getField('Radio');if(f.isBoxChecked(0)) f3.value = f1.value + f2.value;else f3.value = f1.value - f2.value;", RotationType.pdo__0)

                rArray(1) = rArray(1) - 70
                rArray(3) = rArray(3) - 70

                ' The border colour is set just before the button is created, and the same array
                ' is also passed to CreateButtonField.
                oDoc.SetColor(ColorType.pdoBlack, vNewField)
                ' After the Field3 row and the extra step of 70, the button sits at 555 to 505.
                ' Its mouse-up script calls this.calculateNow().
                oDoc.CreateButtonField("Button1", 1, rArray, "Calculate", FieldBorderType.pdoFieldBorderSolid, 50, 50, True, FieldDisplayType.pdoFieldDisplayVisible, vNewField, FieldLineWidthType.pdoFieldLineWidthMedium, False, Nothing, "", Nothing, FontType.pdoHelvetica, 20, "Button Field", FieldTriggerType.pdoMouseUp, "this.calculateNow();", RotationType.pdo__0)

                ' Only the first two entries are reassigned. Entries 2 and 3 keep the zeros set
                ' earlier.
                vNewField(0) = "G"
                vNewField(1) = 1
                ' The operator row is 20 units tall (755 to 735). Each later step moves both x
                ' edges right by 40 while the boxes stay 50 wide: 370–420, 410–460, 450–500,
                ' 490–540.
                rArray(0) = 370
                rArray(1) = 755
                rArray(2) = 420
                rArray(3) = 735

                sList(0) = "Add"
                sList(1) = "Subtract"

                oDoc.CreateTextField("Label4", 1, rArray, AlignType.pdoAlignRight, FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThin, False, False, True, False, vNewField, "", Nothing, FontType.pdoHelvetica, 24, "", "+", FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(0) = rArray(0) + 40
                rArray(2) = rArray(2) + 40

                ' Both radio calls use the name "Radio", so they form one group. This first call
                ' passes sList(0) as the default, so "Add" starts selected.
                oDoc.CreateRadioButtonField("Radio", 1, rArray, sList, FieldBorderType.pdoFieldBorderSolid, sList(0), FieldDisplayType.pdoFieldDisplayVisible, Nothing, FieldLineWidthType.pdoFieldLineWidthMedium, _
               False, False, Nothing, "", Nothing, 8, "", sList(0), _
               False, FieldTriggerType.pdoNone, "", _
                RotationType.pdo__0, GlyphStyleType.pdoCircle)

                rArray(0) = rArray(0) + 40
                rArray(2) = rArray(2) + 40

                oDoc.CreateTextField("Label5", 1, rArray, AlignType.pdoAlignRight, FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThin, False, False, True, False, vNewField, "", Nothing, FontType.pdoHelvetica, 24, "", "-", FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(0) = rArray(0) + 40
                rArray(2) = rArray(2) + 40

                ' The second widget of the group passes Nothing as its default and gets "Subtract"
                ' as its export value.
                oDoc.CreateRadioButtonField("Radio", 1, rArray, sList, FieldBorderType.pdoFieldBorderSolid, sList(1), FieldDisplayType.pdoFieldDisplayVisible, Nothing, FieldLineWidthType.pdoFieldLineWidthMedium, _
               False, False, Nothing, "", Nothing, 8, "", Nothing, _
               False, FieldTriggerType.pdoNone, "", _
                RotationType.pdo__0, GlyphStyleType.pdoCircle)

                ' The document is saved, then exported, then closed. The export has to come before
                ' CloseDoc because it works on the open document.
                oDoc.Save(SaveType.pdoSaveChangesOnly)

                ' fields.txt is overwritten on each run under AppPath. The shell then opens it
                ' with whatever program is associated with .txt.
                oDoc.ExportAsText(True, Nothing, AppPath & "\fields.txt")

                '--close the PDF
                oDoc.CloseDoc()

                oPDFmaker.GarbageCollect()

                '--open the text file for review

                System.Diagnostics.Process.Start(AppPath & "\fields.txt")
            End If
        End If
        '--cleanup
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Same form as Command55_Click, exported as FDF. CreatePDFfromExcel here is called without the
    ''' security flag that Command55 passes from chkSecurity.
    ''' </summary>
    Private Sub Command56_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command56.Click
        '--prepare
        On Error Resume Next
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        oPDFmaker.CloseAcrobat() '--if we have another program keeping Pdfmaker busy, this will throw an error. This traps that error.
        Dim strPDFfilename As String, strXLSfilename As String, strRangeName As String
        strPDFfilename = AppPath & "\blank.pdf"
        strXLSfilename = AppPath & "\blank.xls"
        strRangeName = "A1:G100"
        '--create PDF from Excel file
        oPDFmaker.CreatePDFfromExcel(strPDFfilename, strXLSfilename, 1, strRangeName)

        ' Any error left over from CloseAcrobat also shows up here, because Err is not cleared in
        ' between.
        If Err().Number Then
            MsgBox(Err().Number & " : " & Err().Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Excel must be installed on this machine.", MsgBoxStyle.Information, "Message")
        End If

        Dim rArray(3) As Object, vNewField(3) As Object, sList(1) As String
        Dim oDoc As Document

        If Err().Number = 0 Then
            '--Open the PDF
            oDoc = oPDFmaker.OpenDocument(strPDFfilename)

            If oDoc Is Nothing Then '--TEST if we have an Acrobat SDK product installed
                MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
            Else

                '--make text box for 1st value
                rArray(0) = 10
                rArray(1) = 765
                rArray(2) = 270
                rArray(3) = 715
                vNewField(0) = "G"
                vNewField(1) = 1
                vNewField(2) = 0
                vNewField(3) = 0
                oDoc.CreateTextField("Label1", 1, rArray, AlignType.pdoAlignCenter, FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThin, False, False, True, False, vNewField, "", Nothing, FontType.pdoHelvetica, 24, "", "Enter Number", FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(1) = rArray(1) - 70
                rArray(3) = rArray(3) - 70

                oDoc.CreateTextField("Label2", 1, rArray, AlignType.pdoAlignCenter, FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThin, False, False, True, False, vNewField, "", Nothing, FontType.pdoHelvetica, 24, "", "Enter Number", FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(1) = rArray(1) - 70
                rArray(3) = rArray(3) - 70

                oDoc.CreateTextField("Label3", 1, rArray, AlignType.pdoAlignCenter, FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThin, False, False, True, False, vNewField, "", Nothing, FontType.pdoHelvetica, 24, "", "Result", FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(0) = 200
                rArray(1) = 765
                rArray(2) = 370
                rArray(3) = 715

                oDoc.CreateTextField("Field1", 1, rArray, AlignType.pdoAlignCenter, FieldBorderType.pdoFieldBorderSolid, 10, False, 0, 2, FieldDisplayType.pdoFieldDisplayNoPrint, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthMedium, False, False, False, False, Nothing, "", Nothing, FontType.pdoHelvetica, 24, "", Nothing, FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(1) = rArray(1) - 70
                rArray(3) = rArray(3) - 70

                oDoc.CreateTextField("Field2", 1, rArray, AlignType.pdoAlignCenter, FieldBorderType.pdoFieldBorderSolid, 10, False, 1, 3, FieldDisplayType.pdoFieldDisplayNoPrint, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthMedium, False, False, False, False, Nothing, "", Nothing, FontType.pdoHelvetica, 24, "", Nothing, FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(1) = rArray(1) - 70
                rArray(3) = rArray(3) - 70
                oDoc.CreateTextField("Field3", 1, rArray, AlignType.pdoAlignCenter, FieldBorderType.pdoFieldBorderSolid, 10, False, 2, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthMedium, False, False, True, False, Nothing, "", Nothing, FontType.pdoHelvetica, 24, "Enter text here", Nothing, FieldTriggerType.pdoOnFocus, "var f1 = this.getField('Field1');var f2 = this.getField('Field2');var f3 = this.getField('Field3');var f = this.getField('Radio');if(f.isBoxChecked(0)) f3.value = f1.value + f2.value;else f3.value = f1.value - f2.value;", RotationType.pdo__0)

                rArray(1) = rArray(1) - 70
                rArray(3) = rArray(3) - 70

                oDoc.SetColor(ColorType.pdoBlack, vNewField)
                oDoc.CreateButtonField("Button1", 1, rArray, "Calculate", FieldBorderType.pdoFieldBorderSolid, 50, 50, True, FieldDisplayType.pdoFieldDisplayVisible, vNewField, FieldLineWidthType.pdoFieldLineWidthMedium, False, Nothing, "", Nothing, FontType.pdoHelvetica, 20, "Button Field", FieldTriggerType.pdoMouseUp, "this.calculateNow();", RotationType.pdo__0)

                vNewField(0) = "G"
                vNewField(1) = 1
                rArray(0) = 370
                rArray(1) = 755
                rArray(2) = 420
                rArray(3) = 735

                sList(0) = "Add"
                sList(1) = "Subtract"

                oDoc.CreateTextField("Label4", 1, rArray, AlignType.pdoAlignRight, FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThin, False, False, True, False, vNewField, "", Nothing, FontType.pdoHelvetica, 24, "", "+", FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(0) = rArray(0) + 40
                rArray(2) = rArray(2) + 40

                oDoc.CreateRadioButtonField("Radio", 1, rArray, sList, FieldBorderType.pdoFieldBorderSolid, sList(0), FieldDisplayType.pdoFieldDisplayVisible, Nothing, FieldLineWidthType.pdoFieldLineWidthMedium, _
               False, False, Nothing, "", Nothing, 8, "", sList(0), _
               False, FieldTriggerType.pdoNone, "", _
                RotationType.pdo__0, GlyphStyleType.pdoCircle)

                rArray(0) = rArray(0) + 40
                rArray(2) = rArray(2) + 40

                oDoc.CreateTextField("Label5", 1, rArray, AlignType.pdoAlignRight, FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThin, False, False, True, False, vNewField, "", Nothing, FontType.pdoHelvetica, 24, "", "-", FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(0) = rArray(0) + 40
                rArray(2) = rArray(2) + 40

                oDoc.CreateRadioButtonField("Radio", 1, rArray, sList, FieldBorderType.pdoFieldBorderSolid, sList(1), FieldDisplayType.pdoFieldDisplayVisible, Nothing, FieldLineWidthType.pdoFieldLineWidthMedium, _
               False, False, Nothing, "", Nothing, 8, "", Nothing, _
               False, FieldTriggerType.pdoNone, "", _
                RotationType.pdo__0, GlyphStyleType.pdoCircle)

                oDoc.Save(SaveType.pdoSaveChangesOnly)

                ' The FDF goes to fields.fdf under AppPath, replacing any earlier file, and opens
                ' in the program associated with .fdf.
                oDoc.ExportAsFDF(True, True, Nothing, False, AppPath & "\fields.fdf", False)

                '--close the PDF
                oDoc.CloseDoc()

                '--this will unlock the pdfs created from Excel.
                oPDFmaker.GarbageCollect()

                '--open the FDF for review

                System.Diagnostics.Process.Start(AppPath & "\fields.fdf")
            End If
        End If
        '--cleanup
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Same form as Command55_Click, exported as XFDF to fields.xfdf, again without the security
    ''' flag.
    ''' </summary>
    Private Sub Command57_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command57.Click
        '--prepare
        On Error Resume Next
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        oPDFmaker.CloseAcrobat() '--if we have another program keeping Pdfmaker busy, this will throw an error. This traps that error.
        Dim strPDFfilename As String, strXLSfilename As String, strRangeName As String
        strPDFfilename = AppPath & "\blank.pdf"
        strXLSfilename = AppPath & "\blank.xls"
        strRangeName = "A1:G100"
        '--create PDF from Excel file
        oPDFmaker.CreatePDFfromExcel(strPDFfilename, strXLSfilename, 1, strRangeName)

        If Err().Number Then
            MsgBox(Err().Number & " : " & Err().Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Excel must be installed on this machine.", MsgBoxStyle.Information, "Message")
        End If

        Dim rArray(3) As Object, vNewField(3) As Object, sList(1) As String
        Dim oDoc As Document

        If Err().Number = 0 Then
            '--Open the PDF
            oDoc = oPDFmaker.OpenDocument(strPDFfilename)

            If oDoc Is Nothing Then '--TEST if we have an Acrobat SDK product installed
                MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
            Else

                '--make text box for 1st value
                rArray(0) = 10
                rArray(1) = 765
                rArray(2) = 270
                rArray(3) = 715
                vNewField(0) = "G"
                vNewField(1) = 1
                vNewField(2) = 0
                vNewField(3) = 0
                oDoc.CreateTextField("Label1", 1, rArray, AlignType.pdoAlignCenter, FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThin, False, False, True, False, vNewField, "", Nothing, FontType.pdoHelvetica, 24, "", "Enter Number", FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(1) = rArray(1) - 70
                rArray(3) = rArray(3) - 70

                oDoc.CreateTextField("Label2", 1, rArray, AlignType.pdoAlignCenter, FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThin, False, False, True, False, vNewField, "", Nothing, FontType.pdoHelvetica, 24, "", "Enter Number", FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(1) = rArray(1) - 70
                rArray(3) = rArray(3) - 70

                oDoc.CreateTextField("Label3", 1, rArray, AlignType.pdoAlignCenter, FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThin, False, False, True, False, vNewField, "", Nothing, FontType.pdoHelvetica, 24, "", "Result", FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(0) = 200
                rArray(1) = 765
                rArray(2) = 370
                rArray(3) = 715

                oDoc.CreateTextField("Field1", 1, rArray, AlignType.pdoAlignCenter, FieldBorderType.pdoFieldBorderSolid, 10, False, 0, 2, FieldDisplayType.pdoFieldDisplayNoPrint, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthMedium, False, False, False, False, Nothing, "", Nothing, FontType.pdoHelvetica, 24, "", Nothing, FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(1) = rArray(1) - 70
                rArray(3) = rArray(3) - 70

                oDoc.CreateTextField("Field2", 1, rArray, AlignType.pdoAlignCenter, FieldBorderType.pdoFieldBorderSolid, 10, False, 1, 3, FieldDisplayType.pdoFieldDisplayNoPrint, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthMedium, False, False, False, False, Nothing, "", Nothing, FontType.pdoHelvetica, 24, "", Nothing, FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(1) = rArray(1) - 70
                rArray(3) = rArray(3) - 70
                oDoc.CreateTextField("Field3", 1, rArray, AlignType.pdoAlignCenter, FieldBorderType.pdoFieldBorderSolid, 10, False, 2, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthMedium, False, False, True, False, Nothing, "", Nothing, FontType.pdoHelvetica, 24, "Enter text here", Nothing, FieldTriggerType.pdoOnFocus, "var f1 = this.getField('Field1');var f2 = this.getField('Field2');var f3 = this.getField('Field3');var f = this.getField('Radio');if(f.isBoxChecked(0)) f3.value = f1.value + f2.value;else f3.value = f1.value - f2.value;", RotationType.pdo__0)

                rArray(1) = rArray(1) - 70
                rArray(3) = rArray(3) - 70

                oDoc.SetColor(ColorType.pdoBlack, vNewField)
                oDoc.CreateButtonField("Button1", 1, rArray, "Calculate", FieldBorderType.pdoFieldBorderSolid, 50, 50, True, FieldDisplayType.pdoFieldDisplayVisible, vNewField, FieldLineWidthType.pdoFieldLineWidthMedium, False, Nothing, "", Nothing, FontType.pdoHelvetica, 20, "Button Field", FieldTriggerType.pdoMouseUp, "this.calculateNow();", RotationType.pdo__0)

                vNewField(0) = "G"
                vNewField(1) = 1
                rArray(0) = 370
                rArray(1) = 755
                rArray(2) = 420
                rArray(3) = 735

                sList(0) = "Add"
                sList(1) = "Subtract"

                oDoc.CreateTextField("Label4", 1, rArray, AlignType.pdoAlignRight, FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThin, False, False, True, False, vNewField, "", Nothing, FontType.pdoHelvetica, 24, "", "+", FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(0) = rArray(0) + 40
                rArray(2) = rArray(2) + 40

                oDoc.CreateRadioButtonField("Radio", 1, rArray, sList, FieldBorderType.pdoFieldBorderSolid, sList(0), FieldDisplayType.pdoFieldDisplayVisible, Nothing, FieldLineWidthType.pdoFieldLineWidthMedium, _
               False, False, Nothing, "", Nothing, 8, "", sList(0), _
               False, FieldTriggerType.pdoNone, "", _
                RotationType.pdo__0, GlyphStyleType.pdoCircle)

                rArray(0) = rArray(0) + 40
                rArray(2) = rArray(2) + 40

                oDoc.CreateTextField("Label5", 1, rArray, AlignType.pdoAlignRight, FieldBorderType.pdoFieldBorderSolid, 0, False, 0, "", FieldDisplayType.pdoFieldDisplayVisible, True, False, Nothing, FieldLineWidthType.pdoFieldLineWidthThin, False, False, True, False, vNewField, "", Nothing, FontType.pdoHelvetica, 24, "", "-", FieldTriggerType.pdoNone, "", RotationType.pdo__0)

                rArray(0) = rArray(0) + 40
                rArray(2) = rArray(2) + 40

                oDoc.CreateRadioButtonField("Radio", 1, rArray, sList, FieldBorderType.pdoFieldBorderSolid, sList(1), FieldDisplayType.pdoFieldDisplayVisible, Nothing, FieldLineWidthType.pdoFieldLineWidthMedium, _
               False, False, Nothing, "", Nothing, 8, "", Nothing, _
               False, FieldTriggerType.pdoNone, "", _
                RotationType.pdo__0, GlyphStyleType.pdoCircle)

                oDoc.Save(SaveType.pdoSaveChangesOnly)

                ' The export happens while the document is still open, followed by CloseDoc and
                ' GarbageCollect, as in the FDF handler.
                oDoc.ExportAsXFDF(True, True, Nothing, AppPath & "\fields.xfdf", False)

                '--close the PDF
                oDoc.CloseDoc()

                '--this will unlock the pdfs created from Excel.
                oPDFmaker.GarbageCollect()

                '--open the XFDF for review

                System.Diagnostics.Process.Start(AppPath & "\fields.xfdf")
            End If
        End If
        '--cleanup
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Converts debug.pdf, which another button produces, to HTML and opens it. Nothing is created
    ''' here if that PDF is absent.
    ''' </summary>
    Private Sub Command58_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command58.Click
        'OPEN PREVIOUS OUTPUT TO VIEW

        On Error Resume Next
        Dim strPDFname As String
        Dim strHTMname As String
        Dim docX As Document
        strPDFname = AppPath & "\debug.pdf"
        ' Errors are suppressed, so a missing or unreadable debug.pdf shows up only as Nothing
        ' from OpenDocument.
        docX = oPDFmaker.OpenDocument(strPDFname)

        ' The handler leaves without touching debug.htm when the PDF did not open.
        If docX Is Nothing Then
            MsgBox("Please press button 'CreateBookmarksFromArray' before running this.")
            Exit Sub
        End If

        strHTMname = AppPath & "\debug.htm"

        ' debug.htm is written next to the PDF and replaces any earlier copy.
        docX.SaveAs(strHTMname, PDFFileType.pdoHTML4)

        ' The document is closed before the browser is launched on the HTML file.
        docX.CloseDoc()

        '--launch browser to view contents of PDF file

        System.Diagnostics.Process.Start(strHTMname)
    End Sub
End Class
