#Region "Imports"

Imports System.IO
Imports ADODB
Imports System.Data.OleDb

#End Region

Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

#Region "Controls"

	''' <summary>
	''' Each handler reads Checked at the moment it runs and passes it as the protect flag; the
	''' handlers for Visio, images, PDF merges and Access reports ignore it.
	''' </summary>
	Public WithEvents chkSecurity As System.Windows.Forms.CheckBox

#End Region

#Region "Dimensions"

    ''' <summary>
    ''' Every handler calls this object without a Nothing check, so it must exist before any button
    ''' can be clicked.
    ''' </summary>
    Dim WithEvents oPDFmaker As GardeVel.CreatePDF

#End Region

#Region "Properties"

    ''' <summary>
    ''' Returns the single shared instance, creating a new one when none exists or the previous one
    ''' was disposed. Setting it to Nothing makes the next Get build a fresh form.
    ''' </summary>
    Public Shared Property DefInstance() As Form1
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' The flag is True only while the constructor call below runs, so code reached
                ' during construction can tell it is building the default instance.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New Form1()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As Form1)
            m_vb6FormDefInstance = Value
        End Set
    End Property

#End Region

#Region "Methods"

    Private Sub Command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command1.Click

        'Creates a PDF from an Excel sheet using COM Interop

        'Turn on Error Trapping
        On Error Resume Next

        'Set Cursor to Wait
        Cursor.Current = Cursors.WaitCursor

        'Close Acrobat
        oPDFmaker.CloseAcrobat()

        'Declare variables
        Dim strPDFFile As String
        Dim strXlsFile As String
        Dim SheetName As String
        Dim strPassword As String

        'Assign values to variables
        strPDFFile = AppPath & "\sample.pdf"
        strXlsFile = AppPath & "\sample.xls"
        SheetName = "October"

        'Create the PDF file
        oPDFmaker.CreatePDFfromExcel(strPDFFile, strXlsFile, 1, SheetName, chkSecurity.Checked)

        'Check for errors
        If Err.Number Then

            'Display error message
            Cursor.Current = Cursors.Default
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error")
            MsgBox("Excel must be installed on this machine.", MsgBoxStyle.Information, "Message")
            Exit Sub

        End If

        ' The password is assigned only after the PDF already exists; the create call got only the
        ' checkbox state, not this value.
        If chkSecurity.Checked = True Then

            strPassword = "opensezme"

        End If

        'Create links in the PDF file
        oPDFmaker.CreateLinksInPDF(strPDFFile, strPassword)

        'Change Cursor back to default
        Cursor.Current = Cursors.Default

        'Garbage Collect
        oPDFmaker.GarbageCollect()

        'Open the PDF file
        oPDFmaker.OpenPDF(strPDFFile, "", 2, 1)

    End Sub

    Private Sub Command10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command10.Click

        'Creates a PDF from a PowerPoint presentaion using COM Interop

        'Turn on Error Trapping
        On Error Resume Next

        'Set Cursor to Wait
        Cursor.Current = Cursors.WaitCursor

        'Close Acrobat
        oPDFmaker.CloseAcrobat()

        'Declare variables
        Dim strPDFFile As String
        Dim strPPTFile As String
        Dim strPassword As String

        'Assign values to variables
        strPDFFile = AppPath & "\file.pdf"
        strPPTFile = AppPath & "\file.ppt"

        'Create the PDF file
        oPDFmaker.CreatePDFfromPowerPoint(strPDFFile, strPPTFile, chkSecurity.Checked)

        'Check for errors
        If Err.Number Then

            'Display error message
            Cursor.Current = Cursors.Default
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error")
            MsgBox("Powerpoint must be installed on this machine.", MsgBoxStyle.Information, "Message")
            Exit Sub

        End If

        If chkSecurity.Checked = True Then

            strPassword = "opensezme"

        End If

        'Change Cursor back to default
        Cursor.Current = Cursors.Default

        'Garbage Collect
        oPDFmaker.GarbageCollect()

        'Open the PDF file
        oPDFmaker.OpenPDF(strPDFFile)

    End Sub

    Private Sub Command11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command11.Click

        'Creates a PDF from a Publisher file using COM Interop

        'Turn on Error Trapping
        On Error Resume Next

        'Set Cursor to Wait
        Cursor.Current = Cursors.WaitCursor

        'Close Acrobat
        oPDFmaker.CloseAcrobat()

        'Declare variables
        Dim strPDFFile As String
        Dim strPubFile As String
        Dim strPassword As String

        'Assign values to variables
        strPDFFile = AppPath & "\file.pdf"
        strPubFile = AppPath & "\file.pub"

        'Create the PDF file
        oPDFmaker.CreatePDFfromPub(strPDFFile, strPubFile, chkSecurity.Checked)

        'Check for errors
        If Err.Number Then

            'Display error message
            Cursor.Current = Cursors.Default
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error")
            MsgBox("Publisher must be installed on this machine to use this function.", MsgBoxStyle.Information, "Message")
            Exit Sub

        End If

        If chkSecurity.Checked = True Then

            strPassword = "opensezme"

        End If

        'Change Cursor back to default
        Cursor.Current = Cursors.Default

        'Garbage Collect
        oPDFmaker.GarbageCollect()

        'Open the PDF file
        oPDFmaker.OpenPDF(strPDFFile)

    End Sub

    Private Sub Command12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command12.Click

        'Creates multiple PDF's from multiple Excel sheets

        'Turn on Error Trapping
        On Error Resume Next

        'Set Cursor to Wait
        Cursor.Current = Cursors.WaitCursor

        'Close Acrobat
        oPDFmaker.CloseAcrobat()

        'Declare variables
        Dim strPDFFile As String
        Dim strXlsFile As String
        ' Dim X(2) declares indexes 0 to 2, so each of these arrays holds three entries.
        ' SheetIndexes and SheetNames are paired by position: sheet 1 with "October", 2 with the
        ' cell range A1:E131, 3 with the Excel defined name Print_Area. Keep both arrays the same
        ' length.
        Dim SheetNames(2) As String
        Dim SheetIndexes(2) As Short
        Dim Starts(2) As Integer
        Dim strPassword As String

        'Assign values to variables
        strPDFFile = AppPath & "\sample.pdf"
        strXlsFile = AppPath & "\sample.xls"
        SheetIndexes(0) = 1
        SheetIndexes(1) = 2
        SheetIndexes(2) = 3
        SheetNames(0) = "October"
        SheetNames(1) = "A1:E131"
        SheetNames(2) = "Print_Area"
        Starts(0) = 1
        Starts(1) = 4
        Starts(2) = 8

        'Create the PDF file
        oPDFmaker.CreatePDFfromMultiExcel(strPDFFile, strXlsFile, SheetIndexes, SheetNames, "", "", "", False, chkSecurity.Checked)

        'Check for errors
        If Err.Number Then

            'Display error message
            Cursor.Current = Cursors.Default
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error")
            MsgBox("Excel must be installed on this machine.", MsgBoxStyle.Information, "Message")
            Exit Sub

        End If

        If chkSecurity.Checked = True Then

            strPassword = "opensezme"

        End If

        'Change Cursor back to default
        Cursor.Current = Cursors.Default

        'Garbage Collect
        oPDFmaker.GarbageCollect()

        'Open the PDF file
        oPDFmaker.OpenPDF(strPDFFile)

    End Sub

    Private Sub Command13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'Create a PDF file from multiple PS Files

        'Declare variables
        Dim strPDFFile As String
        Dim strPSFFile As String
        Dim strExcelFile As String
        Dim strWordFile As String
        Dim SheetName As String
        Dim WordRange As String
        Dim strPassword As String
        Dim BatchFile(1) As String
        Dim WordPS As String

        'Turn on Error Trapping
        On Error Resume Next

        'Set Cursor to Wait
        Cursor.Current = Cursors.WaitCursor

        'Close Acrobat
        oPDFmaker.CloseAcrobat()

        'Assign values to variables
        strPDFFile = AppPath & "\multiple.pdf"
        strPSFFile = AppPath & "\sample.ps"
        strExcelFile = AppPath & "\sample.xls"
        SheetName = "October"

        'Create the PS File
        oPDFmaker.CreatePSfromExcel(strPSFFile, strExcelFile, 1, SheetName)
        ' This check does not exit; it clears Err, so the Word check and the final check report
        ' only their own failures.
        If Err.Number Then

            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Excel must be installed on this machine.", MsgBoxStyle.Information, "Message")
            Err.Clear()

        End If

        WordPS = AppPath & "\debug.ps"
        strWordFile = AppPath & "\debug.doc"
        ' Read as a page list, this selects six pages: 1, 3, 6, 7, 8 and 10.
        WordRange = "1, 3, 6-8, 10"

        'Create the PS file from the Word file
        oPDFmaker.CreatePSfromWord(WordPS, strWordFile, "", "", WordRange, "")
        If Err.Number Then

            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")

        End If
        ' Order in BatchFile is the order of the sources in the merged PDF: the Excel sheet first,
        ' then the Word pages.
        BatchFile(0) = strPSFFile
        BatchFile(1) = WordPS

        'Creates a PDF file from multiple PS files
        oPDFmaker.CreatePDFfromMultiPS(strPDFFile, BatchFile, chkSecurity.Checked)

        If chkSecurity.Checked = True Then

            strPassword = "opensezme"

        End If

        'Change Cursor back to default
        Cursor.Current = Cursors.Default

        'Garbage Collect
        oPDFmaker.GarbageCollect()

        If Err.Number Then

            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")

        Else

            'Open the PDF file
            oPDFmaker.OpenPDF(strPDFFile)

        End If

    End Sub

    Private Sub Command14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command14.Click

        'Create a PDF file from multiple PS files

        'Declare variables
        Dim strPDFFile As String
        Dim strPSFFile1 As String
        Dim strPSFFile2 As String
        Dim strPSFFile3 As String
        Dim strExcelFile As String
        Dim SheetName As String
        Dim strPassword As String
        Dim BatchFile(2) As String

        'Turn on Error Trapping
        On Error Resume Next

        'Set Cursor to Wait
        Cursor.Current = Cursors.WaitCursor

        'Close Acrobat
        oPDFmaker.CloseAcrobat()

        'Assign values to variables
        strPDFFile = AppPath & "\multiple.pdf"
        strExcelFile = AppPath & "\sample.xls"
        strPSFFile1 = AppPath & "\sheet1.ps"
        SheetName = "October"

        'Create the PS File
        oPDFmaker.CreatePSfromExcel(strPSFFile1, strExcelFile, 1, SheetName)
        ' As in the Excel-to-PS steps elsewhere, a failure here only shows a message; the
        ' remaining sheets are still converted and the merge still runs, and the final check then
        ' suppresses opening the PDF.
        If Err.Number Then

            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Excel must be installed on this machine.", MsgBoxStyle.Information, "Message")

        End If

        strPSFFile2 = AppPath & "\sheet2.ps"
        SheetName = "November"

        'Create the PS File
        oPDFmaker.CreatePSfromExcel(strPSFFile2, strExcelFile, 2, SheetName)
        If Err.Number Then

            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Excel must be installed on this machine.", MsgBoxStyle.Information, "Message")

        End If

        strPSFFile3 = AppPath & "\sheet3.ps"
        SheetName = "December"

        'Create the PS File
        oPDFmaker.CreatePSfromExcel(strPSFFile3, strExcelFile, 3, SheetName)
        ' Sheets are merged in array order: October, November, then December.
        BatchFile(0) = strPSFFile1
        BatchFile(1) = strPSFFile2
        BatchFile(2) = strPSFFile3

        'Creates a PDF file from multiple PS files
        oPDFmaker.CreatePDFfromMultiPS(strPDFFile, BatchFile, chkSecurity.Checked)

        If chkSecurity.Checked = True Then

            strPassword = "opensezme"

        End If

        'Change Cursor back to default
        Cursor.Current = Cursors.Default

        'Garbage Collect
        oPDFmaker.GarbageCollect()

        'Check for errors
        If Err.Number Then

            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")

        Else

            'Open the PDF file
            oPDFmaker.OpenPDF(strPDFFile)

        End If


    End Sub

    Private Sub Command15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command15.Click

        'Creates a PDF file from a visio file

        'Turn on Error Trapping
        On Error Resume Next

        'Set Cursor to Wait
        Cursor.Current = Cursors.WaitCursor

        'Close Acrobat
        oPDFmaker.CloseAcrobat()

        'Declare variables
        Dim strPDFFile As String
        Dim strVisFile As String

        'Assign values to variables
        strPDFFile = AppPath & "\bflowcht.pdf"
        strVisFile = AppPath & "\bflowcht.vsd"

        'Create the PDF file
        oPDFmaker.CreatePDFfromVisio(strPDFFile, strVisFile)

        'Check for errors
        If Err.Number Then

            'Display error message
            Cursor.Current = Cursors.Default
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error")
            MsgBox("Visio must be installed on this machine to use this function.", MsgBoxStyle.Information, "Message")
            Exit Sub

        End If

        'Change Cursor back to default
        Cursor.Current = Cursors.Default

        'Garbage Collect
        oPDFmaker.GarbageCollect()

        If Err.Number Then

            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")

        Else

            'Open the PDF file
            oPDFmaker.OpenPDF(strPDFFile)

        End If

    End Sub

    Private Sub Command16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command16.Click

        'Creates a PDF file from an image file type

        'Turn on Error Trapping
        On Error Resume Next

        'Set Cursor to Wait
        Cursor.Current = Cursors.WaitCursor

        'Close Acrobat
        oPDFmaker.CloseAcrobat()

        'Declare variables
        Dim strPDFFile As String
        Dim strImgFile1 As String

        'Assign values to variables
        strPDFFile = AppPath & "\image.pdf"
        strImgFile1 = AppPath & "\image1.jpg"

        'Create the PDF file
        oPDFmaker.CreatePDFfromImageFile(strPDFFile, strImgFile1, "My PDF file", "Jane Sample", "Cute girl", "keywords go here")

        'Check for errors
        If Err.Number Then

            'Display error message
            Cursor.Current = Cursors.Default
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error")
            Exit Sub

        End If

        'Change Cursor back to default
        Cursor.Current = Cursors.Default

        'Garbage Collect
        oPDFmaker.GarbageCollect()

        'Open the PDF file
        oPDFmaker.OpenPDF(strPDFFile)

    End Sub

    Private Sub Command17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command17.Click

        'Create a multiple PDF file from a different image file types and other file formats

        'Turn on Error Trapping
        On Error Resume Next

        'Set Cursor to Wait
        Cursor.Current = Cursors.WaitCursor

        'Close Acrobat
        oPDFmaker.CloseAcrobat()

        'Declare variables
        Dim strPDFFile As String
        Dim strImgPDF As String
        Dim strExcelFile As String
        Dim SheetName As String
        Dim strPDFExcel As String
        Dim strWordFile As String
        Dim WordRange As String
        Dim strPDFWord As String
        Dim BatchFiles(2) As String

        'Assign values to variables
        strPDFFile = AppPath & "\multiple.pdf"
        strImgPDF = AppPath & "\image.pdf"
        ' The image conversion is checked on its own and Err is cleared, so a failure here is not
        ' reported by the Excel check below.
        oPDFmaker.CreatePDFfromImageFile(strImgPDF, AppPath & "\image1.jpg", "My PDF file", "Jane Sample", "Cute girl", "keywords go here")
        If Err.Number Then

            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            Err.Clear()

        End If
        strExcelFile = AppPath & "\sample.xls"
        SheetName = "October"
        strPDFExcel = AppPath & "\sample.pdf"
        oPDFmaker.CreatePDFfromExcel(strPDFExcel, strExcelFile, 1, SheetName)
        If Err.Number Then

            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Excel must be installed on this machine.", MsgBoxStyle.Information, "Message")

        End If

        strWordFile = AppPath & "\debug.doc"
        WordRange = "1, 3, 6-8, 10"
        'Create the PDF file from the Word file
        oPDFmaker.CreatePDFfromWord(AppPath & "\debug.pdf", strWordFile, "", "", WordRange, False)
        If Err.Number Then

            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Word must be installed on this machine.", MsgBoxStyle.Information, "Message")

        End If

        ' This must stay equal to the output path passed to CreatePDFfromWord above, which is
        ' written out literally rather than through this variable; changing one alone merges a
        ' different or missing file.
        strPDFWord = AppPath & "\debug.pdf"
        ' The merged file follows this order: image, Excel sheet, then Word pages.
        BatchFiles(0) = strImgPDF
        BatchFiles(1) = strPDFExcel
        BatchFiles(2) = strPDFWord
        'Creates a PDF file from multiple PDF files
        oPDFmaker.CreatePDFfromMultiPDF(strPDFFile, BatchFiles)

        'Change Cursor back to default
        Cursor.Current = Cursors.Default

        'Garbage Collect
        oPDFmaker.GarbageCollect()

        'Check for errors
        If Err.Number Then

            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")

        Else

            'Open the PDF file
            oPDFmaker.OpenPDF(strPDFFile)

        End If

    End Sub

    Private Sub Command18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command18.Click

        'Create a multiple PDF file from a multiple PDF files

        'Turn on Error Trapping
        On Error Resume Next

        'Set Cursor to Wait
        Cursor.Current = Cursors.WaitCursor

        'Close Acrobat
        oPDFmaker.CloseAcrobat()

        'Declare variables
        Dim strPDFFile As String
        Dim strImgPDF1 As String
        Dim strImgPDF2 As String
        Dim BatchFiles(1) As String

        'Assign values to variables
        strPDFFile = AppPath & "\multiple.pdf"
        ' Each image becomes its own PDF with its own title and subject before the two PDFs are
        ' merged.
        strImgPDF1 = AppPath & "\image1.pdf"
        oPDFmaker.CreatePDFfromImageFile(strImgPDF1, AppPath & "\image1.jpg", "My first file", "Jane Sample", "Cute girl 1", "keywords go here")
        strImgPDF2 = AppPath & "\image2.pdf"
        oPDFmaker.CreatePDFfromImageFile(strImgPDF2, AppPath & "\image2.jpg", "My second file", "Jane Sample", "Cute girl 2", "keywords go here")
        BatchFiles(0) = strImgPDF1
        BatchFiles(1) = strImgPDF2

        'Creates a PDF file from multiple PDF files
        oPDFmaker.CreatePDFfromMultiPDF(strPDFFile, BatchFiles)

        'Change Cursor back to default
        Cursor.Current = Cursors.Default

        'Garbage Collect
        oPDFmaker.GarbageCollect()

        'Check for errors
        If Err.Number Then

            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")

        Else

            'Open a PDF file
            oPDFmaker.OpenPDF(strPDFFile)

        End If

    End Sub

    Private Sub Command19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command19.Click

        'Creates a multiple PDF file from a multiple image files

        'Turn on Error Trapping
        On Error Resume Next

        'Set Cursor to Wait
        Cursor.Current = Cursors.WaitCursor

        'Close Acrobat
        oPDFmaker.CloseAcrobat()

        'Declare variables
        Dim strPDFFile As String
        Dim strImgFile1 As String
        Dim strImgFile2 As String
        Dim BatchFiles(1) As String

        'Assign values to variables
        strPDFFile = AppPath & "\multiple.pdf"
        ' Unlike Command18, the images are passed straight to the multi-image call, with no
        ' separate PDF made for each one first.
        strImgFile1 = AppPath & "\image1.jpg"
        strImgFile2 = AppPath & "\image2.jpg"
        BatchFiles(0) = strImgFile1
        BatchFiles(1) = strImgFile2

        'Creates a PDF file from multiple image files
        oPDFmaker.CreatePDFfromMultiImage(strPDFFile, BatchFiles)

        'Change Cursor back to default
        Cursor.Current = Cursors.Default

        'Garbage Collect
        oPDFmaker.GarbageCollect()

        'Check for errors
        If Err.Number Then

            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")

        Else

            'Open a PDF file
            oPDFmaker.OpenPDF(strPDFFile)

        End If

    End Sub

    Private Sub Command2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command2.Click

        'Creates a PDF from a Microsoft Word document using COM Interop

        'Turn on Error Trapping
        On Error Resume Next

        'Set Cursor to Wait
        Cursor.Current = Cursors.WaitCursor

        'Close Acrobat
        oPDFmaker.CloseAcrobat()

        'Declare variables
        Dim strPDFFile As String
        Dim strWordFile As String
        Dim PageRange As String
        Dim strPassword As String

        'Assign values to variables
        strPDFFile = AppPath & "\debug.pdf"
        strWordFile = AppPath & "\debug.doc"
        ' Same page list as the other Word steps: pages 1, 3, 6, 7, 8 and 10, six in all.
        PageRange = "1, 3, 6-8, 10"

        'Create the PDF file
        oPDFmaker.CreatePDFfromWord(strPDFFile, strWordFile, "", "", PageRange, chkSecurity.Checked)

        'Check for errors
        If Err.Number Then

            'Display error message
            Cursor.Current = Cursors.Default
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error")
            MsgBox("Word must be installed on this machine to use this function.", MsgBoxStyle.Information)
            Exit Sub

        End If

        If chkSecurity.Checked = True Then

            strPassword = "opensezme"

        End If

        'Garbage Collect
        oPDFmaker.GarbageCollect()

        'Change Cursor back to default
        Cursor.Current = Cursors.Default

        'Open the PDF file
        oPDFmaker.OpenPDF(strPDFFile, 6)

    End Sub

    ''' <summary>
    ''' The merge scans AppPath for "*.pdf" and writes all.pdf into that same folder, so the pattern
    ''' also matches all.pdf; any earlier all.pdf is deleted first so it is not among the files
    ''' found by the merge, which takes every other sample output.
    ''' </summary>
    Private Sub Command20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command20.Click

        'Merges all PDF files in this directory into one file

        'Turn on Error Trapping
        On Error Resume Next

        'Set Cursor to Wait
        Cursor.Current = Cursors.WaitCursor

        'Close Acrobat
        oPDFmaker.CloseAcrobat()

        'Declare variables
        Dim strPDFFile As String

        'Assign values to variables
        strPDFFile = AppPath & "\all.pdf"

        'Remove the previous merged output so it is not merged again
        File.Delete(strPDFFile)

        'Merge all PDF files into one file
        oPDFmaker.CreatePDFfromMultiPDFinDir(strPDFFile, AppPath, "*.pdf", 1, 0)

        'Change Cursor back to default
        Cursor.Current = Cursors.Default

        'Garbage Collect
        oPDFmaker.GarbageCollect()

        'Check for errors
        If Err.Number Then

            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")

        Else

            'Open the PDF file
            oPDFmaker.OpenPDF(strPDFFile)

        End If

    End Sub

    Private Sub Command21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command21.Click

        'Prints a PDF file using the CreatePDF object

        'Turn on Error Trapping
        On Error Resume Next

        'Set Cursor to Wait
        Cursor.Current = Cursors.WaitCursor

        'Close Acrobat
        oPDFmaker.CloseAcrobat()

        'Declare variables
        Dim strPDFFile As String
        Dim strImgFile As String

        'Assign values to variables
        strPDFFile = AppPath & "\image.pdf"
        strImgFile = AppPath & "\image1.jpg"

        'Create the PDF file
        oPDFmaker.CreatePDFfromImageFile(strPDFFile, strImgFile, "My PDF file", "Jane Sample", "Cute girl", "keywords go here")

        'Change Cursor back to default
        Cursor.Current = Cursors.Default

        'Check for errors
        If Err.Number Then

            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")

        Else

            'Print the PDF file
            oPDFmaker.PrintPDF(strPDFFile, "", False, 0, 0, "", "open", "password")

        End If

    End Sub

    Private Sub Command22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command22.Click

        'Create a Word document from an Excel file by first converting it to a PDF file

        'Turn on Error Trapping
        On Error Resume Next

        'Set Cursor to Wait
        Cursor.Current = Cursors.WaitCursor

        'Close Acrobat
        oPDFmaker.CloseAcrobat()

        'Declare variables
        Dim strPDFFile As String
        Dim strWordFile As String
        Dim strXlsFile As String
        Dim SheetName As String

        'Assign values to variables
        strPDFFile = AppPath & "\sample.pdf"
        strXlsFile = AppPath & "\sample.xls"
        strWordFile = AppPath & "\sample.doc"
        SheetName = "October"

        'Create the sample.pdf file from the sample.xls file
        oPDFmaker.CreatePDFfromExcel(strPDFFile, strXlsFile, 1, SheetName)
        ' This check shows the error but falls through; the check below then sees the same Err
        ' value, so a failed Excel step shows a second message and skips the Word conversion.
        If Err.Number Then

            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")
            MsgBox("Excel must be installed on this machine.", MsgBoxStyle.Information, "Message")

        End If

        'Change Cursor back to default
        Cursor.Current = Cursors.Default

        If Err.Number Then

            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")

        Else

            'Create a Word file from the PDF file
            oPDFmaker.SaveFileAs(strPDFFile, strWordFile, "", 6, "open", "password", "save as")
            If Err.Number Then

                MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error Message")

            Else

                'Open the Word file
                Process.Start(strWordFile)

            End If

        End If

    End Sub

    Private Sub Command23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command23.Click

        'Create PDF file from multiple Access Reports

        'Turn on Error Trapping
        On Error Resume Next

        'Set Cursor to Wait
        Cursor.Current = Cursors.WaitCursor

        'Close Acrobat
        oPDFmaker.CloseAcrobat()

        'Declare variables
        Dim strMdbFile As String
        Dim strPDFFile As String
        Dim ReportNames(1) As String

        'Assign values to variables
        strPDFFile = AppPath & "\Report.pdf"
        strMdbFile = AppPath & "\Author.mdb"
        ReportNames(0) = "Authors"
        ReportNames(1) = "Sales"

        'Create the PDF file
        oPDFmaker.CreatePDFfromMultiAccessReport(strPDFFile, strMdbFile, ReportNames)

        'Check for errors
        If Err.Number Then

            'Display error message
            Cursor.Current = Cursors.Default
            MsgBox(Err.Number & " : " & Err.Description, MsgBoxStyle.Exclamation, "Error")
            MsgBox("Access must be installed on this machine to use this function.", MsgBoxStyle.Information)
            Exit Sub

        End If

        'Change Cursor back to default
        Cursor.Current = Cursors.Default


        'Garbage Collect
        oPDFmaker.GarbageCollect()

        'Open the PDF file
        oPDFmaker.OpenPDF(strPDFFile)

    End Sub

#End Region

End Class
