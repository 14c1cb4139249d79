' Turns a Crystal Reports file into a PDF by opening it through the Crystal runtime's COM objects,
' pointing the report at a PDF printer, starting the hidden helper pdfosend.exe and printing, then
' waiting for the output file to appear. SetOpenPassword opens an existing PDF in Acrobat through
' COM, starts the same helper for the password dialogs, and runs Acrobat menu commands to apply
' the security and save. Every method looks for pdfosend.exe in m_strWinSysDir first and then in
' m_strAppPath, and raises PDFSEND_MSG if neither folder has it. The four
' CreatePDFfromCrystalReport overloads run the same steps in the same order, each adding one
' option: the printer name, closing Acrobat, or the save dialog caption.
#Region "   IMPORTS "

Imports System
Imports System.IO
Imports System.Drawing
Imports Microsoft.VisualBasic
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.compatibility.VB6


#End Region

#Region "   'GARDEVEL' NAMESPACE "

#Region "   CLASS 'CreatePDF' "

Partial Public NotInheritable Class CreatePDF

#Region "   ***** MEMBERS DECLARATION *****"

    ''' <summary>
    ''' Error number passed to Err.Raise for the errors this class detects itself, such as a missing
    ''' input file or a missing helper.
    ''' </summary>

#End Region


#Region "   ***** PRIVATE CONSTANTS *****"

#End Region


