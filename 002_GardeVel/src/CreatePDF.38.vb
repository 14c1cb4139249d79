' Adds clickable web links to an existing PDF through Acrobat's COM objects, saves the file over
' itself and shuts Acrobat down. Both overloads run the same sequence. They check that the file
' exists and then open it, either directly or, when a password is given, after launching hidden
' helper processes. They then call AddWebLinks on the document's JavaScript object, save, close
' and exit. Errors after the file check jump to a cleanup block that closes whichever Acrobat
' objects exist, then re-raises with the assembly name as source.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports System.Reflection

Partial Public NotInheritable Class CreatePDF

    Public Sub CreateLinksInPDF(ByVal strPDFFile As String, ByVal strOpenPassword As String)
        Dim iErrNumber As Integer
        Dim strErrDescription As String
        Dim objAcroApp As Object
        Dim objAcroDoc As Object
        Dim objAcroAVDoc As Object
        Dim bOK As Boolean
        Dim iPID As Integer
        Dim objJSO As Object
        Dim strTitle As String

        ' This check runs before On Error is set up, so the error goes straight to the caller with
        ' no Acrobat cleanup.
        If Not (File.Exists(strPDFFile)) Then
            Err.Raise(APP_ERROR, _
                      Assembly.GetExecutingAssembly.GetName.Name, _
                      "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If

        ' From here any failure, including the missing-helper error raised below, jumps to
        ' PDFError.
        On Error GoTo PDFError

        objAcroApp = CreateObject("AcroExch.App")
        objAcroDoc = CreateObject("AcroExch.PDDoc")

        If Trim(strOpenPassword) <> "" Then
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                ' Shell returns without waiting, so both helper processes are already running when
                ' the Open menu command and the document open below execute; each call passes
                ' tilde-separated fields.
                iPID = Shell(m_strWinSysDir & "\pdfosend.exe open~open~" _
                 & strPDFFile & "~", AppWinStyle.Hide)
                iPID = Shell(m_strWinSysDir & "\pdfosend.exe password~password~" _
                 & strOpenPassword & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                iPID = Shell(m_strAppPath & "\pdfosend.exe open~open~" _
                 & strPDFFile & "~", AppWinStyle.Hide)
                iPID = Shell(m_strAppPath & "\pdfosend.exe password~password~" _
                 & strOpenPassword & "~", AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            objAcroApp.MenuItemExecute("Open")

            objAcroAVDoc = CreateObject("AcroExch.AVDoc")
            objAcroAVDoc.Open(strPDFFile, "")
            ' The document used is the one Acrobat reports as active, and its PDDoc replaces the
            ' one created above.
            objAcroAVDoc = objAcroApp.GetActiveDoc
            objAcroDoc = objAcroAVDoc.GetPDDoc
            bOK = True
        Else
            iPID = objAcroDoc.Open(strPDFFile)
            If iPID = 0 Then Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")
            ' Val takes the leading number of the version string, so "7.0" gives 7 and only
            ' versions above 5 pass a title.
            If Val(AcrobatVersion()) > 5 Then
                ' The title is the text after the last backslash, so C:\Docs\a.pdf gives a.pdf;
                ' with no backslash InStrRev returns 0 and the whole path is used.
                strTitle = Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
                objAcroAVDoc = objAcroDoc.OpenAVDoc(strTitle)
            Else
                ' QA018/17823
                objAcroAVDoc = objAcroDoc.OpenAVDoc("")
            End If
            bOK = True
        End If

        If bOK Then
            objJSO = objAcroDoc.GetJSObject
            iPID = objJSO.AddWebLinks()
            objJSO = Nothing
            ' Saves to the same path the document was opened from, so the original file is
            ' overwritten.
            objAcroDoc.Save(0, strPDFFile)
            ' The view is closed before the document, and Acrobat exits last; ReleaseComObject
            ' then drops the runtime's reference to the application object.
            objAcroAVDoc.Close(True)
            objAcroDoc.Close()
            objAcroApp.Exit()
            objAcroDoc = Nothing
            objAcroAVDoc = Nothing

            Marshal.ReleaseComObject(objAcroApp)
            objAcroApp = Nothing
        Else
            Err.Raise(APP_ERROR, _
                      , _
                      "Can't open file " & strPDFFile & ".")
        End If
        Exit Sub
PDFError:
        iErrNumber = Err.Number
        strErrDescription = Err.Description
        ' Resume Next keeps cleanup going if a close or exit call itself fails, so each object
        ' still set gets its close attempted.
        On Error Resume Next
        If Not (objAcroAVDoc Is Nothing) Then
            objAcroAVDoc.Close(True)
            objAcroAVDoc = Nothing
        End If
        If Not (objAcroDoc Is Nothing) Then
            objAcroDoc.Close()
            objAcroDoc = Nothing
        End If
        If Not (objAcroApp Is Nothing) Then
            objAcroApp.Exit()
            Marshal.ReleaseComObject(objAcroApp)
            objAcroApp = Nothing
        End If
        ' Re-raises with the number and description saved on entry, with this assembly as source.
        Err.Raise(iErrNumber, Assembly.GetExecutingAssembly.GetName.Name, strErrDescription)
    End Sub
    ''' <summary>
    ''' Same sequence as the two-argument overload, except that the caption field sent to the open
    ''' helper can be chosen.
    ''' </summary>
    Public Sub CreateLinksInPDF(ByVal strPDFFile As String, ByVal strOpenPassword As String, ByVal strOpenWindowCaption As String)
        Dim iErrNumber As Integer
        Dim strErrDescription As String
        Dim objAcroApp As Object
        Dim objAcroDoc As Object
        Dim objAcroAVDoc As Object
        Dim bOK As Boolean
        Dim iPID As Integer
        Dim objJSO As Object
        Dim strTitle As String

        If Not (File.Exists(strPDFFile)) Then
            Err.Raise(APP_ERROR, _
                      Assembly.GetExecutingAssembly.GetName.Name, _
                      "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If

        On Error GoTo PDFError

        objAcroApp = CreateObject("AcroExch.App")
        objAcroDoc = CreateObject("AcroExch.PDDoc")

        If Trim(strOpenPassword) <> "" Then
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                ' An empty caption falls back to "open", which gives the same command line as the
                ' two-argument overload.
                iPID = Shell(m_strWinSysDir & "\pdfosend.exe open~" & _
                    IIf(strOpenWindowCaption = "", "open", strOpenWindowCaption) & "~" _
                 & strPDFFile & "~", AppWinStyle.Hide)
                iPID = Shell(m_strWinSysDir & "\pdfosend.exe password~password~" _
                 & strOpenPassword & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                iPID = Shell(m_strAppPath & "\pdfosend.exe open~" & _
                    IIf(strOpenWindowCaption = "", "open", strOpenWindowCaption) & "~" _
                 & strPDFFile & "~", AppWinStyle.Hide)
                iPID = Shell(m_strAppPath & "\pdfosend.exe password~password~" _
                 & strOpenPassword & "~", AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            objAcroApp.MenuItemExecute("Open")

            objAcroAVDoc = CreateObject("AcroExch.AVDoc")
            objAcroAVDoc.Open(strPDFFile, "")
            objAcroAVDoc = objAcroApp.GetActiveDoc
            objAcroDoc = objAcroAVDoc.GetPDDoc
            bOK = True
        Else
            iPID = objAcroDoc.Open(strPDFFile)
            If Val(AcrobatVersion()) > 5 Then
                strTitle = Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
                objAcroAVDoc = objAcroDoc.OpenAVDoc(strTitle)
            Else
                ' QA018/17823
                objAcroAVDoc = objAcroDoc.OpenAVDoc("")
            End If
            bOK = True
        End If

        If bOK Then
            objJSO = objAcroDoc.GetJSObject
            iPID = objJSO.AddWebLinks()
            objJSO = Nothing
            objAcroDoc.Save(0, strPDFFile)
            objAcroAVDoc.Close(True)
            objAcroDoc.Close()
            objAcroApp.Exit()
            objAcroDoc = Nothing
            objAcroAVDoc = Nothing

            Marshal.ReleaseComObject(objAcroApp)
            objAcroApp = Nothing
        Else
            Err.Raise(APP_ERROR, _
                      , _
                      "Can't open file " & strPDFFile & ".")
        End If
        Exit Sub
' Same cleanup as the other overload: close the view, then the document, then the application, and
' re-raise.
PDFError:
        iErrNumber = Err.Number
        strErrDescription = Err.Description
        On Error Resume Next
        If Not (objAcroAVDoc Is Nothing) Then
            objAcroAVDoc.Close(True)
            objAcroAVDoc = Nothing
        End If
        If Not (objAcroDoc Is Nothing) Then
            objAcroDoc.Close()
            objAcroDoc = Nothing
        End If
        If Not (objAcroApp Is Nothing) Then
            objAcroApp.Exit()
            Marshal.ReleaseComObject(objAcroApp)
            objAcroApp = Nothing
        End If
        Err.Raise(iErrNumber, Assembly.GetExecutingAssembly.GetName.Name, strErrDescription)
    End Sub

End Class
