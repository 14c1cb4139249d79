Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports System.ComponentModel
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Runtime.CompilerServices

Partial Public NotInheritable Class CreatePDF

    Public Sub CreatePageHeaderInPDF(ByVal strPDFFile As String, ByVal intFontName As Short, ByVal intFontSize As Short, _
                                     ByVal intPageStyle As Short, ByVal lngPageAlign As AlignType, ByVal intDateStyle As Short, _
                                     ByVal lngDateAlign As AlignType, ByVal strCustomText As String, ByVal lngCustomTextAlign As AlignType, ByVal strOpenPassword As String, _
                         ByVal strOpenWindowCaption As String, ByVal strPasswordWindowCaption As String)
        On Error GoTo ErrHandler
        Dim fAcroApp As Object
        Dim fAcroAVDoc As Object
        Dim fAcroPDDoc As Object
        Dim lngResult As Integer
        Dim bolOpen As Boolean
        Dim strFileName As String

        fAcroApp = CreateObject("AcroExch.App")

        fAcroPDDoc = CreateObject("AcroExch.PDDoc")

        If VB.Trim(strOpenPassword) <> "" Then
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                lngResult = Shell(m_strWinSysDir & "\pdfosend.exe open~" & _
                    IIf(strOpenWindowCaption = "", "open", strOpenWindowCaption) & "~" & strPDFFile & "~", AppWinStyle.Hide)
                lngResult = Shell(m_strWinSysDir & "\pdfosend.exe password~" & _
                IIf(strPasswordWindowCaption = "", "password", strPasswordWindowCaption) & "~" & _
                strOpenPassword & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                lngResult = Shell(m_strAppPath & "\pdfosend.exe open~" & _
                    IIf(strOpenWindowCaption = "", "open", strOpenWindowCaption) & "~" & strPDFFile & "~", AppWinStyle.Hide)
                lngResult = Shell(m_strAppPath & "\pdfosend.exe password~" & _
                IIf(strPasswordWindowCaption = "", "password", strPasswordWindowCaption) & "~" & _
                strOpenPassword & "~", AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If
            fAcroApp.MenuItemExecute("Open")
            fAcroAVDoc = CreateObject("AcroExch.AVDoc")
            fAcroAVDoc.Open(strPDFFile, "")
            fAcroAVDoc = fAcroApp.GetActiveDoc
            fAcroPDDoc = fAcroAVDoc.GetPDDoc
            bolOpen = True
        Else
            lngResult = fAcroPDDoc.Open(strPDFFile)
            If lngResult <> 0 Then
            If Val(AcrobatVersion()) > 5 Then
                strFileName = Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
                fAcroAVDoc = fAcroPDDoc.OpenAVDoc(strFileName)
            Else
                fAcroAVDoc = fAcroPDDoc.OpenAVDoc("")
            End If
            bolOpen = True
            End If
        End If

        If bolOpen Then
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
                    lngResult = Shell(m_strWinSysDir & "\pdfosend.exe add headers & footers~add headers & footers~" & _
                                        intFontName & "~" & _
                                        intFontSize & "~" & _
                                        intPageStyle & "~" & _
                                        lngPageAlign & "~" & _
                                        intDateStyle & "~" & _
                                        lngDateAlign & "~" & _
                                        strCustomText & "~" & _
                                        lngCustomTextAlign & "~" & _
                                        "6~", AppWinStyle.Hide)
                Else
                    lngResult = Shell(m_strWinSysDir & "\pdfosend.exe add headers & footers~add headers & footers~" & _
                                        intFontName & "~" & _
                                        intFontSize & "~" & _
                                        intPageStyle & "~" & _
                                        lngPageAlign & "~" & _
                                        intDateStyle & "~" & _
                                        lngDateAlign & "~" & _
                                        strCustomText & "~" & _
                                        lngCustomTextAlign & "~" & _
                                        "7~", AppWinStyle.Hide)
                End If
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                If Val(AcrobatVersion()) < 7 Then
                    lngResult = Shell(m_strAppPath & "\pdfosend.exe add headers & footers~add headers & footers~" & _
                                        intFontName & "~" & _
                                        intFontSize & "~" & _
                                        intPageStyle & "~" & _
                                        lngPageAlign & "~" & _
                                        intDateStyle & "~" & _
                                        lngDateAlign & "~" & _
                                        strCustomText & "~" & _
                                        lngCustomTextAlign & "~" & _
                                        "6~", AppWinStyle.Hide)
                Else
                    lngResult = Shell(m_strAppPath & "\pdfosend.exe add headers & footers~add headers & footers~" & _
                                        intFontName & "~" & _
                                        intFontSize & "~" & _
                                        intPageStyle & "~" & _
                                        lngPageAlign & "~" & _
                                        intDateStyle & "~" & _
                                        lngDateAlign & "~" & _
                                        strCustomText & "~" & _
                                        lngCustomTextAlign & "~" & _
                                        "7~", AppWinStyle.Hide)
                End If
            End If
        
            fAcroApp.MenuItemExecute("COMP:AddHeadFoot")
        
            fAcroPDDoc.Save(0, strPDFFile)
        
            fAcroAVDoc.Close(True)
            fAcroPDDoc.Close()
            fAcroApp.Exit()
        
            fAcroPDDoc = Nothing
            fAcroAVDoc = Nothing
            Marshal.ReleaseComObject(fAcroApp)
            fAcroApp = Nothing
        Else
            Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")
        End If

        Exit Sub
    ErrHandler:
        Dim lngErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        On Error Resume Next
        If Not fAcroAVDoc Is Nothing Then
            fAcroAVDoc.Close(True)
            fAcroAVDoc = Nothing
        End If
        If Not fAcroPDDoc Is Nothing Then
            fAcroPDDoc.Close()
            fAcroPDDoc = Nothing
        End If
        If Not fAcroApp Is Nothing Then
            fAcroApp.Exit()
            Marshal.ReleaseComObject(fAcroApp)
            fAcroApp = Nothing
        End If
        On Error GoTo 0
        Err.Raise(lngErrNumber, Reflection.Assembly.GetExecutingAssembly.GetName.Name, strErrDescription)
    End Sub

End Class
