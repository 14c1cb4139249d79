' Stamps a header onto an existing PDF by driving Acrobat through late-bound COM, which is why
' Option Strict is Off. The header settings go to the pdfosend.exe helper on its command line, and
' then Acrobat's add-header menu command runs. The result is saved over the same file and Acrobat
' is shut down. With an open password, the helper is started first to work Acrobat's open and
' password dialogs, and the document objects are taken from Acrobat's active window. Without a
' password, the PDDoc is opened directly and then shown in a window. On any error, the handler
' closes whichever COM objects exist and raises an error with the assembly name as source.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Management
Imports Microsoft.VisualBasic.Compatibility

Partial Public NotInheritable Class CreatePDF

#Region "Constants Definition"

    ''' <summary>
    ''' Error number passed to Err.Raise for this component's own failures, namely a missing helper
    ''' and a file that can't be opened.
    ''' </summary>

#End Region

#Region "Public Method Definition"

    ''' <summary>
    ''' Create a PDF file with page header. 
    ''' Use this method to re-generate Adobe
    ''' PDF file to avoid Crash problem
    ''' on Windows Vistas. 
    ''' </summary>
    ''' <param name="strPDFFile">Original PDF file name</param>
    ''' <param name="intFontName">Font name
    ''' 1: Courier
    ''' 2: Times
    ''' 3: Helvetica(Default value)
    ''' 4: Symbol
    ''' 5: ZapfDingbats
    ''' </param>
    ''' <param name="intFontSize">Font size in point</param>
    ''' <param name="intPageStyle">Page style
    ''' 1: Page #(Default value)
    ''' 2: Page # of pages
    ''' 3: Number of pages
    ''' </param>
    ''' <param name="lngPageAlign">Page position
    ''' 0: Align left(Default value)
    ''' 1: Align center
    ''' 2: Align right
    ''' </param>
    ''' <param name="intDateStyle">Date style
    ''' 0: None(Default value)
    ''' 1: D:YYYYMMDDHHmmSS
    ''' 2: D:YYYYMMDD
    ''' 3: MM/DD/YYYY
    ''' 4: YYYY/MM/DD
    ''' 5: MM/DD velocity
    ''' 6: DD/MM velocity
    ''' 7: YY/MM/DD
    ''' 8: MM/DD/YY
    ''' 9: DD/MM/YY
    ''' </param>
    ''' <param name="lngDateAlign">Date position
    ''' 0: Align left(Default value)
    ''' 1: Align center
    ''' 2: Align right
    ''' </param>
    ''' <param name="strCustomText">Custom Text</param>
    ''' <param name="lngCustomTextAlign">Custom Text Align
    ''' 0: Align left(Default value)
    ''' 1: Align center
    ''' 2: Align right
    ''' </param>
    ''' <remarks>Only works when Adobe Acrobat 6.0 and above is
    ''' installed on Windows Vistas.</remarks>
    Public Sub CreatePageHeaderInPDF(ByVal strPDFFile As String,
                                     ByVal intFontName As Short,
                                     ByVal intFontSize As Short,
                                     ByVal intPageStyle As Short,
                                     ByVal lngPageAlign As AlignType,
                                     ByVal intDateStyle As Short,
                                     ByVal lngDateAlign As AlignType,
                                     ByVal strCustomText As String,
                                     ByVal lngCustomTextAlign As AlignType,
                                     ByVal strOpenPassword As String)

        ' Unstructured handling: any failure below, including a failed CreateObject when Acrobat
        ' is absent, jumps to Error_Handle for cleanup.
        On Error GoTo Error_Handle

        Dim objAcroApp As Object
        Dim objAcroAVDoc As Object
        Dim objAcroPDDoc As Object
        Dim bAcroOpen As Boolean
        Dim lngRC As Integer
        Dim strPDFFileShort As String
        Dim lngErrNumber As Integer
        Dim strErrDescription As String

        ' Late-bound Acrobat automation objects; the App is needed for menu commands and for Exit.
        objAcroApp = CreateObject("AcroExch.App")
        objAcroPDDoc = CreateObject("AcroExch.PDDoc")

        ' Trim makes a password of only spaces count as no password.
        If Trim(strOpenPassword) <> "" Then
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                ' Shell with Wait=False returns at once, so the helper runs beside this code.
                ' Arguments are tilde-separated: a command name given twice, then the value.
                lngRC = Shell(m_strWinSysDir & "\pdfosend.exe open~open~" & strPDFFile & "~", AppWinStyle.Hide, False, -1)
                lngRC = Shell(m_strWinSysDir & "\pdfosend.exe password~password~" & strOpenPassword & "~", AppWinStyle.Hide, False, -1)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                lngRC = Shell(m_strAppPath & "\pdfosend.exe open~open~" & strPDFFile & "~", AppWinStyle.Hide, False, -1)
                lngRC = Shell(m_strAppPath & "\pdfosend.exe password~password~" & strOpenPassword & "~", AppWinStyle.Hide, False, -1)
            Else
                ' Unlike the header step, a missing helper is fatal here because a protected file
                ' can't be opened without it.
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If
            'PDFSend.exe is an executable file. If we use ShellExecute (lngRC), the
            ' Acrobat app. may take 20 seconds to be opened. However, if we use Shell
            ' method, the Acrobat app. may take 6 to 8 seconds to be launched.

            'To make sure the Acrobat app. is opened, we call MenuItemExecute method to
            ' bring the Acrobat window up. This way we have the AVDoc and PDDoc objects
            ' available.

            objAcroApp.MenuItemExecute("Open") 'pdcmOpen
            ' The AVDoc opened here is replaced on the next lines by Acrobat's active document,
            ' which is the one the helper opened with the password.
            objAcroAVDoc = CreateObject("AcroExch.AVDoc")
            objAcroAVDoc.Open(strPDFFile, "")
            objAcroAVDoc = objAcroApp.GetActiveDoc
            objAcroPDDoc = objAcroAVDoc.GetPDDoc

            bAcroOpen = True
        Else
            ' Opens the file without a window; OpenAVDoc then shows it so Acrobat's menu commands
            ' can act on it.
            lngRC = objAcroPDDoc.Open(strPDFFile)
            If lngRC = 0 Then Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")
            ' Val reads the leading number of the version string, e.g. "7.0" gives 7, so only
            ' Acrobat 6 and later get a window title.
            If Val(AcrobatVersion()) > 5 Then
                ' Takes the text after the last backslash as the window title, e.g.
                ' "C:\Docs\a.pdf" gives "a.pdf"; with no backslash, InStrRev returns 0 and the
                ' whole name is kept.
                strPDFFileShort = Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
                objAcroAVDoc = objAcroPDDoc.OpenAVDoc(strPDFFileShort)
            Else
                objAcroAVDoc = objAcroPDDoc.OpenAVDoc("")
            End If
            bAcroOpen = True
        End If

        If bAcroOpen = True Then

            ' Any alignment outside 0 to 2 falls back to left, e.g. 5 becomes 0, so the helper
            ' only ever receives left, center or right.
            If lngPageAlign < 0 Or lngPageAlign > 2 Then
                lngPageAlign = AlignType.pdoAlignLeft
            End If

            If lngDateAlign < 0 Or lngDateAlign > 2 Then
                lngDateAlign = AlignType.pdoAlignLeft
            End If

            If lngCustomTextAlign < 0 Or lngCustomTextAlign > 2 Then
                lngCustomTextAlign = AlignType.pdoAlignLeft
            End If

            ' If the helper exists in neither folder, no error is raised; the menu command below
            ' still runs, just without the helper.
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                ' The last field tells the helper which Acrobat generation it is working: versions
                ' below 7 send 6, e.g. "6.0" sends 6 while "8.1" sends 7.
                If Val(AcrobatVersion()) < 7 Then
                    lngRC = Shell(m_strWinSysDir & "\pdfosend.exe add headers & footers~add headers & footers~" &
                                  intFontName & "~" & intFontSize & "~" &
                                  intPageStyle & "~" & lngPageAlign & "~" &
                                  intDateStyle & "~" & lngDateAlign & "~" &
                                  strCustomText & "~" & lngCustomTextAlign & "~" & 6 & "~",
                                  AppWinStyle.Hide, False, -1)

                Else
                    lngRC = Shell(m_strWinSysDir & "\pdfosend.exe add headers & footers~add headers & footers~" &
                                  intFontName & "~" & intFontSize & "~" &
                                  intPageStyle & "~" & lngPageAlign & "~" &
                                  intDateStyle & "~" & lngDateAlign & "~" &
                                  strCustomText & "~" & lngCustomTextAlign & "~" & 7 & "~",
                                  AppWinStyle.Hide, False, -1)
                End If
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                ' Same two command lines as above, built with the application-folder copy of the
                ' helper.
                If Val(AcrobatVersion()) < 7 Then
                    lngRC = Shell(m_strAppPath & "\pdfosend.exe add headers & footers~add headers & footers~" &
                                  intFontName & "~" & intFontSize & "~" &
                                  intPageStyle & "~" & lngPageAlign & "~" &
                                  intDateStyle & "~" & lngDateAlign & "~" &
                                  strCustomText & "~" & lngCustomTextAlign & "~" & 6 & "~",
                                  AppWinStyle.Hide, False, -1)

                Else
                    lngRC = Shell(m_strAppPath & "\pdfosend.exe add headers & footers~add headers & footers~" &
                                  intFontName & "~" & intFontSize & "~" &
                                  intPageStyle & "~" & lngPageAlign & "~" &
                                  intDateStyle & "~" & lngDateAlign & "~" &
                                  strCustomText & "~" & lngCustomTextAlign & "~" & 7 & "~",
                                  AppWinStyle.Hide, False, -1)
                End If
            End If

            'Add Header & Footer command
            objAcroApp.MenuItemExecute("COMP:AddHeadFoot")

            ' Writes the stamped document back over the original path.
            objAcroPDDoc.Save(0, strPDFFile)
            ' Closing the window with True does not ask to save again, since the save was just
            ' done.
            objAcroAVDoc.Close(True)
            objAcroPDDoc.Close()
            ' Exit ends Acrobat, and only the App object is released explicitly through
            ' Marshal.ReleaseComObject; the document objects are just set to Nothing.
            objAcroApp.Exit()

            objAcroPDDoc = Nothing
            objAcroAVDoc = Nothing
            Marshal.ReleaseComObject(objAcroApp)
            objAcroApp = Nothing
        Else
            Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")
        End If

        Exit Sub
Error_Handle:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        ' Resume Next lets every cleanup step run even when a close fails or an object is already
        ' gone.
        On Error Resume Next
        ' Each object is checked for Nothing because the failure may have happened before it was
        ' created.
        If objAcroAVDoc IsNot Nothing Then
            objAcroAVDoc.Close(True)
            objAcroAVDoc = Nothing
        End If
        If objAcroPDDoc IsNot Nothing Then
            objAcroPDDoc.Close()
            objAcroPDDoc = Nothing
        End If
        If objAcroApp IsNot Nothing Then
            objAcroApp.Exit()
            Marshal.ReleaseComObject(objAcroApp)
            objAcroApp = Nothing
        End If
        On Error GoTo 0
        Err.Raise(lngErrNumber, Reflection.Assembly.GetExecutingAssembly.GetName.Name, strErrDescription)

    End Sub

#End Region

End Class
