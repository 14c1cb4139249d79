Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public NotInheritable Class CreatePDF

	''' <summary>
	''' Prints the drawing to a uniquely named temporary .ps file, deletes any existing PDF, then
	''' passes the .ps file and the job options, security and spool flags to BuildPDF.
	''' </summary>
	Public Sub G_CreatePDFfromVisio(ByVal strPDFFile As String, ByVal strVisioFile As String, _
		ByVal blnApplySecurity As Boolean, ByVal strPrinter As String, _
		ByVal strSaveWindowCaption As String, ByVal blnSpoolJobs As Boolean, ByVal strJobOptionsFile As String)

		Dim objVisioApp As Object
		Dim objVisioDoc As Object
		Dim objPrinterDoc As Object
		Dim visioDocuments As Object
		Dim strPostScript As String
		Dim strReturn As String
		Dim appId As Integer

		If Not File.Exists(strVisioFile) Then
			Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strVisioFile & " does not exist.")
			Exit Sub
		End If

		Try
			objVisioApp = CreateObject("Visio.Application")
			objVisioApp.Visible = False
			visioDocuments = objVisioApp.Documents
			objVisioDoc = visioDocuments.Open(strVisioFile)

			' A blank or whitespace-only name falls back to the default, e.g. "  " trims to "" and
			' selects Generic PostScript Printer.
			If Trim(strPrinter) = "" Then strPrinter = PRINT_DRIVER
			If File.Exists(strPDFFile) Then Kill(strPDFFile)

			objPrinterDoc = objVisioDoc
			objPrinterDoc.Printer = strPrinter

			' No separator is inserted between the folder and the name, so TempFilePath must end
			' with a backslash for the .ps file to land inside that folder.
			strPostScript = TempFilePath
			strPostScript &= UniqueFileName() & ".ps"

			If File.Exists(strPostScript) Then Kill(strPostScript)

			If Trim(strSaveWindowCaption) = "" Then strSaveWindowCaption = "print to file"

			' Arguments are tilde-separated, e.g. caption "Save As" and path C:\Temp\a.ps give
			' "print to file~Save As~C:\Temp\a.ps~". The helper is started before Print so it is
			' already running when the save dialog appears.
			If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
				appId = Shell(m_strWinSysDir & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strPostScript & "~", AppWinStyle.Hide)
			ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
				appId = Shell(m_strAppPath & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strPostScript & "~", AppWinStyle.Hide)
			Else
				' Raised inside the Try, so it is wrapped by the Catch below, and the Finally
				' block still closes Visio.
				Err.Raise(APP_ERROR, Nothing, PDFSEND_MSG)
			End If

			strReturn = objPrinterDoc.Print()

			'wait until the PostScript file is created
			WaitForFileCreation(strPostScript)

			'delete the PDF file if it exists
			'if the PDF file already exists then save functions are not working
			If File.Exists(strPDFFile) Then Kill(strPDFFile)

			'distill the PostScript file into the PDF file
			'if blnSpoolJobs flag is true then send flag to spool jobs on the same printer in PDFMaker
			BuildPDF(strPostScript, strPDFFile, strJobOptionsFile, blnApplySecurity, False, blnSpoolJobs)
		Catch ex As Exception
			' The new message is the whole ToString of the original, stack trace included, and the
			' original is kept as InnerException.
			Throw New Exception(ex.ToString, ex)
		Finally
			' Either object is Nothing if CreateObject or Open failed. The document is closed
			' before the application quits.
			If Not objVisioDoc Is Nothing Then
				objVisioDoc.Close()
				Marshal.ReleaseComObject(objVisioDoc)
				objVisioDoc = Nothing
			End If

			If Not objVisioApp Is Nothing Then
				objVisioApp.Quit()
				Marshal.ReleaseComObject(objVisioApp)
				objVisioApp = Nothing
			End If
		End Try
	End Sub

	''' <summary>
	''' Always uses PRINT_DRIVER and the caption "print to file"; otherwise the same print-and-wait
	''' sequence as the other overloads.
	''' </summary>
	Public Sub G_CreatePSfromVisio(ByVal strPSFile As String, ByVal strVisioFile As String)
		Dim objVisioApp As Object
		Dim objVisioDoc As Object
		Dim objPrinterDoc As Object
		Dim visioDocuments As Object
		Dim strReturn As String
		Dim appId As Integer

		If Not File.Exists(strVisioFile) Then
			Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strVisioFile & " does not exist.")
			Exit Sub
		End If

		Try
			objVisioApp = CreateObject("Visio.Application")
			objVisioApp.Visible = False
			visioDocuments = objVisioApp.Documents
			objVisioDoc = visioDocuments.Open(strVisioFile)

			objPrinterDoc = objVisioDoc
			objPrinterDoc.Printer = PRINT_DRIVER

			If File.Exists(strPSFile) Then
				Kill(strPSFile)
			End If

			If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
				appId = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & strPSFile & "~", AppWinStyle.Hide)
			ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
				appId = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & strPSFile & "~", AppWinStyle.Hide)
			Else
				Err.Raise(APP_ERROR, Nothing, PDFSEND_MSG)
			End If

			strReturn = objPrinterDoc.Print()

			'wait until file is created
			WaitForFileCreation(strPSFile)

		Catch ex As Exception
			Throw New Exception(ex.ToString, ex)
		Finally
			If Not objVisioDoc Is Nothing Then
				objVisioDoc.Close()
				Marshal.ReleaseComObject(objVisioDoc)
				objVisioDoc = Nothing
			End If

			If Not objVisioApp Is Nothing Then
				objVisioApp.Quit()
				Marshal.ReleaseComObject(objVisioApp)
				objVisioApp = Nothing
			End If
		End Try

	End Sub

	''' <summary>
	''' Like the two-argument overload, but the save-dialog caption comes from the caller and a
	''' blank caption means "print to file".
	''' </summary>
	Public Sub G_CreatePSfromVisio(ByVal strPSFile As String, ByVal strVisioFile As String, _
		ByVal strSaveWindowCaption As String)

		Dim objVisioApp As Object
		Dim objVisioDoc As Object
		Dim objPrinterDoc As Object
		Dim visioDocuments As Object
		Dim strReturn As String
		Dim appId As Integer

		If Not File.Exists(strVisioFile) Then
			Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strVisioFile & " does not exist.")
			Exit Sub
		End If

		Try
			objVisioApp = CreateObject("Visio.Application")
			objVisioApp.Visible = False
			visioDocuments = objVisioApp.Documents
			objVisioDoc = visioDocuments.Open(strVisioFile)

			objPrinterDoc = objVisioDoc
			objPrinterDoc.Printer = PRINT_DRIVER

			If File.Exists(strPSFile) Then Kill(strPSFile)

			If Trim(strSaveWindowCaption) = "" Then strSaveWindowCaption = "print to file"

			If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
				appId = Shell(m_strWinSysDir & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strPSFile & "~", AppWinStyle.Hide)
			ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
				appId = Shell(m_strAppPath & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strPSFile & "~", AppWinStyle.Hide)
			Else
				Err.Raise(APP_ERROR, Nothing, PDFSEND_MSG)
			End If

			strReturn = objPrinterDoc.Print()

			'wait until file is created
			WaitForFileCreation(strPSFile)

		Catch ex As Exception
			Throw New Exception(ex.ToString, ex)
		Finally
			If Not objVisioDoc Is Nothing Then
				objVisioDoc.Close()
				Marshal.ReleaseComObject(objVisioDoc)
				objVisioDoc = Nothing
			End If

			If Not objVisioApp Is Nothing Then
				objVisioApp.Quit()
				Marshal.ReleaseComObject(objVisioApp)
				objVisioApp = Nothing
			End If
		End Try

	End Sub

	''' <summary>
	''' Same as G_CreatePDFfromVisio up to the PostScript file, but it prints straight to strPSFile
	''' and calls no distilling step.
	''' </summary>
	Public Sub G_CreatePSfromVisio(ByVal strPSFile As String, ByVal strVisioFile As String, _
		ByVal strPrinter As String, ByVal strSaveWindowCaption As String)

		Dim objVisioApp As Object
		Dim objVisioDoc As Object
		Dim objPrinterDoc As Object
		Dim visioDocuments As Object
		Dim strReturn As String
		Dim appId As Integer

		If Not File.Exists(strVisioFile) Then
			Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strVisioFile & " does not exist.")
			Exit Sub
		End If

		Try
			objVisioApp = CreateObject("Visio.Application")
			objVisioApp.Visible = False
			visioDocuments = objVisioApp.Documents
			objVisioDoc = visioDocuments.Open(strVisioFile)

			If Trim(strPrinter) = "" Then strPrinter = PRINT_DRIVER

			objPrinterDoc = objVisioDoc
			objPrinterDoc.Printer = strPrinter

			If File.Exists(strPSFile) Then Kill(strPSFile)

			If Trim(strSaveWindowCaption) = "" Then strSaveWindowCaption = "print to file"

			If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
				appId = Shell(m_strWinSysDir & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strPSFile & "~", AppWinStyle.Hide)
			ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
				appId = Shell(m_strAppPath & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strPSFile & "~", AppWinStyle.Hide)
			Else
				Err.Raise(APP_ERROR, Nothing, PDFSEND_MSG)
			End If

			strReturn = objPrinterDoc.Print()

			'wait until file is created
			WaitForFileCreation(strPSFile)

		Catch ex As Exception
			Throw New Exception(ex.ToString, ex)
		Finally
			If Not objVisioDoc Is Nothing Then
				objVisioDoc.Close()
				Marshal.ReleaseComObject(objVisioDoc)
				objVisioDoc = Nothing
			End If

			If Not objVisioApp Is Nothing Then
				objVisioApp.Quit()
				Marshal.ReleaseComObject(objVisioApp)
				objVisioApp = Nothing
			End If
		End Try

	End Sub

	''' <summary>
	''' Has PDFMaker open the Word file in Acrobat, waits for Acrobat's window, then saves Acrobat's
	''' active document to strPDFFile and shuts Acrobat down.
	''' </summary>
	Public Sub G_CreatePDFfromWordPDFMaker(ByVal strSourceFile As String, ByVal strPDFFile As String)
		Dim objAcroApp As Object
		Dim objAcroAVDoc As Object
		Dim objAcroPDDoc As Object
		Dim objWord As Object
		Dim strDocTitle As String
		Dim strReturn As Integer
		Dim hwndWindow As Integer
		Dim sngTimeout As Single

		If Not File.Exists(strSourceFile) Then
			Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strSourceFile & " does not exist.")
			Exit Sub
		End If

		Try
			objWord = CreateObject("AdobePDFMakerX.Word")

			' The expected window title comes from the file name, e.g. "C:\Docs\Report.DOC" gives
			' "report.doc" and then "report.pdf", or "[report.pdf]" below version 8. Left keeps
			' text up to the last dot, so "my.report.doc" gives "my.report.pdf", and a name without a
			' dot is kept whole.
			strDocTitle = LCase(Mid(strSourceFile, InStrRev(strSourceFile, "\") + 1))
			If InStr(strDocTitle, ".") = 0 Then strDocTitle &= "."
			' Val reads the leading number of the version text, so "7.0" compares as 7.
			If Val(AcrobatVersion()) < 8.0 Then
				strDocTitle = "[" & Left(strDocTitle, InStrRev(strDocTitle, ".")) & "pdf]"
			Else
				strDocTitle = Left(strDocTitle, InStrRev(strDocTitle, ".")) & "pdf"
			End If

			If File.Exists(strPDFFile) Then Kill(strPDFFile)

			strReturn = objWord.LaunchDocument(strSourceFile, 0)

			objWord = Nothing
			' Polls with DoEvents until a window with one of the two expected titles exists.
			' Versions below 8 put the title after the program name, later versions before it, and
			' both plain and professional titles are tried. With no match for two minutes it raises.
			sngTimeout = DateAndTime.Timer + 120
			Do
				Application.DoEvents()
				If Val(AcrobatVersion()) < 8.0 Then
					hwndWindow = FindWindow(vbNullString, "adobe acrobat - " & strDocTitle)
					If hwndWindow > 0 Then
						Exit Do
					Else
						hwndWindow = FindWindow(vbNullString, "adobe acrobat professional - " & strDocTitle)
						If hwndWindow > 0 Then Exit Do
					End If
				Else
					hwndWindow = FindWindow(vbNullString, strDocTitle & " - adobe acrobat")
					If hwndWindow > 0 Then
						Exit Do
					Else
						hwndWindow = FindWindow(vbNullString, strDocTitle & " - adobe acrobat professional")
						If hwndWindow > 0 Then Exit Do
					End If
				End If
				If DateAndTime.Timer > sngTimeout Then Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Unable to create PDF from file.")
			Loop

			' Fixed two-second pause between finding the window and attaching through AcroExch.
			System.Threading.Thread.Sleep(2000)

			objAcroApp = CreateObject("AcroExch.App")
			objAcroAVDoc = CreateObject("AcroExch.AVDoc")

			' The AVDoc created above is replaced, so the document saved is whichever one Acrobat
			' reports as active.
			objAcroAVDoc = objAcroApp.GetActiveDoc

			' When no valid active document exists or the save fails, an error is raised, and
			' the PDF deleted earlier stays absent.
			If objAcroAVDoc.IsValid() Then
				objAcroPDDoc = objAcroAVDoc.GetPDDoc

				' If we saved successfully then wait until file is created
				If objAcroPDDoc.Save(37, strPDFFile) = True Then
					WaitForFileCreation(strPDFFile)
				Else
					Err.Raise(APP_ERROR, Nothing, "Acrobat could not save " & strPDFFile & ".")
				End If

				objAcroPDDoc.Close()
			Else
				Err.Raise(APP_ERROR, Nothing, "Acrobat has no valid active document.")
			End If

		Catch ex As Exception
			Throw New Exception(ex.ToString, ex)
		Finally
			' objWord is already cleared after LaunchDocument, so this matters only if a failure
			' came first.
			If Not objWord Is Nothing Then
				objWord = Nothing
			End If

			' Acrobat objects are released document first, then the application, and CloseAcrobat
			' runs last whether or not the save succeeded.
			If Not objAcroAVDoc Is Nothing Then
				objAcroAVDoc.Close(True)
				objAcroAVDoc = Nothing
			End If

			If Not objAcroPDDoc Is Nothing Then
				objAcroPDDoc.Close()
				objAcroPDDoc = Nothing
			End If

			If Not objAcroApp Is Nothing Then
				objAcroApp.Exit()
				Marshal.ReleaseComObject(objAcroApp)
				objAcroApp = Nothing
			End If

			CloseAcrobat()
		End Try
	End Sub

End Class
