Imports System.IO

Partial Friend Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds report.pdf with one example per page, then opens it. Each section starts with
    ''' AddPageBreak, a red title and three blank lines.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim RecordCount As Integer
        Dim Ndocument As GardeVel.NewDocument
        Dim data(,) As Object
        Dim SaveFile As String
        Dim tableData, excelData, dxml As Object
        Dim FieldCount As Integer
        Dim Cn As OleDb.OleDbConnection
        Dim Da As OleDb.OleDbDataAdapter
        Dim Ds As DataSet
        Dim Dt As DataTable
        Dim Sql As String

        'Create a new document
        Ndocument = New GardeVel.NewDocument(False, 1, 1, 1, 1)
        ' Every input file and output file in this form is resolved against AppPath.
        SaveFile = AppPath & "\report.pdf"

        'Create an empty two dimentional array. Data will be used to create a table
        ReDim data(3, 3)
        Ndocument.AddPageNumber(False, GardeVel.NewDocument.PageNoAlignmentType.pdoRight, True)
        Ndocument.HeaderDistance = 1
        Ndocument.FooterDistance = 1

        Ndocument.Println("Print Example", GardeVel.NewDocument.TextJustifyType.pdoCenter, GardeVel.NewDocument.TextStyleType.pdoNormal, RGB(255, 0, 0), 20, "MS Sans Serif")
        Ndocument.NewLine(3)

        ' Print keeps adding to the current line, so each call can use its own style. NewLine ends
        ' the line.
        Ndocument.Print("This ", GardeVel.NewDocument.TextStyleType.pdoBold, RGB(150, 30, 100), 12, "Courier New")
        Ndocument.Print("is ", GardeVel.NewDocument.TextStyleType.pdoBoldItalic, RGB(150, 50, 20), 20, "Verdana")
        Ndocument.Print("some ")
        Ndocument.Print("text ", GardeVel.NewDocument.TextStyleType.pdoItalic, RGB(50, 150, 20), 30, "Helvetica")
        Ndocument.Print("using ")
        Ndocument.Print("method ", GardeVel.NewDocument.TextStyleType.pdoUnderline, RGB(0, 200, 100), 20, "Tahoma")
        Ndocument.Print("Print.")
        Ndocument.NewLine()
        Ndocument.Print("Notice that this method allows different text styles, colors, fonts, and font sizes on the same line")
        Ndocument.NewLine()

        Ndocument.AddPageBreak()
        Ndocument.Println("Println Example", GardeVel.NewDocument.TextJustifyType.pdoCenter, GardeVel.NewDocument.TextStyleType.pdoNormal, RGB(255, 0, 0), 20, "MS Sans Serif")
        Ndocument.NewLine(3)
        Ndocument.Println("This is some text using method Println.", GardeVel.NewDocument.TextJustifyType.pdoCenter, GardeVel.NewDocument.TextStyleType.pdoBold, RGB(0, 0, 255), 20, "Arial")
        Ndocument.Println("Use this method when you want to justify text and use the same text formatting for a line")

        Ndocument.AddPageBreak()
        Ndocument.Println("TwoDArrayToTable Example", GardeVel.NewDocument.TextJustifyType.pdoCenter, GardeVel.NewDocument.TextStyleType.pdoNormal, RGB(255, 0, 0), 20, "MS Sans Serif")
        Ndocument.NewLine(3)
        'Populate the data array with values
        data(0, 0) = "Employee"
        data(1, 0) = "John Stevens"
        data(2, 0) = "Kevin Jackson"
        data(3, 0) = "Susan Smith"

        data(0, 1) = "Age"
        data(1, 1) = 28
        data(2, 1) = 33
        data(3, 1) = 52

        data(0, 2) = "Sex"
        data(1, 2) = "M"
        data(2, 2) = "M"
        data(3, 2) = "F"

        data(0, 3) = "Profession"
        data(1, 3) = "Forensic Scientist"
        data(2, 3) = "Software Engineer"
        data(3, 3) = "Clinical Research Nurse"

        Ndocument.TwoDArrayToTable(data, GardeVel.NewDocument.TableType.pdoTableFormatGrid1, False, "Arial", 12, 0, 0, 0, True, True, True, True, True, False, False, False, True)

        Ndocument.AddPageBreak()
        Ndocument.Println("AddChart Example", GardeVel.NewDocument.TextJustifyType.pdoCenter, GardeVel.NewDocument.TextStyleType.pdoNormal, RGB(255, 0, 0), 20, "MS Sans Serif")
        Ndocument.NewLine(3)
        ' ReDim without Preserve throws away the table values. The new 4 x 3 shape holds 3
        ' products by 2 years.
        ReDim data(3, 2)

        ' Row 0 holds the series labels and column 0 holds the category names, so the corner cell
        ' stays empty.
        data(0, 0) = ""
        data(1, 0) = "Widgets"
        data(2, 0) = "Gadgets"
        data(3, 0) = "Gizmos"

        data(0, 1) = "1999"
        data(0, 2) = "2000"
        data(1, 1) = 75323
        data(1, 2) = 34902
        data(2, 1) = 57357
        data(2, 2) = 28643
        data(3, 1) = 30577
        data(3, 2) = 46981

        Ndocument.AddChart(data, GardeVel.NewDocument.ChartType.pdo3DColumn, "Annual Sales", "Dollars ($)", 100, 100, 350, 200, 8, 10, False)

        Ndocument.AddPageBreak()
        Ndocument.Println("Database Data Example", GardeVel.NewDocument.TextJustifyType.pdoCenter, GardeVel.NewDocument.TextStyleType.pdoNormal, RGB(255, 0, 0), 20, "MS Sans Serif")
        Ndocument.NewLine(3)
        ' If the query fails, these starting values are never overwritten.
        RecordCount = 1
        FieldCount = 1
        'Create the ADO connection string.
        Sql = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "\Author.mdb" & ";Persist Security Info=False"
        Cn = New OleDb.OleDbConnection(Sql)
        Cn.Open()

        'Connection is open. Fetch and display data.
        Sql = "Select AU_ID As [ID Number], [Year Born] As [Birth Date], Author As [Author Name] From Authors"
        Da = New OleDb.OleDbDataAdapter(Sql, Cn)
        Ds = New System.Data.DataSet("authors")

        ' Any failure in the Try block is shown in a message box, and the report goes on without
        ' the table.
        If Cn.State = ConnectionState.Open Then
            Try
                Da.Fill(Ds, "names")
                Cn.Close()
                Dt = Ds.Tables("names")

                'Convert DataTable object to a two dimentional array
                RecordCount = Ndocument.DataTableToArray(Dt, tableData, True)
                'Now create a table from the two dimentional arrary
                Ndocument.TwoDArrayToTable(tableData, GardeVel.NewDocument.TableType.pdoTableFormatGrid1, False, "Arial", 12, 0, 0, 0, True, True, True, True, True, False, False, False, True)

            Catch ex As System.Exception
                MsgBox(ex.Message)
            End Try
        Else
            MsgBox("Database connection is closed.")
        End If
        ' Calling Close on an OleDbConnection that is already closed does nothing, so this second
        ' call is harmless after the one inside Try.
        Cn.Close()
        Cn = Nothing

        Ndocument.AddPageBreak()
        Ndocument.Println("AddTextFile Example", GardeVel.NewDocument.TextJustifyType.pdoCenter, GardeVel.NewDocument.TextStyleType.pdoNormal, RGB(255, 0, 0), 20, "MS Sans Serif")
        Ndocument.NewLine(3)
        Ndocument.AddTextFile(AppPath & "\file.txt", False, "Times New Roman", 12, 10, 0, 0, False, False, 0, False, False, False, False)

        Ndocument.AddPageBreak()
        Ndocument.Println("AddImage Example", GardeVel.NewDocument.TextJustifyType.pdoCenter, GardeVel.NewDocument.TextStyleType.pdoNormal, RGB(255, 0, 0), 20, "MS Sans Serif")
        Ndocument.NewLine(3)
        Ndocument.AddImage(AppPath & "\logo.jpg")

        Ndocument.AddPageBreak()
        Ndocument.Println("Add Excel Data Example", GardeVel.NewDocument.TextJustifyType.pdoCenter, GardeVel.NewDocument.TextStyleType.pdoNormal, RGB(255, 0, 0), 20, "MS Sans Serif")
        Ndocument.NewLine(3)
        ' A return value of 1 means the table was filled. Any other value prints a message in
        ' place of the table.
        If Ndocument.ExcelToTwoDArray(AppPath & "\sample.xls", 1, 6, 1, 20, 5, excelData, False, "", "") = 1 Then 'Success
            Ndocument.TwoDArrayToTable(excelData, GardeVel.NewDocument.TableType.pdoTableFormatColumns1, False, "Arial", 12, 0, 0, 0, True, True, True, True, True, False, False, False, True)
        Else
            Ndocument.Println("Unable to create table.")
        End If

        Ndocument.AddPageBreak()
        Ndocument.Println("Add XML File Example", GardeVel.NewDocument.TextJustifyType.pdoCenter, GardeVel.NewDocument.TextStyleType.pdoNormal, RGB(255, 0, 0), 20, "MS Sans Serif")
        Ndocument.NewLine(3)
        If Ndocument.XMLFileToArray(AppPath & "\portfolio.xml", dxml, False) = 1 Then 'Success
            Ndocument.TwoDArrayToTable(dxml, GardeVel.NewDocument.TableType.pdoTableFormatList1, False, "Arial", 12, 0, 0, 0, True, True, True, True, False, False, False, False, True)
        Else
            Ndocument.Println("Unable to create table.")
        End If

        'Save your file
        Ndocument.Save(SaveFile)

        'Always close each document when done
        Ndocument.Close()

        System.Diagnostics.Process.Start(SaveFile)

    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' With On Error Resume Next, failures don't throw. The Err.Number checks below are the
        ' only place a failed conversion shows up.
        On Error Resume Next

        Dim wasopen As Boolean
        Dim doc As GardeVel.Document
        Dim SFile, Wfile As String

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'Close Acrobat if it's opened
        wasopen = oPDFmaker.CloseAcrobat(True)

        'You will notice that we  used the same filenames via these object calls.
        'Tis is to prevent adding an unnecessary file
        SFile = AppPath & "\debug.pdf"
        Wfile = AppPath & "\debug.doc"

        oPDFmaker.CreatePDFfromWord(SFile, Wfile)

        If Err.Number <> 0 Then
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
        End If

        ' The annotation and save steps run only if no error was recorded, so a failed conversion
        ' never reaches OpenDocument.
        If Err.Number = 0 Then
            ' This is where we create our acrobat object
            doc = oPDFmaker.OpenDocument(SFile)

            ' OpenDocument returns Nothing when the document can't be opened. The message treats
            ' that as Acrobat being absent.
            If doc Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
            Else
                Dim re As Integer
                re = doc.FindAndHighlightText( _
                             "CLR debugging services", 0, 0, _
                              False, Nothing, "Elvis Presley", "Subject Here", True, _
                              True, False, "", False, "", False, False, False)
                ' ORIGINAL writes the annotation back into debug.pdf. The document is closed
                ' before OpenPDF shows the same file.
                doc.Save(GardeVel.SaveType.pdoSaveChangesOnly) 'You can use GardeVel.SaveType.pdoSaveEntireFile as well
                doc.CloseDoc() 'Release the object
                oPDFmaker.GarbageCollect() 'Clean up the mess
                oPDFmaker.OpenPDF(SFile)
            End If
        End If


        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ' Same flow as Button2_Click, but the matched text is underlined instead of highlighted.
        On Error Resume Next

        Dim wasopen As Boolean
        Dim doc As GardeVel.Document
        Dim SFile, Wfile As String

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        'Close Acrobat if it's opened
        wasopen = oPDFmaker.CloseAcrobat(True)

        'You will notice that we  used the same filenames via these object calls.
        'Tis is to prevent adding an unnecessary file
        SFile = AppPath & "\debug.pdf"
        Wfile = AppPath & "\debug.doc"

        oPDFmaker.CreatePDFfromWord(SFile, Wfile)

        If Err.Number <> 0 Then
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
        End If

        If Err.Number = 0 Then
            ' This is where we create our acrobat object
            doc = oPDFmaker.OpenDocument(SFile)

            If doc Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
            Else
                Dim re As Integer
                re = doc.FindAndUnderlineText( _
                             "CLR debugging services", 0, 0, _
                              False, Nothing, "Elvis Presley", "Subject Here", True, _
                              True, False, "", False, "", False, False, False)
                doc.Save(GardeVel.SaveType.pdoSaveChangesOnly) 'You can use GardeVel.SaveType.pdoSaveEntireFile as well
                doc.CloseDoc() 'Release the object
                oPDFmaker.GarbageCollect() 'Clean up the mess
                oPDFmaker.OpenPDF(SFile)
            End If
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        ' Same flow as Button2_Click, but the matched text is struck out instead of highlighted.
        On Error Resume Next

        Dim wasopen As Boolean
        Dim doc As GardeVel.Document
        Dim SFile, Wfile As String

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        'Close Acrobat if it's opened
        wasopen = oPDFmaker.CloseAcrobat(True)


        'You will notice that we  used the same filenames via these object calls.
        'Tis is to prevent adding an unnecessary file
        SFile = AppPath & "\debug.pdf"
        Wfile = AppPath & "\debug.doc"

        oPDFmaker.CreatePDFfromWord(SFile, Wfile)


        If Err.Number <> 0 Then
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
        End If

        If Err.Number = 0 Then
            doc = oPDFmaker.OpenDocument(SFile)
            If doc Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
            Else
                Dim re As Integer

                re = doc.FindAndStrikeoutText( _
                              "CLR debugging services", _
                               0, 0, False, Nothing, "Elvis Presley", "Subject Here", True, True, False, "", False, _
                               "", False, False, False)
                doc.Save(GardeVel.SaveType.pdoSaveChangesOnly) 'You can use GardeVel.SaveType.pdoSaveEntireFile as well
                doc.CloseDoc() 'Release the object
                oPDFmaker.GarbageCollect() 'Clean up the mess
                oPDFmaker.OpenPDF(SFile, 3)
            End If
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next

        Dim MyFile, MyFilePub, Msg As String


        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        'Close Acrobat if it is opened but this is optional because there is no harm if
        'Acrobat is open while you're creating the PDF document
        oPDFmaker.CloseAcrobat()


        MyFile = AppPath & "\file.pdf"
        MyFilePub = AppPath & "\file.pub"

        'Set indicator to make pdf docs secure if chkSecurity is checked
        oPDFmaker.CreatePDFfromPub(MyFile, MyFilePub, chkSecurity.Checked)


        ' Exit Sub skips the cursor reset further down, so the cursor is restored here first.
        If Err.Number <> 0 Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Publisher must be installed on this machine.", MsgBoxStyle.Information, "Message")
            Exit Sub
        End If

        If chkSecurity.Checked = True Then Msg = "YOUR_PASSWORD"

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        oPDFmaker.GarbageCollect() 'Clean up the mess
        If Err.Number <> 0 Then
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
        Else
            oPDFmaker.OpenPDF(MyFile)
        End If
    End Sub

    Private Sub Button5_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim ImageFile As String
        ImageFile = AppPath & "\file.jpg"
        oPDFmaker.CreateThumbnailImage(AppPath & "\pdfmcls.pdf", ImageFile, 20, 1, 4)
        System.Diagnostics.Process.Start(ImageFile)
    End Sub

    ''' <summary>
    ''' Fills two form fields and writes the result to new.pdf. fields.pdf stays unchanged because
    ''' only its copy is read.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim newpdffile As String
        Dim udoc As GardeVel.Document
        Dim ufield As GardeVel.Field
        Dim ustream As Stream
        newpdffile = AppPath & "\new.pdf"
        FileCopy(AppPath & "\fields.pdf", AppPath & "\copy.tmp") 'For internal use
        ' The stream is read-only, so the edits can only be kept by saving to a new file.
        ustream = File.Open(AppPath & "\copy.tmp", FileMode.Open, FileAccess.Read) 'Obtain stream
        udoc = oPDFmaker.OpenDocument(ustream)            'This overload of OpenDocument accept a stream as a source
        'Set the values of fields on fields.pdf
        'The field names may not always be meaningful. You must use Acrobat
        ' to create this information
        ufield = udoc.GetField("form1[0].#subform[0].TextField1[0]")
        ufield.Value = "John Doe"
        ufield = udoc.GetField("form1[0].#subform[0].TextField2[0]")
        ufield.Value = "27560"
        udoc.Save(GardeVel.SaveType.pdoSaveEntireFile, newpdffile) 'Save as new file and return the filename in last argument
        udoc.CloseDoc()
        ustream.Close()
        oPDFmaker.OpenPDF(newpdffile)
    End Sub


    ''' <summary>
    ''' Builds one letter per row of the query. Each letter goes to report&lt;c&gt;.pdf, and c
    ''' starts at 0. nd starts with three slots, indices 0 to 2, and grows as needed. Each row read takes the next one.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        'Create a series of personalized form letters from database queries
        Dim i, c As Integer
        Dim Cn As OleDb.OleDbConnection
        Dim dr As OleDb.OleDbDataReader
        ' nd(2) declares three elements, indices 0 to 2, and not two.
        Dim nd(2) As GardeVel.NewDocument
        Dim ConnStr As String
        Dim Cmd As OleDb.OleDbCommand
        Dim Sql As String

        'Create the ADO connection string.
        ConnStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "\Author.mdb" & ";Persist Security Info=False"

        Try
            Cn = New OleDb.OleDbConnection(ConnStr)
            Cn.Open()

            'Connection is open. Fetch and display data.
            Sql = "Select A.*, B.* From Customers A, Forms B Where B.ID = 1"
            Cmd = New OleDb.OleDbCommand(Sql, Cn)
            dr = Cmd.ExecuteReader()

            Dim FileName As String
            ' The reader's field count minus one is the last valid field index.
            Dim LastField As Integer = dr.FieldCount - 1

            While dr.Read()
                FileName = AppPath & "\report" & c & ".pdf"
                If c >= nd.Length Then ReDim Preserve nd(c)
                nd(c) = New GardeVel.NewDocument(1, 1, 1, 1)
                nd(c).AddImage(AppPath & "\logo.jpg", 0, 0, 0, 0)
                nd(c).NewLine(10)
                ' Body has to be printed before the FindAndReplace calls, because they only change
                ' text that is already in the document.
                nd(c).Println(dr("Body"))
                nd(c).FindAndReplace("{Name}", dr("CustName"), False, True)
                nd(c).FindAndReplace("{Company}", dr("Company"), False, True)
                nd(c).FindAndReplace("{Address1}", dr("Address1"), False, True)
                nd(c).FindAndReplace("{Address2}", dr("Address2"), False, True)
                nd(c).FindAndReplace("{City}", dr("City"), False, True)
                nd(c).FindAndReplace("{State}", dr("State"), False, True)
                nd(c).FindAndReplace("{Zip}", dr("Zip"), False, True)
                ' c grows only after a letter is saved and closed, so the loop that opens files
                ' below sees only finished letters.
                nd(c).Save(FileName)
                nd(c).Close()
                c = c + 1
            End While

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally

            ' This runs on success and on failure. If a row fails partway through, its document is
            ' still open here and gets closed.
            If dr IsNot Nothing AndAlso dr.IsClosed = False Then
                dr.Close()
            End If
            If Cn IsNot Nothing AndAlso Cn.State = ConnectionState.Open Then
                Cn.Close()
            End If

            For i = 0 To nd.Length - 1
                If nd(i) IsNot Nothing AndAlso nd(i).IsOpen Then
                    nd(i).Close()
                End If
            Next
            dr = Nothing
            Cn = Nothing
            nd = Nothing
        End Try

        'Open files
        For i = 0 To c - 1
            System.Diagnostics.Process.Start(AppPath & "\report" & i & ".pdf")
        Next

    End Sub

End Class
