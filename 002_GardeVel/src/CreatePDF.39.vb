' Drives Word and Acrobat through late-bound COM to produce and post-process PDF files. Each
' CreatePDFfromWord overload opens a Word document, switches Word's active printer to
' PrinterName(), prints to a uniquely named .ps file under TempFilePath, and waits for that file.
' It then restores the printer and passes the PostScript path to BuildPDF. The overloads differ
' only in passwords, page range and the security flag. CreateLinksInPDF opens an existing PDF in
' Acrobat, adds web links through its JavaScript object, saves over the same file and shuts
' Acrobat down, releasing its objects even when an error occurs.
Imports System.Runtime.InteropServices
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Reflection
Imports System.IO

Partial Public NotInheritable Class CreatePDF
    ''' <summary>
    ''' Error number for the errors this class raises itself; RestoreState re-raises with whatever
    ''' number actually occurred.
    ''' </summary>

	Public Sub CreateLinksInPDF(ByVal strPDFFile As String, ByVal strOpenPassword As String, ByVal strOpenWindowCaption As String, ByVal strPasswordWindowCaption As String)
		If Not File.Exists(strPDFFile) Then
			Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strPDFFile & " does not exist.")
			Exit Sub
		End If

		' Set before any Acrobat object exists, so a failing CreateObject, a missing helper, an
		' unopened file or any COM error all jump to RestoreState.
		On Error GoTo RestoreState
		Dim objApp As Object = VB.CreateObject("AcroExch.App")
		Dim objAVDoc As Object
		Dim m_blnOpen As Boolean
		Dim m_lngRslt As Integer
		Dim m_JSObj As Object
		Dim m_objPDDoc As Object = VB.CreateObject("AcroExch.PDDoc")
		Dim strDocTitle As String

		' A blank or whitespace-only password takes the plain PDDoc route instead.
		If VB.Trim(strOpenPassword) <> "" Then
			If System.IO.File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
				' Shell returns without waiting, so both helper processes are started before
				' Acrobat's Open menu command runs. Arguments are tilde-separated, e.g.
				' "open~open~C:\a.pdf~" when the caption is blank.
				m_lngRslt = VB.Shell(m_strWinSysDir & "\pdfosend.exe open~" & VB.IIf(VB.Trim(strOpenWindowCaption) = "", _
				"open", strOpenWindowCaption) & "~" & strPDFFile & "~")
				m_lngRslt = VB.Shell(m_strWinSysDir & "\pdfosend.exe password~" & VB.IIf(VB.Trim(strPasswordWindowCaption) = "", _
				"password", strPasswordWindowCaption) & "~" & strOpenPassword & "~")
			ElseIf System.IO.File.Exists(m_strAppPath & "\pdfosend.exe") Then
				m_lngRslt = VB.Shell(m_strAppPath & "\pdfosend.exe open~" & VB.IIf(VB.Trim(strOpenWindowCaption) = "", _
				"open", strOpenWindowCaption) & "~" & strPDFFile & "~")
				m_lngRslt = VB.Shell(m_strAppPath & "\pdfosend.exe password~" & VB.IIf(VB.Trim(strPasswordWindowCaption) = "", _
				"password", strPasswordWindowCaption) & "~" & strOpenPassword & "~")
			Else
				Err.Raise(APP_ERROR, , PDFSEND_MSG)
			End If
			
			'Open Acrobat
			objApp.MenuItemExecute("Open")
			
			'Open PDF file
			objAVDoc = VB.CreateObject("AcroExch.AVDoc")
			objAVDoc.Open(strPDFFile, "")
			' The view that is actually shown is taken from Acrobat's active document, and its
			' PDDoc replaces the one created at the start.
			objAVDoc = objApp.GetActiveDoc()
			m_objPDDoc = objAVDoc.GetPDDoc()
			m_blnOpen = True
		Else
			m_lngRslt = CInt(m_objPDDoc.Open(strPDFFile))
			' For AcrobatVersion above 5 the view is titled with the file name: "C:\Docs\a.pdf"
			' has its last backslash at 8, so Mid from 9 gives "a.pdf". With no backslash,
			' InStrRev returns 0 and the whole path is used.
			If Val(AcrobatVersion) > 5 Then
				strDocTitle = Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
				objAVDoc = m_objPDDoc.OpenAVDoc(strDocTitle)
			Else
				objAVDoc = m_objPDDoc.OpenAVDoc("")
			End If
			m_blnOpen = True
		End If

		If m_blnOpen = True Then
			m_JSObj = m_objPDDoc.GetJSObject()
			' The links are added and saved over the source file before anything is closed.
			m_lngRslt = m_JSObj.AddWebLinks()
			m_JSObj = Nothing
			m_objPDDoc.Save(0, strPDFFile)
			' Teardown runs view, then document, then application, and finally releases the COM
			' reference so Acrobat's process can end.
			objAVDoc.Close(True)
			m_objPDDoc.Close()
			objApp.Exit()
			m_objPDDoc = Nothing
			objAVDoc = Nothing
			Marshal.ReleaseComObject(objApp)
			objApp = Nothing
		Else
			Err.Raise(APP_ERROR, , "Can't open file " & strPDFFile & ".")
		End If
		Exit Sub
