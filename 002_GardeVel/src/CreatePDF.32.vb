Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.ComponentModel
Imports System.Threading
Imports System.Resources

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.OleDb

Partial Public NotInheritable Class CreatePDF

#Region "Constants"


#End Region

#Region "Declarations"

#End Region

    Public Sub CreateBookmarkInPDF(ByVal strPDFFile As String, ByVal strBookmarkTitle As String, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWordsOnly As Boolean, ByVal blnReset As Boolean, ByVal strOpenPassword As String)
        Dim AcroApp, PDFDoc, avDoc, PDFBookmark As Object
        Dim pdRet0 As Integer
        Dim z_blnSuccess As Boolean
        Dim strDocTitle As String

        If Not File.Exists(strPDFFile) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strPDFFile & " does not exist.", Nothing, Nothing)
            Exit Sub
        End If

        On Error GoTo TheEnd

        AcroApp = CreateObject("AcroExch.App")
        PDFDoc = CreateObject("AcroExch.PDDoc")

        If Trim(strOpenPassword) <> "" Then
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                pdRet0 = Shell(m_strWinSysDir & "\pdfosend.exe open~open~" & strPDFFile & "~", AppWinStyle.Hide, False)
                pdRet0 = Shell(m_strWinSysDir & "\pdfosend.exe password~password~" & strOpenPassword & "~", AppWinStyle.Hide, False)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                pdRet0 = Shell(m_strAppPath & "\pdfosend.exe open~open~" & strPDFFile & "~", AppWinStyle.Hide, False)
                pdRet0 = Shell(m_strAppPath & "\pdfosend.exe password~password~" & strOpenPassword & "~", AppWinStyle.Hide, False)
            Else
                Err.Raise(APP_ERROR, Nothing, PDFSEND_MSG, Nothing, Nothing)
            End If

            With AcroApp
                .MenuItemExecute("Open")
            End With

            avDoc = CreateObject("AcroExch.AVDoc")
            With avDoc
                .Open(strPDFFile, "")
            End With

            avDoc = AcroApp.GetActiveDoc
            PDFDoc = avDoc.GetPDDoc
            z_blnSuccess = True
        Else
            pdRet0 = PDFDoc.Open(strPDFFile)

            Select Case Val(AcrobatVersion())
                Case Is > 5
                    strDocTitle = Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
                    avDoc = PDFDoc.OpenAVDoc(strDocTitle)
                Case Else
                    avDoc = PDFDoc.OpenAVDoc("")
            End Select

            z_blnSuccess = True
        End If

        If z_blnSuccess Then
            PDFBookmark = CreateObject("AcroExch.PDBookmark")

            PDFDoc.SetFlags(256)

            If avDoc.FindText(strBookmarkTitle, blnCaseSensitive, blnWholeWordsOnly, blnReset) Then
                Thread.Sleep(1000)
                AcroApp.MenuItemExecute("NewBookmark")

                PDFBookmark.GetByTitle(PDFDoc, "Untitled")
                PDFBookmark.SetTitle(strBookmarkTitle)
                Thread.Sleep(1000)

                PDFDoc.Save(0, strPDFFile)
            End If

            avDoc.Close(True)
            PDFDoc.Close()
            AcroApp.Exit()
        Else
            PDFDoc = Nothing
            PDFBookmark = Nothing
            Marshal.ReleaseComObject(AcroApp)
            AcroApp = Nothing
            Err.Raise(APP_ERROR, Nothing, "Can't open file" & strPDFFile & ".", Nothing, Nothing)
        End If

        avDoc = Nothing
        PDFDoc = Nothing
        PDFBookmark = Nothing
        Marshal.ReleaseComObject(AcroApp)
        AcroApp = Nothing

        Exit Sub
