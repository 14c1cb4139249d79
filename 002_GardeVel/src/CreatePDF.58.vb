' Prints a list of reports from a desktop database, one PostScript file per report, and merges the
' files into a single PDF. Both overloads follow the same path: they start the database program by
' automation, choose the printer, open the database, and for each report launch the hidden
' pdfosend.exe helper with a save caption and target path before opening the report to print. They
' then wait, collect the paths, quit the database program and pass the list to
' CreatePDFfromMultiPS. The methods read m_AccVer, m_strDefPrinter, m_strAppPath and
' m_strWinSysDir but never assign them, so these must be set before either overload runs.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class CreatePDF
	
	''' <summary>
	''' Error number given to Err.Raise both for a missing database and for a missing helper
	''' executable.
	''' </summary>
	
	''' <summary>
	''' Overload without job options; security is the only merge setting passed on.
	''' </summary>
	Public Sub G_CreatePDFfromMultiAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal varReportNames As System.Array, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String, ByVal strPassword As String, ByVal strSaveWindowCaption As String)
		
		If Not File.Exists(strDatabase) Then 
			Err.Raise(APP_ERROR,  System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strDatabase & " does not exist.")
			Exit Sub
		End If 
		
		Dim objMsAccess As Object
		Dim intShellID As Integer
		Dim strFile As String
		Dim i As Short
		' Filled by ReDim Preserve from index 0, so each path sits in the same order as its report
		' name.
		Dim varPostscriptFiles() As String
		
		Try
			objMsAccess = CreateObject("Access.Application")

            If Trim(strPrinter) = "" Then
                strPrinter = PRINT_DRIVER
            End If

            ' For example, version 9 changes the default printer for the whole system until
            ' Finally, while version 11 changes only this Access session's printer.
            If (m_AccVer < 10) Then
                SetDefPrinter(strPrinter)
            Else
                objMsAccess.Printer = objMsAccess.Printers(strPrinter)
            End If

            If (m_AccVer > 9) Then
                objMsAccess.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                objMsAccess.OpenCurrentDatabase(strDatabase)
            End If

			' LBound and UBound let callers pass arrays with any lower bound.
			For i = LBound(varReportNames) To UBound(varReportNames)
				System.Windows.Forms.Application.DoEvents()
                ' Val reads the leading number, so "8.0" gives 8 and writes to m_strDistillerPath,
                ' while "7.0" or non-numeric text gives 7 or 0 and writes to TempFilePath.
                If (Val(AcrobatVersion()) > 7) Then
                    strFile = m_strDistillerPath & UniqueFileName() & ".ps"
                Else
                    strFile = TempFilePath & UniqueFileName() & ".ps"
                End If
				' Removing a leftover file means anything found at this path afterwards comes from
				' this report's print job.
				If File.Exists(strFile) Then Kill(strFile)
				' Once defaulted, the caption stays "print to file" for the remaining reports.
				If Trim(strSaveWindowCaption) = "" Then strSaveWindowCaption = "print to file"
				' Shell returns at once, so the helper is already running when the report prints;
				' its arguments are tilde-separated: caption, then target path.
				If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
					intShellID = Shell(m_strWinSysDir & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strFile & "~", AppWinStyle.Hide)
				ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then 
					intShellID = Shell(m_strAppPath & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strFile & "~", AppWinStyle.Hide)
				Else
					Err.Raise(APP_ERROR,  , PDFSEND_MSG)
				End If
                ' View 0 is acViewNormal, which prints at once; WindowMode 1 is acHidden.
                If (m_AccVer > 9) Then
                    objMsAccess.DoCmd.OpenReport(varReportNames(i), View:=0, WindowMode:=1)
                Else
                    objMsAccess.DoCmd.OpenReport(varReportNames(i), View:=0)
                End If
				' Closes the report (object type 3, acReport) without saving (2, acSaveNo).
				objMsAccess.DoCmd.Close(3, varReportNames(i), 2)

				' Called synchronously, so the next report and helper aren't started until this
				' returns.
				WaitForFileCreation(strFile)

				ReDim Preserve varPostscriptFiles(i - LBound(varReportNames))
				varPostscriptFiles(i - LBound(varReportNames)) = strFile
			Next i
			
            ' Quitting here and setting the reference to Nothing makes Finally skip the second
            ' quit on success.
            objMsAccess.CloseCurrentDatabase()
            objMsAccess.Quit()
            Marshal.ReleaseComObject(objMsAccess)
            objMsAccess = Nothing

            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            CreatePDFfromMultiPS(strPDFFile, varPostscriptFiles, blnApplySecurity)
			
			' Reached only after the merge returns, so the PostScript files remain if any earlier
			' step throws.
			For i = LBound(varPostscriptFiles) To UBound(varPostscriptFiles)
				Kill(varPostscriptFiles(i))
			Next i
			
		Catch excCreatePDF As System.Exception
			' The message is the full text of the original exception, which is kept as the inner
			' exception.
			Throw New System.Exception(excCreatePDF.ToString(), excCreatePDF)
		Finally
            ' Runs on success and on failure, undoing the default-printer change made for older
            ' versions.
            If (m_AccVer < 10) Then
                Call SetDefPrinter(m_strDefPrinter)
            End If
            ' WE MUST quit otherwise MSAccess process still runs even after Access window is closed.
            If Not objMsAccess Is Nothing Then
                ' Reached only when an exception occurred before the normal shutdown.
                objMsAccess.CloseCurrentDatabase()
                objMsAccess.Quit()

                Marshal.ReleaseComObject(objMsAccess)
                objMsAccess = Nothing
            End If
		End Try
	End Sub

    ''' <summary>
    ''' Same flow as the first overload, adding spooling and a job options file for the merge.
    ''' </summary>
    Public Sub G_CreatePDFfromMultiAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal varReportNames As System.Array, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String, ByVal strPassword As String, ByVal strSaveWindowCaption As String, ByVal blnSpoolJobs As Boolean, _
                                          ByVal strJobOptionsFile As String)

        If Not File.Exists(strDatabase) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        Dim objMsAccess As Object
        Dim intShellID As Integer
        Dim strFile As String
        Dim i As Short
        Dim varPostscriptFiles() As String

        Try
            objMsAccess = CreateObject("Access.Application")

            If Trim(strPrinter) = "" Then
                strPrinter = PRINT_DRIVER
            End If

            ' Same version split as above: below 10 changes the system default printer.
            If (m_AccVer < 10) Then
                SetDefPrinter(strPrinter)
            Else
                objMsAccess.Printer = objMsAccess.Printers(strPrinter)
            End If

            If (m_AccVer > 9) Then
                objMsAccess.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                objMsAccess.OpenCurrentDatabase(strDatabase)
            End If

            For i = LBound(varReportNames) To UBound(varReportNames)
                System.Windows.Forms.Application.DoEvents()
                ' Same threshold: a version above 7 selects m_strDistillerPath.
                If (Val(AcrobatVersion()) > 7) Then
                    strFile = m_strDistillerPath & UniqueFileName() & ".ps"
                Else
                    strFile = TempFilePath & UniqueFileName() & ".ps"
                End If
                If File.Exists(strFile) Then Kill(strFile)
                If Trim(strSaveWindowCaption) = "" Then strSaveWindowCaption = "print to file"
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    intShellID = Shell(m_strWinSysDir & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strFile & "~", AppWinStyle.Hide)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    intShellID = Shell(m_strAppPath & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strFile & "~", AppWinStyle.Hide)
                Else
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If
                If (m_AccVer > 9) Then
                    objMsAccess.DoCmd.OpenReport(varReportNames(i), View:=0, WindowMode:=1)
                Else
                    objMsAccess.DoCmd.OpenReport(varReportNames(i), View:=0)
                End If
                objMsAccess.DoCmd.Close(3, varReportNames(i), 2)

                ' Blocks before the path is recorded, keeping the reports strictly one at a time.
                WaitForFileCreation(strFile)

                ReDim Preserve varPostscriptFiles(i - LBound(varReportNames))
                varPostscriptFiles(i - LBound(varReportNames)) = strFile
            Next i

            objMsAccess.CloseCurrentDatabase()
            objMsAccess.Quit()
            Marshal.ReleaseComObject(objMsAccess)
            objMsAccess = Nothing

            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            ' Six-argument merge call, with an empty string in third position and the job options
            ' file and spooling flag added.
            CreatePDFfromMultiPS(strPDFFile, varPostscriptFiles, "", blnApplySecurity, strJobOptionsFile, blnSpoolJobs)

            For i = LBound(varPostscriptFiles) To UBound(varPostscriptFiles)
                Kill(varPostscriptFiles(i))
            Next i

        Catch excCreatePDF As System.Exception
            Throw New System.Exception(excCreatePDF.ToString(), excCreatePDF)
        Finally
            ' Restores the default printer only where this call changed it.
            If (m_AccVer < 10) Then
                Call SetDefPrinter(m_strDefPrinter)
            End If
            ' WE MUST quit otherwise MSAccess process still runs even after Access window is closed.
            If Not objMsAccess Is Nothing Then
                objMsAccess.CloseCurrentDatabase()
                objMsAccess.Quit()

                Marshal.ReleaseComObject(objMsAccess)
                objMsAccess = Nothing
            End If
        End Try
    End Sub
End Class
