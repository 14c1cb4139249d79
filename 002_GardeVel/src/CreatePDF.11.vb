' Converts image files and worksheet ranges into PDF files by driving Acrobat and Excel through
' late-bound COM objects. For one image, the image is opened in Acrobat and the active document's
' PD document is taken, optionally given info fields, saved to the target path, and then Acrobat
' is closed and exited. The multi-image method turns each existing image into a numbered temporary
' PDF with the single-image method, merges them through CreatePDFfromMultiPDF and then deletes the
' temporaries. The Excel method prints a range to a temporary PostScript file, shuts Excel down
' and passes that file to BuildPDF.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Management
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic.DateAndTime
Imports VB = Microsoft.VisualBasic

Partial Public NotInheritable Class CreatePDF

	''' <summary>
	''' Error number raised when an input file is missing, so callers can tell this case apart by
	''' Err.Number.
	''' </summary>
	Private Const APP_ERROR As Integer = -2147467008

	Public Sub CreatePDFfromImageFile(ByVal strPDFFile As String, ByVal strImagefile As String)
		' The missing-file check runs before any COM object exists, so this path needs no cleanup.
		If Not File.Exists(strImagefile) Then
			Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strImagefile & " does not exist.")
			Exit Sub
		End If
		On Error GoTo ErrorHandler
		Dim objAcrobat As Object
		Dim objPage As Object
		Dim objPDDoc As Object
		objAcrobat = CreateObject("AcroExch.App")
		objPage = CreateObject("AcroExch.AVDoc")
		objPage.Open(strImagefile, "")
		' The AVDoc reference is replaced by the application's active document, and the code
		' relies on the just-opened image being that document.
		objPage = objAcrobat.GetActiveDoc
		' If the active document is not valid, nothing is saved, yet the method still closes
		' Acrobat and returns without raising.
		If objPage.IsValid = True Then
			' Any existing target is deleted first so that Save writes a fresh file.
			If File.Exists(strPDFFile) Then Kill(strPDFFile)
			objPDDoc = objPage.GetPDDoc
			If objPDDoc.Save(37, strPDFFile) <> True Then
				objPDDoc.Close
				GoTo ErrorHandler
			End If
			objPDDoc.Close
		End If
		' Close(True) closes the view without prompting to save the converted image document.
		objPage.Close(True)
		objAcrobat.Exit
		objPDDoc = Nothing
		objPage = Nothing
		Marshal.ReleaseComObject(objAcrobat)
		objAcrobat = Nothing
		Exit Sub
' Releases whichever COM objects were created, then re-raises the current error number and
' description with this assembly as the source.
ErrorHandler:
		If objPage IsNot Nothing Then
			objPage.Close
			objPage = Nothing
		End If
		If objPDDoc IsNot Nothing Then
			objPDDoc.Close
			objPDDoc = Nothing
		End If
		If objAcrobat IsNot Nothing Then
			objAcrobat.Exit
			Marshal.ReleaseComObject(objAcrobat)
			objAcrobat = Nothing
		End If
		Err.Raise(Err.Number, Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
	End Sub

	Public Sub CreatePDFfromImageFile(ByVal strPDFFile As String, ByVal strImagefile As String, ByVal strTitle As String, ByVal strAuthor As String, ByVal strSubject As String, ByVal strKeywords As String)
		If Not File.Exists(strImagefile) Then
			Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strImagefile & " does not exist.")
			Exit Sub
		End If
		On Error GoTo ErrorHandler
		Dim objAcrobat As Object
		Dim objPage As Object
		Dim objPDDoc As Object
		objAcrobat = CreateObject("AcroExch.App")
		objPage = CreateObject("AcroExch.AVDoc")
		objPage.Open(strImagefile, "")
		objPage = objAcrobat.GetActiveDoc
		If objPage.IsValid = True Then
			If File.Exists(strPDFFile) Then Kill(strPDFFile)
			objPDDoc = objPage.GetPDDoc
			' Blank or whitespace-only values are skipped, leaving that info field as Acrobat set
			' it.
			If Trim(strTitle) <> "" Then objPDDoc.SetInfo("Title", strTitle)
			If Trim(strAuthor) <> "" Then objPDDoc.SetInfo("Author", strAuthor)
			If Trim(strSubject) <> "" Then objPDDoc.SetInfo("Subject", strSubject)
			If Trim(strKeywords) <> "" Then objPDDoc.SetInfo("Keywords", strKeywords)
			If objPDDoc.Save(37, strPDFFile) <> True Then
				objPDDoc.Close
				objPDDoc = Nothing
				Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strPDFFile & " could not be saved.")
			End If
			objPDDoc.Close
		End If
		objPage.Close(True)
		objAcrobat.Exit
		objPDDoc = Nothing
		objPage = Nothing
		Marshal.ReleaseComObject(objAcrobat)
		objAcrobat = Nothing
		Exit Sub
