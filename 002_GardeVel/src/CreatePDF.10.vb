' Merges PDF files into one output PDF through late-bound Acrobat PDDoc objects, with Option
' Strict Off letting the untyped COM objects be called directly. The three directory overloads
' share one pipeline: Dir lists the matching names twice, once to size a two-dimensional array and
' once to fill it with lowercased name, byte length and timestamp. The first row's file is opened
' as the base document, every later file's pages are appended after its last page, and then the
' output is replaced and saved. Only the five-argument overload reorders the rows, through
' SortTwoDArray, before merging. CreatePDFfromMultiPDF instead starts from a new empty document
' and appends each listed file that exists, and every method rethrows failures wrapped while
' Finally closes the documents it still holds.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Management
Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Merges every *.pdf in strDirectory in Dir's order; when nothing matches, no output is
    ''' written and no error is raised.
    ''' </summary>
    Public Sub CreatePDFfromMultiPDFinDir( _
        ByVal strPDFFile As String, _
        ByVal strDirectory As String)

        ' Combine PDF files in directory into one PDF file.
        ' Takes no account of order of combination.

        Dim objPDFDocOriginal As Object
        ' Declared outside Try so Finally can reach it; it holds the most recently opened source
        ' document.
        Dim objPDFDocInsert As Object

        Try
            Dim strFile As String
            Dim strDirectoryTemp As String
            Dim i As Short
            Dim varArrayPDFDocs(,) As Object

            strDirectoryTemp = strDirectory

            ' Adds a trailing backslash so names returned by Dir can be appended directly, e.g.
            ' C:\In becomes C:\In\.
            If Right(strDirectoryTemp, 1) <> "\" Then
                strDirectoryTemp = strDirectoryTemp & "\"
            End If

            'Create temporary array.
            strFile = Dir(strDirectoryTemp & "*.pdf")
            ' An empty result means no match, so the whole merge is skipped and strPDFFile is
            ' neither deleted nor created.
            If strFile <> "" Then

                Do
                    ' Dir with no argument continues the previous search, so the first name is
                    ' already consumed and i ends at the file count minus one.
                    strFile = Dir()
                    If strFile = "" Then Exit Do
                    '    Iterate to get number of files.
                    i = i + 1
                Loop

                ' Upper bound i gives exactly one row per file: with a.pdf, b.pdf and c.pdf, i is
                ' 2 and rows 0 to 2 exist. Column 0 holds the lowercased name, 1 the size in
                ' bytes, 2 the file timestamp.
                ReDim varArrayPDFDocs(i, 2)
                i = 0
                ' Restarts the search from the beginning; this pass must see the same files as the
                ' counting pass to fit the array sized above.
                strFile = Dir(strDirectoryTemp & "*.pdf")

                If strFile <> "" Then
                    varArrayPDFDocs(i, 0) = LCase(strFile)
                    varArrayPDFDocs(i, 1) = FileLen(strDirectoryTemp & strFile)
                    varArrayPDFDocs(i, 2) = FileDateTime(strDirectoryTemp & strFile)
                    i = i + 1
                End If

                Do
                    strFile = Dir()
                    If strFile = "" Then Exit Do
                    varArrayPDFDocs(i, 0) = LCase(strFile)
                    varArrayPDFDocs(i, 1) = FileLen(strDirectoryTemp & strFile)
                    varArrayPDFDocs(i, 2) = FileDateTime(strDirectoryTemp & strFile)
                    i = i + 1
                Loop

                'Combine into single PDF.
                objPDFDocOriginal = CreateObject("AcroExch.PDDoc")
                ' Row 0 becomes the base that all others are appended to; with a single file the
                ' loop below does not run and that file alone is saved as the output.
                objPDFDocOriginal.Open(strDirectoryTemp & varArrayPDFDocs(0, 0))

                For i = 1 To UBound(varArrayPDFDocs, 1)
                    'Insert each PDF.
                    Dim iLast As Short
                    Dim iLastPageforInsert As Short
                    ' GetNumPages is a count, so minus one gives the zero-based index of the last
                    ' page and inserting after it appends; a 5-page base gives 4. Page counts must
                    ' fit in a Short.
                    iLast = objPDFDocOriginal.GetNumPages() - 1
                    objPDFDocInsert = CreateObject("AcroExch.PDDoc")
                    If objPDFDocInsert.Open(strDirectoryTemp & varArrayPDFDocs(i, 0)) = False Then
                        Err.Raise(APP_ERROR, , "Unable to open document " & varArrayPDFDocs(i, 0) & ".")
                    End If
                    iLastPageforInsert = objPDFDocInsert.GetNumPages()
                    ' Copies pages starting at 0 for the source's full page count, so the whole
                    ' source is appended after iLast; the final True asks Acrobat to carry the
                    ' source's bookmarks as well.
                    objPDFDocOriginal.InsertPages( _
                        iLast, _
                        objPDFDocInsert, _
                        0, _
                        iLastPageforInsert, _
                        True)
                    ' Each source is closed once copied, so only the base and one source are open
                    ' at a time.
                    objPDFDocInsert.Close()
                Next i

                ' Deleting the old file first means the wait below cannot be satisfied by a stale
                ' copy.
                If File.Exists(strPDFFile) Then
                    Kill(strPDFFile)
                End If

                objPDFDocOriginal.Save(CShort(SaveType.pdoSaveEntireFile), strPDFFile)


                WaitForFileCreation(strPDFFile)

            End If

        Catch excError As Exception
            ' Rewraps with the full text of the original exception, including its stack trace, and
            ' keeps it as InnerException.
            Throw New Exception(excError.ToString, excError)

        Finally
            ' Runs on success and on failure alike; the base is closed only here, after any save.
            If Not objPDFDocOriginal Is Nothing Then
                objPDFDocOriginal.Close()
                objPDFDocOriginal = Nothing
            End If
            If Not objPDFDocInsert Is Nothing Then
                objPDFDocInsert.Close()
                objPDFDocInsert = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same pipeline as the two-argument overload, but strFiles is a Dir wildcard inside
    ''' strDirectory; a blank or whitespace-only value falls back to *.pdf.
    ''' </summary>
    Public Sub CreatePDFfromMultiPDFinDir( _
        ByVal strPDFFile As String, _
        ByVal strDirectory As String, _
        ByVal strFiles As String)

        ' Combine PDF files in directory into one PDF file.
        ' Takes no account of order of combination.

        Dim objPDFDocOriginal As Object
        Dim objPDFDocInsert As Object

        Try
            Dim strFile As String
            Dim strDirectoryTemp As String
            Dim i As Short
            Dim varArrayPDFDocs(,) As Object

            If Trim(strFiles) = "" Then
                strFiles = "*.pdf"
            End If

            strDirectoryTemp = strDirectory

            If Right(strDirectoryTemp, 1) <> "\" Then
                strDirectoryTemp = strDirectoryTemp & "\"
            End If

            'Create temporary array.
            strFile = Dir(strDirectoryTemp & strFiles)
            If strFile <> "" Then

                Do
                    strFile = Dir()
                    If strFile = "" Then Exit Do
                    '    Iterate to get number of files.
                    i = i + 1
                Loop

                ReDim varArrayPDFDocs(i, 2)
                i = 0
                ' As before, the filling pass relies on Dir returning the same names as the
                ' counting pass.
                strFile = Dir(strDirectoryTemp & strFiles)

                If strFile <> "" Then
                    varArrayPDFDocs(i, 0) = LCase(strFile)
                    varArrayPDFDocs(i, 1) = FileLen(strDirectoryTemp & strFile)
                    varArrayPDFDocs(i, 2) = FileDateTime(strDirectoryTemp & strFile)
                    i = i + 1
                End If

                Do
                    strFile = Dir()
                    If strFile = "" Then Exit Do
                    varArrayPDFDocs(i, 0) = LCase(strFile)
                    varArrayPDFDocs(i, 1) = FileLen(strDirectoryTemp & strFile)
                    varArrayPDFDocs(i, 2) = FileDateTime(strDirectoryTemp & strFile)
                    i = i + 1
                Loop


                'Combine into single PDF.
                objPDFDocOriginal = CreateObject("AcroExch.PDDoc")
                objPDFDocOriginal.Open(strDirectoryTemp & varArrayPDFDocs(0, 0))

                For i = 1 To UBound(varArrayPDFDocs, 1)
                    'Insert each PDF.
                    Dim iLast As Short
                    Dim iLastPageforInsert As Short
                    iLast = objPDFDocOriginal.GetNumPages() - 1
                    objPDFDocInsert = CreateObject("AcroExch.PDDoc")
                    objPDFDocInsert.Open(strDirectoryTemp & varArrayPDFDocs(i, 0))
                    iLastPageforInsert = objPDFDocInsert.GetNumPages()
                    ' Appends the whole source after the current last page, so files end up in
                    ' Dir's order.
                    objPDFDocOriginal.InsertPages( _
                        iLast, _
                        objPDFDocInsert, _
                        0, _
                        iLastPageforInsert, _
                        True)
                    objPDFDocInsert.Close()
                Next i

                If File.Exists(strPDFFile) Then
                    Kill(strPDFFile)
                End If

                objPDFDocOriginal.Save(CShort(SaveType.pdoSaveEntireFile), strPDFFile)

                WaitForFileCreation(strPDFFile)

            End If

        Catch excError As Exception
            ' Same wrapping as the other overloads, so callers always receive a plain Exception
            ' carrying the original as InnerException.
            Throw New Exception(excError.ToString, excError)

        Finally
            If Not objPDFDocOriginal Is Nothing Then
                objPDFDocOriginal.Close()
                objPDFDocOriginal = Nothing
            End If
            If Not objPDFDocInsert Is Nothing Then
                objPDFDocInsert.Close()
                objPDFDocInsert = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Like the three-argument overload, but it can reorder the collected rows before merging
    ''' according to lngSortType and lngSortOrder.
    ''' </summary>
    Public Sub CreatePDFfromMultiPDFinDir( _
        ByVal strPDFFile As String, _
        ByVal strDirectory As String, _
        ByVal strFiles As String, _
        ByVal lngSortType As SortType, _
        ByVal lngSortOrder As SortOrderType)

        ' Combine PDF files in directory into one PDF file.

        Dim objPDFDocOriginal As Object
        Dim objPDFDocInsert As Object

        Try
            Dim strFile As String
            Dim strDirectoryTemp As String
            Dim i As Short
            Dim varArrayPDFDocs(,) As Object
            Dim j As Short


            If Trim(strFiles) = "" Then
                strFiles = "*.pdf"
            End If

            strDirectoryTemp = strDirectory

            If Right(strDirectoryTemp, 1) <> "\" Then
                strDirectoryTemp = strDirectoryTemp & "\"
            End If

            'Create temporary array.
            strFile = Dir(strDirectoryTemp & strFiles)
            If strFile <> "" Then

                Do
                    strFile = Dir()
                    If strFile = "" Then Exit Do
                    '    Iterate to get number of files.
                    i = i + 1
                Loop

                ReDim varArrayPDFDocs(i, 2)
                i = 0
                strFile = Dir(strDirectoryTemp & strFiles)

                If strFile <> "" Then
                    varArrayPDFDocs(i, 0) = LCase(strFile)
                    varArrayPDFDocs(i, 1) = FileLen(strDirectoryTemp & strFile)
                    varArrayPDFDocs(i, 2) = FileDateTime(strDirectoryTemp & strFile)
                    i = i + 1
                End If

                Do
                    strFile = Dir()
                    If strFile = "" Then Exit Do
                    varArrayPDFDocs(i, 0) = LCase(strFile)
                    varArrayPDFDocs(i, 1) = FileLen(strDirectoryTemp & strFile)
                    varArrayPDFDocs(i, 2) = FileDateTime(strDirectoryTemp & strFile)
                    i = i + 1
                Loop

                ' Sort type values outside 0 to 3 are treated as 0, which keeps Dir's order.
                j = lngSortType
                If j < 0 Or j > 3 Then j = 0
                If j <> 0 Then
                    ' j - 1 selects the array column: 1 sorts by name, 2 by size, 3 by timestamp.
                    ' Any order other than ascending passes "dec". The value returned into i is
                    ' discarded because the For loop below reassigns i.
                    i = SortTwoDArray(varArrayPDFDocs, (j - 1), IIf(lngSortOrder = SortOrderType.pdoSortOrderAscending, "asc", "dec"))
                End If


                'Combine into single PDF.
                objPDFDocOriginal = CreateObject("AcroExch.PDDoc")
                ' After sorting, row 0 is the base document, so the first file in sort order
                ' starts the output.
                objPDFDocOriginal.Open(strDirectoryTemp & varArrayPDFDocs(0, 0))

                For i = 1 To UBound(varArrayPDFDocs, 1)
                    'Insert each PDF.
                    Dim iLast As Short
                    Dim iLastPageforInsert As Short
                    iLast = objPDFDocOriginal.GetNumPages() - 1
                    objPDFDocInsert = CreateObject("AcroExch.PDDoc")
                    objPDFDocInsert.Open(strDirectoryTemp & varArrayPDFDocs(i, 0))
                    iLastPageforInsert = objPDFDocInsert.GetNumPages()
                    objPDFDocOriginal.InsertPages( _
                        iLast, _
                        objPDFDocInsert, _
                        0, _
                        iLastPageforInsert, _
                        True)
                    objPDFDocInsert.Close()
                Next i

                If File.Exists(strPDFFile) Then
                    Kill(strPDFFile)
                End If

                objPDFDocOriginal.Save(CShort(SaveType.pdoSaveEntireFile), strPDFFile)

                WaitForFileCreation(strPDFFile)

            End If

        Catch excError As Exception
            Throw New Exception(excError.ToString, excError)

        Finally
            If Not objPDFDocOriginal Is Nothing Then
                objPDFDocOriginal.Close()
                objPDFDocOriginal = Nothing
            End If
            If Not objPDFDocInsert Is Nothing Then
                objPDFDocInsert.Close()
                objPDFDocInsert = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Merges the listed files in array order into a new document; entries that are not existing
    ''' files are skipped silently and contribute no pages.
    ''' </summary>
    Public Sub CreatePDFfromMultiPDF(ByVal strPDFFile As String, ByVal varPDFFiles As System.Array)

        'Purpose:   Combines multiple PDF files into one PDF file.
        'Inputs:    strPDFFile         The name of the single PDF file to be created.
        '           varPDFFiles()   List of PDFs to combine.
        'Outputs:   None

        Dim i As Short
        Dim iCombinedPDFDocNumPages As Integer
        Dim objPDFDocInsert As Object
        Dim iLastOriginalPDFDocPage As Short
        Dim objPDFDocOriginal As Object


        Try

            objPDFDocOriginal = CreateObject("AcroExch.PDDoc")
            ' One source object is reused for every file, opened and closed on each pass.
            objPDFDocInsert = CreateObject("AcroExch.PDDoc")

            ' Create makes a new empty document in memory; False is raised as APP_ERROR and then
            ' rewrapped by the Catch below.
            If objPDFDocOriginal.Create = False Then
                Err.Raise(APP_ERROR, , "Unable to create document object.")
            End If

            ' Here the old output is deleted before merging rather than after, which still keeps
            ' the wait below from seeing a stale file.
            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            'Combine into single PDF.
            For i = LBound(varPDFFiles) To (UBound(varPDFFiles))

                ' Pumps Windows Forms messages between files so a calling form keeps repainting
                ' during a long merge.
                System.Windows.Forms.Application.DoEvents()

                If File.Exists(varPDFFiles(i)) Then
                    objPDFDocInsert.Open(varPDFFiles(i))
                    'Insert each PDF.
                    iLastOriginalPDFDocPage = objPDFDocInsert.GetNumPages()
                    ' On the first file the new document has no pages, so the position is -1,
                    ' placing the pages before the first page; after a 3-page file it is 2, which
                    ' appends.
                    iCombinedPDFDocNumPages = objPDFDocOriginal.GetNumPages()
                    objPDFDocOriginal.InsertPages(iCombinedPDFDocNumPages - 1, _
                                                objPDFDocInsert, _
                                                0, _
                                                iLastOriginalPDFDocPage, _
                                                True)

                    objPDFDocInsert.Close()
                End If
            Next i
            ' Val reads the leading number of AcrobatVersion, and text with no leading digits
            ' gives 0, which takes the first branch; versions below 7 save with the literal flag 5
            ' instead of SaveType.pdoSaveEntireFile.
            If Val(AcrobatVersion) < 7 Then
                objPDFDocOriginal.Save(CShort(5), strPDFFile)
            Else
                objPDFDocOriginal.Save(SaveType.pdoSaveEntireFile, strPDFFile)
            End If

            WaitForFileCreation(strPDFFile)


        Catch excError As Exception
            Throw New Exception(excError.ToString, excError)

        Finally
            ' The source is closed before the new document, on both success and failure.
            If Not objPDFDocInsert Is Nothing Then
                objPDFDocInsert.Close()
                objPDFDocInsert = Nothing
            End If
            If Not objPDFDocOriginal Is Nothing Then
                objPDFDocOriginal.Close()
                objPDFDocOriginal = Nothing
            End If
        End Try

    End Sub

End Class
