' Drives Acrobat through COM in two ways: converting a PDF to another file type by running
' Acrobat's Open and Save As menu commands, and extracting a PDF's text into a plain text file.
' For password-protected input and for every save, a helper program, pdfosend.exe, is started
' hidden just before the menu command so it can fill that dialog. Arguments are joined with "~": a
' command word, the dialog caption, then the value. Both public methods follow the same pattern:
' create the Acrobat objects, do the work, then close the documents, exit Acrobat and release the
' App object, repeating that cleanup in an error handler.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class CreatePDF


    ''' <summary>
    ''' Opening with a password goes through the Open dialog; otherwise the file is opened
    ''' directly. Either way the result is written by the Save As dialog, which the helper fills
    ''' with strFile and the file type number.
    ''' </summary>
    Public Sub SaveFileAs(ByVal strPDFFile As String, ByVal strFile As String, Optional ByVal strOpenPassword As String = "", Optional ByVal lngFileType As PDFFileType = PDFFileType.pdoPDF, Optional ByVal strOpenWindowCaption As String = "open", Optional ByVal strPasswordWindowCaption As String = "password", Optional ByVal strSaveWindowCaption As String = "save as")

        'This function saves PDF file to another file with different file type.

        Dim lngRet As Integer

        ' This raises before any handler is set, so it goes straight to the caller and Exit
        ' Sub is never reached.
        If Not System.IO.File.Exists(strPDFFile) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If

        On Error GoTo LabelError

        Dim App As Object

        App = CreateObject("AcroExch.App")

        Dim AVDoc As Object

        Dim CanShutDown As Boolean

        Dim Doc As Object

        Doc = CreateObject("AcroExch.PDDoc")

        If Trim(strOpenPassword) <> "" Then

            If System.IO.File.Exists(m_strWinSysDir & "\pdfosend.exe") Then

                ' Shell returns without waiting, so the helper is already running when the
                ' Open menu command below shows its dialog; a second instance waits for the
                ' password dialog.
                lngRet = Shell(m_strWinSysDir & "\pdfosend.exe open" & "~" & strOpenWindowCaption & "~" & strPDFFile & "~", AppWinStyle.Hide)

                lngRet = Shell(m_strWinSysDir & "\pdfosend.exe password" & "~" & strPasswordWindowCaption & "~" & strOpenPassword & "~", AppWinStyle.Hide)

            Else

                If System.IO.File.Exists(m_strAppPath & "\pdfosend.exe") Then

                    lngRet = Shell(m_strAppPath & "\pdfosend.exe open" & "~" & strOpenWindowCaption & "~" & strPDFFile & "~", AppWinStyle.Hide)

                    lngRet = Shell(m_strAppPath & "\pdfosend.exe password" & "~" & strPasswordWindowCaption & "~" & strOpenPassword & "~", AppWinStyle.Hide)

                Else

                    ' Inside the handler scope this jumps to LabelError, which shuts Acrobat
                    ' down before the error leaves the method.
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)

                End If

            End If

            App.MenuItemExecute("Open")

            AVDoc = CreateObject("AcroExch.AVDoc")

            AVDoc.Open(strPDFFile, "")

            ' The document that the Open dialog produced is taken from Acrobat's active
            ' document rather than from the AVDoc created above.
            AVDoc = App.GetActiveDoc

            Doc = AVDoc.GetPDDoc

            CanShutDown = True

        Else

            lngRet = Doc.Open(strPDFFile)

            Dim strFileOnly As String

            ' Keeps the text after the last backslash, e.g. "x\y\a.pdf" has its last backslash
            ' at 4, so Mid from 5 gives "a.pdf"; with no backslash InStrRev is 0 and the whole
            ' string is kept.
            strFileOnly = Mid$(strPDFFile, InStrRev(strPDFFile, "\") + 1)

            AVDoc = Doc.OpenAVDoc(strFileOnly)

            CanShutDown = True

        End If

        If CanShutDown Then

            ' Any value outside 0 to 14 falls back to PDF, e.g. 20 becomes PDFFileType.pdoPDF.
            If lngFileType < 0 Or lngFileType > 14 Then

                lngFileType = PDFFileType.pdoPDF

            End If

            'If the target file exists, delete it.

            If System.IO.File.Exists(strFile) Then

                ' Removing the target first means the Save As dialog never asks whether to
                ' replace it.
                Kill(strFile)

            End If

            If System.IO.File.Exists(m_strWinSysDir & "\pdfosend.exe") Then

                ' Val reads the leading number of the version text, e.g. "7.0" gives 7 and the
                ' "save as" command, while "9.1" gives 9 and "save as8".
                If Val(AcrobatVersion()) < 8 Then

                    lngRet = Shell(m_strWinSysDir & "\pdfosend.exe save as" & "~" & strSaveWindowCaption & "~" & strFile & "~" & CStr(lngFileType) & "~", AppWinStyle.Hide)

                Else
                    lngRet = Shell(m_strWinSysDir & "\pdfosend.exe save as8" & "~" & strSaveWindowCaption & "~" & strFile & "~" & CStr(lngFileType) & "~", AppWinStyle.Hide)
                End If

            Else

                If System.IO.File.Exists(m_strAppPath & "\pdfosend.exe") Then

                    If Val(AcrobatVersion()) < 8 Then

                        lngRet = Shell(m_strAppPath & "\pdfosend.exe save as" & "~" & strSaveWindowCaption & "~" & strFile & "~" & CStr(lngFileType) & "~", AppWinStyle.Hide)
                    Else
                        lngRet = Shell(m_strAppPath & "\pdfosend.exe save as8" & "~" & strSaveWindowCaption & "~" & strFile & "~" & CStr(lngFileType) & "~", AppWinStyle.Hide)
                    End If

                Else

                    Err.Raise(APP_ERROR, , PDFSEND_MSG)

                End If

            End If

            ' The helper started above handles the dialog this command opens.
            App.MenuItemExecute("SaveAs")

            ' Closing the view with True closes it without saving changes.
            AVDoc.Close(True)

            Doc.Close()

            App.Exit()

            Doc = Nothing

            AVDoc = Nothing

            Marshal.ReleaseComObject(App)

            App = Nothing

        Else

            Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")

        End If

        Exit Sub

' Resume Next lets each cleanup step run even when an object was never created or closing it
' fails.
LabelError:

        On Error Resume Next

        ' Release all values
        If Not AVDoc Is Nothing Then
            AVDoc.Close(True)
            AVDoc = Nothing
        End If

        If Not Doc Is Nothing Then
            Doc.Close()
            Doc = Nothing
        End If

        If Not App Is Nothing Then
            App.Exit()
            Marshal.ReleaseComObject(App)
            App = Nothing
        End If

        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, Err.Description)

    End Sub

    ''' <summary>
    ''' Each page's text is read as a sequence of pieces and rebuilt into lines: pieces are
    ''' appended until one holds a line break, then the buffer, with its breaks removed, is
    ''' written as one line.
    ''' </summary>
    Public Sub CreateTextfileFromPDF(ByVal strPDFFile As String, ByVal strTextFile As String)

        On Error GoTo LabelError

        Dim intFreeFile As Short

        Dim lngRet As Integer

        Dim i As Integer

        Dim Index As Integer

        Dim Selections As Object

        intFreeFile = FreeFile()

        'Creates the file if it doesn't exist yet, clears the file if it already exists.

        FileOpen(intFreeFile, strTextFile, OpenMode.Output)

        ' Open application.
        Dim App As Object

        App = CreateObject("AcroExch.App")

        Dim Doc As Object

        Doc = CreateObject("AcroExch.PDDoc")

        Dim crnRect As Object

        crnRect = CreateObject("AcroExch.Rect")

        ' Open source PDF document.

        Dim Pages As Object

        Dim Page As Object

        Doc = CreateObject("AcroExch.PDDoc")

        lngRet = Doc.Open(strPDFFile)

        For i = 0 To Doc.GetNumPages() - 1

            ' Pages are numbered from zero here, so the loop ends at GetNumPages() - 1; a
            ' document with no pages writes an empty file.
            Pages = Doc.AcquirePage(i)

            Page = Pages.GetSize()

            crnRect.Left = 0

            ' Ten times the page size makes the selection rectangle cover at least the whole
            ' page.
            crnRect.Right = Page.x * 10

            crnRect.bottom = 0

            crnRect.Top = Page.y * 10

            'Selections is PDTextSelection object

            Selections = Doc.CreateTextSelect(i, crnRect)

            Dim strReadText As String = ""

            Dim strText As String


            For Index = 0 To Selections.GetNumText() - 1

                ' Keeps the calling application's message loop running during long
                ' extractions.
                System.Windows.Forms.Application.DoEvents()

                strText = Selections.GetText(Index)

                strReadText = strReadText & strText

                ' Example: pieces "Hel", "lo" & vbCrLf, "x" write "Hello", and "x" stays in
                ' the buffer.
                If InStr(1, strText, vbCrLf) <> 0 Then

                    strReadText = Replace(strReadText, vbCrLf, "")

                    PrintLine(intFreeFile, strReadText)

                    strReadText = ""

                End If

            Next

            ' Writes the leftover buffer, so every page ends with one more line, possibly
            ' empty.
            PrintLine(intFreeFile, strReadText)

        Next i

        Doc.Close()

        FileClose(intFreeFile)

        App.Exit()

        ' Release all values
        Doc = Nothing
        Pages = Nothing
        Page = Nothing
        crnRect = Nothing
        Selections = Nothing
        Marshal.ReleaseComObject(App)
        App = Nothing

        Exit Sub

LabelError:

        ' The text file is closed first so its handle is freed even if closing the Acrobat
        ' objects fails.
        FileClose(intFreeFile)

        If Not Doc Is Nothing Then
            Doc.Close()
            Doc = Nothing
        End If

        ' Release all values
        If Not Pages Is Nothing Then Pages = Nothing

        If Not Page Is Nothing Then Page = Nothing

        If Not crnRect Is Nothing Then crnRect = Nothing

        If Not Selections Is Nothing Then Selections = Nothing

        If Not App Is Nothing Then
            App.Exit()
            Marshal.ReleaseComObject(App)
            App = Nothing
        End If

        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, Err.Description)

    End Sub

End Class
