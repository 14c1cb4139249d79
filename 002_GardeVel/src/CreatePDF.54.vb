' Prints one named report from a database file to a PDF printer and chooses its route by two
' version numbers: the Access version in m_AccVer and the Acrobat version text returned by
' AcrobatVersion. The three overloads share one sequence. Each checks that the database exists,
' starts Access through late-bound COM, picks and selects the printer and opens the database. It
' then prepares the output path, through the registry for older Acrobat or a helper process for
' newer, prints, closes the report and, on the helper route, waits. Each Finally block restores
' m_strDefPrinter as the system default when Access is older than 10, then shuts Access down. The
' overloads differ only in whether a where condition and a printer name are passed.
Imports Microsoft.Win32
Imports System.IO
Imports ADODB
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Reflection


Partial Public NotInheritable Class CreatePDF

#Region "Variables Declaration"

    ''' <summary>
    ''' Error number used by both checks in this class that raise their own errors: the missing
    ''' database and the missing helper.
    ''' </summary>

#End Region

#Region "CreatePDFfromAccessReport Overloads"

    ''' <summary>
    ''' Prints strReportName from strDatabase with strFilter and an empty where condition, writing
    ''' to strPDFFile; strPassword is only used when m_AccVer is 10 or more.
    ''' </summary>
    Public Sub CreatePDFfromAccessReport(ByVal strPDFFile As String, _
                                         ByVal strDatabase As String, _
                                         ByVal strReportName As String, _
                                         ByVal strPassword As String, _
                                         ByVal strFilter As String)

        ' Raised before the Try, so this error reaches the caller unwrapped, unlike errors raised
        ' inside the Try.
        If System.IO.File.Exists(strDatabase) = False Then
            Err.Raise(APP_ERROR, _
                      Assembly.GetExecutingAssembly.GetName.Name.ToString, _
                      "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        Dim oAppAccess As Object

        Dim sPrinterName As String

        Try

            ' Late binding means members and argument counts are resolved only when each call
            ' runs. If creation fails, oAppAccess stays Nothing and the Finally block skips the
            ' shutdown.
            oAppAccess = CreateObject("Access.Application")

            'Obtaining PDFWriterName
            If (Val(AcrobatVersion())) > 5 Then
                ' Val reads the leading number of the version text. For example, "7.0" gives 7 and
                ' uses PrinterName, "5.0" gives 5 and uses the fixed writer name, and an empty
                ' string gives 0.
                sPrinterName = PrinterName()
            Else
                sPrinterName = "Acrobat PDFWriter"
            End If

            ' Below 10 the system default printer itself is switched, which is why Finally
            ' restores m_strDefPrinter only in that case. Newer versions set the printer on the
            ' Access instance and leave the system default alone.
            If m_AccVer < 10 Then
                SetDefPrinter(sPrinterName)
            Else
                oAppAccess.Printer = oAppAccess.Printers(sPrinterName)
            End If

            'Open database in Access
            If m_AccVer > 9 Then
                ' Named arguments carry the password; the older call takes none, so strPassword is
                ' ignored when m_AccVer is below 10.
                oAppAccess.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                oAppAccess.OpenCurrentDatabase(strDatabase)
            End If

            'Modify the default PDF Writer Path in the registry entries
            If (Val(AcrobatVersion())) < 6 Then
                Dim objRegKey As RegistryKey
                ' On the older Acrobat route the output path is set through this per-user registry
                ' value, so it has to be written before the report prints.
                objRegKey = Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                objRegKey.SetValue("PDFFilename", strPDFFile)
                objRegKey.Close()
                objRegKey = Nothing
            End If

            'Kill Existing PDF File
            If System.IO.File.Exists(strPDFFile) = True Then
                ' Clears earlier output so that a file at strPDFFile after printing comes from
                ' this run. A locked file makes Kill fail, and the Catch below wraps that error.
                Kill(strPDFFile)
            End If

            If (Val(AcrobatVersion())) > 5 Then
                Dim PID As Integer
                'Send command to "Save PDF File As" dialog boxes.
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    ' Started hidden and before OpenReport, because the save dialog appears during
                    ' printing and the helper must already be running to answer it. Its
                    ' tilde-separated arguments are the dialog title twice, then the target path.
                    PID = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & "~", AppWinStyle.Hide)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    PID = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & "~", AppWinStyle.Hide)
                Else
                    ' Reached when neither directory holds the helper. The error is caught below
                    ' and rethrown wrapped, before anything has been printed.
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If
            End If

            'Print

            If m_AccVer > 9 Then
                ' Only Access 10 and later get the fifth argument; the report name, filter and
                ' empty where condition are the same in both calls.
                oAppAccess.DoCmd.OpenReport(strReportName, 0, strFilter, "", 1)
            Else
                oAppAccess.DoCmd.OpenReport(strReportName, 0, strFilter, "")
            End If

            ' Closes the report by name after printing, before the wait and the shutdown in
            ' Finally.
            oAppAccess.DoCmd.Close(3, strReportName, 2)

            If (Val(AcrobatVersion())) > 5 Then
                ' Only the helper route waits here; on the registry route the method goes straight
                ' to Finally once the report has been sent.
                WaitForFileCreation(strPDFFile)
            End If

        Catch ex As Exception
            ' Any failure inside the Try, including the helper error raised above, reaches the
            ' caller as a plain Exception. Its message is the original's full text, stack trace
            ' included, and its InnerException is the original.
            Throw New Exception(ex.ToString, ex)
        Finally
            'Restore Printer to default
            If m_AccVer < 10 Then
                ' Undoes the SetDefPrinter switch above. It also runs when the failure came before
                ' that switch, so the default is set to m_strDefPrinter in either case.
                SetDefPrinter(m_strDefPrinter)
            End If
            ' The database is closed and Access quit before the COM reference is released, so the
            ' automation instance is told to exit before this code drops its handle.
            If Not oAppAccess Is Nothing Then
                oAppAccess.CloseCurrentDatabase()
                oAppAccess.Quit()
                Marshal.ReleaseComObject(oAppAccess)
                oAppAccess = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same sequence as the first overload, with strWhereCondition passed to OpenReport in place of
    ''' the empty string.
    ''' </summary>
    Public Sub CreatePDFfromAccessReport(ByVal strPDFFile As String, _
                                        ByVal strDatabase As String, _
                                        ByVal strReportName As String, _
                                        ByVal strPassword As String, _
                                        ByVal strFilter As String, _
                                        ByVal strWhereCondition As String)
        If System.IO.File.Exists(strDatabase) = False Then
            Err.Raise(APP_ERROR, _
                      Assembly.GetExecutingAssembly.GetName.Name.ToString, _
                      "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        Dim oAppAccess As Object

        Dim sPrinterName As String

        Try

            oAppAccess = CreateObject("Access.Application")

            'Obtaining PDFWriterName
            If (Val(AcrobatVersion())) > 5 Then
                sPrinterName = PrinterName()
            Else
                sPrinterName = "Acrobat PDFWriter"
            End If

            If m_AccVer < 10 Then
                SetDefPrinter(sPrinterName)
            Else
                oAppAccess.Printer = oAppAccess.Printers(sPrinterName)
            End If

            'Open database in Access
            If m_AccVer > 9 Then
                oAppAccess.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                oAppAccess.OpenCurrentDatabase(strDatabase)
            End If

            'Modify the default PDF Writer Path in the registry entries
            If (Val(AcrobatVersion())) < 6 Then
                Dim objRegKey As RegistryKey
                objRegKey = Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                objRegKey.SetValue("PDFFilename", strPDFFile)
                objRegKey.Close()
                objRegKey = Nothing
            End If

            'Kill Existing PDF File
            If System.IO.File.Exists(strPDFFile) = True Then
                Kill(strPDFFile)
            End If

            If (Val(AcrobatVersion())) > 5 Then
                Dim PID As Integer
                'Send command to "Save PDF File As" dialog boxes.
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    PID = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & "~", AppWinStyle.Hide)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    PID = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & "~", AppWinStyle.Hide)
                Else
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If
            End If

            'Print

            If m_AccVer > 9 Then
                ' strWhereCondition takes the position the first overload fills with an empty
                ' string; the filter stays in the position before it.
                oAppAccess.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition, 1)
            Else
                oAppAccess.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition)
            End If


            oAppAccess.DoCmd.Close(3, strReportName, 2)

            If (Val(AcrobatVersion())) > 5 Then
                WaitForFileCreation(strPDFFile)
            End If

        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            'Restore Printer to default
            If m_AccVer < 10 Then
                SetDefPrinter(m_strDefPrinter)
            End If
            If Not oAppAccess Is Nothing Then
                oAppAccess.CloseCurrentDatabase()
                oAppAccess.Quit()
                Marshal.ReleaseComObject(oAppAccess)
                oAppAccess = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same sequence again, but the caller names the printer. strPDFWriter counts only when the
    ''' Acrobat version is 5 or lower; newer versions replace it with PrinterName.
    ''' </summary>
    Public Sub CreatePDFfromAccessReport(ByVal strPDFFile As String, _
                                       ByVal strDatabase As String, _
                                       ByVal strReportName As String, _
                                       ByVal strPassword As String, _
                                       ByVal strFilter As String, _
                                       ByVal strWhereCondition As String, _
                                       ByVal strPDFWriter As String)

        If System.IO.File.Exists(strDatabase) = False Then
            Err.Raise(APP_ERROR, _
                      Assembly.GetExecutingAssembly.GetName.Name.ToString, _
                      "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        Dim oAppAccess As Object

        Try

            oAppAccess = CreateObject("Access.Application")

            'Obtaining PDFWriterName
            If (Val(AcrobatVersion())) > 5 Then
                ' Because strPDFWriter is ByVal, overwriting it here leaves the caller's variable
                ' unchanged.
                strPDFWriter = PrinterName()
            Else
                ' Blank or whitespace-only names such as "  " fall back to the fixed writer name;
                ' Trim of Nothing returns an empty string, so Nothing falls back too.
                If Trim(strPDFWriter) = "" Then
                    strPDFWriter = "Acrobat PDFWriter"
                End If
            End If

            If m_AccVer < 10 Then
                SetDefPrinter(strPDFWriter)
            Else
                oAppAccess.Printer = oAppAccess.Printers(strPDFWriter)
            End If

            'Open database in Access
            If m_AccVer > 9 Then
                oAppAccess.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                oAppAccess.OpenCurrentDatabase(strDatabase)
            End If

            'Modify the default PDF Writer Path in the registry entries
            If (Val(AcrobatVersion())) < 6 Then
                Dim objRegKey As RegistryKey
                objRegKey = Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                objRegKey.SetValue("PDFFilename", strPDFFile)
                objRegKey.Close()
                objRegKey = Nothing
            End If

            'Kill Existing PDF File
            If System.IO.File.Exists(strPDFFile) = True Then
                Kill(strPDFFile)
            End If

            If (Val(AcrobatVersion())) > 5 Then
                Dim PID As Integer
                'Send command to "Save PDF File As" dialog boxes.
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    PID = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & "~", AppWinStyle.Hide)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    PID = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & "~", AppWinStyle.Hide)
                Else
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If
            End If

            'Print

            If m_AccVer > 9 Then
                oAppAccess.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition, 1)
            Else
                oAppAccess.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition)
            End If


            oAppAccess.DoCmd.Close(3, strReportName, 2)

            If (Val(AcrobatVersion())) > 5 Then
                WaitForFileCreation(strPDFFile)
            End If

        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            'Restore Printer to default
            If m_AccVer < 10 Then
                SetDefPrinter(m_strDefPrinter)
            End If
            If Not oAppAccess Is Nothing Then
                oAppAccess.CloseCurrentDatabase()
                oAppAccess.Quit()
                Marshal.ReleaseComObject(oAppAccess)
                oAppAccess = Nothing
            End If
        End Try

    End Sub
#End Region

End Class
