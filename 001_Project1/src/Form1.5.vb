Option Strict Off
Option Explicit On
Imports GardeVel
Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Command38_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command38.Click
        ' Create bookmarks in Acrobat from array of values.

        On Error Resume Next
        Cursor.Current = Cursors.WaitCursor

        ' Acrobat is closed before debug.pdf is rebuilt from debug.doc, so every click starts from
        ' a fresh conversion of the same file.
        Dim b1 As Boolean = oPDFmaker.CloseAcrobat()

        Dim PDFName As String = AppPath & "\debug.pdf"
        Dim WordName As String = AppPath & "\debug.doc"

        oPDFmaker.CreatePDFfromWord(PDFName, WordName)
        If Err.Number <> 0 Then
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
        End If


        ' This declares a 10 x 2 array with indices 0..9 by 0..1. Under Option Strict Off the
        ' elements are Object, so column 1 can hold numbers here and JavaScript strings in
        ' Command44.
        Dim aryValues(9, 1)

        ' Err is not cleared after the messages above, so a failed conversion still holds its
        ' number here and the bookmark steps are skipped.
        If Err.Number = 0 Then
            Dim NewPDF As Document = oPDFmaker.OpenDocument(PDFName)
            If NewPDF Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
            Else

                ' Set up array and parameters
                aryValues(0, 0) = "A"
                ' The count of leading spaces matches the number of dots in each title. "A" has
                ' none, " A.1" one, and "   A.2.2.1" three. Keep the spaces in step with the
                ' titles when editing.
                aryValues(1, 0) = " A.1"
                aryValues(2, 0) = "  A.1.1"
                aryValues(3, 0) = "  A.1.2"
                aryValues(4, 0) = " A.2"
                aryValues(5, 0) = "  A.2.1"
                aryValues(6, 0) = "  A.2.2"
                aryValues(7, 0) = "   A.2.2.1"
                aryValues(8, 0) = "B"
                aryValues(9, 0) = " B.1"

                aryValues(0, 1) = 1
                aryValues(1, 1) = 2
                aryValues(2, 1) = 3
                aryValues(3, 1) = 4
                aryValues(4, 1) = 5
                aryValues(5, 1) = 6
                aryValues(6, 1) = 7
                aryValues(7, 1) = 8
                aryValues(8, 1) = 9
                aryValues(9, 1) = 10

                ' Add bookmarks to Doc object.
                Dim RetValue As Integer
                RetValue = NewPDF.CreateBookmarksFromArray2(aryValues)

                ' The action is Acrobat JavaScript and pageNum is zero-based, so 0 is the first
                ' page. The names "a.2" and "b.1", together with the False, True flags, follow the
                ' same pattern used by BookmarkExists and RemoveBookmark in the other handlers.
                RetValue = NewPDF.SetBookmarkAction("this.pageNum = 0;", "a.2", False, True, False)
                RetValue = NewPDF.SetBookmarkAction("this.pageNum = 1;this.scroll(30,500);", "b.1", False, True, False)

                ' Set Page View
                Dim b As Boolean = NewPDF.SetPageView(PageViewStyle.pdoPageViewFullScreen)

                ' Save the new PDF.
                NewPDF.Save(SaveType.pdoSaveChangesOnly)

                ' Close the new PDF.
                NewPDF.CloseDoc()

                ' Close Acrobat if Hidden.
                oPDFmaker.GarbageCollect()

                ' Display the new PDF document.
                oPDFmaker.OpenPDF(PDFName)

            End If
        End If

        ' Under On Error Resume Next this line is reached even after a failed step, so the wait
        ' cursor is always reset.
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub Command39_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command39.Click
        ' Create bookmarks in Acrobat from array of values.

        On Error Resume Next
        Cursor.Current = Cursors.WaitCursor

        Dim b1 As Boolean = oPDFmaker.CloseAcrobat()

        Dim PDFName As String = AppPath & "\debug.pdf"
        Dim WordName As String = AppPath & "\debug.doc"

        oPDFmaker.CreatePDFfromWord(PDFName, WordName)
        If Err.Number <> 0 Then
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
        End If

        Dim aryValues(9, 1)

        If Err.Number = 0 Then
            Dim NewPDF As Document = oPDFmaker.OpenDocument(PDFName)
            If NewPDF Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
            Else

                ' Set up array and parameters
                aryValues(0, 0) = "A"
                aryValues(1, 0) = " A.1"
                aryValues(2, 0) = "  A.1.1"
                aryValues(3, 0) = "  A.1.2"
                aryValues(4, 0) = " A.2"
                aryValues(5, 0) = "  A.2.1"
                aryValues(6, 0) = "  A.2.2"
                aryValues(7, 0) = "   A.2.2.1"
                aryValues(8, 0) = "B"
                aryValues(9, 0) = " B.1"

                aryValues(0, 1) = 1
                aryValues(1, 1) = 2
                aryValues(2, 1) = 3
                aryValues(3, 1) = 4
                aryValues(4, 1) = 5
                aryValues(5, 1) = 6
                aryValues(6, 1) = 7
                aryValues(7, 1) = 8
                aryValues(8, 1) = 9
                aryValues(9, 1) = 10

                ' Add bookmarks to Doc object.
                Dim RetValue As Integer
                RetValue = NewPDF.CreateBookmarksFromArray2(aryValues)

                ' Does bookmark exist?
                If NewPDF.BookmarkExists("b.1", False, True) Then
                    MsgBox("Bookmark found.")
                Else
                    MsgBox("Bookmark not found.")
                End If

                ' Set Page View
                Dim b As Boolean = NewPDF.SetPageView(PageViewStyle.pdoPageViewFullScreen)

                ' Save the new PDF.
                NewPDF.Save(SaveType.pdoSaveChangesOnly)

                ' Close the new PDF.
                NewPDF.CloseDoc()

                ' Close Acrobat if Hidden.
                oPDFmaker.GarbageCollect()

                ' Display the new PDF document.
                oPDFmaker.OpenPDF(PDFName)

            End If
        End If

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        ' Create PostScript from Excel
        On Error Resume Next

        Dim PSName As String
        Dim ExcelName As String
        Dim SheetName As String

        Cursor.Current = Cursors.WaitCursor
        PSName = AppPath & "\sample.ps"
        SheetName = "October"
        ExcelName = AppPath & "\sample.xls"
        ' The 1 and the sheet name "October" are passed straight through to CreatePSfromExcel.
        oPDFmaker.CreatePSfromExcel(PSName, ExcelName, 1, SheetName)

        ' On failure the cursor is reset before the message boxes, and Exit Sub skips
        ' GarbageCollect. On success the cursor is also reset before the closing message.
        If Err.Number <> 0 Then
            Cursor.Current = Cursors.Default
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error")
            MsgBox("Excel must be installed on this machine to use this function.", MsgBoxStyle.Information)
            Exit Sub
        Else
            Cursor.Current = Cursors.Default

            ' Close Acrobat if Hidden.
            oPDFmaker.GarbageCollect()

            MsgBox("PostScript file created.", MsgBoxStyle.Information, "Message")

        End If

    End Sub

    Private Sub Command40_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command40.Click
        ' Remove a bookmark from a PDF file that has been opened.
        On Error Resume Next
        Cursor.Current = Cursors.WaitCursor

        Dim b1 As Boolean = oPDFmaker.CloseAcrobat()

        Dim PDFName As String = AppPath & "\debug.pdf"
        Dim WordName As String = AppPath & "\debug.doc"

        oPDFmaker.CreatePDFfromWord(PDFName, WordName)
        If Err.Number <> 0 Then
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
        End If


        Dim aryValues(9, 1)

        If Err.Number = 0 Then
            Dim NewPDF As Document = oPDFmaker.OpenDocument(PDFName)
            If NewPDF Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
            Else

                ' Set up array and parameters
                aryValues(0, 0) = "A"
                aryValues(1, 0) = " A.1"
                aryValues(2, 0) = "  A.1.1"
                aryValues(3, 0) = "  A.1.2"
                aryValues(4, 0) = " A.2"
                aryValues(5, 0) = "  A.2.1"
                aryValues(6, 0) = "  A.2.2"
                aryValues(7, 0) = "   A.2.2.1"
                aryValues(8, 0) = "B"
                aryValues(9, 0) = " B.1"

                aryValues(0, 1) = 1
                aryValues(1, 1) = 2
                aryValues(2, 1) = 3
                aryValues(3, 1) = 4
                aryValues(4, 1) = 5
                aryValues(5, 1) = 6
                aryValues(6, 1) = 7
                aryValues(7, 1) = 8
                aryValues(8, 1) = 9
                aryValues(9, 1) = 10

                ' Add bookmarks to Doc object.
                Dim RetValue As Integer
                RetValue = NewPDF.CreateBookmarksFromArray2(aryValues)

                ' A nonzero return is taken as a successful removal and zero as the bookmark being
                ' absent.
                If NewPDF.RemoveBookmark("b.1", False, True) <> 0 Then
                    MsgBox("Bookmark removed.")
                Else
                    MsgBox("Bookmark not found.")
                End If

                ' Set Page View
                Dim b As Boolean = NewPDF.SetPageView(PageViewStyle.pdoPageViewFullScreen)

                ' Save the new PDF.
                NewPDF.Save(SaveType.pdoSaveChangesOnly)

                ' Close the new PDF.
                NewPDF.CloseDoc()

                ' Close Acrobat if Hidden.
                oPDFmaker.GarbageCollect()

                ' Display the new PDF document.
                oPDFmaker.OpenPDF(PDFName)

            End If
        End If

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub Command41_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command41.Click
        ' Add bookmark to PDF file.
        On Error Resume Next

        Cursor.Current = Cursors.WaitCursor

        Dim b1 As Boolean = oPDFmaker.CloseAcrobat()

        Dim PDFName As String = AppPath & "\debug.pdf"
        Dim WordName As String = AppPath & "\debug.doc"

        oPDFmaker.CreatePDFfromWord(PDFName, WordName)
        If Err.Number <> 0 Then
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
        End If


        Dim aryValues(9, 1)
        ' RGB(3) has indices 0..3, which is four slots: one for the colour space and three for the
        ' components.
        Dim RGB(3)

        If Err.Number = 0 Then
            Dim NewPDF As Document = oPDFmaker.OpenDocument(PDFName)
            If NewPDF Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
            Else

                ' Set up array and parameters
                aryValues(0, 0) = "A"
                aryValues(1, 0) = " A.1"
                aryValues(2, 0) = "  A.1.1"
                aryValues(3, 0) = "  A.1.2"
                aryValues(4, 0) = " A.2"
                aryValues(5, 0) = "  A.2.1"
                aryValues(6, 0) = "  A.2.2"
                aryValues(7, 0) = "   A.2.2.1"
                aryValues(8, 0) = "B"
                aryValues(9, 0) = " B.1"

                aryValues(0, 1) = 1
                aryValues(1, 1) = 2
                aryValues(2, 1) = 3
                aryValues(3, 1) = 4
                aryValues(4, 1) = 5
                aryValues(5, 1) = 6
                aryValues(6, 1) = 7
                aryValues(7, 1) = 8
                aryValues(8, 1) = 9
                aryValues(9, 1) = 10

                ' Add bookmarks to Doc object.
                Dim RetValue As Integer
                RetValue = NewPDF.CreateBookmarksFromArray2(aryValues)

                ' Add a new bookmark.
                RGB(0) = "RGB" ' Color space.
                RGB(1) = 1       ' Red.
                RGB(2) = 0       ' Green.
                RGB(3) = 0       ' Blue.

                ' A nonzero return is taken as success. The parent name "a" and the flags follow
                ' the pattern used by the other bookmark calls.
                If NewPDF.CreateChildBookmark("A.3", "a", 10, 2, RGB, BookmarkStyleType.pdoBookmarkBoldItalic, False, True) <> 0 Then
                    MsgBox("Bookmark added.")
                Else
                    MsgBox("Unable to add bookmark.")
                End If

                ' The trailing 30, 500 are the same pair given to this.scroll(30,500) in the
                ' bookmark actions.
                If NewPDF.CreateChildBookmark("B.1.1", "b.1", 11, 0, RGB, BookmarkStyleType.pdoBookmarkBoldItalic, False, True, 30, 500) <> 0 Then
                    MsgBox("Bookmark added.")
                Else
                    MsgBox("Unable to add bookmark.")
                End If

                ' Set Page View
                Dim b As Boolean = NewPDF.SetPageView(PageViewStyle.pdoPageViewFullScreen)

                ' Save the new PDF.
                NewPDF.Save(SaveType.pdoSaveChangesOnly)

                ' Close the new PDF.
                NewPDF.CloseDoc()

                ' Close Acrobat if Hidden.
                oPDFmaker.GarbageCollect()

                ' Display the new PDF document.
                oPDFmaker.OpenPDF(PDFName)

            End If
        End If

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Unlike the bookmark handlers, this one has no On Error Resume Next, so an error from the
    ''' conversion or from a property read leaves the handler instead of showing a message box.
    ''' </summary>
    Private Sub Command42_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command42.Click
        ' Return various Doc Properties from PDF file.
        Dim sDocProperties As String

        Cursor.Current = Cursors.WaitCursor

        Dim bSuccess As Boolean = oPDFmaker.CloseAcrobat()

        Dim PDFName As String = AppPath & "\debug.pdf"
        Dim WordName As String = AppPath & "\debug.doc"

        oPDFmaker.CreatePDFfromWord(PDFName, WordName)

        Dim NewPDF As Document = oPDFmaker.OpenDocument(PDFName)

        If NewPDF Is Nothing Then
            MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
        Else

            ' Chr(13) & Chr(10) is a carriage return and line feed, giving one property per line
            ' in the message box.
            sDocProperties = "Viewer Version: " & NewPDF.AcrobatViewerVersion & Chr(13) & Chr(10)
            sDocProperties = sDocProperties & "Forms Version: " & NewPDF.AcrobatFormsVersion & Chr(13) & Chr(10)
            sDocProperties = sDocProperties & "Viewer Type: " & NewPDF.AcrobatViewerType & Chr(13) & Chr(10)
            sDocProperties = sDocProperties & "Viewer Variation: " & NewPDF.AcrobatViewerVariation & Chr(13) & Chr(10)
            sDocProperties = sDocProperties & "Platform: " & NewPDF.AcrobatPlatform & Chr(13) & Chr(10)
            sDocProperties = sDocProperties & "Language: " & NewPDF.AcrobatLanguage

            MsgBox(sDocProperties, MsgBoxStyle.OkOnly, "Acrobat Application Properties")

            sDocProperties = "File Name: " & NewPDF.DocumentFilename & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Path: " & NewPDF.Path & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Producer: " & NewPDF.Producer & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "File Size: " & NewPDF.FileSize & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Created: " & NewPDF.CreationDate & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Creator: " & NewPDF.Creator & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Modified: " & NewPDF.ModDate & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Title: " & NewPDF.Title & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Author: " & NewPDF.Author & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Subject: " & NewPDF.Subject & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Keywords: " & NewPDF.Keywords & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Instance ID: " & NewPDF.InstanceID & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Permanent ID: " & NewPDF.PermanentID & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Number of Pages: " & NewPDF.NumPages & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Page Mode: " & NewPDF.PageMode & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Base URL: " & NewPDF.BaseURL & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "URL: " & NewPDF.URL & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Calculate: " & NewPDF.Calculate & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Dirty: " & NewPDF.Dirty & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Disclosed: " & NewPDF.Disclosed & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Number of Fields: " & NewPDF.NumFields & (Chr(13) & Chr(10))
            MsgBox(sDocProperties, MsgBoxStyle.OkOnly, "Document Properties")

            ' These values are set on the open document and read back for the third box. This
            ' handler makes no Save call before CloseDoc.
            NewPDF.Title = "My PDF File"
            NewPDF.Author = "John Doe"
            NewPDF.Subject = "Subject goes here"
            NewPDF.Keywords = "apple, orange"

            sDocProperties = "Title: " & NewPDF.Title & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Author: " & NewPDF.Author & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Subject: " & NewPDF.Subject & (Chr(13) & Chr(10))
            sDocProperties = sDocProperties & "Keywords: " & NewPDF.Keywords & (Chr(13) & Chr(10))

            MsgBox(sDocProperties, MsgBoxStyle.OkOnly, "Changed Document Properties")

            ' Close the PDF document.
            NewPDF.CloseDoc()

            ' Close Acrobat if Hidden.
            oPDFmaker.GarbageCollect()

        End If

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub Command43_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command43.Click
        ' CloseAcrobat(True) is attempted only when the Acrobat instance is hidden. Otherwise only
        ' a message is shown.
        If oPDFmaker.IsAcrobatHidden Then
            Dim b As Boolean = oPDFmaker.CloseAcrobat(True)
            If b Then
                MsgBox("Acrobat closed.")
            Else
                MsgBox("Can't close Acrobat.")
            End If
        Else
            MsgBox("Acrobat not found.")
        End If

    End Sub

    Private Sub Command44_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command44.Click
        ' Create bookmark page actions in the PDF file.
        On Error Resume Next
        Cursor.Current = Cursors.WaitCursor

        Dim b1 As Boolean = oPDFmaker.CloseAcrobat()

        Dim PDFName As String = AppPath & "\debug.pdf"
        Dim WordName As String = AppPath & "\debug.doc"

        oPDFmaker.CreatePDFfromWord(PDFName, WordName)
        If Err.Number <> 0 Then
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
        End If


        Dim aryValues(9, 1)

        If Err.Number = 0 Then
            Dim NewPDF As Document = oPDFmaker.OpenDocument(PDFName)
            If NewPDF Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
            Else

                ' Set up array and parameters
                aryValues(0, 0) = "A"
                aryValues(1, 0) = " A.1"
                aryValues(2, 0) = "  A.1.1"
                aryValues(3, 0) = "  A.1.2"
                aryValues(4, 0) = " A.2"
                aryValues(5, 0) = "  A.2.1"
                aryValues(6, 0) = "  A.2.2"
                aryValues(7, 0) = "   A.2.2.1"
                aryValues(8, 0) = "B"
                aryValues(9, 0) = " B.1"

                ' Column 1 here holds JavaScript actions rather than numbers, which is why
                ' CreateBookmarksFromArray3 is called instead of CreateBookmarksFromArray2.
                ' pageNum is zero-based, so row 9 targets the tenth page.
                aryValues(0, 1) = "this.pageNum = 0;app.beep(1);"
                aryValues(1, 1) = "this.pageNum = 1;this.scroll(30,500);"
                aryValues(2, 1) = "this.pageNum = 2;this.scroll(30,500);"
                aryValues(3, 1) = "this.pageNum = 3;this.scroll(30,500);"
                aryValues(4, 1) = "this.pageNum = 4;"
                aryValues(5, 1) = "this.pageNum = 5;"
                aryValues(6, 1) = "this.pageNum = 6;"
                aryValues(7, 1) = "this.pageNum = 7;"
                aryValues(8, 1) = "this.pageNum = 8;"
                aryValues(9, 1) = "this.pageNum = 9;"

                ' Add bookmarks to Doc object.
                Dim RetValue As Integer
                RetValue = NewPDF.CreateBookmarksFromArray3(aryValues)

                ' Set Page View
                Dim b As Boolean = NewPDF.SetPageView(PageViewStyle.pdoPageViewFullScreen)

                ' Save the new PDF.
                NewPDF.Save(SaveType.pdoSaveChangesOnly)

                ' Close the new PDF.
                NewPDF.CloseDoc()

                ' Close Acrobat if Hidden.
                oPDFmaker.GarbageCollect()

                ' Display the new PDF document.
                oPDFmaker.OpenPDF(PDFName)

            End If
        End If

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub Command45_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command45.Click
        On Error Resume Next

        Dim PDFName As String = AppPath & "\debug.pdf"
        ' FileLen raises an error when debug.pdf is missing; under On Error Resume Next the
        ' assignment is skipped and RetValue stays 0. So the check below catches both a missing
        ' file and an empty one.
        Dim RetValue As Integer = FileLen(PDFName)

        If RetValue < 1 Then
            MsgBox("Please press button 'CreateBookmarksFromArray' before running this.", MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        Dim aryValues = Nothing
        Dim ColumnCount As Short

        Dim RowCount As Short
        Dim sOutPut As String

        Cursor.Current = Cursors.WaitCursor

        Dim b1 As Boolean = oPDFmaker.CloseAcrobat()

        ' RetValue is reused here to hold the bookmark count, which becomes the title of the final
        ' message box.
        RetValue = oPDFmaker.BookmarksToArray(PDFName, aryValues)

        For RowCount = 0 To UBound(aryValues, 1)
            For ColumnCount = 0 To UBound(aryValues, 2)

                ' First Column? Only Indent once.
                If ColumnCount = 0 Then
                    ' Column 1 holds a number used as the nesting depth, and each level indents by
                    ' five spaces: a depth of 2 gives 10 spaces. Testing ColumnCount = 0 keeps the
                    ' indent to one per row.
                    sOutPut = sOutPut & Space(aryValues(RowCount, 1) * 5)
                End If

                ' Two spaces separate the columns of each row in the listing.
                sOutPut = sOutPut & aryValues(RowCount, ColumnCount) & "  "

            Next

            sOutPut = sOutPut & Chr(13) & Chr(10)

        Next

        ' Acrobat is closed again once the array has been read, so the message box below appears
        ' with no Acrobat session left open.
        b1 = oPDFmaker.CloseAcrobat()

        Cursor.Current = Cursors.Default

        MsgBox(sOutPut, MsgBoxStyle.OkOnly, RetValue & " bookmarks")

    End Sub

    Private Sub Command46_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command46.Click
        ' Add bookmarks in existing PDF
        Dim aryValues = Nothing
        Dim RetValue As Integer
        Dim PDFName As String

        PDFName = AppPath & "\debug.pdf"
        ' This handler has no On Error Resume Next, so a missing debug.pdf raises from FileLen and
        ' leaves the handler. The check below is reached only for a file that exists, and so
        ' catches only a zero-length file.
        RetValue = FileLen(PDFName)

        If RetValue < 1 Then
            MsgBox("Please press button 'CreateBookmarksFromArray' before running this.", MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor

        Dim bolSuccess As Boolean
        bolSuccess = oPDFmaker.CloseAcrobat()

        ' BecsuakAcrobat can be locked by other processes, like the Indexer
        ' we will copy the original PDf and save it as test. We will perform 
        ' the rest of this routine with TEST.PDF. 
        FileCopy(PDFName, AppPath & "\test.pdf")

        ' Open the Test.PDF
        Dim NewPDF As Document = oPDFmaker.OpenDocument(AppPath & "\test.pdf")
        If NewPDF Is Nothing Then
            Cursor.Current = Cursors.Default
            MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
            Exit Sub
        End If

        ' Remove any bookmarks that might already exist. We can not remove bookmarks from
        ' a document once it has been saved. See the oPDFmaker.OpenPDF method below.
        ' The Document object remains in memory during this routine so we can still use the 
        ' RemoveBookmark method.
        RetValue = NewPDF.RemoveBookmark()

        ' Get bookmarks from the original PDF and save to array.
        RetValue = oPDFmaker.BookmarksToArray(PDFName, aryValues)
        ' A zero return means no bookmarks were read from debug.pdf, and test.pdf is saved with
        ' its bookmarks removed. In that case the title of the final box reads "0 bookmarks
        ' added". Otherwise RetValue is overwritten by the CreateBookmarksFromArray result, and
        ' that count is shown.
        If RetValue <> 0 Then
            Dim LoopRowCount As Short

            ' Add the page number to the array to make sure the bookmarks points 
            ' to the correct page, e.g. page 1 to page 2, 2 to 3, etc.
            For LoopRowCount = 0 To UBound(aryValues, 1)
                ' Column 2 holds each bookmark's page, and column 1 is the level used for
                ' indenting in Command45, so the array has at least three columns. For example, a
                ' stored page of 3 becomes 4.
                aryValues(LoopRowCount, 2) = aryValues(LoopRowCount, 2) + 1
            Next LoopRowCount

            ' Add the bookmarks to the test.pdf 
            RetValue = NewPDF.CreateBookmarksFromArray(aryValues)

        End If

        ' Set Page View
        Dim b As Boolean = NewPDF.SetPageView(PageViewStyle.pdoPageViewFullScreen)

        ' Save the new PDF.
        NewPDF.Save(SaveType.pdoSaveChangesOnly, AppPath & "\test.pdf")

        ' Close Acrobat if Hidden.
        oPDFmaker.GarbageCollect()

        ' Display the new PDF document.
        oPDFmaker.OpenPDF(AppPath & "\test.pdf")

        Cursor.Current = Cursors.Default

        MsgBox("Done.", MsgBoxStyle.OkOnly, RetValue & " bookmarks added")

    End Sub

    Private Sub Command47_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command47.Click
        ' Add bookmarks to the PDF, 1 bookmark for every page based on page label.
        On Error Resume Next
        Cursor.Current = Cursors.WaitCursor

        ' This passes True, as Command43 does, whereas the other bookmark handlers call
        ' CloseAcrobat with no argument.
        Dim b1 As Boolean = oPDFmaker.CloseAcrobat(True)

        Dim PDFName As String = AppPath & "\debug.pdf"
        Dim WordName As String = AppPath & "\debug.doc"

        oPDFmaker.CreatePDFfromWord(PDFName, WordName)
        If Err.Number <> 0 Then
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")
        End If

        If Err.Number = 0 Then
            ' Open the PDF document.
            Dim NewPDF As Document = oPDFmaker.OpenDocument(PDFName)

            If NewPDF Is Nothing Then
                MsgBox("Unable to create object. You must have Adobe Acrobat Standard or Professional installed.")
            Else
                ' Add bookmarks to Doc object.

                Dim RetValue As Integer
                ' The trailing space in "Page " is part of the prefix and is matched by the "Page
                ' 4" passed to OpenPDF below.
                RetValue = NewPDF.CreateBookmarksFromPages("Page ")

                ' Set Page View
                Dim b As Boolean = NewPDF.SetPageView(PageViewStyle.pdoPageViewFullScreen)

                ' Save the new PDF.
                NewPDF.Save(SaveType.pdoSaveChangesOnly)

                ' Close the new PDF.
                NewPDF.CloseDoc()

                ' Close Acrobat if Hidden.
                oPDFmaker.GarbageCollect()

                ' Display the new PDF document.
                oPDFmaker.OpenPDF(PDFName, "Page 4")

            End If
        End If

        Cursor.Current = Cursors.Default

    End Sub
End Class