RestoreState:
		' Resume Next lets every cleanup step run even if an object is half-opened or already
		' closed.
		Dim lngErrNumber As Integer = Err.Number
		Dim strErrDescription As String = Err.Description
		On Error Resume Next
		'Release the objects and close the application even though an error occurred
		If Not (objAVDoc Is Nothing) Then
			objAVDoc.Close(True)
			objAVDoc = Nothing
		End If

		If Not (m_objPDDoc Is Nothing) Then
			m_objPDDoc.Close()
			m_objPDDoc = Nothing
		End If

		If Not (objApp Is Nothing) Then
			objApp.Exit()
			Marshal.ReleaseComObject(objApp)
			objApp = Nothing
		End If

		' Re-raises the original number and description with this assembly as source, after
		' Acrobat has been shut down.
		Err.Raise(lngErrNumber, Assembly.GetExecutingAssembly.GetName().Name, strErrDescription)
	End Sub

	Public Sub CreatePDFfromWord(ByVal strPDFFile As String, ByVal strWordDocument As String)
		If Not File.Exists(strWordDocument) Then
			Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strWordDocument & " does not exist.")
			Exit Sub
		End If

		Dim objDoc As Object
		Dim objWDApp As Object
		Dim strPrint As String
		Dim strActivePrinter As String

		' Word is quit in Finally whatever happens. The Catch rewraps any error, using its full
		' text (stack included) as the message and keeping the original as InnerException.
		Try
			objWDApp = VB.CreateObject("Word.Application") 'Start Word
			objDoc = objWDApp.Documents.Open(strWordDocument) 
			' 0 suppresses Word's prompts during the automated print; -1 later turns all alerts
			' back on.
			objWDApp.DisplayAlerts = 0
			' Word's current printer is saved so it can be restored after printing to
			' PrinterName().
			strActivePrinter = objWDApp.ActivePrinter
			objWDApp.ActivePrinter = PrinterName() 'set active printer
			strPrint = TempFilePath
			strPrint = strPrint & UniqueFileName() & ".ps"
			' Deleting a leftover file of the same name means the file WaitForFileCreation finds
			' can only come from this print.
			If File.Exists(strPrint) = True Then
				VB.Kill(strPrint)
			End If
			' Background:=False makes PrintOut return only after Word has finished printing.
			objDoc.PrintOut(Outputfilename:=strPrint, Background:=False)
			WaitForFileCreation(strPrint)
			objWDApp.ActivePrinter = strActivePrinter
			objWDApp.DisplayAlerts = -1
			BuildPDF(strPrint, strPDFFile, "", False, False, False) 'Call the function within the program to build the PDF file
		Catch ex As Exception
			Throw New Exception(ex.ToString, ex)
		Finally
			If Not (objWDApp Is Nothing) AndAlso Not String.IsNullOrEmpty(strActivePrinter) Then
				objWDApp.ActivePrinter = strActivePrinter
			End If
			If Not (objDoc Is Nothing) Then
				' Close(False) discards changes, so the source document is not modified.
				objDoc.Close(False)
				Marshal.ReleaseComObject(objDoc)
				objDoc = Nothing
			End If
			If Not (objWDApp Is Nothing) Then
				objWDApp.Quit()
				Marshal.ReleaseComObject(objWDApp)
				objWDApp = Nothing
			End If
		End Try
	End Sub

	Public Sub CreatePDFfromWord(ByVal strPDFFile As String, ByVal strWordDocument As String, ByVal blnApplySecurity As Boolean)
		If Not File.Exists(strWordDocument) Then
			Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strWordDocument & " does not exist.")
			Exit Sub
		End If

		Dim objDoc As Object
		Dim objWDApp As Object
		Dim strPrint As String
		Dim strActivePrinter As String

		Try
			objWDApp = VB.CreateObject("Word.Application") 'Start Word
			objDoc = objWDApp.Documents.Open(strWordDocument)
			objWDApp.DisplayAlerts = 0
			strActivePrinter = objWDApp.ActivePrinter
			objWDApp.ActivePrinter = PrinterName() 'set active printer
			strPrint = TempFilePath
			strPrint = strPrint & UniqueFileName() & ".ps"
			If File.Exists(strPrint) = True Then
				VB.Kill(strPrint)
			End If
			objDoc.PrintOut(Outputfilename:=strPrint, Background:=False)
			WaitForFileCreation(strPrint)
			objWDApp.ActivePrinter = strActivePrinter
			objWDApp.DisplayAlerts = -1
			' An empty job options file is passed; only the security flag differs
			' from the two-argument overload.
			BuildPDF(strPrint, strPDFFile, "", blnApplySecurity, False, False)
		Catch ex As Exception
			Throw New Exception(ex.ToString, ex)
		Finally
			If Not (objDoc Is Nothing) Then
				objDoc.Close(False)
				Marshal.ReleaseComObject(objDoc)
				objDoc = Nothing
			End If
			If Not (objWDApp Is Nothing) Then
				objWDApp.Quit()
				Marshal.ReleaseComObject(objWDApp)
				objWDApp = Nothing
			End If
		End Try
	End Sub

	Public Sub CreatePDFfromWord(ByVal strPDFFile As String, ByVal strWordDocument As String, ByVal strPassword As String, _
	ByVal strWritePassword As String, ByVal strPages As String, ByVal blnApplySecurity As Boolean)
		If Not File.Exists(strWordDocument) Then
			Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strWordDocument & " does not exist.")
			Exit Sub
		End If

		Dim objDoc As Object
		Dim objWDApp As Object
		Dim strPrint As String
		Dim strActivePrinter As String

		Try
			objWDApp = VB.CreateObject("Word.Application") 'Start Word
			' Both passwords are passed straight to Documents.Open.
			objDoc = objWDApp.Documents.Open(strWordDocument, PasswordDocument:=strPassword, _
			WritePasswordDocument:=strWritePassword)
			objWDApp.DisplayAlerts = 0
			strActivePrinter = objWDApp.ActivePrinter
			objWDApp.ActivePrinter = PrinterName() 'set active printer
			strPrint = TempFilePath
			strPrint = strPrint & UniqueFileName() & ".ps"
			If File.Exists(strPrint) = True Then
				VB.Kill(strPrint)
			End If
			' A non-blank page string such as "1-3,5" prints with Range 4 (wdPrintRangeOfPages)
			' and that page list; a blank or whitespace-only string prints the whole document.
			If VB.Len(VB.Trim(strPages)) Then
				objDoc.PrintOut(Outputfilename:=strPrint, Range:=4, _
				Pages:=strPages, Background:=False)
			Else
				objDoc.PrintOut(Outputfilename:=strPrint, Background:=False)
			End If
			WaitForFileCreation(strPrint)
			objWDApp.ActivePrinter = strActivePrinter
			objWDApp.DisplayAlerts = -1
			BuildPDF(strPrint, strPDFFile, "", blnApplySecurity, False, False) 'Call the function within the program to build the PDF file
		Catch ex As Exception
			Throw New Exception(ex.ToString, ex)
		Finally
			If Not (objDoc Is Nothing) Then
				objDoc.Close(False)
				Marshal.ReleaseComObject(objDoc)
				objDoc = Nothing
			End If
			If Not (objWDApp Is Nothing) Then
				objWDApp.Quit()
				Marshal.ReleaseComObject(objWDApp)
				objWDApp = Nothing
			End If
		End Try
	End Sub
End Class
