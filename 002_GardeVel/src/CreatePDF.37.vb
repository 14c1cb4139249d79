' Opens an existing PDF in Acrobat through COM automation, changes it, saves it over the same path
' and shuts Acrobat down. For headers and footers, the helper pdfosend.exe is started hidden
' before the matching Acrobat menu command runs. The helper gets tilde-separated arguments (a
' dialog caption, then field values) so it can fill in that dialog, and it does the same for the
' Open and Password dialogs when an open password is given. Web links are added through the
' document's JavaScript object instead, with no helper. Both public methods share the same open,
' save, close and release sequence and the same cleanup on error, which raises again with the
' assembly name as source.
Imports System.IO
Imports System.Management
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports ADODB

Partial Public NotInheritable Class CreatePDF

    Public Sub CreatePageHeaderInPDF(ByVal strPDFFile As String, ByVal intFontName As Short, ByVal intFontSize As Short, ByVal intPageStyle As Short, ByVal lngPageAlign As AlignType, _
                                     ByVal intDateStyle As Short, ByVal lngDateAlign As AlignType, ByVal strCustomText As String, _
                                     ByVal lngCustomTextAlign As AlignType, ByVal strOpenPassword As String, ByVal strOpenWindowCaption As String, _
                                     ByVal strPasswordWindowCaption As String, ByVal strHeaderWindowCaption As String)
        On Error GoTo ErrHandler

        Dim letApp, AVDoc, PDDoc As Object
        Dim isOpenSuccess As Boolean
        Dim ret As Integer

        letApp = CreateObject("AcroExch.App")
        PDDoc = CreateObject("AcroExch.PDDoc")

        ' A password needs Acrobat's own Open and Password dialogs, so helpers are started for
        ' both before the Open menu command runs; without one, the PDDoc opens the file directly.
        ' Because of Trim, a password of only spaces counts as none.
        If Trim(strOpenPassword) <> "" Then
            If System.IO.File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                ' Shell returns at once without waiting, so the helper is already running when
                ' Acrobat shows the dialog. With no caption given the argument reads, for example,
                ' "open~open~C:\a.pdf~".
                ret = Shell(m_strWinSysDir & "\pdfosend.exe open~" & IIf(strOpenWindowCaption = "", "open", strOpenWindowCaption) & "~" & strPDFFile & "~", AppWinStyle.Hide)
                ret = Shell(m_strWinSysDir & "\pdfosend.exe password~" & IIf(strPasswordWindowCaption = "", "password", strPasswordWindowCaption) & "~" & strOpenPassword & "~", AppWinStyle.Hide)
            ElseIf System.IO.File.Exists(m_strAppPath & "\pdfosend.exe") Then
                ret = Shell(m_strAppPath & "\pdfosend.exe open~" & IIf(strOpenWindowCaption = "", "open", strOpenWindowCaption) & "~" & strPDFFile & "~", AppWinStyle.Hide)
                ret = Shell(m_strAppPath & "\pdfosend.exe password~" & IIf(strPasswordWindowCaption = "", "password", strPasswordWindowCaption) & "~" & strOpenPassword & "~", AppWinStyle.Hide)
            Else
                ' Jumps to ErrHandler, which closes whatever was created and raises again.
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            letApp.MenuItemExecute("Open")

            AVDoc = CreateObject("AcroExch.AVDoc")
            AVDoc.Open(strPDFFile, "")
            ' The document shown after the Open dialog is taken from the active view, and its
            ' PDDoc is used from here on.
            AVDoc = letApp.GetActiveDoc
            PDDoc = AVDoc.GetPDDoc
            isOpenSuccess = True
        Else
            ret = PDDoc.Open(strPDFFile)

            ' Above version 5 the view title is the bare file name, so "C:\docs\a.pdf" gives
            ' "a.pdf". A path with no backslash keeps the whole string because InStrRev returns 0.
            If Val(AcrobatVersion) > 5.0 Then
                Dim shortPDFFileName As String
                shortPDFFileName = Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
                AVDoc = PDDoc.OpenAVDoc(shortPDFFileName)
            Else
                AVDoc = PDDoc.OpenAVDoc("")
            End If
            isOpenSuccess = True
        End If

        If isOpenSuccess Then
            ' Any alignment outside 0 to 2 falls back to left, so a value of 5 is sent as
            ' pdoAlignLeft.
            If (lngPageAlign < 0 Or lngPageAlign > 2) Then lngPageAlign = AlignType.pdoAlignLeft
            If (lngDateAlign < 0 Or lngDateAlign > 2) Then lngDateAlign = AlignType.pdoAlignLeft
            If (lngCustomTextAlign < 0 Or lngCustomTextAlign > 2) Then lngCustomTextAlign = AlignType.pdoAlignLeft

            ' As in the password branch, a missing helper raises an error here, and the menu
            ' command below does not run.
            If System.IO.File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                ' The final field passes 6 for Acrobat versions below 7 and 7 for any later one;
                ' all other fields are the same in both calls.
                If Val(AcrobatVersion) < 7 Then
                    ret = Shell(m_strWinSysDir & "\pdfosend.exe add headers & footers~" & IIf(strHeaderWindowCaption = "", "add headers & footers", strHeaderWindowCaption) & "~" & CStr(intFontName) & "~" & CStr(intFontSize) & "~" & CStr(intPageStyle) & "~" & CStr(lngPageAlign) & "~" & CStr(intDateStyle) & "~" & CStr(lngDateAlign) & "~" & strCustomText & "~" & CStr(lngCustomTextAlign) & "~6~", AppWinStyle.Hide)
                Else
                    ret = Shell(m_strWinSysDir & "\pdfosend.exe add headers & footers~" & IIf(strHeaderWindowCaption = "", "add headers & footers", strHeaderWindowCaption) & "~" & CStr(intFontName) & "~" & CStr(intFontSize) & "~" & CStr(intPageStyle) & "~" & CStr(lngPageAlign) & "~" & CStr(intDateStyle) & "~" & CStr(lngDateAlign) & "~" & strCustomText & "~" & CStr(lngCustomTextAlign) & "~7~", AppWinStyle.Hide)
                End If
            ElseIf System.IO.File.Exists(m_strAppPath & "\pdfosend.exe") Then
                If Val(AcrobatVersion) < 7 Then
                    ret = Shell(m_strAppPath & "\pdfosend.exe add headers & footers~" & IIf(strHeaderWindowCaption = "", "add headers & footers", strHeaderWindowCaption) & "~" & CStr(intFontName) & "~" & CStr(intFontSize) & "~" & CStr(intPageStyle) & "~" & CStr(lngPageAlign) & "~" & CStr(intDateStyle) & "~" & CStr(lngDateAlign) & "~" & strCustomText & "~" & CStr(lngCustomTextAlign) & "~6~", AppWinStyle.Hide)
                Else
                    ret = Shell(m_strAppPath & "\pdfosend.exe add headers & footers~" & IIf(strHeaderWindowCaption = "", "add headers & footers", strHeaderWindowCaption) & "~" & CStr(intFontName) & "~" & CStr(intFontSize) & "~" & CStr(intPageStyle) & "~" & CStr(lngPageAlign) & "~" & CStr(intDateStyle) & "~" & CStr(lngDateAlign) & "~" & strCustomText & "~" & CStr(lngCustomTextAlign) & "~7~", AppWinStyle.Hide)
                End If
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            ' This command opens the dialog that the already started helper fills in, so it must
            ' come after the Shell calls.
            letApp.MenuItemExecute("COMP:AddHeadFoot")

            ' Writes the changed document back over the file it was read from.
            PDDoc.Save(0, strPDFFile)

            ' Teardown goes view, then document, then application, and finally releases the COM
            ' reference to the application.
            AVDoc.Close(True)
            PDDoc.Close()
            letApp.Exit()

            PDDoc = Nothing
            AVDoc = Nothing
            Marshal.ReleaseComObject(letApp)
            letApp = Nothing
        Else
            Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")
        End If

        Exit Sub
