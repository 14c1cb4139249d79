' Drives Access through COM to print each named report, with its filter and where condition, to a
' new PostScript file, then merges those files into the target PDF through CreatePDFfromMultiPS
' and deletes them. Before each report prints, pdfosend.exe is started hidden with the dialog
' caption and the temp path, so it is already running when printing begins. The Access version in
' m_AccVer decides how the printer is chosen and whether a password is passed. The Finally block
' restores the default printer and shuts Access down if a failure left it open.
Imports Microsoft.Win32
Imports System.IO
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic

Partial Public NotInheritable Class CreatePDF


#Region " G_CreatePDFfromMultiAccessReport() method "

    '
    ' Creates a PDF file from multiple Access reports.
    '
    Public Sub G_CreatePDFfromMultiAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal varReportNames As Array, _
                                                ByVal varFilters As Array, ByVal varWhereConditions As Array, _
                                                    ByVal blnApplySecurity As [Boolean], ByVal strPrinter As String, ByVal strPassword As String, _
                                                        ByVal strSaveWindowCaption As String, ByVal blnSpoolJobs As [Boolean], _
                                                            ByVal strJobOptionsFile As String)

        If Not File.Exists(strDatabase) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        Dim objApp As Object = Nothing
        Dim i As Short
        Dim iRet As Integer
        Dim strTempPS As String
        Dim strTempPSFiles() As String = Nothing

        Try

            objApp = CreateObject("Access.Application")

            ' A blank or whitespace-only printer name falls back to the generic PostScript driver.
            If Trim(strPrinter) = "" Then
                strPrinter = PRINT_DRIVER
            End If

            ' The Application.Printer property only exists from Access 10, so older versions
            ' change the system default instead.
            If m_AccVer < 10 Then
                SetDefPrinter(strPrinter)
            Else
                objApp.Printer = objApp.Printers(strPrinter)
            End If

            If m_AccVer > 9 Then
                objApp.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                objApp.OpenCurrentDatabase(strDatabase)
            End If
            ' Filters and where conditions are read with the same index, so those arrays must
            ' cover the bounds of varReportNames. For example, reports indexed 0 to 2 give three
            ' temp files in strTempPSFiles(0) to (2).
            For i = LBound(varReportNames) To UBound(varReportNames)

                Application.DoEvents()

                ' Val reads the leading number, so "8.1" gives 8.1 and uses m_strDistillerPath.
                ' The folder is joined directly to the file name, so it must end with a path
                ' separator.
                If Val(AcrobatVersion()) > 7 Then
                    strTempPS = m_strDistillerPath
                Else
                    strTempPS = TempFilePath
                End If

                strTempPS = strTempPS & UniqueFileName() & ".ps"
                ' Removing any file already at this path means a file found there later can only
                ' come from this print.
                If File.Exists(strTempPS) Then
                    Kill(strTempPS)
                End If
                ' Reassigning the parameter means only the first pass can change it; later reports
                ' reuse that caption.
                If Trim(strSaveWindowCaption) = "" Then
                    strSaveWindowCaption = "print to file"
                End If

                ' The arguments are separated by "~": a fixed "print to file", the caption, then
                ' the temp path. Shell returns at once, so the helper is waiting before OpenReport
                ' starts printing.
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    iRet = Shell(m_strWinSysDir & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & _
                         strTempPS & "~", AppWinStyle.Hide)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    iRet = Shell(m_strAppPath & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & _
                         strTempPS & "~", AppWinStyle.Hide)
                Else
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If
                ' View 0 prints the report directly, and window mode 1 keeps it hidden. Close(3,
                ' name, 2) then closes that report without saving.
                If m_AccVer > 9 Then
                    objApp.DoCmd.OpenReport(varReportNames(i), 0, varFilters(i), varWhereConditions(i), 1)
                Else
                    objApp.DoCmd.OpenReport(varReportNames(i), 0, varFilters(i), varWhereConditions(i))
                End If
                objApp.DoCmd.Close(3, varReportNames(i), 2)

                ' The path is recorded only after WaitForFileCreation returns. ReDim Preserve
                ' grows the array by one per report and keeps earlier paths.
                WaitForFileCreation(strTempPS)
                ReDim Preserve strTempPSFiles(i)
                strTempPSFiles(i) = strTempPS

            Next
            ' Access is shut down before the merge. Setting objApp to Nothing makes Finally skip a
            ' second shutdown.
            objApp.CloseCurrentDatabase()
            objApp.Quit()
            Marshal.ReleaseComObject(objApp)
            objApp = Nothing

            ' Any existing output file is deleted before the merge.
            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If
            ' Job options and the spool flag are passed straight through; the third argument is
            ' always an empty string.
            CreatePDFfromMultiPS(strPDFFile, strTempPSFiles, "", blnApplySecurity, strJobOptionsFile, blnSpoolJobs)

            ' Temp files are deleted only after a successful merge; an exception leaves them on
            ' disk.
            For i = LBound(strTempPSFiles) To UBound(strTempPSFiles)
                Kill(strTempPSFiles(i))
            Next

            ' Exit Sub still runs Finally, so the default printer is restored on success too.
            Exit Sub
        Catch e As System.Exception
            ' The new message is the full text of the original, including its stack trace, and the
            ' original is kept as the inner exception.
            Throw New System.Exception(e.ToString, e)
        Finally
            If m_AccVer < 10 Then
                SetDefPrinter(m_strDefPrinter)
            End If
            ' This is non-Nothing only when an exception came before the normal shutdown above.
            If Not (objApp Is Nothing) Then
                objApp.CloseCurrentDatabase()
                objApp.Quit()
                Marshal.ReleaseComObject(objApp)
                objApp = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same flow with fixed settings: the generic PostScript driver, "print to file" as both helper
    ''' arguments, no job options and no spooling.
    ''' </summary>
    Public Sub G_CreatePDFfromMultiAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, _
                                                ByVal varReportNames As Array, ByVal varFilters As Array, _
                                                    ByVal varWhereConditions As Array, _
                                                            ByVal blnApplySecurity As [Boolean], ByVal strPassword As String)


        If Not File.Exists(strDatabase) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        Dim objApp As Object = Nothing
        Dim i As Short
        Dim iRet As Integer
        Dim strTempPS As String
        Dim strTempPSFiles() As String = Nothing

        Try

            objApp = CreateObject("Access.Application")

            ' The version rules are the same as in the longer overload; the printer is always
            ' PRINT_DRIVER.
            If m_AccVer < 10 Then
                SetDefPrinter(PRINT_DRIVER)
            Else
                objApp.Printer = objApp.Printers(PRINT_DRIVER)
            End If

            If m_AccVer > 9 Then
                objApp.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                objApp.OpenCurrentDatabase(strDatabase)
            End If

            For i = LBound(varReportNames) To UBound(varReportNames)

                Application.DoEvents()
                If Val(AcrobatVersion()) > 7 Then
                    strTempPS = m_strDistillerPath
                Else
                    strTempPS = TempFilePath
                End If
                strTempPS = strTempPS & UniqueFileName() & ".ps"
                If File.Exists(strTempPS) Then
                    Kill(strTempPS)
                End If
                ' Unlike the longer overload, the caption argument is fixed to "print to file".
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    iRet = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & _
                         strTempPS & "~", AppWinStyle.Hide)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    iRet = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & _
                         strTempPS & "~", AppWinStyle.Hide)
                Else
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If
                If m_AccVer > 9 Then
                    objApp.DoCmd.OpenReport(varReportNames(i), 0, varFilters(i), varWhereConditions(i), 1)
                Else
                    objApp.DoCmd.OpenReport(varReportNames(i), 0, varFilters(i), varWhereConditions(i))
                End If
                objApp.DoCmd.Close(3, varReportNames(i), 2)
                WaitForFileCreation(strTempPS)
                ReDim Preserve strTempPSFiles(i)
                strTempPSFiles(i) = strTempPS

            Next
            objApp.CloseCurrentDatabase()
            objApp.Quit()
            Marshal.ReleaseComObject(objApp)
            objApp = Nothing

            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If
            ' An empty job options file and False for spooling are passed to the merge.
            CreatePDFfromMultiPS(strPDFFile, strTempPSFiles, "", blnApplySecurity, "", False)

            For i = LBound(strTempPSFiles) To UBound(strTempPSFiles)
                Kill(strTempPSFiles(i))
            Next

            Exit Sub
        Catch e As System.Exception
            Throw New System.Exception(e.ToString, e)
        Finally
            ' Because of the Exit Sub above, this runs on every exit path.
            If m_AccVer < 10 Then
                SetDefPrinter(m_strDefPrinter)
            End If
            If Not (objApp Is Nothing) Then
                objApp.CloseCurrentDatabase()
                objApp.Quit()  ' MUST CALL Quit.
                Marshal.ReleaseComObject(objApp)
                objApp = Nothing
            End If
        End Try

    End Sub

#End Region

End Class