ErrorHandler:
		If objPage IsNot Nothing Then
			objPage.Close
			objPage = Nothing
		End If
		If objPDDoc IsNot Nothing Then
			objPDDoc.Close
			objPDDoc = Nothing
		End If
		If objAcrobat IsNot Nothing Then
			objAcrobat.Exit
			Marshal.ReleaseComObject(objAcrobat)
			objAcrobat = Nothing
		End If
		Err.Raise(Err.Number, Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
	End Sub

	Public Sub CreatePDFfromMultiImage(ByVal strPDFFile As String, ByVal varImageFiles As Array)
		Try
			Dim intFileCount As Short
			Dim strTempFiles() As String
			Dim intTempFileCount As Short
			intTempFileCount = 0
			' The bounds come from the array, so zero- and one-based arrays both work, and paths
			' that do not exist are silently skipped.
			For intFileCount = LBound(varImageFiles) To UBound(varImageFiles)
				If File.Exists(varImageFiles(intFileCount)) Then
					' The array grows by one for each existing image. For example, if images A
					' (missing), B and C are passed, B becomes _temp_0.pdf and C becomes
					' _temp_1.pdf.
					ReDim Preserve strTempFiles(0 To intTempFileCount)
					strTempFiles(intTempFileCount) = TempFilePath & "_temp_" & CStr(intTempFileCount) & ".pdf"
					If File.Exists(strTempFiles(intTempFileCount)) Then Kill(strTempFiles(intTempFileCount))
					Me.CreatePDFfromImageFile(strTempFiles(intTempFileCount), varImageFiles(intFileCount))
					If File.Exists(strTempFiles(intTempFileCount)) Then intTempFileCount = intTempFileCount + 1
				End If
			Next
			' When no image exists, nothing is written and an existing target file is left in
			' place.
			If intTempFileCount <> 0 Then
				ReDim Preserve strTempFiles(0 To intTempFileCount - 1)
				If File.Exists(strPDFFile) Then Kill(strPDFFile)
				Me.CreatePDFfromMultiPDF(strPDFFile, strTempFiles)
				' Temporaries are deleted only after the merge returns. If the merge throws, they
				' stay on disk.
				For intFileCount = LBound(strTempFiles) To UBound(strTempFiles)
					Kill(strTempFiles(intFileCount))
				Next
			End If
		Catch ex As Exception
			Throw New Exception(ex.ToString, ex)
		End Try
	End Sub

	Public Sub CreatePDFfromExcel(ByVal strPDFFile As String, ByVal strExcelWorkbook As String, ByVal varExcelWorksheet As Object, ByVal strRange As String)
		If Not File.Exists(strExcelWorkbook) Then
			Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strExcelWorkbook & " does not exist.")
			Exit Sub
		End If
		Dim objExcel As Object
		Dim objExcelWorkbook As Object
		Dim objExcelWorksheet As Object
		Try
			Dim strPrinter As String
			Dim strTempPS As String
			objExcel = CreateObject("Excel.Application")
			objExcelWorkbook = objExcel.Workbooks.Open(strExcelWorkbook)
			' Alerts are suppressed so that printing and closing the workbook do not stop on Excel
			' prompts.
			objExcel.DisplayAlerts = False
			objExcelWorksheet = objExcelWorkbook.Worksheets(varExcelWorksheet)
			objExcelWorksheet.PageSetup.PrintGridlines = False
			strPrinter = PrinterName()
			strTempPS = TempFilePath & UniqueFileName() & ".ps"
			If File.Exists(strTempPS) Then Kill(strTempPS)
			' The literal "used_range", in any case, selects the sheet's used range. Any other
			' value is passed to Excel as a range address such as "A1:D20".
			If LCase(strRange) = "used_range" Then
				objExcelWorksheet.UsedRange.PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strTempPS, ActivePrinter:=strPrinter)
			Else
				objExcelWorksheet.Range(strRange).PrintOut(Copies:=1, Preview:=False, PrintToFile:=True, Collate:=True, PrToFilename:=strTempPS, ActivePrinter:=strPrinter)
			End If
			' The code waits for the PostScript file before Excel is quit, so that the print job
			' is not cut off.
			WaitForFileCreation(strTempPS)
			objExcel.DisplayAlerts = True
			Marshal.ReleaseComObject(objExcelWorksheet)
			objExcelWorksheet = Nothing
			objExcelWorkbook.Close(False)
			Marshal.ReleaseComObject(objExcelWorkbook)
			objExcelWorkbook = Nothing
			objExcel.Quit()
			Marshal.ReleaseComObject(objExcel)
			objExcel = Nothing
			' This runs after every Excel reference is set to Nothing, so on success the Finally
			' block does no second close or quit.
			Me.BuildPDF(strTempPS, strPDFFile, "", False, False, False)
		Catch ex As Exception
			Throw New Exception(ex.ToString, ex)
		Finally
			' On failure, the workbook is closed without saving and Excel is quit here. Each
			' reference is checked first because the failure may come before it was assigned.
			If objExcelWorkbook IsNot Nothing Then
				objExcelWorkbook.Close(False)
				If objExcelWorksheet IsNot Nothing Then
					Marshal.ReleaseComObject(objExcelWorksheet)
				End If
				objExcelWorksheet = Nothing
				Marshal.ReleaseComObject(objExcelWorkbook)
				objExcelWorkbook = Nothing
			End If
			If objExcel IsNot Nothing Then
				objExcel.Quit()
				Marshal.ReleaseComObject(objExcel)
				objExcel = Nothing
			End If
		End Try
	End Sub

End Class
