' Converts a Word document to PDF by having the PDFMaker Word add-in launch it and polling for the
' Acrobat window whose title holds the expected PDF name. It then waits, saves Acrobat's active
' document to the requested path and shuts Acrobat down. The two bookmark routines open an
' existing PDF and search for each title. At each hit they create a bookmark through Acrobat's
' menu command, rename it to the title and save over the file. The major version read from
' Me.AcrobatVersion picks the window titles and the view-opening arguments, and clean-up code
' exits Acrobat on both normal and error paths.
Imports System
Imports System.IO
Imports System.Threading
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Management
Imports System.Security
Imports System.Windows.Forms
Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Takes the full source path, the target PDF path and a wait in seconds. The source must
    ''' exist, and any file already at strPDFFile is deleted first, so an old PDF does not remain if
    ''' conversion fails.
    ''' </summary>
    Public Sub b( _
    ByVal strSourceFile As String, _
    ByVal strPDFFile As String, _
    ByVal intSecsToWaitForPDF As Short)
        Dim iRetVal As Integer
        Dim objAcrobatApp As Object 'Acrobat Application object
        Dim objAcrobatAVDoc As Object 'Acrobat AVDoc object
        Dim objPDDoc As Object 'PDF document object
        Dim objWord As Object 'SDK object
        Dim strTempString As String
        Dim sngTimeout As Single

        If Not File.Exists(strSourceFile) Then
            Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strSourceFile & " does not exist.")
            Exit Sub
        End If

        Try
            objWord = CreateObject("AdobePDFMakerX.Word")

            ' Keeps the text after the last backslash, lower-cased, then cuts at the last dot.
            ' For example, "C:\Docs\My.Report.DOC" gives "my.report.doc", then "my.report.pdf". A name
            ' with no dot is kept whole.
            strTempString = LCase(Mid$(strSourceFile, InStrRev(strSourceFile, "\") + 1))
            If InStr(strTempString, ".") = 0 Then strTempString &= "."

            ' Val reads the leading number of the version text, so "7.0" gives 7 and the bracketed
            ' form "[my.report.pdf]" is used.
            If Val(Me.AcrobatVersion) < 8 Then
                strTempString = "[" & Left$(strTempString, InStrRev(strTempString, ".")) & "pdf]"
            Else
                strTempString = Left$(strTempString, InStrRev(strTempString, ".")) & "pdf"
            End If

            'delete PDF file if it exists
            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If
            'Create PDF.

            iRetVal = objWord.LaunchDocument(strSourceFile, 0)

            'need while loop here for IIS
            'wait until app is displayed
            objWord = Nothing
            ' Leaves the loop when one of the FindWindow calls returns a handle above zero, and
            ' raises after two minutes without one. DoEvents keeps the message queue pumping.
            sngTimeout = DateAndTime.Timer + 120
            Do
                Application.DoEvents()
                If Val(Me.AcrobatVersion) < 8 Then
                    ' Before version 8 the title puts the product name first, as in "adobe acrobat
                    ' - [my.report.pdf]". From version 8 on it is "my.report.pdf - adobe acrobat". Each order is
                    ' also tried with the professional edition's name.
                    iRetVal = FindWindow(vbNullString, "adobe acrobat - " & (strTempString))
                    If iRetVal > 0 Then Exit Do
                    iRetVal = FindWindow(vbNullString, "adobe acrobat professional - " & (strTempString))
                    If iRetVal > 0 Then Exit Do
                Else
                    iRetVal = FindWindow(vbNullString, strTempString & " - adobe acrobat")
                    If iRetVal > 0 Then Exit Do
                    iRetVal = FindWindow(vbNullString, strTempString & " - adobe acrobat professional")
                    If iRetVal > 0 Then Exit Do
                End If
                If DateAndTime.Timer > sngTimeout Then Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Unable to create PDF from file.")
            Loop

            'if wait time is not specified then wait for 2 second else wait for specified time
            If intSecsToWaitForPDF = 0 Then
                ' Zero means two seconds. A value of 5 sleeps 5000 ms, giving Acrobat time to
                ' finish writing the document before it is taken.
                intSecsToWaitForPDF = 2
            End If
            Thread.Sleep(intSecsToWaitForPDF * 1000)

            'Now we should have a new PDF file to manipulate. 
            'Get a reference to the Acrobat object.
            objAcrobatApp = CreateObject("AcroExch.App")
            objAcrobatAVDoc = CreateObject("AcroExch.AVDoc")

            ' Replaces the AVDoc created just above with whatever document Acrobat currently
            ' shows, so the save works only if the converted document is the active one.
            objAcrobatAVDoc = objAcrobatApp.GetActiveDoc

            'if we there's a handle to a PDF document then
            If objAcrobatAVDoc.IsValid Then
                'get the PDDoc
                objPDDoc = objAcrobatAVDoc.GetPDDoc
                'save the active PDF document
                If objPDDoc.Save(37, strPDFFile) = True Then
                    'wait of file creation
                    Call WaitForFileCreation(strPDFFile)
                Else
                    Err.Raise(APP_ERROR, Nothing, "Acrobat could not save " & strPDFFile & ".")
                End If
                'close the pddoc
                objPDDoc.Close()
            Else
                Err.Raise(APP_ERROR, Nothing, "Acrobat has no valid active document.")
            End If
        Catch ex As Exception
            ' The new message is the full ToString of the original, including its stack trace, and
            ' the original is kept as InnerException.
            Throw New Exception(ex.ToString(), ex)
        Finally
            ' The Finally block releases views and documents before exiting the Acrobat
            ' application. CloseAcrobat runs last whether or not conversion succeeded.
            If objWord IsNot Nothing Then
                objWord = Nothing
            End If

            If objAcrobatAVDoc IsNot Nothing Then
                objAcrobatAVDoc.Close(True)
                objAcrobatAVDoc = Nothing
            End If

            If objPDDoc IsNot Nothing Then
                objPDDoc.Close()
                objPDDoc = Nothing
            End If

            If objAcrobatApp IsNot Nothing Then
                objAcrobatApp.Exit()
                ' Drops the runtime's COM reference so the Acrobat object is not kept alive by
                ' .NET after Exit.
                Marshal.ReleaseComObject(objAcrobatApp)
                objAcrobatApp = Nothing
            End If

            Call CloseAcrobat()
        End Try
    End Sub

    ''' <summary>
    ''' Case-insensitive form. Titles are read from LBound to UBound, so non-zero-based arrays work.
    ''' An empty array adds no bookmarks, but the file is still saved.
    ''' </summary>
    Public Sub CreateBookmarksInPDF( _
    ByVal strPDFFile As String, _
    ByVal varBookmarkTitles As Array)
        If Not File.Exists(strPDFFile) Then
            Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If
        ' Errors from here on jump to ErrorHandler. The missing-file error above is raised before
        ' this, while no Acrobat objects exist.
        On Error GoTo ErrorHandler
        Dim objAcroExchApp As Object
        Dim objAcroAVDoc As Object
        Dim objAcroPDDoc As Object
        Dim objBookmark As Object
        Dim blnDocOpen As Boolean
        Dim intBookmarkCount As Integer
        Dim intCount As Integer
        Dim strPDF As String

        objAcroExchApp = CreateObject("AcroExch.App")
        objAcroPDDoc = CreateObject("AcroExch.PDDoc")
        intCount = objAcroPDDoc.Open(strPDFFile)
        blnDocOpen = (intCount <> 0)

        If blnDocOpen Then
            ' Val("6.0") is 6, so version 6 and later pass the file name as the view title. For
            ' example, "C:\out\report.pdf" gives "report.pdf". Older versions pass an empty string.
            If Val(Me.AcrobatVersion()) > 5 Then ' Acrobat 6.0 and above
                strPDF = Mid$(strPDFFile, InStrRev(strPDFFile, "\") + 1)
                objAcroAVDoc = objAcroPDDoc.OpenAVDoc(strPDF)
            Else
                objAcroAVDoc = objAcroPDDoc.OpenAVDoc("")   ' Acrobat 5.05
            End If
        End If

        If blnDocOpen Then

            objBookmark = CreateObject("AcroExch.PDBookmark")
            objAcroPDDoc.SetFlags(&H100)
            For intCount = LBound(varBookmarkTitles) To UBound(varBookmarkTitles)

                ' The second argument controls case sensitivity and is False here. A hit becomes
                ' the current selection, and the one-second pause lets Acrobat reach it before the
                ' bookmark is made.
                If objAcroAVDoc.FindText(varBookmarkTitles(intCount), False, False, False) Then
                    'give some time to acrobat to find the test on page
                    System.Threading.Thread.Sleep(1000)
                    ' Relies on the menu command creating a bookmark titled "Untitled" at the
                    ' current location, which GetByTitle then looks up so SetTitle can rename it
                    ' to the searched text.
                    objAcroExchApp.MenuItemExecute("NewBookmark")
                    objBookmark.GetByTitle(objAcroPDDoc, "Untitled")
                    objBookmark.SetTitle(varBookmarkTitles(intCount))
                End If

            Next

            ' Saves back over the same path, then closes the view and the document before exiting
            ' Acrobat.
            If objAcroPDDoc.Save(0, strPDFFile) = False Then Err.Raise(APP_ERROR, Nothing, "Acrobat could not save " & strPDFFile & ".")
            objAcroAVDoc.Close(True)
            objAcroPDDoc.Close()
            objAcroExchApp.Exit()

        Else
            objAcroPDDoc = Nothing
            objBookmark = Nothing
            Marshal.ReleaseComObject(objAcroExchApp)
            objAcroExchApp = Nothing
            Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")
        End If

        objAcroAVDoc = Nothing
        objAcroPDDoc = Nothing
        objBookmark = Nothing

        Marshal.ReleaseComObject(objAcroExchApp)
        objAcroExchApp = Nothing
        Exit Sub

ErrorHandler:
        ' Closes whatever was opened, exits Acrobat, then raises the original error number and
        ' description again with this assembly's name as the source.
        If objAcroAVDoc IsNot Nothing Then
            objAcroAVDoc.Close(True)
            objAcroAVDoc = Nothing
        End If

        If objAcroPDDoc IsNot Nothing Then
            objAcroPDDoc.Close()
            objAcroPDDoc = Nothing
        End If

        objBookmark = Nothing

        If objAcroExchApp IsNot Nothing Then
            objAcroExchApp.Exit()
            Marshal.ReleaseComObject(objAcroExchApp)
            objAcroExchApp = Nothing
        End If

        Err.Raise(Err.Number, Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Sub


    ''' <summary>
    ''' Same flow as the overload above, except the caller picks case sensitivity. With True, a
    ''' title "Summary" does not match "summary" in the document.
    ''' </summary>
    Public Sub CreateBookmarksInPDF( _
    ByVal strPDFFile As String, _
    ByVal varBookmarkTitles As Array, _
    ByVal blnCaseSensitive As Boolean)
        If Not File.Exists(strPDFFile) Then
            Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If
        On Error GoTo ErrorHandler
        Dim objAcroExchApp As Object
        Dim objAcroAVDoc As Object
        Dim objAcroPDDoc As Object
        Dim objBookmark As Object
        Dim blnDocOpen As Boolean
        Dim intBookmarkCount As Integer
        Dim intCount As Integer
        Dim strPDF As String

        objAcroExchApp = CreateObject("AcroExch.App")
        objAcroPDDoc = CreateObject("AcroExch.PDDoc")
        intCount = objAcroPDDoc.Open(strPDFFile)
        blnDocOpen = (intCount <> 0)

        If blnDocOpen Then
            If Val(Me.AcrobatVersion()) > 5 Then ' Acrobat 6.0 and above
                strPDF = Mid$(strPDFFile, InStrRev(strPDFFile, "\") + 1)
                objAcroAVDoc = objAcroPDDoc.OpenAVDoc(strPDF)
            Else
                objAcroAVDoc = objAcroPDDoc.OpenAVDoc("")   ' Acrobat 5.05
            End If
        End If

        If blnDocOpen Then

            objBookmark = CreateObject("AcroExch.PDBookmark")
            objAcroPDDoc.SetFlags(&H100)
            For intCount = LBound(varBookmarkTitles) To UBound(varBookmarkTitles)
                ' blnCaseSensitive goes straight into FindText's case argument. Each title found
                ' gets its own renamed bookmark.
                If objAcroAVDoc.FindText(varBookmarkTitles(intCount), blnCaseSensitive, False, False) Then
                    'give some time to acrobat to find the test on page
                    System.Threading.Thread.Sleep(1000)
                    objAcroExchApp.MenuItemExecute("NewBookmark")
                    objBookmark.GetByTitle(objAcroPDDoc, "Untitled")
                    objBookmark.SetTitle(varBookmarkTitles(intCount))
                End If
            Next

            If objAcroPDDoc.Save(0, strPDFFile) = False Then Err.Raise(APP_ERROR, Nothing, "Acrobat could not save " & strPDFFile & ".")
            objAcroAVDoc.Close(True)
            objAcroPDDoc.Close()
            objAcroExchApp.Exit()

        Else
            objAcroPDDoc = Nothing
            objBookmark = Nothing
            Marshal.ReleaseComObject(objAcroExchApp)
            objAcroExchApp = Nothing
            Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")
        End If

        objAcroAVDoc = Nothing
        objAcroPDDoc = Nothing
        objBookmark = Nothing

        Marshal.ReleaseComObject(objAcroExchApp)
        objAcroExchApp = Nothing
        Exit Sub

ErrorHandler:
        ' Clean-up mirrors the first overload: view, then document, then the application, before
        ' the error is raised again.
        If objAcroAVDoc IsNot Nothing Then
            objAcroAVDoc.Close(True)
            objAcroAVDoc = Nothing
        End If

        If objAcroPDDoc IsNot Nothing Then
            objAcroPDDoc.Close()
            objAcroPDDoc = Nothing
        End If

        objBookmark = Nothing

        If objAcroExchApp IsNot Nothing Then
            objAcroExchApp.Exit()
            Marshal.ReleaseComObject(objAcroExchApp)
            objAcroExchApp = Nothing
        End If

        Err.Raise(Err.Number, Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Sub


End Class
