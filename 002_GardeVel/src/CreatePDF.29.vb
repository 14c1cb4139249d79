' Adds bookmarks to an existing PDF by driving Acrobat through late-bound COM objects. Both
' overloads of CreateBookmarksInPDF follow the same sequence. They check the file exists and start
' Acrobat. They open the document directly, or through the Open menu with the pdfosend.exe helper
' when a password is given. They then search for each title, create and rename a bookmark at each
' hit, save over the source file and exit Acrobat. Errors raised after Acrobat starts jump to the
' ErrRtn label, which closes the view and document and exits Acrobat before raising to the caller.
Imports System.Runtime.InteropServices, System.IO, System.Reflection

Partial Public NotInheritable Class CreatePDF

    Public Sub CreateBookmarksInPDF(ByVal strPDFFile As String, _
                    ByVal varBookmarkTitles As Array, _
                    ByVal blnCaseSensitive As Boolean, _
                    ByVal blnWholeWordsOnly As Boolean, _
                    ByVal blnReset As Boolean, _
                    ByVal strOpenPassword As String)
        Dim objApp As Object, objDoc As Object, objAVDoc As Object
        Dim objBookMark As Object
        Dim lngCount As Integer, blnOpened As Boolean
        Dim strTempStr As String

        ' Check if the files exist
        If Not IO.File.Exists(strPDFFile) Then
            ' Raised before On Error GoTo is set, so it reaches the caller directly; no Acrobat
            ' object exists yet that would need closing.
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If

        On Error GoTo ErrRtn
        objApp = CreateObject("AcroExch.App")
        objDoc = CreateObject("AcroExch.PDDoc")

        ' A password of only spaces counts as none and takes the direct-open branch.
        If Trim(strOpenPassword) <> "" Then
            If IO.File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                ' Shell is called with Wait set to False, so both helper processes are already
                ' running when the Open command below shows Acrobat's dialogs; the arguments are
                ' tilde-separated fields, and the returned process ID is overwritten.
                lngCount = Shell(m_strWinSysDir & "\pdfosend.exe open~open~" & strPDFFile & "~", vbHide, False)
                lngCount = Shell(m_strWinSysDir & "\pdfosend.exe password~password~" & strOpenPassword & "~", vbHide, False)
            ElseIf IO.File.Exists(m_strAppPath & "\pdfosend.exe") Then
                lngCount = Shell(m_strAppPath & "\pdfosend.exe open~open~" & strPDFFile & "~", vbHide, False)
                lngCount = Shell(m_strAppPath & "\pdfosend.exe password~password~" & strOpenPassword & "~", vbHide, False)
            Else
                ' This runs under On Error GoTo ErrRtn, so it jumps to the cleanup that exits
                ' Acrobat before the error reaches the caller.
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If
            objApp.MenuItemExecute("Open")
            objAVDoc = CreateObject("AcroExch.AVDoc")
            objAVDoc.Open(strPDFFile, "")
            ' Microsoft forgot to provide a copy of the PDF file to be opened in the form of variant array subscript to 
            ' receive passed back data on VB. The object cannot be subscripted with this datatype. String works fine.
            ' The above problem was found in Acrobat 6. Use the following method instead.
            objAVDoc = objApp.GetActiveDoc
            ' Replaces the PDDoc created above with the one behind the active view, so bookmarks
            ' and the save act on the document opened with the password.
            objDoc = objAVDoc.GetPDDoc
            blnOpened = True
        Else
            ' Without a password the PDDoc opens the file directly, then a view is made so
            ' FindText and the menu commands have a window to work in.
            lngCount = objDoc.Open(strPDFFile)
            blnOpened = (lngCount <> 0)
            ' Val reads the leading number of the version string, e.g. "6.0" gives 6 and takes the
            ' file-name branch, while "5.1" gives 5 and passes an empty title.
            If blnOpened AndAlso Val(AcrobatVersion()) > 5 Then
                ' E.g. "C:\Docs\Report.pdf" gives "Report.pdf"; a path with no backslash is used
                ' whole, because InStrRev returns 0 and Mid starts at 1.
                strTempStr = Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
                objAVDoc = objDoc.OpenAVDoc(strTempStr)
            ElseIf blnOpened Then
                objAVDoc = objDoc.OpenAVDoc("")
            End If
        End If

        If blnOpened Then
            objBookMark = CreateObject("AcroExch.PDBookmark")
            objDoc.SetFlags(256)
            ' Uses the array's own bounds, so non-zero-based arrays work; an empty array runs no
            ' pass and the document is still saved.
            For lngCount = LBound(varBookmarkTitles) To UBound(varBookmarkTitles)
                ' Titles that are not found are skipped without error; the three search flags are
                ' the same for every title.
                If objAVDoc.FindText(varBookmarkTitles(lngCount), _
                                    blnCaseSensitive, _
                                    blnWholeWordsOnly, _
                                    blnReset) Then
                    ' Bookmark is already created in Adobe Acrobat. Create a new one in PDF.
                    System.Threading.Thread.Sleep(1000)
                    ' After the one-second pause, the menu command adds a bookmark named Untitled
                    ' at the found text. GetByTitle binds objBookMark to a bookmark with that
                    ' name, and SetTitle renames it to the searched title.
                    objApp.MenuItemExecute("NewBookmark")
                    objBookMark.GetByTitle(objDoc, "Untitled")
                    objBookMark.SetTitle(varBookmarkTitles(lngCount))
                End If
            Next
            ' Writes back over the source path before the view is closed.
            objDoc.Save(0, strPDFFile)
            ' True closes the view without saving again, because Save has already run.
            objAVDoc.Close(True)
            objDoc.Close()
            objApp.Exit()
        Else
            objDoc = Nothing
            objBookMark = Nothing
            Marshal.ReleaseComObject(objApp)
            objApp = Nothing
            Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")
        End If

        objAVDoc = Nothing
        objDoc = Nothing
        objBookMark = Nothing
        ' Releases the runtime wrapper for the Acrobat application after Exit.
        Marshal.ReleaseComObject(objApp)
        objApp = Nothing
        Exit Sub
