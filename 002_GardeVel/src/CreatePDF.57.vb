' Turns a list of Access reports into one PDF by driving Access through COM automation. Each
' overload starts Access, selects a PostScript printer and opens the database. For every report it
' then launches the pdfosend.exe helper hidden, prints the report and collects the PS file path.
' After Access quits, CreatePDFfromMultiPS merges the collected files, which are then deleted. The
' fields m_AccVer, m_strWinSysDir, m_strAppPath and m_strDefPrinter are only read here. On Access
' versions below 10 the Windows default printer is swapped and is restored in Finally.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Microsoft.Win32.Registry
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms


Partial Public NotInheritable Class CreatePDF

#Region " MS Access "

    ''' <summary>
    ''' Convert multiple Access reports to one PDF file.
    ''' </summary>
    ''' <param name="strPDFFile">Output PDF file.</param>
    ''' <param name="strDatabase">MS Access .mdb file.</param>
    ''' <remarks>This sub will
    ''' <li>Require the PDFOSEND.EXE file to distill Access Report into PDF format to a postscript (.ps) file. This sub will search PDFOSEND.EXE in the current EXE path and the Window's system path once</li>
    ''' </remarks>
    Public Sub G_CreatePDFfromMultiAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, _
                                         ByVal varReportNames As Array, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String)
        ' Checked before Access is started, so a missing file raises without any COM instance to
        ' clean up.
        If Not File.Exists(strDatabase) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strDatabase & " does not exist.")
            Exit Sub
        End If
        Dim objAccess As Object
        Dim iReturn As Integer
        Dim strFilePS As String
        Dim strFilePSs() As String
        Dim iRptCnt As Short

        Try
            '//Start Access
            objAccess = CreateObject("Access.Application")
            '//Set default printer's name. Access will distill PS document from this printer
            If Trim(strPrinter) = "" Then
                strPrinter = PRINT_DRIVER
            End If
            If m_AccVer < 10 Then
                SetDefPrinter(strPrinter)
            Else
                ' Looks up the printer by name in Access's Printers collection, so the name must
                ' match an installed printer exactly.
                objAccess.Printer = objAccess.Printers(strPrinter)
            End If

            '//Open .mdb
            objAccess.OpenCurrentDatabase(filepath:=strDatabase)

            ' Walks from LBound to UBound, so arrays that do not start at zero are also handled.
            For iRptCnt = LBound(varReportNames) To UBound(varReportNames)
                ' Lets the host's message loop run between reports while this long loop blocks the
                ' calling thread.
                Application.DoEvents()
                '//Launch PDFOSEND to distill the active document into a PS file
                If Val(AcrobatVersion()) > 7 Then
                    strFilePS = m_strDistillerPath
                Else
                    strFilePS = TempFilePath
                End If
                strFilePS = strFilePS & UniqueFileName() & ".ps"
                ' Ensures any file at this path after the wait was produced in this pass.
                If File.Exists(strFilePS) Then
                    Kill(strFilePS)
                End If
                ' Shell returns without waiting, so the hidden helper is already running when
                ' Access prints the report below; the PS target path travels in the
                ' tilde-separated argument string.
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    'Distill a report preview into a PS file
                    iReturn = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & strFilePS & "~", AppWinStyle.Hide)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    'Distill the active document into a PS file
                    iReturn = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & strFilePS & "~", AppWinStyle.Hide)
                Else
                    ' When the helper is in neither folder the raise is caught below, and Finally
                    ' still restores the printer and quits Access.
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If
                ' View 0 prints the report straight away rather than previewing it; versions above
                ' 9 also pass WindowMode 1 (hidden). Close with 3 and 2 closes the report object
                ' without saving it.
                If m_AccVer > 9 Then
                    objAccess.DoCmd.OpenReport(varReportNames(iRptCnt), View:=0, WindowMode:=1)
                Else
                    objAccess.DoCmd.OpenReport(varReportNames(iRptCnt), View:=0)
                End If
                objAccess.DoCmd.Close(3, varReportNames(iRptCnt), 2)
                ' The path is recorded only after the wait returns, so the list holds one PS file
                ' per report in report order.
                WaitForFileCreation(strFilePS)
                ' Grows the list in step with the loop, counted from the lower bound: three reports
                ' leave an array of three paths indexed 0 to 2.
                ReDim Preserve strFilePSs(iRptCnt - LBound(varReportNames))
                strFilePSs(iRptCnt - LBound(varReportNames)) = strFilePS
            Next
            '//Close .mdb
            objAccess.CloseCurrentDatabase()
            objAccess.Quit()
            Marshal.ReleaseComObject(objAccess) 'Delete Access.Application 

            ' Clearing the reference makes Finally skip its second close and quit.
            objAccess = Nothing

            'Finished distilling. Make a PDF file from PS files
            If File.Exists(strPDFFile) Then
                ' Removes an earlier output so the merge writes a fresh PDF at that path.
                Kill(strPDFFile)
            End If
            CreatePDFfromMultiPS(strPDFFile, strFilePSs, blnApplySecurity)
            'Kill the intermediate PS file
            For iRptCnt = LBound(strFilePSs) To UBound(strFilePSs)
                ' The intermediate PS files are deleted only after the merge returns, so a failed
                ' merge leaves them on disk.
                Kill(strFilePSs(iRptCnt))
            Next

        Catch ex As Exception
            ' Every failure reaches the caller as a plain Exception whose message is the full text
            ' of the original, which is kept as InnerException.
            Throw (New Exception(ex.ToString, ex))
        Finally
            ' Restores the default printer only on the version path that changed it; versions 10
            ' and above changed Access's own printer, which goes away with Access.
            If m_AccVer < 10 Then
                SetDefPrinter(m_strDefPrinter)
            End If
            ' Non-Nothing only when a failure happened before the normal cleanup, so Access is
            ' closed and released exactly once.
            If Not (objAccess Is Nothing) Then
                objAccess.CloseCurrentDatabase()
                objAccess.Quit()
                Marshal.ReleaseComObject(objAccess) 'Delete Access.Application 
                objAccess = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Convert multiple Access reports to one PDF file.
    ''' </summary>
    ''' <param name="strPDFFile">Output PDF file.</param>
    ''' <param name="strDatabase">MS Access .mdb file.</param>
    ''' <param name="strPassword">Password of .mdb file</param>
    ''' <remarks>This sub will
    ''' <li>Require the PDFOSEND.EXE file to distill Access Report into PDF format to a postscript (.ps) file. This sub will search PDFOSEND.EXE in the current EXE path and the Window's system path once</li>
    ''' </remarks>
    Public Sub G_CreatePDFfromMultiAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, _
                                        ByVal varReportNames As Array, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String, ByVal strPassword As String)
        ' Same flow as the overload above, with a password added for opening protected databases.
        If Not File.Exists(strDatabase) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strDatabase & " does not exist.")
            Exit Sub
        End If
        Dim objAccess As Object
        Dim iReturn As Integer
        Dim strFilePS As String
        Dim strFilePSs() As String
        Dim iRptCnt As Short

        Try
            '//Start Access
            objAccess = CreateObject("Access.Application")
            '//Set default printer's name. Access will distill PS document from this printer
            If Trim(strPrinter) = "" Then
                strPrinter = PRINT_DRIVER
            End If
            If m_AccVer < 10 Then
                SetDefPrinter(strPrinter)
            Else
                objAccess.Printer = objAccess.Printers(strPrinter)
            End If

            '//Open .mdb
            If m_AccVer > 9 Then
                ' Only versions above 9 receive the password, passed by name; older versions open
                ' the file with no password argument.
                objAccess.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                objAccess.OpenCurrentDatabase(strDatabase)
            End If

            For iRptCnt = LBound(varReportNames) To UBound(varReportNames)
                Application.DoEvents()
                '//Launch PDFOSEND to distill the active document into a PS file
                If Val(AcrobatVersion()) > 7 Then
                    strFilePS = m_strDistillerPath
                Else
                    strFilePS = TempFilePath
                End If
                strFilePS = strFilePS & UniqueFileName() & ".ps"
                If File.Exists(strFilePS) Then
                    Kill(strFilePS)
                End If
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    'Distill a report preview into a PS file
                    iReturn = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & strFilePS & "~", AppWinStyle.Hide)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    'Distill the active document into a PS file
                    iReturn = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & strFilePS & "~", AppWinStyle.Hide)
                Else
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If
                If m_AccVer > 9 Then
                    objAccess.DoCmd.OpenReport(varReportNames(iRptCnt), View:=0, WindowMode:=1)
                Else
                    objAccess.DoCmd.OpenReport(varReportNames(iRptCnt), View:=0)
                End If
                objAccess.DoCmd.Close(3, varReportNames(iRptCnt), 2)
                WaitForFileCreation(strFilePS)
                ' Resizes in step with the loop so each report's PS path sits at its report's
                ' position, counted from zero.
                ReDim Preserve strFilePSs(iRptCnt - LBound(varReportNames))
                strFilePSs(iRptCnt - LBound(varReportNames)) = strFilePS
            Next

            '//Close .mdb
            objAccess.CloseCurrentDatabase()
            objAccess.Quit()
            Marshal.ReleaseComObject(objAccess) 'Delete Access.Application 
            objAccess = Nothing

            'Finished distilling. Make a PDF file from PS files
            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If
            CreatePDFfromMultiPS(strPDFFile, strFilePSs, blnApplySecurity)
            'Kill the intermediate PS file
            For iRptCnt = LBound(strFilePSs) To UBound(strFilePSs)
                Kill(strFilePSs(iRptCnt))
            Next

        Catch ex As Exception
            ' Wraps every failure the same way as the first overload.
            Throw (New Exception(ex.ToString, ex))
        Finally
            If m_AccVer < 10 Then
                SetDefPrinter(m_strDefPrinter)
            End If
            ' The Access instance still exists only if an error occurred before its reference was
            ' cleared above.
            If Not (objAccess Is Nothing) Then
                objAccess.CloseCurrentDatabase()
                objAccess.Quit()
                Marshal.ReleaseComObject(objAccess) 'Delete Access.Application 
                objAccess = Nothing
            End If
        End Try
    End Sub

#End Region

End Class
