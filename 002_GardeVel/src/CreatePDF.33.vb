Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class CreatePDF


    Public Sub CreateBookmarkInPDF(ByVal strPDFFile As String, ByVal strBookmarkTitle As String, _
                                   ByVal blnCaseSensitive As Boolean, ByVal blnWholeWordsOnly As Boolean, _
                                   ByVal blnReset As Boolean, ByVal strOpenPassword As String, _
                                   ByVal strOpenWindowCaption As String, ByVal strPasswordWindowCaption As String)

        Dim objAcrobatApp As Object
        Dim objAcrobatBook As Object
        Dim objAcrobatPDFDoc As Object
        Dim objAcrobatAVDoc As Object
        Dim intRetVal As Integer
        Dim blnFileOpen As Boolean
        Dim lngErrNum As Integer
        Dim strErrDesc As String

        If Not File.Exists(strPDFFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly().GetName().Name, "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If

        On Error GoTo ErrProc

        objAcrobatApp = CreateObject("AcroExch.App")	'create Acrobat Application object
        objAcrobatPDFDoc = CreateObject("AcroExch.PDDoc")	'create Acrobat PDDoc object

        If Trim(strOpenPassword) <> "" Then
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                intRetVal = Shell(m_strWinSysDir & "\pdfosend.exe open~" & _
                             IIf(strOpenWindowCaption = "", "open", strOpenWindowCaption) & "~" & _
                             strPDFFile & "~", AppWinStyle.Hide)
                intRetVal = Shell(m_strWinSysDir & "\pdfosend.exe password~" & _
                             IIf(strPasswordWindowCaption = "", "password", strPasswordWindowCaption) & _
                             "~" & strOpenPassword & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                intRetVal = Shell(m_strAppPath & "\pdfosend.exe open~" & _
                             IIf(strOpenWindowCaption = "", "open", strOpenWindowCaption) & "~" & _
                             strPDFFile & "~", AppWinStyle.Hide)
                intRetVal = Shell(m_strAppPath & "\pdfosend.exe password~" & _
                             IIf(strPasswordWindowCaption = "", "password", strPasswordWindowCaption) & _
                             "~" & strOpenPassword & "~", AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If
            objAcrobatApp.MenuItemExecute("Open")

            'Acrobat 6.0 cannot support PDDoc.Open when open document with password.
            'So, open document from Acrobat application object first, and then get PDDoc
            'from current AVDoc.
            objAcrobatAVDoc = CreateObject("AcroExch.AVDoc")
            objAcrobatAVDoc.Open(strPDFFile, "")
            'If File is closed before bookmark injecting, its password protection is removed.
            'And also File can not be closed with AVDoc.Close method, only close with AVApp.Exit()
            'at the end of this procedure.
            'get PDDoc from active AVDoc
            objAcrobatAVDoc = objAcrobatApp.GetActiveDoc
            objAcrobatPDFDoc = objAcrobatAVDoc.GetPDDoc
            blnFileOpen = True
        Else
            intRetVal = objAcrobatPDFDoc.Open(strPDFFile)	'open the specified file
            If Val(AcrobatVersion()) > 5 Then
                Dim FileName As String
                FileName = Mid$(strPDFFile, InStrRev(strPDFFile, "\") + 1)
                objAcrobatAVDoc = objAcrobatPDFDoc.OpenAVDoc(FileName)
            Else
                objAcrobatAVDoc = objAcrobatPDFDoc.OpenAVDoc("")
            End If
            blnFileOpen = True
        End If

        If blnFileOpen Then
            objAcrobatBook = CreateObject("AcroExch.PDBookmark") 'create Acrobat PDBookmark object
            objAcrobatPDFDoc.SetFlags(256)
            'if success to find the title... 
            If objAcrobatAVDoc.FindText(strBookmarkTitle, blnCaseSensitive, blnWholeWordsOnly, blnReset) Then
                System.Threading.Thread.Sleep(1000)
                'use default name as input title for inserting new bookmark
                objAcrobatApp.MenuItemExecute("NewBookmark")
                objAcrobatBook.GetByTitle(objAcrobatPDFDoc, "Untitled")
                objAcrobatBook.SetTitle(strBookmarkTitle)
                System.Threading.Thread.Sleep(1000)
                objAcrobatPDFDoc.Save(0, strPDFFile)
            End If
            objAcrobatAVDoc.Close(True)
            objAcrobatPDFDoc.Close()
            objAcrobatApp.Exit()
        Else
            objAcrobatPDFDoc = Nothing
            objAcrobatBook = Nothing
            Marshal.ReleaseComObject(objAcrobatApp)
            objAcrobatApp = Nothing
            Err.Raise(APP_ERROR, , "Can't open file" & strPDFFile & ".")
        End If

        objAcrobatAVDoc = Nothing
        objAcrobatPDFDoc = Nothing
        objAcrobatBook = Nothing
        Marshal.ReleaseComObject(objAcrobatApp)
        objAcrobatApp = Nothing

        Exit Sub

ErrProc:
        lngErrNum = Err.Number
        strErrDesc = Err.Description
        On Error Resume Next
        If Not objAcrobatAVDoc Is Nothing Then
            objAcrobatAVDoc.Close(True)
            objAcrobatAVDoc = Nothing
        End If
        If Not objAcrobatPDFDoc Is Nothing Then
            objAcrobatPDFDoc.Close()
            objAcrobatPDFDoc = Nothing
        End If
        objAcrobatBook = Nothing
        If Not objAcrobatApp Is Nothing Then
            objAcrobatApp.Exit()
            Marshal.ReleaseComObject(objAcrobatApp)
            objAcrobatApp = Nothing
        End If
        Err.Raise(lngErrNum, Assembly.GetExecutingAssembly().GetName().Name, strErrDesc)

    End Sub

    Public Sub CreatePageHeaderInPDF(ByVal strPDFFile As String, ByVal intFontName As Short, _
                                     ByVal intFontSize As Short, ByVal intPageStyle As Short, _
                                     ByVal lngPageAlign As AlignType, ByVal intDateStyle As Short, _
                                     ByVal lngDateAlign As AlignType, ByVal strCustomText As String, _
                                     ByVal lngCustomTextAlign As AlignType)

        Dim objAcrobatApp As Object
        Dim objAcrobatAVDoc As Object
        Dim objAcrobatPDFDoc As Object
        Dim intRetVal As Integer
        Dim blnFileOpen As Boolean
        Dim FileName As String
        Dim lngErrNum As Integer
        Dim strErrDesc As String

        On Error GoTo ErrProc

        objAcrobatApp = CreateObject("AcroExch.App")
        objAcrobatPDFDoc = CreateObject("AcroExch.PDDoc")

        intRetVal = objAcrobatPDFDoc.Open(strPDFFile)
        If intRetVal <> 0 Then
            If Val(AcrobatVersion()) > 5 Then
                FileName = Mid$(strPDFFile, InStrRev(strPDFFile, "\") + 1)
                objAcrobatAVDoc = objAcrobatPDFDoc.OpenAVDoc(FileName)
            Else
                objAcrobatAVDoc = objAcrobatPDFDoc.OpenAVDoc("")
            End If
            blnFileOpen = True
        End If

        If blnFileOpen Then
            If lngPageAlign < 0 Or lngPageAlign > 2 Then
                lngPageAlign = AlignType.pdoAlignLeft
            End If

            If lngDateAlign < 0 Or lngDateAlign > 2 Then
                lngDateAlign = AlignType.pdoAlignLeft
            End If

            If lngCustomTextAlign < 0 Or lngCustomTextAlign > 2 Then
                lngCustomTextAlign = AlignType.pdoAlignLeft
            End If

            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                If Val(AcrobatVersion()) < 7 Then
                    intRetVal = Shell(m_strWinSysDir & "\pdfosend.exe add headers & footers~" & _
                                     "add headers & footers~" & intFontName & "~" & _
                                     intFontSize & "~" & _
                                     intPageStyle & "~" & lngPageAlign & "~" & _
                                     intDateStyle & "~" & lngDateAlign & "~" & _
                                     strCustomText & "~" & lngCustomTextAlign & "~6~", AppWinStyle.Hide)
                Else
                    intRetVal = Shell(m_strWinSysDir & "\pdfosend.exe add headers & footers~" & _
                                       "add headers & footers~" & intFontName & "~" & _
                                       intFontSize & "~" & _
                                       intPageStyle & "~" & lngPageAlign & "~" & _
                                       intDateStyle & "~" & lngDateAlign & "~" & _
                                       strCustomText & "~" & lngCustomTextAlign & "~7~", AppWinStyle.Hide)
                End If
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                If Val(AcrobatVersion()) < 7 Then
                    intRetVal = Shell(m_strAppPath & "\pdfosend.exe add headers & footers~" & _
                                       "add headers & footers~" & intFontName & "~" & _
                                       intFontSize & "~" & _
                                       intPageStyle & "~" & lngPageAlign & "~" & _
                                       intDateStyle & "~" & lngDateAlign & "~" & _
                                       strCustomText & "~" & lngCustomTextAlign & "~6~", AppWinStyle.Hide)
                Else
                    intRetVal = Shell(m_strAppPath & "\pdfosend.exe add headers & footers~" & _
                                       "add headers & footers~" & intFontName & "~" & _
                                       intFontSize & "~" & _
                                       intPageStyle & "~" & lngPageAlign & "~" & _
                                       intDateStyle & "~" & lngDateAlign & "~" & _
                                       strCustomText & "~" & lngCustomTextAlign & "~7~", AppWinStyle.Hide)
                End If
            End If
            objAcrobatApp.MenuItemExecute("COMP:AddHeadFoot")

            objAcrobatPDFDoc.Save(0, strPDFFile)

            objAcrobatAVDoc.Close(True)

            objAcrobatPDFDoc.Close()
            objAcrobatApp.Exit()

            objAcrobatPDFDoc = Nothing
            objAcrobatAVDoc = Nothing
            Marshal.ReleaseComObject(objAcrobatApp)
            objAcrobatApp = Nothing

            Exit Sub
        End If

        Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")

        Exit Sub

ErrProc:
        lngErrNum = Err.Number
        strErrDesc = Err.Description

        On Error Resume Next
        If Not objAcrobatAVDoc Is Nothing Then
            objAcrobatAVDoc.Close(True)
            objAcrobatAVDoc = Nothing
        End If

        If Not objAcrobatPDFDoc Is Nothing Then
            objAcrobatPDFDoc.Close()
            objAcrobatPDFDoc = Nothing
        End If

        If Not objAcrobatApp Is Nothing Then
            objAcrobatApp.Exit()
            Marshal.ReleaseComObject(objAcrobatApp)
            objAcrobatApp = Nothing
        End If

        Err.Raise(lngErrNum, Assembly.GetExecutingAssembly().GetName().Name, strErrDesc)
    End Sub

End Class
