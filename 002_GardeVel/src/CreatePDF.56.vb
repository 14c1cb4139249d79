' Prints each named report of a desktop database through Access automation to its own PostScript
' file, merges those files into one PDF with CreatePDFfromMultiPS, and then deletes them. Each
' overload starts one Access instance and points it at the PostScript printer, by Access version.
' For each report it picks a file path, starts the pdfosend.exe helper hidden with that path,
' prints the report and waits for the file before recording the path. The two overloads do the
' same work, except that the second passes a security flag on to the merge.
Imports Microsoft.Win32
Imports System.IO
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports System.Management
Imports ADODB
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Drawing.Printing


Partial Public NotInheritable Class CreatePDF

#Region "Class Level Constants"

    ''' <summary>
    ''' Error number passed to Err.Raise for the missing-database and missing-helper cases.
    ''' </summary>

#End Region

#Region "Class Level Variables"

#End Region

#Region "G_CreatePDFfromMultiAccessReport Method"

    '**************************************************************
    '* G_CreatePDFfromMultiAccessReport
    '* Purpose: This function will create pdf form multiple or 
    '*               one access report.
    '* Inputs:  strPDFFile: The output file
    '*             strDatabase: The access database
    '*             varReportNames: String Array of all the Access Reports that will be
    '*                                  Combine into one pdf file.
    '* Output:  No Function Output. Error Message will be return
    '*            during an error.
    '**************************************************************
    Public Sub G_CreatePDFfromMultiAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal varReportNames As System.Array)
        Const ACCESS_SCRIPT As String = "Access.Application"

        ' Checked before Access starts, so a bad path raises an error without creating a COM
        ' instance.
        If Not System.IO.File.Exists(strDatabase) Then
            Err.Raise(APP_ERROR, _
                      System.Reflection.Assembly.GetExecutingAssembly.GetName.Name(), _
                      "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        Dim strTempPSFile As String
        Dim intResult As Integer
        Dim intCtr As Short
        Dim objAccApp As Object = Nothing
        Dim varPSFile() As String
        Try

            objAccApp = CreateObject(ACCESS_SCRIPT)

            ' Older versions get the printer from the Windows default, so it is changed here and
            ' restored in Finally.
            If m_AccVer < 10 Then
                SetDefPrinter(PRINT_DRIVER)
            Else
                objAccApp.Printer = objAccApp.Printers(PRINT_DRIVER)
            End If

            objAccApp.OpenCurrentDatabase(filepath:=strDatabase)
            ' The counter is a Short, which limits report indexes to 32767.
            For intCtr = LBound(varReportNames) To UBound(varReportNames)
                ' Lets the calling form handle pending messages between reports.
                System.Windows.Forms.Application.DoEvents()

                ' Val reads only the leading number: "8.1" gives 8.1 and picks the distiller path,
                ' "7.0" gives 7 and picks the temp path, and an empty string gives 0.
                If Val(AcrobatVersion()) > 7 Then
                    strTempPSFile = m_strDistillerPath
                Else
                    strTempPSFile = TempFilePath
                End If

                ' A fresh unique name for each report keeps the PostScript files of one run from
                ' overwriting each other.
                strTempPSFile = strTempPSFile & UniqueFileName() & ".ps"
                If System.IO.File.Exists(strTempPSFile) Then Kill(strTempPSFile)
                ' The system folder is searched before the application folder, and if neither has
                ' the helper the raised error goes to the Catch below.
                If System.IO.File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    ' Shell returns at once with a process ID, so the helper starts before the
                    ' report is printed.
                    intResult = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & strTempPSFile & "~", AppWinStyle.Hide)
                ElseIf System.IO.File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    intResult = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & strTempPSFile & "~", AppWinStyle.Hide)
                Else
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If

                If m_AccVer > 9 Then
                    ' View 0 sends the report straight to the printer, and WindowMode 1 keeps it
                    ' hidden.
                    objAccApp.DoCmd.OpenReport(varReportNames(intCtr), View:=0, WindowMode:=1)
                Else
                    objAccApp.DoCmd.OpenReport(varReportNames(intCtr), View:=0)
                End If
                ' Closes the report (object type 3) without saving changes (2).
                objAccApp.DoCmd.Close(3, varReportNames(intCtr), 2)

                ' Called only after the print command, so the next report starts once this file
                ' exists.
                WaitForFileCreation(strTempPSFile)
                ' Grows the array to the current index, so each PostScript path sits at the same
                ' index as its report.
                ReDim Preserve varPSFile(intCtr)
                varPSFile(intCtr) = strTempPSFile
            Next

            ' Close the database and quit
            objAccApp.CloseCurrentDatabase()
            objAccApp.Quit()
            ' Setting the reference to Nothing afterwards stops Finally from quitting Access a
            ' second time after a normal run.
            Marshal.ReleaseComObject(objAccApp)
            objAccApp = Nothing

            ' Removes any earlier output at the target path before the merge writes it.
            If System.IO.File.Exists(strPDFFile) Then Kill(strPDFFile)

            CreatePDFfromMultiPS(strPDFFile, varPSFile)

            ' Temporary files are deleted only once the merge returns, so an exception leaves them
            ' on disk.
            For intCtr = LBound(varPSFile) To UBound(varPSFile)
                Kill(varPSFile(intCtr))
            Next
        Catch excError As Exception
            ' The new message holds the inner exception's full ToString text, stack trace
            ' included.
            Throw New Exception(excError.ToString, excError)
        Finally
            ' Runs on success and failure alike, so the Windows default printer is restored even
            ' when printing fails.
            If m_AccVer < 10 Then
                SetDefPrinter(m_strDefPrinter)
            End If
            ' Still set only when an error came before the normal shutdown, so Access is closed
            ' and released here instead.
            If Not objAccApp Is Nothing Then
                objAccApp.CloseCurrentDatabase()
                objAccApp.Quit()
                Marshal.ReleaseComObject(objAccApp)
                objAccApp = Nothing
            End If
        End Try
    End Sub

    '**************************************************************
    '* G_CreatePDFfromMultiAccessReport
    '* Purpose: This function will create pdf form multiple or 
    '*               one access report.
    '* Inputs:  strPDFFile: The output file
    '*             strDatabase: The access database
    '*             varReportNames: String Array of all the Access Reports that wiull be
    '*                                  Combine into one pdf file.
    '*             blnApplySecutiy: Set the password if true.
    '* Output:  No Function Output. Error Message will be return
    '*            during an error.
    '**************************************************************
    Public Sub G_CreatePDFfromMultiAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal varReportNames As System.Array, ByVal blnApplySecurity As Boolean)
        Const ACCESS_SCRIPT As String = "Access.Application"

        If Not System.IO.File.Exists(strDatabase) Then
            Err.Raise(APP_ERROR, _
                      System.Reflection.Assembly.GetExecutingAssembly.GetName.Name(), _
                      "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        Dim strTempPSFile As String
        Dim intResult As Integer
        Dim intCtr As Short
        Dim objAccApp As Object = Nothing
        Dim varPSFile() As String
        Try

            ' Same steps as the first overload: only the call to CreatePDFfromMultiPS below is
            ' different.
            objAccApp = CreateObject(ACCESS_SCRIPT)

            If m_AccVer < 10 Then
                SetDefPrinter(PRINT_DRIVER)
            Else
                objAccApp.Printer = objAccApp.Printers(PRINT_DRIVER)
            End If

            objAccApp.OpenCurrentDatabase(filepath:=strDatabase)
            For intCtr = LBound(varReportNames) To UBound(varReportNames)
                System.Windows.Forms.Application.DoEvents()

                If Val(AcrobatVersion()) > 7 Then
                    strTempPSFile = m_strDistillerPath
                Else
                    strTempPSFile = TempFilePath
                End If

                strTempPSFile = strTempPSFile & UniqueFileName() & ".ps"
                If System.IO.File.Exists(strTempPSFile) Then Kill(strTempPSFile)
                If System.IO.File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    intResult = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & strTempPSFile & "~", AppWinStyle.Hide)
                ElseIf System.IO.File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    intResult = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & strTempPSFile & "~", AppWinStyle.Hide)
                Else
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If

                If m_AccVer > 9 Then
                    objAccApp.DoCmd.OpenReport(varReportNames(intCtr), View:=0, WindowMode:=1)
                Else
                    objAccApp.DoCmd.OpenReport(varReportNames(intCtr), View:=0)
                End If
                objAccApp.DoCmd.Close(3, varReportNames(intCtr), 2)

                ' Wait for this report's PostScript file before the next report starts.
                WaitForFileCreation(strTempPSFile)
                ReDim Preserve varPSFile(intCtr)
                varPSFile(intCtr) = strTempPSFile
            Next


            ' Close the database and quit
            objAccApp.CloseCurrentDatabase()
            objAccApp.Quit()
            Marshal.ReleaseComObject(objAccApp)
            objAccApp = Nothing

            If System.IO.File.Exists(strPDFFile) Then Kill(strPDFFile)

            ' The security flag is passed on to the merge; whether a password is applied is
            ' decided there.
            CreatePDFfromMultiPS(strPDFFile, varPSFile, blnApplySecurity)

            For intCtr = LBound(varPSFile) To UBound(varPSFile)
                Kill(varPSFile(intCtr))
            Next
        Catch excError As Exception
            Throw New Exception(excError.ToString, excError)
        Finally
            ' Same cleanup as the first overload: the printer is restored for older versions, and
            ' Access is released if it was left open.
            If m_AccVer < 10 Then
                SetDefPrinter(m_strDefPrinter)
            End If
            If Not objAccApp Is Nothing Then
                objAccApp.CloseCurrentDatabase()
                objAccApp.Quit()
                Marshal.ReleaseComObject(objAccApp)
                objAccApp = Nothing
            End If
        End Try
    End Sub

#End Region

End Class