#Region "  ***** PUBLIC METHODS *****"

    ''' <summary>
    ''' The two caption parameters are passed to the helper as the window titles to look for. Their
    ''' defaults are the same text that is hard-coded ahead of them in each helper command line.
    ''' </summary>
    Public Sub SetOpenPassword(ByVal strPDFFile As String, _
                               ByVal strOpenPassword As String, _
                               Optional ByVal strPasswordWindowCaption As String = _
                                             "password security - settings", _
                               Optional ByVal strConfirmWindowCaption As String = _
                                             "adobe acrobat - confirm open document password")

        ' This check runs before On Error GoTo is set up, so a missing file is raised straight to
        ' the caller without going through the cleanup handler.
        If Not System.IO.File.Exists(strPDFFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName().Name, _
                      "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If

        ' From here on, any error, including the Err.Raise for a missing helper, jumps to
        ' MyErrHandle. That handler closes whichever Acrobat objects were already created.
        On Error GoTo MyErrHandle

        Dim Acrobat As Object   'Acrobat.App
        Dim PDDoc As Object     'Acrobat.CAcroPDDoc
        Dim AVDoc As Object     'Acrobat.CAcroAVDoc

        Dim strFilename As String
        Dim intRet As Integer

        Acrobat = CreateObject("AcroExch.App")
        PDDoc = CreateObject("AcroExch.PDDoc")
        intRet = PDDoc.Open(strPDFFile)

        ' Val turns the version text into a number. Above 5, OpenAVDoc gets just the file name as
        ' the window title, for example "C:\docs\a.pdf" becomes "a.pdf". If the path has no
        ' backslash, InStrRev returns 0 and Mid takes the whole string.
        If Val(AcrobatVersion()) > 5 Then
            strFilename = Mid$(strPDFFile, InStrRev(strPDFFile, "\") + 1)
            AVDoc = PDDoc.OpenAVDoc(strFilename)
        Else
            AVDoc = PDDoc.OpenAVDoc("")
        End If

        ' If OpenAVDoc did not give a document view, the password steps are skipped and an error
        ' is raised instead.
        If Not AVDoc Is Nothing Then

            If System.IO.File.Exists(m_strWinSysDir & "\pdfosend.exe") _
                                                Then

                ' The arguments are joined with "~", ending with a trailing "~". Shell is called
                ' with Wait False, so each helper runs alongside this code. All three helpers are
                ' started before the menu commands below, so they are already running when Acrobat
                ' shows its dialogs.
                intRet = Shell(m_strWinSysDir & _
                        "\pdfosend.exe password security - settings~" & strPasswordWindowCaption & _
                        "~" & strOpenPassword & "~", AppWinStyle.Hide, False, -1)

                intRet = Shell(m_strWinSysDir & _
                        "\pdfosend.exe adobe acrobat - confirm open document password~" & strConfirmWindowCaption & _
                        "~" & strOpenPassword & "~", AppWinStyle.Hide, False, -1)

                ' The third helper call passes only the caption "adobe acrobat", with no text to
                ' type.
                intRet = Shell(m_strWinSysDir & _
                               "\pdfosend.exe adobe acrobat~", AppWinStyle.Hide, False, -1)

            ElseIf System.IO.File.Exists(m_strAppPath & "\pdfosend.exe") Then

                intRet = Shell(m_strAppPath & _
                        "\pdfosend.exe password security - settings~" & strPasswordWindowCaption & _
                        "~" & strOpenPassword & "~", AppWinStyle.Hide, False, -1)

                intRet = Shell(m_strAppPath & _
                        "\pdfosend.exe adobe acrobat - confirm open document password~" & strConfirmWindowCaption & _
                        "~" & strOpenPassword & "~", AppWinStyle.Hide, False, -1)

                intRet = Shell(m_strAppPath & _
                               "\pdfosend.exe adobe acrobat~", AppWinStyle.Hide, False, -1)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            ' Runs Acrobat's password-security command, which raises the dialogs that the helper
            ' instances were started to answer. The Save menu command then writes the secured
            ' file.
            Acrobat.MenuItemExecute("SecureApplyPwdSecurity")

            Acrobat.MenuItemExecute("Save")

            ' In the Acrobat API, True here means close without saving again; the save was already
            ' done by the menu command above. The objects are then closed in reverse order of
            ' creation: view, document, application.
            AVDoc.Close(True)
            PDDoc.Close()
            Acrobat.Exit()

            PDDoc = Nothing
            AVDoc = Nothing

            ' Only the application object is released explicitly; the document objects are just
            ' set to Nothing.
            Marshal.ReleaseComObject(Acrobat)

            Acrobat = Nothing

        Else
            Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")
            Exit Sub
        End If

        Exit Sub

MyErrHandle:
        ' The original error is kept so that it can be raised again after cleanup.
        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description

        ' Errors raised while closing are ignored, so each object that exists still gets its own
        ' cleanup attempt.
        On Error Resume Next
        If Not AVDoc Is Nothing Then
            AVDoc.Close(True)
            AVDoc = Nothing
        End If

        If Not PDDoc Is Nothing Then
            PDDoc.Close()
            PDDoc = Nothing
        End If

        If Not Acrobat Is Nothing Then
            Acrobat.Exit()
            Marshal.ReleaseComObject(Acrobat)
            Acrobat = Nothing
        End If

        On Error GoTo 0
        Err.Raise(intErrNumber, Assembly.GetExecutingAssembly.GetName().Name, _
                  strErrDescription)

    End Sub

    ''' <summary>
    ''' Simplest overload: it always uses PrinterName() as the printer and "save pdf file as" as the
    ''' caption, and never closes Acrobat.
    ''' </summary>
    Public Sub CreatePDFfromCrystalReport(ByVal strPDFFile As String, ByVal strCrystalReport As String)

        If Not System.IO.File.Exists(strCrystalReport) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName().Name, _
                      "File " & strCrystalReport & " does not exist.")
            Exit Sub
        End If

        Dim CRApplication As Object
        Dim MyReport As Object

        Dim intRet As Integer
        Dim strPName As String

        Try

            ' Late binding through CreateObject means the Crystal runtime must be registered on
            ' the machine. OpenReport loads the .rpt file given by the caller.
            CRApplication = CreateObject("CrystalRuntime.Application")
            MyReport = CRApplication.OpenReport(strCrystalReport)
            strPName = PrinterName()

            ' An existing output file is deleted first. That way, the file WaitForFileCreation
            ' sees afterwards comes from this print.
            If System.IO.File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            ' Only the printer name is set; the driver and port arguments are left empty.
            MyReport.SelectPrinter("", strPName, "")

            If System.IO.File.Exists(m_strWinSysDir & _
                            "\pdfosend.exe") Then

                ' The helper is started before PrintOut, so it is already running when the printer
                ' driver shows its save dialog. For strPDFFile "C:\out\r.pdf" the arguments are
                ' "save pdf file as~save pdf file as~C:\out\r.pdf~".
                intRet = Shell(m_strWinSysDir & _
                        "\pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & _
                        "~", AppWinStyle.Hide, False, -1)

            ElseIf System.IO.File.Exists(m_strAppPath & _
                            "\pdfosend.exe") Then

                intRet = Shell(m_strAppPath & _
                        "\pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & _
                        "~", AppWinStyle.Hide, False, -1)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            ' Prints without a print dialog, one copy, not collated. The method then blocks in
            ' WaitForFileCreation until the driver has written strPDFFile.
            MyReport.PrintOut(False, 1, False)

            WaitForFileCreation(strPDFFile)

        Catch ex As Exception
            ' Every error, including those from Err.Raise inside the Try, is rethrown as a plain
            ' Exception. Its message is the full ex.ToString() text and the original is kept as
            ' InnerException.
            Throw New Exception(ex.ToString(), ex)
        Finally
            ' The report is released before the application that opened it. CanClose is called on
            ' the application before its release.
            If Not (MyReport Is Nothing) Then
                Marshal.ReleaseComObject(MyReport)
                MyReport = Nothing
            End If

            If Not (CRApplication Is Nothing) Then
                CRApplication.CanClose()
                Marshal.ReleaseComObject(CRApplication)
                CRApplication = Nothing
            End If
        End Try
    End Sub

    Public Sub CreatePDFfromCrystalReport(ByVal strPDFFile As String, _
                                          ByVal strCrystalReport As String, _
                                          ByVal strDistiller As String)

        If Not File.Exists(strCrystalReport) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName().Name, _
                      "File " & strCrystalReport & " does not exist.")
            Exit Sub
        End If

        Dim CRApplication As Object
        Dim MyReport As Object

        Dim intRet As Integer

        Try
            CRApplication = CreateObject("CrystalRuntime.Application")
            MyReport = CRApplication.OpenReport(strCrystalReport)


            ' A blank or all-space printer name falls back to PrinterName(), so "" and "  " give
            ' the same result as the two-argument overload.
            If Trim(strDistiller) = "" Then
                strDistiller = PrinterName()
            End If

            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            ' The printer is chosen after the old output is deleted and before the helper starts,
            ' in the same order as the other overloads.
            MyReport.SelectPrinter("", strDistiller, "")


            If System.IO.File.Exists(m_strWinSysDir & _
                            "\pdfosend.exe") Then

                intRet = Shell(m_strWinSysDir & _
                        "\pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & _
                        "~", AppWinStyle.Hide, False, -1)

            ElseIf System.IO.File.Exists(m_strAppPath & _
                            "\pdfosend.exe") Then

                intRet = Shell(m_strAppPath & _
                        "\pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & _
                        "~", AppWinStyle.Hide, False, -1)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If


            MyReport.PrintOut(False, 1, False)

            WaitForFileCreation(strPDFFile)

        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            If Not (MyReport Is Nothing) Then
                Marshal.ReleaseComObject(MyReport)
                MyReport = Nothing
            End If

            If Not (CRApplication Is Nothing) Then
                CRApplication.CanClose()
                Marshal.ReleaseComObject(CRApplication)
                CRApplication = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same as the three-argument overload, plus an option to call CloseAcrobat once the PDF
    ''' exists.
    ''' </summary>
    Public Sub CreatePDFfromCrystalReport(ByVal strPDFFile As String, _
                                          ByVal strCrystalReport As String, _
                                          ByVal strDistiller As String, _
                                          ByVal blnCloseAcrobat As Boolean)

        If Not File.Exists(strCrystalReport) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName().Name, _
                      "File " & strCrystalReport & " does not exist.")
            Exit Sub
        End If

        Dim CRApplication As Object
        Dim MyReport As Object

        Dim intRet As Integer

        Try

            CRApplication = CreateObject("CrystalRuntime.Application")
            MyReport = CRApplication.OpenReport(strCrystalReport)

            If Trim(strDistiller) = "" Then
                strDistiller = PrinterName()
            End If

            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            MyReport.SelectPrinter("", strDistiller, "")

            If System.IO.File.Exists(m_strWinSysDir & _
                            "\pdfosend.exe") Then

                intRet = Shell(m_strWinSysDir & _
                        "\pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & _
                        "~", AppWinStyle.Hide, False, -1)

            ElseIf System.IO.File.Exists(m_strAppPath & _
                            "\pdfosend.exe") Then

                intRet = Shell(m_strAppPath & _
                        "\pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & _
                        "~", AppWinStyle.Hide, False, -1)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If


            MyReport.PrintOut(False, 1, False)

            WaitForFileCreation(strPDFFile)

            ' CloseAcrobat runs only after WaitForFileCreation has returned, so the file has been
            ' written before Acrobat is closed. If an error occurs earlier, it is skipped.
            If blnCloseAcrobat = True Then
                CloseAcrobat()
            End If

        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            If Not (MyReport Is Nothing) Then
                Marshal.ReleaseComObject(MyReport)
                MyReport = Nothing
            End If

            If Not (CRApplication Is Nothing) Then
                CRApplication.CanClose()
                Marshal.ReleaseComObject(CRApplication)
                CRApplication = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Most complete overload: the caller can also set the caption of the save dialog the helper
    ''' looks for.
    ''' </summary>
    Public Sub CreatePDFfromCrystalReport(ByVal strPDFFile As String, _
                                          ByVal strCrystalReport As String, _
                                          ByVal strDistiller As String, _
                                          ByVal blnCloseAcrobat As Boolean, _
                                          ByVal strSaveWindowCaption As String)

        If Not System.IO.File.Exists(strCrystalReport) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName().Name, _
                      "File " & strCrystalReport & " does not exist.")
            Exit Sub
        End If

        Dim CRApplication As Object
        Dim MyReport As Object

        Dim intRet As Integer

        Try

            CRApplication = CreateObject("CrystalRuntime.Application")
            MyReport = CRApplication.OpenReport(strCrystalReport)

            If Trim(strDistiller) = "" Then
                strDistiller = PrinterName()
            End If

            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            MyReport.SelectPrinter("", strDistiller, "")

            ' A blank caption falls back to "save pdf file as", which matches the caption the
            ' other overloads always use.
            If Trim(strSaveWindowCaption) = "" Then
                strSaveWindowCaption = "save pdf file as"
            End If

            If System.IO.File.Exists(m_strWinSysDir & _
                            "\pdfosend.exe") Then

                ' Only the second token is the caller's caption; the first stays fixed. For
                ' example, caption "Save As" and file "C:\r.pdf" give "save pdf file as~Save
                ' As~C:\r.pdf~".
                intRet = Shell(m_strWinSysDir & _
                        "\pdfosend.exe save pdf file as~" & strSaveWindowCaption & "~" & _
                        strPDFFile & "~", AppWinStyle.Hide, False, -1)

            ElseIf System.IO.File.Exists(m_strAppPath & _
                            "\pdfosend.exe") Then

                intRet = Shell(m_strAppPath & _
                        "\pdfosend.exe save pdf file as~" & strSaveWindowCaption & "~" & _
                        strPDFFile & "~", AppWinStyle.Hide, False, -1)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            MyReport.PrintOut(False, 1, False)

            WaitForFileCreation(strPDFFile)

            ' Same closing rule as the four-argument overload: Acrobat is closed only after the
            ' file exists.
            If blnCloseAcrobat = True Then
                CloseAcrobat()
            End If

        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            ' Cleanup runs whether or not the print succeeded. An object that was never created is
            ' still Nothing and is skipped.
            If Not (MyReport Is Nothing) Then
                Marshal.ReleaseComObject(MyReport)
                MyReport = Nothing
            End If

            If Not (CRApplication Is Nothing) Then
                CRApplication.CanClose()
                Marshal.ReleaseComObject(CRApplication)
                CRApplication = Nothing
            End If
        End Try

    End Sub

#End Region

End Class

#End Region

#End Region
