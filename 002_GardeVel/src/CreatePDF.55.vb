' Prints an Access report to a PDF file by driving Access through COM automation and sending its
' output to the Acrobat printer. Both overloads run the same sequence: check the database, start
' Access, choose the printer, open the database, prepare the output path, print the report, then
' wait for the file on the newer Acrobat path. The Acrobat version decides between writing the
' target name into the registry and launching the pdfosend.exe helper. m_AccVer decides between
' swapping the Windows default printer and setting Access's own printer. Once inside Try, Finally
' restores the default printer where it was swapped and shuts Access down.
Imports System
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.IO
Imports System.Reflection

Partial Public NotInheritable Class CreatePDF
    ''' <summary>
    ''' Error number raised by this class for a missing database or a missing helper executable.
    ''' </summary>

#Region "CreatePDFfromAccessReport"
    ''' <summary>
    ''' strPDFWriter only matters for Acrobat 5 and earlier, since newer versions replace it
    ''' with PrinterName().
    ''' </summary>
    Public Sub CreatePDFfromAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal strReportName As String, ByVal strPassword As String, ByVal strFilter As String, ByVal strWhereCondition As String, ByVal strPDFWriter As String, ByVal blnCloseAcrobat As Boolean)
        Dim oApp As Object
        Dim lngPtr As Integer
        Dim oReg As RegistryKey

        ' Checked before Access is started, so a bad path fails without launching an
        ' automation instance.
        If Not File.Exists(strDatabase) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strDatabase & " does not exist.")
            Return
        End If

        Try
            oApp = CreateObject("Access.Application")

            ' Val reads the leading number of the version text. "6.0" gives 6 and takes the
            ' newer path, while "5" keeps the caller's printer or falls back to "Acrobat
            ' PDFWriter" when it is blank.
            If Val(AcrobatVersion()) > 5 Then
                strPDFWriter = PrinterName()
            Else
                If Trim(strPDFWriter) = "" Then strPDFWriter = "Acrobat PDFWriter"
            End If
            ' The printer must be chosen before the report is opened. For older Access this
            ' changes the system default, which is why Finally restores m_strDefPrinter.
            If m_AccVer < 10 Then
                SetDefPrinter(strPDFWriter)
            Else
                oApp.Printer = oApp.Printers(strPDFWriter)
            End If
            ' Older Access opens without the password argument, so strPassword is ignored
            ' there.
            If m_AccVer > 9 Then
                oApp.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                oApp.OpenCurrentDatabase(strDatabase)
            End If

            'BUGID:36519 Acro 6.0 or lator edition do not need write value into registry.
            If Val(AcrobatVersion()) < 6 Then
                ' For Acrobat 5 and earlier, the output path is passed through the PDFFilename
                ' value of the current user's PDFWriter key, written before printing starts.
                oReg = Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                oReg.SetValue("PDFFilename", strPDFFile)
                oReg.Close()
                oReg = Nothing
            End If

            ' Removing an old file first means a file found at this path afterwards came from
            ' this run.
            If File.Exists(strPDFFile) Then Kill(strPDFFile)

            'BUGID:36519 Acro 5.0 or earlier edition do not need PDFOSend.EXE
            If Val(AcrobatVersion()) > 5 Then
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    ' Shell starts the helper hidden and returns without waiting, so it is
                    ' running while the report prints. Fields are separated by "~", e.g. "save
                    ' pdf file as~save pdf file as~C:\out\r.pdf~".
                    lngPtr = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & "~", AppWinStyle.Hide)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    lngPtr = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & "~", AppWinStyle.Hide)
                Else
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If
            End If


            'Access 97 has less parameter in OpenReport function.
            'so we load different version here.
            If m_AccVer > 9 Then
                ' Both branches print the same report with the caller's filter and where
                ' condition; only the argument count differs.
                oApp.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition, 1)
            Else
                oApp.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition)
            End If

            oApp.DoCmd.Close(3, strReportName, 2)

            'If the Acrobat version < 6, we use the cool pdfwone, else,
            'we use the method wait the file appear at the designated directory. BUGID:36519
            If Val(AcrobatVersion()) > 5 Then
                ' Only the newer Acrobat path waits for the output file, and Acrobat is closed
                ' after that wait only when blnCloseAcrobat is True.
                WaitForFileCreation(strPDFFile)
                If blnCloseAcrobat Then CloseAcrobat()
            End If
        Catch ex As Exception
            ' The original exception becomes InnerException, and its full text, stack trace
            ' included, becomes the new message.
            Throw New System.Exception(ex.ToString, ex)
        Finally
            ' Restored only where it was changed, since newer Access sets the printer on the
            ' Access instance instead.
            If m_AccVer < 10 Then
                SetDefPrinter(m_strDefPrinter)
            End If

            ' Closes the database, quits Access and releases the COM reference, also when
            ' printing failed.
            If Not oApp Is Nothing Then
                oApp.CloseCurrentDatabase()
                oApp.Quit()
                Marshal.ReleaseComObject(oApp)
                oApp = Nothing
            End If
        End Try
    End Sub
#End Region

#Region "CreatePDFfromAccessReport 9 params"
    ''' <summary>
    ''' Same sequence as the eight-parameter overload, except the caller supplies the helper's
    ''' caption.
    ''' </summary>
    Public Sub CreatePDFfromAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal strReportName As String, ByVal strPassword As String, ByVal strFilter As String, ByVal strWhereCondition As String, ByVal strPDFWriter As String, ByVal blnCloseAcrobat As Boolean, ByVal strSaveWindowCaption As String)
        Dim oApp As Object
        Dim lngPtr As Integer
        Dim oReg As RegistryKey

        If Not File.Exists(strDatabase) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strDatabase & " does not exist.")
            Return
        End If

        Try
            oApp = CreateObject("Access.Application")

            If Val(AcrobatVersion()) > 5 Then
                strPDFWriter = PrinterName()
            Else
                If Trim(strPDFWriter) = "" Then strPDFWriter = "Acrobat PDFWriter"
            End If
            If m_AccVer < 10 Then
                SetDefPrinter(strPDFWriter)
            Else
                oApp.Printer = oApp.Printers(strPDFWriter)
            End If
            'Access 97 OpenCurrentDatabase just allow one param. need different method here.
            If m_AccVer > 9 Then
                oApp.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                oApp.OpenCurrentDatabase(strDatabase)
            End If

            'BUGID:36519 Acro 6.0 or lator edition do not need write value into registry.
            If Val(AcrobatVersion()) < 6 Then
                oReg = Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                oReg.SetValue("PDFFilename", strPDFFile)
                oReg.Close()
                oReg = Nothing
            End If

            If File.Exists(strPDFFile) Then Kill(strPDFFile)

            'BUGID:36519 Acro 5.0 or earlier edition do not need PDFOSend.EXE
            If Val(AcrobatVersion()) > 5 Then
                ' A blank or whitespace caption falls back to "save pdf file as", matching the
                ' eight-parameter overload.
                If Trim(strSaveWindowCaption) = "" Then strSaveWindowCaption = "save pdf file as"
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    ' The caption fills the second field; with "Save As" and C:\out\r.pdf the
                    ' arguments become "save pdf file as~Save As~C:\out\r.pdf~".
                    lngPtr = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~" & strSaveWindowCaption & "~" & strPDFFile & "~", AppWinStyle.Hide)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    lngPtr = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~" & strSaveWindowCaption & "~" & strPDFFile & "~", AppWinStyle.Hide)
                Else
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If
            End If


            'Access 97 has less parameter in OpenReport function.
            'so we load different version here.
            If m_AccVer > 9 Then
                oApp.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition, 1)
            Else
                oApp.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition)
            End If

            oApp.DoCmd.Close(3, strReportName, 2)

            'If the Acrobat version < 6, we use the cool pdfwone, else,
            'we use the method wait the file appear at the designated directory. BUGID:36519
            If Val(AcrobatVersion()) > 5 Then
                WaitForFileCreation(strPDFFile)
                If blnCloseAcrobat Then CloseAcrobat()
            End If

        Catch ex As Exception
            Throw New System.Exception(ex.ToString, ex)
        Finally
            If m_AccVer < 10 Then
                SetDefPrinter(m_strDefPrinter)
            End If

            If Not oApp Is Nothing Then
                oApp.CloseCurrentDatabase()
                oApp.Quit()
                Marshal.ReleaseComObject(oApp)
                oApp = Nothing
            End If
        End Try
    End Sub
#End Region

End Class