ErrRtn:
        Dim lngErrNum As Integer = Err.Number, strErrDesc As String = Err.Description
        ' Keeps the cleanup going if any close or exit call itself fails.
        On Error Resume Next
        ' The view closes without saving, so bookmarks added before the failure are lost unless
        ' Save had already run.
        If Not objAVDoc Is Nothing Then objAVDoc.Close(True) : objAVDoc = Nothing
        If Not objDoc Is Nothing Then objDoc.Close() : objDoc = Nothing
        objBookMark = Nothing
        If Not objApp Is Nothing Then
            objApp.Exit()
            Marshal.ReleaseComObject(objApp)
            objApp = Nothing
        End If
        On Error GoTo 0
        Err.Raise(lngErrNum, Assembly.GetExecutingAssembly.GetName.Name, strErrDesc)
    End Sub

    ''' <summary>
    ''' Follows the same flow as the overload above; only the helper's open command differs.
    ''' </summary>
    Public Sub CreateBookmarksInPDF(ByVal strPDFFile As String, _
                    ByVal varBookmarkTitles As Array, _
                    ByVal blnCaseSensitive As Boolean, _
                    ByVal blnWholeWordsOnly As Boolean, _
                    ByVal blnReset As Boolean, _
                    ByVal strOpenPassword As String, _
                    ByVal strOpenWindowCaption As String)
        Dim objApp As Object, objDoc As Object, objAVDoc As Object
        Dim objBookMark As Object
        Dim lngCount As Integer, blnOpened As Boolean
        Dim strTempStr As String

        ' Check if the files exist
        If Not IO.File.Exists(strPDFFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If

        On Error GoTo ErrRtn
        objApp = CreateObject("AcroExch.App")
        objDoc = CreateObject("AcroExch.PDDoc")

        If Trim(strOpenPassword) <> "" Then
            If IO.File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                ' An empty caption falls back to "open", which gives the same command line as the
                ' other overload; e.g. caption "Open File" gives "open~Open File~C:\a.pdf~".
                lngCount = Shell(m_strWinSysDir & "\pdfosend.exe open~" & IIf(strOpenWindowCaption = "", "open", strOpenWindowCaption) & "~" & strPDFFile & "~", vbHide, False)
                lngCount = Shell(m_strWinSysDir & "\pdfosend.exe password~password~" & strOpenPassword & "~", vbHide, False)
            ElseIf IO.File.Exists(m_strAppPath & "\pdfosend.exe") Then
                lngCount = Shell(m_strAppPath & "\pdfosend.exe open~" & IIf(strOpenWindowCaption = "", "open", strOpenWindowCaption) & "~" & strPDFFile & "~", vbHide, False)
                lngCount = Shell(m_strAppPath & "\pdfosend.exe password~password~" & strOpenPassword & "~", vbHide, False)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If
            ' The helper processes started above are already running when this command shows its
            ' dialogs.
            objApp.MenuItemExecute("Open")
            objAVDoc = CreateObject("AcroExch.AVDoc")
            objAVDoc.Open(strPDFFile, "")
            ' Microsoft forgot to provide a copy of the PDF file to be opened in the form of variant array subscript to 
            ' receive passed back data on VB. The object cannot be subscripted with this datatype. String works fine.
            ' The above problem was found in Acrobat 6. Use the following method instead.
            objAVDoc = objApp.GetActiveDoc
            objDoc = objAVDoc.GetPDDoc
            blnOpened = True
        Else
            lngCount = objDoc.Open(strPDFFile)
            blnOpened = (lngCount <> 0)
            ' Same version test as the other overload: 6 or above passes the file name as the view
            ' title.
            If blnOpened AndAlso Val(AcrobatVersion()) > 5 Then
                strTempStr = Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
                objAVDoc = objDoc.OpenAVDoc(strTempStr)
            ElseIf blnOpened Then
                objAVDoc = objDoc.OpenAVDoc("")
            End If
        End If

        If blnOpened Then
            objBookMark = CreateObject("AcroExch.PDBookmark")
            objDoc.SetFlags(256)
            ' An empty array saves the document unchanged.
            For lngCount = LBound(varBookmarkTitles) To UBound(varBookmarkTitles)
                If objAVDoc.FindText(varBookmarkTitles(lngCount), _
                                    blnCaseSensitive, _
                                    blnWholeWordsOnly, _
                                    blnReset) Then
                    ' Bookmark is already created in Adobe Acrobat. Create a new one in PDF.
                    System.Threading.Thread.Sleep(1000)
                    ' Each found title costs at least one second because of the pause before this
                    ' call.
                    objApp.MenuItemExecute("NewBookmark")
                    objBookMark.GetByTitle(objDoc, "Untitled")
                    objBookMark.SetTitle(varBookmarkTitles(lngCount))
                End If
            Next
            objDoc.Save(0, strPDFFile)
            objAVDoc.Close(True)
            objDoc.Close()
            objApp.Exit()
        Else
            objDoc = Nothing
            objBookMark = Nothing
            Marshal.ReleaseComObject(objApp)
            objApp = Nothing
            Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")
        End If

        objAVDoc = Nothing
        objDoc = Nothing
        objBookMark = Nothing
        Marshal.ReleaseComObject(objApp)
        objApp = Nothing
        Exit Sub
ErrRtn:
        Dim lngErrNum As Integer = Err.Number, strErrDesc As String = Err.Description
        On Error Resume Next
        ' Closing without saving discards bookmarks added before the failure unless Save had
        ' already run.
        If Not objAVDoc Is Nothing Then objAVDoc.Close(True) : objAVDoc = Nothing
        If Not objDoc Is Nothing Then objDoc.Close() : objDoc = Nothing
        objBookMark = Nothing
        If Not objApp Is Nothing Then
            objApp.Exit()
            Marshal.ReleaseComObject(objApp)
            objApp = Nothing
        End If
        On Error GoTo 0
        Err.Raise(lngErrNum, Assembly.GetExecutingAssembly.GetName.Name, strErrDesc)
    End Sub
End Class
