' Prints a stored Access report to a temporary PostScript file and converts that file to a PDF.
' Each overload checks that the database exists, starts Access through late-bound COM, selects a
' printer, opens the database and starts pdfosend.exe hidden with tilde-separated arguments ending
' in the .ps path. It then prints and closes the report, waits for the .ps file and passes it to
' BuildPDF. The shared field m_AccVer decides whether the Windows default printer is swapped and
' later restored, or only the Access instance's printer is set.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Error number raised with Err.Raise when the database or pdfosend.exe is missing.
    ''' </summary>

    ''' <summary>
    ''' A missing database raises an error before Access starts; any later failure is rethrown as a
    ''' new Exception whose message is the original's full text, with the original kept as its inner
    ''' exception.
    ''' </summary>
    Public Sub G_CreatePDFfromAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal strReportName As String, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String, ByVal strPassword As String, ByVal strFilter As String, ByVal strWhereCondition As String)

        Dim objAC As Object
        Dim strPSFile As String
        Dim i As Integer

        'the strPrinter is a printer name if printer has been turned on and configured already

        If Not File.Exists(strDatabase) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strDatabase & _
                " does not exist.")
            Exit Sub
        End If

        Try
            ' Late binding on Object is why the file uses Option Strict Off.
            objAC = CreateObject("Access.Application")

            'If passing empty printer name, uses the print driver provided in code
            If Trim(strPrinter) = vbNullString Then
                strPrinter = PRINT_DRIVER
            End If

            ' Below version 10 the report goes to the Windows default printer, so that printer is
            ' changed here and put back in Finally; from 10 on, only this Access instance's
            ' Printer is set.
            If m_AccVer < 10 Then
                SetDefPrinter(strPrinter)
            Else
                objAC.Printer = objAC.Printers(strPrinter)
            End If

            If m_AccVer > 9 Then
                objAC.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                objAC.OpenCurrentDatabase(strDatabase)
            End If

            'Build temp file name
            strPSFile = TempFilePath()
            strPSFile = strPSFile & UniqueFileName() & ".ps"

            'Make sure temp file does not exit.
            If File.Exists(strPSFile) Then
                ' Deleting a leftover file of the same name keeps an old file from being taken as
                ' this run's output.
                Kill(strPSFile)
            End If

            'Redirect the report output to a file.
            'its already a printer, so we start it as a Print Job
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                ' The helper starts before the report prints. If neither folder has it, Err.Raise
                ' jumps to Catch, and Finally still quits Access.
                i = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & strPSFile & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                i = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & strPSFile & "~", AppWinStyle.Hide)
            Else
                'file not found, raise error
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            If m_AccVer > 9 Then
                ' View 0 prints the report directly; the added window-mode argument 1 opens it
                ' hidden and is passed only to newer versions.
                objAC.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition, 1)
            Else
                objAC.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition)
            End If

            'close the report
            objAC.DoCmd.Close(3, strReportName, 2)

            'Wait for the PS file creation.
            WaitForFileCreation(strPSFile)

            'Make sure PDF file does not exist.  Kill if it does.
            If File.Exists(strPDFFile) Then
                ' Deleting the old PDF means BuildPDF always writes a new file.
                Kill(strPDFFile)
            End If

            'Build PDF to the specified folder.
            BuildPDF(strPSFile, strPDFFile, "", blnApplySecurity, False, False)
        Catch ex As Exception
            'Raise the exception to the calling procedure
            Throw New Exception(ex.ToString, ex)
        Finally
            'Restore the default printer back to what it was.
            If m_AccVer < 10 Then
                SetDefPrinter(m_strDefPrinter)
            End If

            If Not objAC Is Nothing Then
                ' Closing and quitting before releasing the COM reference keeps the Access process
                ' from staying open after each call.
                objAC.CloseCurrentDatabase()
                objAC.Quit()
                Marshal.ReleaseComObject(objAC)
                objAC = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same as the first overload, except that strSaveWindowCaption becomes pdfosend.exe's second
    ''' tilde-separated argument.
    ''' </summary>
    Public Sub G_CreatePDFfromAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal strReportName As String, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String, ByVal strPassword As String, ByVal strFilter As String, ByVal strWhereCondition As String, ByVal strSaveWindowCaption As String)

        Dim objAC As Object
        Dim strPSFile As String
        Dim i As Integer

        'the strPrinter is a printer name if printer has been turned on and configured already

        If Not File.Exists(strDatabase) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strDatabase & _
                " does not exist.")
            Exit Sub
        End If

        Try
            objAC = CreateObject("Access.Application")

            'If passing empty printer name, uses the print driver provided in code
            If Trim(strPrinter) = vbNullString Then
                strPrinter = PRINT_DRIVER
            End If

            If m_AccVer < 10 Then
                SetDefPrinter(strPrinter)
            Else
                objAC.Printer = objAC.Printers(strPrinter)
            End If

            If m_AccVer > 9 Then
                objAC.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                objAC.OpenCurrentDatabase(strDatabase)
            End If

            'Build temp file name
            strPSFile = TempFilePath()
            strPSFile = strPSFile & UniqueFileName() & ".ps"

            'Make sure temp file does not exit.
            If File.Exists(strPSFile) Then
                Kill(strPSFile)
            End If

            ' A blank caption falls back to "print to file", so passing "" gives the same command
            ' line as the first overload.
            If Trim(strSaveWindowCaption) = vbNullString Then
                strSaveWindowCaption = "print to file"
            End If

            'Redirect the report output to a file.
            'its already a printer, so we start it as a Print Job
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                i = Shell(m_strWinSysDir & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strPSFile & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                i = Shell(m_strAppPath & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strPSFile & "~", AppWinStyle.Hide)
            Else
                'file not found, raise error
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            If m_AccVer > 9 Then
                objAC.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition, 1)
            Else
                objAC.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition)
            End If

            'close the report
            objAC.DoCmd.Close(3, strReportName, 2)

            'Wait for the PS file creation.
            WaitForFileCreation(strPSFile)

            'Make sure PDF file does not exist.  Kill if it does.
            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            'Build PDF to the specified folder.
            BuildPDF(strPSFile, strPDFFile, "", blnApplySecurity, False, False)
        Catch ex As Exception
            'Raise the exception to the calling procedure
            Throw New Exception(ex.ToString, ex)
        Finally
            'Restore the default printer back to what it was.
            If m_AccVer < 10 Then
                SetDefPrinter(m_strDefPrinter)
            End If

            If Not objAC Is Nothing Then
                ' This runs on both success and failure, so every Access instance that was started
                ' is shut down.
                objAC.CloseCurrentDatabase()
                objAC.Quit()
                Marshal.ReleaseComObject(objAC)
                objAC = Nothing
            End If
        End Try
    End Sub

End Class
