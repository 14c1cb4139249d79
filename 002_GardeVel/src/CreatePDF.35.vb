Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.IO
Imports System.Management
Imports ADODB
Imports System.Runtime.InteropServices
Imports System.Net.Mail
Imports System.ComponentModel


Partial Public NotInheritable Class CreatePDF



    '##############################################################################
    '#   Purpose:    This function is used to create a page header in pdf file
    '#
    '#   Inputs:     strPDFFile         - The file name of the pdf file
    '#               intFontName        - The index or name of the font
    '#               intFontSize        - The font size
    '#                                       1        1 point
    '#                                       2        2 points
    '#                                       3        3 points
    '#                                       4        4 points
    '#                                       5        5 points
    '#                                       6        6 points
    '#                                       7        7 points
    '#                                       8        8 points
    '#                                       9        9 points
    '#                                       10      10 points
    '#                                       11      11 points
    '#                                       12      12 points
    '#                                       13      13 points
    '#                                       14      14 points
    '#                                       15      15 points
    '#                                       16      16 points
    '#                                       17      17 points
    '#                                       18      18 points
    '#                                       19      19 points
    '#                                       20      20 points
    '#               intPageStyle       - The page number style
    '#                                       1       None
    '#                                       2       1,2,3 ...
    '#                                       3       1,2,3 ... of M
    '#                                       4       i,ii,iii,...
    '#                                       5       I,II,III,...
    '#                                       6       First Page - Curent Page Number,
    '#                                               Second Page - First page number + 1
    '#               lngPageAlign       - The page number align
    '#                                       0       pdoAlignLeft        Align Left
    '#                                       1       pdoAlignCenter      Align Center
    '#                                       2       pdoAlignRight       Align Right
    '#               intDateStyle       - Date style
    '#                                       1       None
    '#                                       2       YY-MM-DD
    '#                                       3       YY-MMM-DD
    '#                                       4       YYYY-MM-DD
    '#                                       5       YYYY-MMM-DD
    '#                                       6       MM/DD/YY
    '#                                       7       MM/DD/YYYY
    '#               lngDateAlign       - Date Align
    '#                                       0       pdoAlignLeft        Align Left
    '#                                       1       pdoAlignCenter      Align Center
    '#                                       2       pdoAlignRight       Align Right
    '#               strCustomText      - Custom text you want to add
    '#               lngCustomTextAlign - Custom text align
    '#                                       0       pdoAlignLeft        Align Left
    '#                                       1       pdoAlignCenter      Align Center
    '#                                       2       pdoAlignRight       Align Right
    '#               strOpenPassword    - Open Password
    '#               strOpenWindowCaption
    '#                                  - The open window caption. If it is blank
    '#                                    "open" is used as the caption.
    '#
    '#   Outputs:    None
    '#
    '#   Notes:      None
    '#
    '#############################################################################
    Public Sub CreatePageHeaderInPDF( _
        ByVal strPDFFile As String, _
        ByVal intFontName As Short, _
        ByVal intFontSize As Short, _
        ByVal intPageStyle As Short, _
        ByVal lngPageAlign As AlignType, _
        ByVal intDateStyle As Short, _
        ByVal lngDateAlign As AlignType, _
        ByVal strCustomText As String, _
        ByVal lngCustomTextAlign As AlignType, _
        ByVal strOpenPassword As String, _
        ByVal strOpenWindowCaption As String)

        On Error GoTo ErrHandler

        Dim objPDFAcroApp As Object
        objPDFAcroApp = CreateObject("AcroExch.App")
        Dim objPDFAcroAV As Object
        Dim blnOpen As Boolean
        Dim lngResult As Integer
        Dim objPDFAcroPD As Object
        objPDFAcroPD = CreateObject("AcroExch.PDDoc")
        Dim strShortName As String
        Dim lngErrNumber As Integer
        Dim strErrDescription As String

        If Trim(strOpenPassword) <> "" Then

            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                lngResult = Shell(m_strWinSysDir & "\pdfosend.exe open~" & IIf(strOpenWindowCaption = "", "open", strOpenWindowCaption) & "~" & strPDFFile & "~", AppWinStyle.Hide)
                lngResult = Shell(m_strWinSysDir & "\pdfosend.exe password~password~" & strOpenPassword & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                lngResult = Shell(m_strAppPath & "\pdfosend.exe open~" & IIf(strOpenWindowCaption = "", "open", strOpenWindowCaption) & "~" & strPDFFile & "~", AppWinStyle.Hide)
                lngResult = Shell(m_strAppPath & "\pdfosend.exe password~password~" & strOpenPassword & "~", AppWinStyle.Hide)
            Else

                Err.Raise(APP_ERROR, , PDFSEND_MSG)

            End If

            objPDFAcroApp.MenuItemExecute("Open")

            objPDFAcroAV = CreateObject("AcroExch.AVDoc")
            objPDFAcroAV.Open(strPDFFile, "")
            Call Marshal.ReleaseComObject(objPDFAcroAV)

            objPDFAcroAV = objPDFAcroApp.GetActiveDoc
            Call Marshal.ReleaseComObject(objPDFAcroPD)
            objPDFAcroPD = objPDFAcroAV.GetPDDoc
            blnOpen = True

        Else

            lngResult = objPDFAcroPD.Open(strPDFFile)

            If lngResult <> 0 And Val(AcrobatVersion()) > 5 Then

                strShortName = Mid$(strPDFFile, InStrRev(strPDFFile, "\") + 1)

                objPDFAcroAV = objPDFAcroPD.OpenAVDoc(strShortName)
            ElseIf lngResult <> 0 Then

                objPDFAcroAV = objPDFAcroPD.OpenAVDoc("")

            End If
            blnOpen = (lngResult <> 0)

        End If

        If blnOpen = True Then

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
                            "6" & "~", AppWinStyle.Hide)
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
                            "7" & "~", AppWinStyle.Hide)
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
                            "6" & "~", AppWinStyle.Hide)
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
                            "7" & "~", AppWinStyle.Hide)
                End If
            Else

                Err.Raise(APP_ERROR, , PDFSEND_MSG)

            End If

            objPDFAcroApp.MenuItemExecute("COMP:AddHeadFoot")
            objPDFAcroPD.Save(0, strPDFFile)

            objPDFAcroAV.Close(True)
            objPDFAcroPD.Close()
            objPDFAcroApp.Exit()
            objPDFAcroPD = Nothing
            objPDFAcroAV = Nothing
            Call Marshal.ReleaseComObject(objPDFAcroApp)
            objPDFAcroApp = Nothing
            Exit Sub

        Else

            Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")

        End If

        Exit Sub

ErrHandler:

        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        On Error Resume Next

        If Not objPDFAcroAV Is Nothing Then

            objPDFAcroAV.Close(True)
            objPDFAcroAV = Nothing

        End If

        If Not objPDFAcroPD Is Nothing Then

            objPDFAcroPD.Close()
            objPDFAcroPD = Nothing

        End If

        If Not objPDFAcroApp Is Nothing Then

            objPDFAcroApp.Exit()
            Call Marshal.ReleaseComObject(objPDFAcroApp)
            objPDFAcroApp = Nothing

        End If

        On Error GoTo 0
        Err.Raise(lngErrNumber, Reflection.Assembly.GetExecutingAssembly.GetName.Name, strErrDescription)

    End Sub


End Class