TheEnd:
        On Error Resume Next

        If avDoc IsNot Nothing Then
            avDoc.Close(True)
            avDoc = Nothing
        End If

        If PDFDoc IsNot Nothing Then
            PDFDoc.Close()
            PDFDoc = Nothing
        End If

        PDFBookmark = Nothing

        If AcroApp IsNot Nothing Then
            AcroApp.Exit()
            Marshal.ReleaseComObject(AcroApp)
            AcroApp = Nothing
        End If

        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description, Nothing, Nothing)
    End Sub
    Public Sub CreateBookmarkInPDF(ByVal strPDFFile As String, ByVal strBookmarkTitle As String, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWordsOnly As Boolean, ByVal blnReset As Boolean, ByVal strOpenPassword As String, ByVal strOpenWindowCaption As String)
        Dim AcroApp, PDFDoc, avDoc, PDFBookmark As Object
        Dim pdRet0 As Integer
        Dim z_blnSuccess As Boolean
        Dim strDocTitle As String


        If Not File.Exists(strPDFFile) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strPDFFile & " does not exist.", Nothing, Nothing)
            Exit Sub
        End If

        On Error GoTo TheEnd

        AcroApp = CreateObject("AcroExch.App")
        PDFDoc = CreateObject("AcroExch.PDDoc")

        If Trim(strOpenPassword) <> "" Then
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                pdRet0 = Shell(m_strWinSysDir & "\pdfosend.exe open~" & IIf(strOpenWindowCaption = "", "open", strOpenWindowCaption) & "~" & strPDFFile & "~", AppWinStyle.Hide, False)
                pdRet0 = Shell(m_strWinSysDir & "\pdfosend.exe password~password~" & strOpenPassword & "~", AppWinStyle.Hide, False)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                pdRet0 = Shell(m_strAppPath & "\pdfosend.exe open~" & IIf(strOpenWindowCaption = "", "open", strOpenWindowCaption) & "~" & strPDFFile & "~", AppWinStyle.Hide, False)
                pdRet0 = Shell(m_strAppPath & "\pdfosend.exe password~password~" & strOpenPassword & "~", AppWinStyle.Hide, False)
            Else
                Err.Raise(APP_ERROR, Nothing, PDFSEND_MSG, Nothing, Nothing)
            End If

            With AcroApp
                .MenuItemExecute("Open")
            End With

            avDoc = CreateObject("AcroExch.AVDoc")
            With avDoc
                .Open(strPDFFile, "")
            End With

            avDoc = AcroApp.GetActiveDoc
            PDFDoc = avDoc.GetPDDoc
            z_blnSuccess = True
        Else
            pdRet0 = PDFDoc.Open(strPDFFile)

            Select Case Val(AcrobatVersion())
                Case Is > 5
                    strDocTitle = Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
                    avDoc = PDFDoc.OpenAVDoc(strDocTitle)
                Case Else
                    avDoc = PDFDoc.OpenAVDoc("")
            End Select

            z_blnSuccess = True
        End If

        If z_blnSuccess Then
            PDFBookmark = CreateObject("AcroExch.PDBookmark")

            Call PDFDoc.SetFlags(256)

            If avDoc.FindText(strBookmarkTitle, blnCaseSensitive, blnWholeWordsOnly, blnReset) Then
                Thread.Sleep(1000)
                Call AcroApp.MenuItemExecute("NewBookmark")

                Call PDFBookmark.GetByTitle(PDFDoc, "Untitled")
                Call PDFBookmark.SetTitle(strBookmarkTitle)
                Thread.Sleep(1000)

                Call PDFDoc.Save(0, strPDFFile)
            End If

            Call avDoc.Close(True)
            Call PDFDoc.Close()
            Call AcroApp.Exit()
        Else
            PDFDoc = Nothing
            PDFBookmark = Nothing
            Marshal.ReleaseComObject(AcroApp)
            AcroApp = Nothing
            Err.Raise(APP_ERROR, Nothing, "Can't open file" & strPDFFile & ".", Nothing, Nothing)
        End If

        avDoc = Nothing
        PDFDoc = Nothing
        PDFBookmark = Nothing
        Marshal.ReleaseComObject(AcroApp)
        AcroApp = Nothing

        Exit Sub

TheEnd:
        On Error Resume Next

        If avDoc IsNot Nothing Then
            Call avDoc.Close(True)
            avDoc = Nothing
        End If

        If PDFDoc IsNot Nothing Then
            Call PDFDoc.Close()
            PDFDoc = Nothing
        End If

        PDFBookmark = Nothing

        If AcroApp IsNot Nothing Then
            Call AcroApp.Exit()
            Marshal.ReleaseComObject(AcroApp)
            AcroApp = Nothing
        End If

        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description, Nothing, Nothing)
    End Sub

End Class
