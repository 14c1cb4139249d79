' Both overloads run the same sequence; the second also passes a filter and a where condition for
' each report. First the PDF printer is chosen, then the database is opened in one Access
' instance. For each report a temp path is picked, and the PDF printer is pointed at it in one of
' two ways: through the registry when the Acrobat version is below 6, or by starting pdfosend.exe
' when it is above 5. The report is then printed, and on the pdfosend route the code waits for the
' file. Access is closed before the temp files go to CreatePDFfromMultiPDF and are deleted.
' m_AccVer selects the Access call forms, and m_strDefPrinter is restored in each Finally.
Imports Microsoft.Win32
Imports ADODB
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System
Imports System.IO
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Management

Partial Public NotInheritable Class CreatePDF

#Region "Declarations"
#End Region

#Region "Methods"

#Region "MS Access Integration"
    ''' <summary>
    ''' Reports are processed in index order from LBound to UBound of varReportNames, each into its
    ''' own temp PDF.
    ''' </summary>
    Public Sub CreatePDFfromMultiAccessReport(ByVal strPDFFile As String, _
        ByVal strDatabase As String, ByVal varReportNames As Array, _
        ByVal strPassword As String, ByVal strPDFWriter As String, _
        ByVal blnCloseAcrobat As Boolean, ByVal strSaveWindowCaption As String)

        If Not File.Exists(strDatabase) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly().GetName().Name, _
                "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        Dim objAccess As Object
        Dim arrPDFFiles() As String
        Dim nIndex As Short
        Dim lPID As Integer
        Dim strTempReportFile As String
        Dim regKey As Microsoft.Win32.RegistryKey

        Try
            objAccess = CreateObject("Access.Application")

            ' Val reads the leading number of the version text, so "7.0" gives 7 and this route;
            ' "5.5" gives 5.5, which is above 5 here and also below 6 at the registry check, so
            ' both routes would run.
            If Val(AcrobatVersion()) > 5 Then
                strPDFWriter = PrinterName()
            Else
                If Trim(strPDFWriter) = "" Then
                    strPDFWriter = "Acrobat PDFWriter"
                End If
            End If

            ' Below 10 the Windows default printer is switched instead of setting Access's Printer
            ' property, which is why Finally restores m_strDefPrinter.
            If m_AccVer < 10 Then
                SetDefPrinter(strPDFWriter)
            Else
                objAccess.Printer = objAccess.Printers(strPDFWriter)
            End If

            ' Only versions above 8 receive the password; older ones open the file with no
            ' password.
            If m_AccVer > 8 Then
                objAccess.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                objAccess.OpenCurrentDatabase(strDatabase)
            End If

            For nIndex = LBound(varReportNames) To UBound(varReportNames)
                ' Lets pending window messages run between reports.
                System.Windows.Forms.Application.DoEvents()

                'We need to set unique temp file name, otherwise parallel calls to DLL are not possible
                strTempReportFile = TempFilePath & UniqueFileName() & ".pdf"

                ' The temp path is written to PDFFilename under the current user's PDFWriter key
                ' before the report prints; the key is opened writable and closed straight after.
                If Val(AcrobatVersion()) < 6 Then
                    'create registry key for Acrobat setting
                    regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\" & _
                                "Adobe\\Acrobat PDFWriter", True)
                    regKey.SetValue("PDFFilename", strTempReportFile)
                    regKey.Close()
                    regKey = Nothing
                End If

                ' Clears any leftover at the temp path so a file found there after printing comes
                ' from this report.
                If File.Exists(strTempReportFile) Then Kill(strTempReportFile)

                ' The helper starts hidden before the report prints, with arguments joined by "~":
                ' a caption of "Save As" and a path of T.pdf give "save pdf file as~Save
                ' As~T.pdf~".
                If Val(AcrobatVersion()) > 5 Then
                    If Trim(strSaveWindowCaption) = "" Then strSaveWindowCaption = "save pdf file as"
                    'Fix for Windows 7 64 bit OS that doesn't allow 16 bit aplications
                    If File.Exists((m_strWinSysDir & "\pdfosend.exe")) Then
                        'Use Shell32 if we can find the EXE in the Window's System32 Directory (m_strWinSysDir)
                        lPID = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~" & strSaveWindowCaption & _
                            "~" & strTempReportFile & "~", AppWinStyle.Hide)
                    ElseIf File.Exists((m_strAppPath & "\pdfosend.exe")) Then
                        'Use Shell32 if we can find the EXE in the the Root directory (m_strAppPath)
                        lPID = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~" & strSaveWindowCaption & _
                            "~" & strTempReportFile & "~", AppWinStyle.Hide)
                    Else
                        ' Raised inside Try, so Catch wraps it like any other failure and Finally
                        ' still restores the printer.
                        Err.Raise(APP_ERROR, Nothing, PDFSEND_MSG)
                    End If

                End If

                ' View 0 sends the report straight to the printer; WindowMode 1 keeps it hidden on
                ' versions above 9.
                If m_AccVer > 9 Then
                    objAccess.DoCmd.OpenReport(varReportNames(nIndex), View:=0, WindowMode:=1)
                Else
                    objAccess.DoCmd.OpenReport(varReportNames(nIndex), View:=0)
                End If

                ' Closes the report (object type 3) without saving (2) before the next one opens.
                objAccess.DoCmd.Close(3, varReportNames(nIndex), 2)

                ' Only the pdfosend route waits for the file and may call CloseAcrobat.
                If Val(AcrobatVersion()) > 5 Then
                    WaitForFileCreation(strTempReportFile)

                    If blnCloseAcrobat Then
                        CloseAcrobat()
                    End If
                End If

                ' Grows the array to nIndex and stores the path at the report's own index, so the
                ' merge follows report order.
                ReDim Preserve arrPDFFiles(nIndex)
                arrPDFFiles(nIndex) = strTempReportFile
            Next nIndex

            ' Access is shut before merging, and setting objAccess to Nothing stops Finally from
            ' quitting it a second time.
            objAccess.CloseCurrentDatabase
            objAccess.Quit()
            Marshal.ReleaseComObject(objAccess)
            objAccess = Nothing

            ' Any existing output file is removed so CreatePDFfromMultiPDF starts from no file.
            If File.Exists(strPDFFile) Then Kill(strPDFFile)
            CreatePDFfromMultiPDF(strPDFFile, arrPDFFiles)

            'clena temp PDF files
            For nIndex = LBound(arrPDFFiles) To UBound(arrPDFFiles)
                ' Temp files are deleted only after the merge returns; if it throws, they stay on
                ' disk.
                Kill(arrPDFFiles(nIndex))
            Next nIndex

        Catch ex As System.Exception
            ' The new exception's message holds the full text of the original, stack trace
            ' included, and keeps it as InnerException.
            Throw New Exception(ex.ToString(), ex)
        Finally
            ' Runs on both success and failure, so the default printer is always put back for
            ' versions below 10.
            If m_AccVer < 10 Then SetDefPrinter(m_strDefPrinter)

            ' objAccess is still set here only when a failure came before the normal shutdown.
            If Not objAccess Is Nothing Then
                objAccess.CloseCurrentDatabase
                objAccess.Quit()
                Marshal.ReleaseComObject(objAccess)
                objAccess = Nothing
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Works like the first overload, but varFilters and varWhereConditions are read at each
    ''' report's index, so they need an entry for every index of varReportNames.
    ''' </summary>
    Public Sub CreatePDFfromMultiAccessReport(ByVal strPDFFile As String, _
        ByVal strDatabase As String, ByVal varReportNames As Array, ByVal varFilters As Array, _
        ByVal varWhereConditions As Array, ByVal strPassword As String, ByVal strPDFWriter As String, _
        ByVal blnCloseAcrobat As Boolean, ByVal strSaveWindowCaption As String)

        If Not File.Exists(strDatabase) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly().GetName().Name, _
                "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        Dim objAccess As Object
        Dim arrPDFFiles() As String
        Dim nIndex As Short
        Dim lPID As Integer
        Dim strTempReportFile As String
        Dim regKey As Microsoft.Win32.RegistryKey

        Try
            objAccess = CreateObject("Access.Application")

            ' Same version choice as the first overload: above 5 the printer name comes from
            ' PrinterName.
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
                objAccess.Printer = objAccess.Printers(strPDFWriter)
            End If

            If m_AccVer > 8 Then
                objAccess.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                objAccess.OpenCurrentDatabase(strDatabase)
            End If

            For nIndex = LBound(varReportNames) To UBound(varReportNames)
                System.Windows.Forms.Application.DoEvents()

                'We need to set unique temp file name, otherwise parallel calls to DLL are not possible
                strTempReportFile = TempFilePath & UniqueFileName() & ".pdf"

                ' Same registry step as the first overload, writing this report's temp path.
                If Val(AcrobatVersion()) < 6 Then
                    'create registry key for Acrobat setting
                    regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\" & _
                                "Adobe\\Acrobat PDFWriter", True)
                    regKey.SetValue("PDFFilename", strTempReportFile)
                    regKey.Close()
                    regKey = Nothing
                End If

                If File.Exists(strTempReportFile) Then Kill(strTempReportFile)

                If Val(AcrobatVersion()) > 5 Then
                    If Trim(strSaveWindowCaption) = "" Then strSaveWindowCaption = "save pdf file as"
                    'Fix for Windows 7 64 bit OS that doesn't allow 16 bit aplications
                    If File.Exists((m_strWinSysDir & "\pdfosend.exe")) Then
                        'Use Shell32 if we can find the EXE in the Window's System32 Directory (m_strWinSysDir)
                        lPID = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~" & strSaveWindowCaption & _
                            "~" & strTempReportFile & "~", AppWinStyle.Hide)
                    ElseIf File.Exists((m_strAppPath & "\pdfosend.exe")) Then
                        'Use Shell32 if we can find the EXE in the the Root directory (m_strAppPath)
                        lPID = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~" & strSaveWindowCaption & _
                            "~" & strTempReportFile & "~", AppWinStyle.Hide)
                    Else
                        Err.Raise(APP_ERROR, Nothing, PDFSEND_MSG)
                    End If
                End If

                ' Positional arguments are report name, view 0 (print), filter name, where
                ' condition, and, above 9, window mode 1 (hidden).
                If m_AccVer > 9 Then
                    objAccess.DoCmd.OpenReport(varReportNames(nIndex), 0, _
                        varFilters(nIndex), varWhereConditions(nIndex), 1)
                Else
                    objAccess.DoCmd.OpenReport(varReportNames(nIndex), 0, _
                        varFilters(nIndex), varWhereConditions(nIndex))
                End If

                objAccess.DoCmd.Close(3, varReportNames(nIndex), 2)

                If Val(AcrobatVersion()) > 5 Then
                    WaitForFileCreation(strTempReportFile)

                    If blnCloseAcrobat Then
                        CloseAcrobat()
                    End If
                End If

                ' Temp paths share the report indices, keeping merge order.
                ReDim Preserve arrPDFFiles(nIndex)
                arrPDFFiles(nIndex) = strTempReportFile
            Next nIndex

            objAccess.CloseCurrentDatabase
            objAccess.Quit()
            Marshal.ReleaseComObject(objAccess)
            objAccess = Nothing

            If File.Exists(strPDFFile) Then Kill(strPDFFile)
            ' Merge runs only after every report has printed and Access has quit.
            CreatePDFfromMultiPDF(strPDFFile, arrPDFFiles)

            'clena temp PDF files
            For nIndex = LBound(arrPDFFiles) To UBound(arrPDFFiles)
                Kill(arrPDFFiles(nIndex))
            Next nIndex

        Catch ex As System.Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            ' Restores the default printer even when a report fails.
            If m_AccVer < 10 Then SetDefPrinter(m_strDefPrinter)

            If Not objAccess Is Nothing Then
                objAccess.CloseCurrentDatabase
                objAccess.Quit()
                Marshal.ReleaseComObject(objAccess)
                objAccess = Nothing
            End If
        End Try

    End Sub
#End Region

#End Region

End Class
