' Prints each named report of a desktop database through a PDF printer into its own temporary PDF,
' then merges those files into one output file with CreatePDFfromMultiPDF and deletes the
' temporaries. The Access version in m_AccVer and the number from AcrobatVersion decide several
' things: whether the Windows default printer or the Access printer is set, whether a password is
' passed, and whether the PDF writer is driven through the registry or through a hidden
' pdfosend.exe helper followed by WaitForFileCreation. The Finally block puts back the default
' printer held in m_strDefPrinter and shuts Access down when it is still held. The second overload
' follows the same path and can also call CloseAcrobat after each report.
Imports System.IO
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports System
Imports System.Reflection
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class CreatePDF
    
#Region "Private Constants"

#End Region


#Region " Member Variables "

#End Region

#Region "Multi Access Report Methods"

    ''' <summary>
    ''' The database check runs before the Try, so a missing file reaches the caller as the raised
    ''' error, not wrapped.
    ''' </summary>
    Public Sub CreatePDFfromMultiAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal varReportNames As System.Array, ByVal strPassword As String, ByVal strPDFWriter As String)
        If Not File.Exists(strDatabase) Then
            Err.Raise(APP_ERROR, [Assembly].GetExecutingAssembly.GetName.Name, "File " & strDatabase & " does not exist.")
            Exit Sub
        End If
        Dim objAppAcc As Object
        Dim intCount As Short
        Dim intResult As Integer
        Dim strFiles() As String
        Dim strTempFile As String
        Dim regKey As Microsoft.Win32.RegistryKey
        Try
            objAppAcc = CreateObject("Access.Application")
            'Check Acrobat Version
            If Val(AcrobatVersion()) > 5 Then
                ' Above Acrobat 5 the caller's strPDFWriter is replaced by PrinterName. At 5 or
                ' below, for example when Val gives 5, the caller's name is kept unless it is
                ' blank.
                strPDFWriter = PrinterName()
            Else
                If Trim(strPDFWriter) = "" Then
                    strPDFWriter = "Acrobat PDFWriter"
                End If
            End If
            ' Below version 10 the report follows the machine-wide default printer, which stays
            ' switched until Finally; from 10 on only this Access instance's Printer property
            ' changes.
            If m_AccVer < 10 Then
                SetDefPrinter(strPDFWriter)
            Else
                objAppAcc.Printer = objAppAcc.Printers(strPDFWriter)
            End If
            ' The named password argument is used only from version 9 on.
            If m_AccVer > 8 Then
                objAppAcc.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                objAppAcc.OpenCurrentDatabase(strDatabase)
            End If

            ' Runs from the array's own lower bound to its upper bound; intCount is Short, so
            ' indexes above 32767 overflow.
            For intCount = LBound(varReportNames) To UBound(varReportNames)
                ' Pumps pending window messages so the calling form stays responsive between
                ' reports.
                System.Windows.Forms.Application.DoEvents()
                strTempFile = TempFilePath()
                ' Each report gets its own path, so three reports give three distinct .pdf files
                ' in strFiles.
                strTempFile &= UniqueFileName() & ".pdf"
                If Val(AcrobatVersion()) < 6 Then
                    ' The older writer reads its output name from the PDFFilename value under the
                    ' current user, so it is written before each print.
                    regKey = Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                    regKey.SetValue("PDFFilename", strTempFile)
                    regKey.Close()
                    regKey = Nothing
                End If
                'check to see if temp file already exists & remove it
                If File.Exists(strTempFile) Then
                    Kill(strTempFile)
                End If
                'Run PDFOSend.exe 
                If Val(AcrobatVersion()) > 5 Then
                    If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                        ' Started hidden before the report prints, with the temp path between
                        ' tilde separators. The system directory is searched first, then the
                        ' application directory.
                        intResult = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~save pdf file as~" & strTempFile & "~", AppWinStyle.Hide)
                    ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                        intResult = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~save pdf file as~" & strTempFile & "~", AppWinStyle.Hide)
                    Else
                        ' generate an error - cannot find file PDFOSend.exe
                        Err.Raise(APP_ERROR, , PDFSEND_MSG)
                    End If
                End If
                ' From version 10 the report opens hidden. View 0 (normal view) prints it
                ' directly, and Close with 3 and 2 closes that report without saving changes.
                If m_AccVer > 9 Then
                    objAppAcc.DoCmd.OpenReport(varReportNames(intCount), View:=0, WindowMode:=1)
                Else
                    objAppAcc.DoCmd.OpenReport(varReportNames(intCount), View:=0)
                End If
                objAppAcc.DoCmd.Close(3, varReportNames(intCount), 2)

                If Val(AcrobatVersion()) > 5 Then
                    ' Blocks until the helper has produced the temp file, so the path recorded
                    ' below exists when the merge runs.
                    WaitForFileCreation(strTempFile)
                End If

                ' Grows the list by one slot per report at the same index; a zero-based array of
                ' three names leaves strFiles filled at 0 to 2 in report order.
                ReDim Preserve strFiles(intCount)
                strFiles(intCount) = strTempFile
            Next
            ' Access is shut down and objAppAcc cleared before merging, so on success the Finally
            ' block skips a second shutdown.
            objAppAcc.CloseCurrentDatabase()
            objAppAcc.Quit()
            Marshal.ReleaseComObject(objAppAcc)
            objAppAcc = Nothing
            ' Removes any earlier output so the merge writes a fresh file.
            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If
            CreatePDFfromMultiPDF(strPDFFile, strFiles)
            ' Temporaries are deleted only after the merge returns; if anything throws first, they
            ' remain on disk.
            For intCount = LBound(strFiles) To UBound(strFiles)
                Kill(strFiles(intCount))
            Next intCount
        Catch exc As Exception
            ' Uses the full ToString text as the new message and keeps the original as
            ' InnerException.
            Throw New Exception(exc.ToString, exc)
        Finally
            ' Runs on success and failure alike, so the default printer is restored even when
            ' printing fails.
            If m_AccVer < 10 Then
                SetDefPrinter(m_strDefPrinter)
            End If
            ' Only a failure between CreateObject and the normal shutdown leaves a live object
            ' here.
            If Not (objAppAcc Is Nothing) Then
                objAppAcc.CloseCurrentDatabase()
                objAppAcc.Quit()
                Marshal.ReleaseComObject(objAppAcc)
                objAppAcc = Nothing
            End If
        End Try
    End Sub

    Public Sub CreatePDFfromMultiAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal varReportNames As System.Array, ByVal strPassword As String, ByVal strPDFWriter As String, ByVal blnCloseAcrobat As Boolean)
        If Not File.Exists(strDatabase) Then
            Err.Raise(APP_ERROR, [Assembly].GetExecutingAssembly.GetName.Name, "File " & strDatabase & " does not exist.")
            Exit Sub
        End If
        Dim objAppAcc As Object
        Dim intCount As Short
        Dim intResult As Integer
        Dim strFiles() As String
        Dim strTempFile As String
        Dim regKey As Microsoft.Win32.RegistryKey
        Try
            objAppAcc = CreateObject("Access.Application")
            'Check Acrobat Version
            If Val(AcrobatVersion()) > 5 Then
                strPDFWriter = PrinterName()
            Else
                If Trim(strPDFWriter) = "" Then
                    strPDFWriter = "Acrobat PDFWriter"
                End If
            End If
            If m_AccVer < 10 Then
                SetDefPrinter(strPDFWriter)
            Else
                objAppAcc.Printer = objAppAcc.Printers(strPDFWriter)
            End If
            If m_AccVer > 8 Then
                objAppAcc.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                objAppAcc.OpenCurrentDatabase(strDatabase)
            End If

            For intCount = LBound(varReportNames) To UBound(varReportNames)
                System.Windows.Forms.Application.DoEvents()
                strTempFile = TempFilePath()
                strTempFile &= UniqueFileName() & ".pdf"
                If Val(AcrobatVersion()) < 6 Then
                    regKey = Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                    regKey.SetValue("PDFFilename", strTempFile)
                    regKey.Close()
                    regKey = Nothing
                End If
                'check to see if temp file already exists & remove it
                If File.Exists(strTempFile) Then
                    Kill(strTempFile)
                End If
                'Run PDFOSend.exe 
                If Val(AcrobatVersion()) > 5 Then
                    If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                        intResult = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~save pdf file as~" & strTempFile & "~", AppWinStyle.Hide)
                    ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                        intResult = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~save pdf file as~" & strTempFile & "~", AppWinStyle.Hide)
                    Else
                        ' generate an error - cannot find file PDFOSend.exe
                        Err.Raise(APP_ERROR, , PDFSEND_MSG)
                    End If
                End If
                If m_AccVer > 9 Then
                    objAppAcc.DoCmd.OpenReport(varReportNames(intCount), View:=0, WindowMode:=1)
                Else
                    objAppAcc.DoCmd.OpenReport(varReportNames(intCount), View:=0)
                End If
                objAppAcc.DoCmd.Close(3, varReportNames(intCount), 2)

                If Val(AcrobatVersion()) > 5 Then
                    WaitForFileCreation(strTempFile)
                    ' Only on the Acrobat-above-5 path, once per report and after its file exists.
                    If blnCloseAcrobat Then
                        CloseAcrobat()
                    End If
                End If

                ReDim Preserve strFiles(intCount)
                strFiles(intCount) = strTempFile
            Next
            objAppAcc.CloseCurrentDatabase()
            objAppAcc.Quit()
            Marshal.ReleaseComObject(objAppAcc)
            objAppAcc = Nothing
            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If
            ' The list is merged in the order the reports were printed.
            CreatePDFfromMultiPDF(strPDFFile, strFiles)
            For intCount = LBound(strFiles) To UBound(strFiles)
                Kill(strFiles(intCount))
            Next intCount
        Catch exc As Exception
            Throw New Exception(exc.ToString, exc)
        Finally
            If m_AccVer < 10 Then
                SetDefPrinter(m_strDefPrinter)
            End If
            If Not (objAppAcc Is Nothing) Then
                objAppAcc.CloseCurrentDatabase()
                objAppAcc.Quit()
                Marshal.ReleaseComObject(objAppAcc)
                objAppAcc = Nothing
            End If
        End Try
    End Sub

#End Region

End Class
