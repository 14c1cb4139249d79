' Three overloads of G_CreatePDFfromAccessReport drive Access through late-bound COM, and all of
' them follow the same fixed sequence. Each call checks the database file, starts Access, selects
' the printer, opens the database and builds a unique .ps path. It then launches pdfosend.exe with
' that path, prints and closes the report, and passes the path to WaitForFileCreation and then to
' BuildPDF. The value in m_AccVer decides whether the Windows default printer is swapped or the
' Access Printer property is set, and which optional arguments are passed. The overloads differ
' only in adding a database password and a report filter name.
Imports System.IO
Imports ADODB
Imports System.Reflection
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Windows.Forms

Partial Public NotInheritable Class CreatePDF

    '---- Module level variables to store application information for use
    '---- by different methods in this class.

	''---- This methods converts an Access reports to PDF.
	Public Sub G_CreatePDFfromAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal strReportName As String, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String)

		Dim objAccess As Object = Nothing
		Dim strPSFile As String
		Dim temp_int As Integer

		'-- Make sure Database exists
		If Not (File.Exists(strDatabase)) Then
			' This raise happens before the Try block, so Access is never started and the Finally
			' cleanup does not run.
			Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strDatabase & " does not exist.")
			Exit Sub
		End If

		Try
			objAccess = CreateObject("Access.Application")


			' Because of Trim, a name of only spaces also falls back to PRINT_DRIVER.
			If Trim(strPrinter) = "" Then
				strPrinter = PRINT_DRIVER
			End If


			If m_AccVer < 10 Then
				SetDefPrinter(strPrinter)
			Else
				' The printer is looked up by name, so an unknown name fails here and is rewrapped
				' by the Catch.
				objAccess.Printer = objAccess.Printers(strPrinter)
			End If

			
			objAccess.OpenCurrentDatabase(filepath:=strDatabase)


			strPSFile = TempFilePath
			' Example: TempFilePath "C:\Temp\" plus UniqueFileName "abc" gives "C:\Temp\abc.ps";
			' any leftover file with that name is deleted first.
			strPSFile = strPSFile & UniqueFileName() & ".ps"
			If File.Exists(strPSFile) Then Kill(strPSFile)

			If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
				' Shell starts pdfosend.exe hidden and does not wait for it; the arguments are
				' separated by tildes and end with the .ps path, and it is launched before the
				' report is opened.
				temp_int = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & strPSFile & "~", vbHide)
			ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
				temp_int = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & strPSFile & "~", vbHide)
			Else
				' With no copy in either folder, the run stops before any report is printed.
				Err.Raise(APP_ERROR, , PDFSEND_MSG)
			End If


			If m_AccVer > 9 Then
				' View 0 sends the report to the selected printer; the fifth argument 1 (hidden
				' window) is passed only when m_AccVer is above 9.
				objAccess.DoCmd.OpenReport(strReportName, 0, "", "", 1)
			Else
				objAccess.DoCmd.OpenReport(strReportName, 0, "", "")
			End If

			' Closes the report (object type 3) with save option 2, so nothing is saved back to
			' the database.
			objAccess.DoCmd.Close(3, strReportName, 2)

			' BuildPDF reads this same path, so the wait must come before it.
			WaitForFileCreation(strPSFile)

			If File.Exists(strPDFFile) Then Kill(strPDFFile)
			' Any existing PDF at the target is deleted first; the empty string and the two False
			' flags are the same in all overloads.
			BuildPDF(strPSFile, strPDFFile, "", blnApplySecurity, False, False)

		Catch ex As Exception
			' ex.ToString() copies the type, message and stack trace into the new message, and the
			' original stays as InnerException.
			Throw New Exception(ex.ToString(), ex)
		Finally
			' Restores the saved default printer even after a failure, pairing with the swap made
			' only below version 10.
			If m_AccVer < 10 Then
				SetDefPrinter(m_strDefPrinter)
			End If

			' Closes Access and releases the COM reference on every path after CreateObject
			' succeeded, including failures.
			If Not objAccess Is Nothing Then
				objAccess.CloseCurrentDatabase()
				objAccess.Quit()
				Marshal.ReleaseComObject(objAccess)
				objAccess = Nothing
			End If
		End Try

	End Sub

	''---- This methods converts an Access reports to PDF.
	Public Sub G_CreatePDFfromAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal strReportName As String, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String, ByVal strPassword As String)

		Dim objAccess As Object = Nothing
		Dim strPSFile As String
		Dim temp_int As Integer

		'-- Make sure Database exists
		If Not (File.Exists(strDatabase)) Then
			Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strDatabase & " does not exist.")
			Exit Sub
		End If

		Try

			objAccess = CreateObject("Access.Application")

			If Trim(strPrinter) = "" Then
				strPrinter = PRINT_DRIVER
			End If


			If m_AccVer < 10 Then
				SetDefPrinter(strPrinter)
			Else
				objAccess.Printer = objAccess.Printers(strPrinter)
			End If


			If m_AccVer > 9 Then
				objAccess.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
			Else
				' Older versions open the database without strPassword, so the password has no
				' effect there.
				objAccess.OpenCurrentDatabase(strDatabase)
			End If


			strPSFile = TempFilePath
			strPSFile = strPSFile & UniqueFileName() & ".ps"
			If File.Exists(strPSFile) Then Kill(strPSFile)

			If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
				temp_int = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & strPSFile & "~", vbHide)
			ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
				temp_int = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & strPSFile & "~", vbHide)
			Else
				Err.Raise(APP_ERROR, , PDFSEND_MSG)
			End If

			If m_AccVer > 9 Then
				objAccess.DoCmd.OpenReport(strReportName, 0, "", "", 1)
			Else
				objAccess.DoCmd.OpenReport(strReportName, 0, "", "")
			End If

			objAccess.DoCmd.Close(3, strReportName, 2)

			WaitForFileCreation(strPSFile)

			If File.Exists(strPDFFile) Then Kill(strPDFFile)
			BuildPDF(strPSFile, strPDFFile, "", blnApplySecurity, False, False)

		Catch ex As Exception
			Throw New Exception(ex.ToString(), ex)
		Finally
			If m_AccVer < 10 Then
				SetDefPrinter(m_strDefPrinter)
			End If

			If Not objAccess Is Nothing Then
				objAccess.CloseCurrentDatabase()
				objAccess.Quit()
				Marshal.ReleaseComObject(objAccess)
				objAccess = Nothing
			End If
		End Try

	End Sub

	''---- This methods converts an Access reports to PDF.
	Public Sub G_CreatePDFfromAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal strReportName As String, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String, ByVal strPassword As String, ByVal strFilter As String)

		Dim objAccess As Object = Nothing
		Dim strPSFile As String
		Dim temp_int As Integer

		'-- Make sure Database exists
		If Not (File.Exists(strDatabase)) Then
			Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strDatabase & " does not exist.")
			Exit Sub
		End If

		Try

			objAccess = CreateObject("Access.Application")

			If Trim(strPrinter) = "" Then
				strPrinter = PRINT_DRIVER
			End If


			If m_AccVer < 10 Then
				SetDefPrinter(strPrinter)
			Else
				objAccess.Printer = objAccess.Printers(strPrinter)
			End If


			If m_AccVer > 9 Then
				objAccess.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
			Else
				objAccess.OpenCurrentDatabase(strDatabase)
			End If

			strPSFile = TempFilePath
			strPSFile = strPSFile & UniqueFileName() & ".ps"
			If File.Exists(strPSFile) Then Kill(strPSFile)

			If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
				temp_int = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & strPSFile & "~", vbHide)
			ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
				temp_int = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & strPSFile & "~", vbHide)
			Else
				Err.Raise(APP_ERROR, , PDFSEND_MSG)
			End If

			If m_AccVer > 9 Then
				' strFilter fills the FilterName argument of OpenReport, which names a saved query
				' or filter; the where condition stays empty.
				objAccess.DoCmd.OpenReport(strReportName, 0, strFilter, "", 1)
            Else
                objAccess.DoCmd.OpenReport(strReportName, 0, strFilter, "")
            End If

			objAccess.DoCmd.Close(3, strReportName, 2)

			WaitForFileCreation(strPSFile)

			If File.Exists(strPDFFile) Then Kill(strPDFFile)
            BuildPDF(strPSFile, strPDFFile, "", blnApplySecurity, False, False)

        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            ' The cleanup is the same as in the other overloads: the printer is restored first,
            ' then Access is shut down.
            If m_AccVer < 10 Then
                SetDefPrinter(m_strDefPrinter)
            End If

            If Not objAccess Is Nothing Then
                objAccess.CloseCurrentDatabase()
                objAccess.Quit()
                Marshal.ReleaseComObject(objAccess)
                objAccess = Nothing
            End If
        End Try

    End Sub

End Class
