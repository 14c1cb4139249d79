' Adds bookmarks to an existing PDF by driving Acrobat through late-bound COM objects: an
' application object, a PDDoc for the file, an AVDoc view of it for text search, and a PDBookmark.
' Each method opens the file, opens a view, searches the view for a title, and runs the
' application's NewBookmark menu command at the match. It then looks the new bookmark up by its
' default title "Untitled", renames it to the searched title, and saves. Any error jumps to a
' cleanup label that closes what is open, exits the application and raises the error again.
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Net.Sockets
Imports System.Net.Mail
Imports System.Reflection
Imports System.Threading

Partial Public NotInheritable Class CreatePDF
    ''' <summary>
    ''' Error number for every error this class raises itself; errors from COM calls are re-raised
    ''' with their own number.
    ''' </summary>

    'PDF BOOKMARKS ADDING FUNCTIONS

    Public Sub CreateBookmarksInPDF(ByVal strPDFFile As String, ByVal varBookmarkTitles As Array, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWordsOnly As Boolean, ByVal blnReset As Boolean, ByVal strOpenPassword As String, ByVal strOpenWindowCaption As String, ByVal strPasswordWindowCaption As String)
        ' Searches for each element of varBookmarkTitles in order and bookmarks each match; titles
        ' not found are skipped. The three Boolean options go straight to FindText. A non-blank
        ' password switches from PDDoc.Open to opening through pdfosend.exe.
        Dim objAvPDFApp As Object, objAvPDBm As Object, objAvPDDoc As Object, intI As Integer, intC As Integer, blnAddBookmark As Boolean
        Dim objAvAVDoc As Object, strPDFPart As String, intPasOpen As Integer

        ' Checked before On Error is set, so a missing file raises straight to the caller without
        ' running the cleanup.
        If Not File.Exists(strPDFFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly().GetName().Name, "File " & strPDFFile & " does not exist.")
            Return
        End If
        ' From here, errors raised below with Err.Raise also jump to CreatePDFError.
        On Error GoTo CreatePDFError

        objAvPDFApp = CreateObject("AcroExch.App")
        objAvPDDoc = CreateObject("AcroExch.PDDoc")

        ' A password of only spaces counts as none. Shell starts the helper hidden and without
        ' waiting, twice: first with the open window caption and file path, then with the password
        ' window caption and password, fields joined by "~". An empty caption defaults to "open"
        ' or "password".
        If Trim$(strOpenPassword) <> "" Then
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                intPasOpen = Shell(m_strWinSysDir & "\pdfosend.exe open~" & IIf(strOpenWindowCaption = "", "open", strOpenWindowCaption) & "~" & strPDFFile & "~", AppWinStyle.Hide)
                intPasOpen = Shell(m_strWinSysDir & "\pdfosend.exe password~" & IIf(strPasswordWindowCaption = "", "password", strPasswordWindowCaption) & "~" & strOpenPassword & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                intPasOpen = Shell(m_strAppPath & "\pdfosend.exe open~" & IIf(strOpenWindowCaption = "", "open", strOpenWindowCaption) & "~" & strPDFFile & "~", AppWinStyle.Hide)
                intPasOpen = Shell(m_strAppPath & "\pdfosend.exe password~" & IIf(strPasswordWindowCaption = "", "password", strPasswordWindowCaption) & "~" & strOpenPassword & "~", AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If
            ' The document is taken from whichever view is active after the open, and its PDDoc
            ' replaces the one created above.
            objAvPDFApp.MenuItemExecute("Open")
            objAvAVDoc = CreateObject("AcroExch.AVDoc")
            objAvAVDoc.Open(strPDFFile, "")
            objAvAVDoc = objAvPDFApp.GetActiveDoc()
            objAvPDDoc = objAvAVDoc.GetPDDoc()
            blnAddBookmark = True
        Else
            intPasOpen = objAvPDDoc.Open(strPDFFile)
            ' Val turns the version into a number, e.g. "7.0" compares as 7. Above 5, the view
            ' gets the file name after the last backslash as its title, e.g. C:\docs\a.pdf gives
            ' a.pdf.
            If Val(AcrobatVersion()) > 5 Then
                strPDFPart = Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
                objAvAVDoc = objAvPDDoc.OpenAVDoc(strPDFPart)
            Else
                objAvAVDoc = objAvPDDoc.OpenAVDoc("")
            End If
            blnAddBookmark = True
        End If

        If blnAddBookmark Then
            objAvPDBm = CreateObject("AcroExch.PDBookmark")
            objAvPDDoc.SetFlags(256)
            ' With a zero-based array of three titles, the loop runs for 0, 1 and 2.
            intC = UBound(varBookmarkTitles)
            For intI = LBound(varBookmarkTitles) To intC
                ' FindText selects the match in the view, and the one-second pause comes before
                ' NewBookmark adds an "Untitled" bookmark. Renaming it before the next search
                ' stops the next GetByTitle from returning it again.
                If objAvAVDoc.FindText(varBookmarkTitles(intI), blnCaseSensitive, blnWholeWordsOnly, blnReset) Then
                    Thread.Sleep(1000)
                    objAvPDFApp.MenuItemExecute("NewBookmark")
                    objAvPDBm.GetByTitle(objAvPDDoc, "Untitled")
                    objAvPDBm.SetTitle(varBookmarkTitles(intI))
                End If
            Next
            ' Saves once over the original path after all titles, even when none matched.
            objAvPDDoc.Save(0, strPDFFile)
            objAvAVDoc.Close(True)
            objAvPDDoc.Close()
            objAvPDFApp.Exit()
        Else
            objAvPDDoc = Nothing
            objAvPDBm = Nothing
            Marshal.ReleaseComObject(objAvPDFApp)
            objAvPDFApp = Nothing

            Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")
        End If
        ' ReleaseComObject lets go of the application's COM reference now rather than at garbage
        ' collection.
        objAvAVDoc = Nothing
        objAvPDDoc = Nothing
        objAvPDBm = Nothing
        Marshal.ReleaseComObject(objAvPDFApp)
        objAvPDFApp = Nothing

        Exit Sub

CreatePDFError:
        Dim intErrNumber As Integer = Err.Number, strErrDescription As String = Err.Description
        ' Resume Next keeps the cleanup going when a Close or Exit fails on a half-open document.
        On Error Resume Next

        If Not objAvAVDoc Is Nothing Then
            objAvAVDoc.Close(True)
            objAvAVDoc = Nothing
        End If

        If Not objAvPDDoc Is Nothing Then
            objAvPDDoc.Close()
            objAvPDDoc = Nothing
        End If
        objAvPDBm = Nothing

        If Not objAvPDFApp Is Nothing Then
            objAvPDFApp.Exit()
            Marshal.ReleaseComObject(objAvPDFApp)
            objAvPDFApp = Nothing
        End If

        ' Raises the saved number and description again, with this assembly as the source.
        On Error GoTo 0
        Err.Raise(intErrNumber, Assembly.GetExecutingAssembly().GetName().Name, strErrDescription)
    End Sub

    ''' <summary>
    ''' Single-title variant without password support: the search is case-insensitive, matches parts
    ''' of words and does not reset.
    ''' </summary>
    Public Sub CreateBookmarkInPDF(ByVal strPDFFile As String, ByVal strBookmarkTitle As String)
        Dim objAvPDFApp As Object, objAvPDBm As Object, objAvPDDoc As Object, intI As Integer, intC As Integer, blnAddBookmark As Boolean
        Dim objAvAVDoc As Object, strPDFPart As String, intPasOpen As Integer

        If Not File.Exists(strPDFFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly().GetName().Name, "File " & strPDFFile & " does not exist.")
            Return
        End If
        On Error GoTo CreatePDFError

        objAvPDFApp = CreateObject("AcroExch.App")
        objAvPDDoc = CreateObject("AcroExch.PDDoc")

        intPasOpen = objAvPDDoc.Open(strPDFFile)
        If Val(AcrobatVersion()) > 5 Then
            strPDFPart = Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
            objAvAVDoc = objAvPDDoc.OpenAVDoc(strPDFPart)
        Else
            objAvAVDoc = objAvPDDoc.OpenAVDoc("")
        End If
        blnAddBookmark = True

        If blnAddBookmark Then
            objAvPDBm = CreateObject("AcroExch.PDBookmark")
            objAvPDDoc.SetFlags(256)
            If objAvAVDoc.FindText(strBookmarkTitle, False, False, False) Then
                Thread.Sleep(1000)
                objAvPDFApp.MenuItemExecute("NewBookmark")
                objAvPDBm.GetByTitle(objAvPDDoc, "Untitled")
                objAvPDBm.SetTitle(strBookmarkTitle)
                Thread.Sleep(1000)
                ' Saving only inside the match branch leaves the file untouched when the title is
                ' not found; the extra pause comes before the save.
                objAvPDDoc.Save(0, strPDFFile)
            End If
            objAvAVDoc.Close(True)
            objAvPDDoc.Close()
            objAvPDFApp.Exit()
        Else
            objAvPDDoc = Nothing
            objAvPDBm = Nothing
            Marshal.ReleaseComObject(objAvPDFApp)
            objAvPDFApp = Nothing

            Err.Raise(APP_ERROR, , "Can't open file" & strPDFFile & ".")
        End If
        objAvAVDoc = Nothing
        objAvPDDoc = Nothing
        objAvPDBm = Nothing
        Marshal.ReleaseComObject(objAvPDFApp)
        objAvPDFApp = Nothing

        Exit Sub

CreatePDFError:
        Dim intErrNumber As Integer = Err.Number, strErrDescription As String = Err.Description
        On Error Resume Next

        If Not objAvAVDoc Is Nothing Then
            objAvAVDoc.Close(True)
            objAvAVDoc = Nothing
        End If

        If Not objAvPDDoc Is Nothing Then
            objAvPDDoc.Close()
            objAvPDDoc = Nothing
        End If
        objAvPDBm = Nothing

        If Not objAvPDFApp Is Nothing Then
            objAvPDFApp.Exit()
            Marshal.ReleaseComObject(objAvPDFApp)
            objAvPDFApp = Nothing
        End If

        ' After cleanup the error reaches the caller, as in the multi-title method.
        On Error GoTo 0
        Err.Raise(intErrNumber, Assembly.GetExecutingAssembly().GetName().Name, strErrDescription)
    End Sub

End Class
