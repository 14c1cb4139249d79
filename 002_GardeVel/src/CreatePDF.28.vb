' Adds a bookmark for each given heading text to an existing PDF by driving Acrobat through
' late-bound COM objects, then saves the file over itself. Each call opens the document both as a
' file object and as a viewer window. For every title the text is searched in the window, a
' bookmark is made from the menu at the found place and renamed to that title. The two overloads
' differ only in how the text search's fourth argument is set. Errors are raised to the caller
' after the Acrobat objects are closed and released.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Public NotInheritable Class CreatePDF
    ''' <summary>
    ''' Error number raised when the file is missing or Acrobat cannot open it.
    ''' </summary>

    ''' <summary>
    ''' Titles are read from the array's lower to upper bound, so arrays of any base work; a title
    ''' that is not found is skipped without error.
    ''' </summary>
    Public Sub CreateBookmarksInPDF(ByVal strPDFFile As String, ByVal varBookmarkTitles As System.Array, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWordsOnly As Boolean)
        ' This check runs before the error handler is set, so its error goes straight to the
        ' caller with no cleanup.
        If System.IO.File.Exists(strPDFFile) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If
        On Error GoTo CreateBookmarksInPDF_Error
        Dim objAcr As Object, objAcrDoc As Object, objAcrAVDoc As Object, bolOpened As Boolean, i As Integer
        Dim strOpen As String
        objAcr = CreateObject("AcroExch.App")
        objAcrDoc = CreateObject("AcroExch.PDDoc")
        ' Open returns nonzero on success; i holds that result only until it is reused as the loop
        ' index.
        i = objAcrDoc.Open(strPDFFile)
        If Val(AcrobatVersion()) > 5 Then
            ' Keeps only the text after the last backslash, e.g. "C:\docs\a.pdf" gives "a.pdf",
            ' which is passed to OpenAVDoc as the window title.
            strOpen = Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
            objAcrAVDoc = objAcrDoc.OpenAVDoc(strOpen)
        Else
            objAcrAVDoc = objAcrDoc.OpenAVDoc("")
        End If
        If i Then
            bolOpened = True
        End If
        Dim objAcrBookmark As Object
        If bolOpened Then
            'add bookmark titles
            objAcrBookmark = CreateObject("AcroExch.PDBookmark")
            objAcrDoc.SetFlags(256)
            For i = LBound(varBookmarkTitles) To UBound(varBookmarkTitles)
                ' The fourth FindText argument is fixed to False here, while the other overload
                ' takes it from blnReset.
                If objAcrAVDoc.FindText(varBookmarkTitles(i), blnCaseSensitive, blnWholeWordsOnly, False) Then
                    System.Threading.Thread.Sleep(1000)
                    ' The menu command makes a bookmark named "Untitled". Renaming it at once
                    ' keeps the next GetByTitle from binding to an older bookmark, since only the
                    ' newest one is still "Untitled".
                    objAcr.MenuItemExecute("NewBookmark")
                    objAcrBookmark.GetByTitle(objAcrDoc, "Untitled")
                    objAcrBookmark.SetTitle(varBookmarkTitles(i))
                End If
            Next i
            ' Writes the document back to the same path it was read from.
            objAcrDoc.Save(0, strPDFFile)
            objAcrAVDoc.Close(True)
            objAcrDoc.Close()
            objAcr.Exit()
        Else
            objAcrDoc = Nothing
            objAcrBookmark = Nothing
            Marshal.ReleaseComObject(objAcr)
            objAcr = Nothing
            ' With the handler active, this raise jumps to the error label. There the window is
            ' closed and the error is raised again with the assembly name as its source. Exit is
            ' skipped because objAcr is already Nothing.
            Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")
        End If
        ' Success path: drops the references and releases the application object after Acrobat has
        ' exited.
        objAcrAVDoc = Nothing
        objAcrDoc = Nothing
        objAcrBookmark = Nothing
        Marshal.ReleaseComObject(objAcr)
        objAcr = Nothing
        Exit Sub
CreateBookmarksInPDF_Error:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        ' Resume Next lets cleanup go on even if a Close or Exit call fails, so every object is
        ' still released.
        On Error Resume Next
        If Not objAcrAVDoc Is Nothing Then
            objAcrAVDoc.Close(True)
            objAcrAVDoc = Nothing
        End If
        If Not objAcrDoc Is Nothing Then
            objAcrDoc.Close()
            objAcrDoc = Nothing
        End If
        objAcrBookmark = Nothing
        If Not objAcr Is Nothing Then
            objAcr.Exit()
            Marshal.ReleaseComObject(objAcr)
            objAcr = Nothing
        End If
        ' Passes the original error number and description on to the caller, with the source set
        ' to this assembly.
        Err.Raise(lngErrNum, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, strErrDesc)
    End Sub

    ''' <summary>
    ''' Same steps as the four-argument overload, except that blnReset is passed to FindText as its
    ''' fourth argument.
    ''' </summary>
    Public Sub CreateBookmarksInPDF(ByVal strPDFFile As String, ByVal varBookmarkTitles As System.Array, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWordsOnly As Boolean, ByVal blnReset As Boolean)
        If System.IO.File.Exists(strPDFFile) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If
        On Error GoTo CreateBookmarksInPDF_Error
        Dim objAcr As Object, objAcrDoc As Object, objAcrAVDoc As Object, bolOpened As Boolean, i As Integer
        Dim strOpen As String
        objAcr = CreateObject("AcroExch.App")
        objAcrDoc = CreateObject("AcroExch.PDDoc")
        i = objAcrDoc.Open(strPDFFile)
        If Val(AcrobatVersion()) > 5 Then
            strOpen = Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
            objAcrAVDoc = objAcrDoc.OpenAVDoc(strOpen)
        Else
            objAcrAVDoc = objAcrDoc.OpenAVDoc("")
        End If
        If i Then
            bolOpened = True
        End If
        Dim objAcrBookmark As Object
        If bolOpened Then
            'add bookmark titles
            objAcrBookmark = CreateObject("AcroExch.PDBookmark")
            objAcrDoc.SetFlags(256)
            For i = LBound(varBookmarkTitles) To UBound(varBookmarkTitles)
                ' blnReset comes from the caller here, unlike the fixed False in the other
                ' overload.
                If objAcrAVDoc.FindText(varBookmarkTitles(i), blnCaseSensitive, blnWholeWordsOnly, blnReset) Then
                    System.Threading.Thread.Sleep(1000)
                    objAcr.MenuItemExecute("NewBookmark")
                    objAcrBookmark.GetByTitle(objAcrDoc, "Untitled")
                    objAcrBookmark.SetTitle(varBookmarkTitles(i))
                End If
            Next i
            objAcrDoc.Save(0, strPDFFile)
            objAcrAVDoc.Close(True)
            objAcrDoc.Close()
            objAcr.Exit()
        Else
            objAcrDoc = Nothing
            objAcrBookmark = Nothing
            Marshal.ReleaseComObject(objAcr)
            objAcr = Nothing
            Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")
        End If
        objAcrAVDoc = Nothing
        objAcrDoc = Nothing
        objAcrBookmark = Nothing
        Marshal.ReleaseComObject(objAcr)
        objAcr = Nothing
        Exit Sub
CreateBookmarksInPDF_Error:
        Dim lngErrNum As Integer = Err.Number
        Dim strErrDesc As String = Err.Description
        On Error Resume Next
        If Not objAcrAVDoc Is Nothing Then
            objAcrAVDoc.Close(True)
            objAcrAVDoc = Nothing
        End If
        If Not objAcrDoc Is Nothing Then
            objAcrDoc.Close()
            objAcrDoc = Nothing
        End If
        objAcrBookmark = Nothing
        If Not objAcr Is Nothing Then
            objAcr.Exit()
            Marshal.ReleaseComObject(objAcr)
            objAcr = Nothing
        End If
        Err.Raise(lngErrNum, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, strErrDesc)
    End Sub
End Class