ErrHandler:
        ' Each cleanup step runs even if an earlier one fails. Only objects that were actually
        ' created are closed.
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        On Error Resume Next
        If Not AVDoc Is Nothing Then
            AVDoc.Close(True)
            AVDoc = Nothing
        End If

        If Not PDDoc Is Nothing Then
            PDDoc.Close()
            PDDoc = Nothing
        End If

        If Not letApp Is Nothing Then
            letApp.Exit()
            Marshal.ReleaseComObject(letApp)
            letApp = Nothing
        End If

        ' Raises again with the assembly name as the source.
        Err.Raise(lngErrNumber, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, strErrDescription)
    End Sub

    ''' <summary>
    ''' Checks that the file exists before Acrobat is started, so a missing file raises without
    ''' launching it.
    ''' </summary>
    Public Sub CreateLinksInPDF(ByVal strPDFFile As String)
        If Not File.Exists(strPDFFile) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If

        On Error GoTo ErrHandler

        Dim letApp, AVDoc, PDDoc, JSObj As Object
        Dim isOpenSuccess As Boolean
        Dim ret As Integer

        letApp = CreateObject("AcroExch.App")
        PDDoc = CreateObject("AcroExch.PDDoc")
        ' Same open sequence as the header method uses when no password is given.
        ret = PDDoc.Open(strPDFFile)
        If ret = 0 Then Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")

        If Val(AcrobatVersion) > 5.0 Then
            Dim shortPDFFileName As String
            shortPDFFileName = Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
            AVDoc = PDDoc.OpenAVDoc(shortPDFFileName)
        Else
            AVDoc = PDDoc.OpenAVDoc("")
        End If
        isOpenSuccess = True


        If isOpenSuccess Then
            ' Acrobat's JavaScript AddWebLinks scans the document text for web addresses and turns
            ' them into links.
            JSObj = PDDoc.GetJSObject

            ret = JSObj.AddWebLinks
            JSObj = Nothing

            ' Saves over the original path, then closes in the same order as the header method.
            PDDoc.Save(0, strPDFFile)

            AVDoc.Close(True)
            PDDoc.Close()
            letApp.Exit()


            PDDoc = Nothing
            AVDoc = Nothing
            Marshal.ReleaseComObject(letApp)
            letApp = Nothing
        Else
            Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")
        End If

        Exit Sub
ErrHandler:
        ' Same guarded cleanup as the header method, so a partly opened document is still closed.
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        On Error Resume Next
        If Not AVDoc Is Nothing Then
            AVDoc.Close(True)
            AVDoc = Nothing
        End If

        If Not PDDoc Is Nothing Then
            PDDoc.Close()
            PDDoc = Nothing
        End If

        If Not letApp Is Nothing Then
            letApp.Exit()
            Marshal.ReleaseComObject(letApp)
            letApp = Nothing
        End If

        ' Raises again with the assembly name as the source, as the header method does.
        Err.Raise(lngErrNumber, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, strErrDescription)
    End Sub

End Class
