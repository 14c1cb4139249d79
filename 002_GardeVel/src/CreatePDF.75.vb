' Turns a Publisher or PowerPoint document into a PostScript file by driving the Office
' application through late-bound automation, which Option Strict Off allows on Object variables.
' Each method checks that the source file exists, starts the application, opens the document,
' saves the current printer and selects a PostScript one, removes any old output file, prints to
' file, calls WaitForFileCreation on the output path, then switches the printer back. Failures are
' rewrapped and rethrown. The Finally block closes, quits and releases the COM objects whenever
' they were created. The three PowerPoint overloads share one sequence and differ only in slide
' range and printer choice.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Public NotInheritable Class CreatePDF

#Region "Declarations"


#End Region

#Region "Create Postscript Methods"

	''' <summary>
	''' Prints the Publisher file strPubFile to strPSFile through strPrinter, or through
	''' PRINT_DRIVER when strPrinter is empty or only spaces.
	''' </summary>
	Public Sub G_CreatePSfromPub(ByVal strPSFile As String, ByVal strPubFile As String, ByVal strPrinter As String)
		'v1.0.01 - prevent creating a ps from a non existent pub file.
		If Not System.IO.File.Exists(strPubFile) Then
			' Err.Raise throws, so a missing file ends the call before Publisher is started.
			Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPubFile & " does not exist.")
			Exit Sub
		End If

		' Starts as Nothing, so the Finally check skips cleanup if CreateObject never succeeded.
		Dim objPub As Object
		Dim strOldPrinter As String

		'Open the Publisher Document
		Try
			objPub = CreateObject("Publisher.Application")
			objPub.Open(strPubFile)


			' Kept so the document's printer can be set back once printing is done.
			strOldPrinter = objPub.ActiveDocument.ActivePrinter

			'Select Printer
			If Len(Trim(strPrinter)) Then
				' Len returns 0 for an empty, Nothing or all-space name, and VB treats 0 as False;
				' e.g. "  " trims to "", length 0, so PRINT_DRIVER is chosen.
				objPub.ActiveDocument.ActivePrinter = strPrinter
			Else
				objPub.ActiveDocument.ActivePrinter = PRINT_DRIVER
			End If

			'Delete existing file
			If System.IO.File.Exists(strPSFile) Then
				' Removing the old file first means any file found at this path afterwards was
				' written by this print job.
				Kill(strPSFile)
			End If

			'Print the PS file
			objPub.ActiveDocument.PrintOut(, , strPSFile)

			'Wait a second for the file to build up
			WaitForFileCreation(strPSFile)

			'Switch the Printer Back
			objPub.ActiveDocument.ActivePrinter = strOldPrinter

		Catch appException As Exception
			' Rethrows with the full text of the original, including its stack trace, as the
			' message, and keeps the original as InnerException.
			Throw New Exception(appException.ToString(), appException)
		Finally
			If Not objPub Is Nothing Then
				' The document is closed before Publisher quits, and ReleaseComObject then drops
				' this wrapper's reference to the COM object.
				objPub.ActiveDocument.Close()
				objPub.Quit()
				Marshal.ReleaseComObject(objPub)
				objPub = Nothing
			End If
		End Try

	End Sub

	''' <summary>
	''' Prints every slide of strPPDocument to a new PostScript file in the temp folder, using the
	''' printer returned by PrinterName.
	''' </summary>
	Public Sub CreatePSfromPowerPoint(ByVal strPSFile As String, ByVal strPPDocument As String)

		'v1.0.01 - prevent creating a ps from a non existent ppt file.
		If Not System.IO.File.Exists(strPPDocument) Then
			Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPPDocument & " does not exist.")
			Exit Sub
		End If
		Dim objPresentation As Object
		Dim objApp As Object
		Dim strPSFileFinal As String
		Dim strOldPrinter As String

		'Open the Document
		Try
			objApp = CreateObject("Powerpoint.Application")
			' -1 is the VB value of True.
			objApp.Visible = -1
			objApp.WindowState = 2
			objPresentation = objApp.Presentations.Open(strPPDocument)
			' 0 turns background printing off, so PrintOut finishes the job before returning.
			objPresentation.PrintOptions.PrintInBackground = 0
			objPresentation.PrintOptions.PrintColorType = 1 'ppPrintColor

			strOldPrinter = objPresentation.PrintOptions.ActivePrinter
			objPresentation.PrintOptions.ActivePrinter = PrinterName()

			strPSFileFinal = strPSFile

			'Delete existing file
			If System.IO.File.Exists(strPSFileFinal) Then
				Kill(strPSFileFinal)
			End If

			'Print the file to postscript
			objPresentation.PrintOut(PrintToFile:=strPSFileFinal)

			WaitForFileCreation(strPSFileFinal)

			'Switch the Printer Back
			objPresentation.PrintOptions.ActivePrinter = strOldPrinter

		Catch appException As Exception
			Throw New Exception(appException.ToString(), appException)
		Finally
			If Not objPresentation Is Nothing Then
				' The presentation is closed and released before the application quits, in the
				' reverse of the order they were created.
				objPresentation.Close()
				Marshal.ReleaseComObject(objPresentation)
				objPresentation = Nothing
			End If

			If Not objApp Is Nothing Then
				objApp.Quit()
				Marshal.ReleaseComObject(objApp)
				objApp = Nothing
			End If
		End Try
	End Sub


	''' <summary>
	''' Same sequence as the two-argument overload, but it prints only from lngStartSlide to
	''' lngEndSlide.
	''' </summary>
	Public Sub CreatePSfromPowerPoint(ByVal strPSFile As String, ByVal strPPDocument As String, ByVal lngStartSlide As Integer, ByVal lngEndSlide As Integer)

		'v1.0.01 - prevent creating a ps from a non existent ppt file.
		If Not System.IO.File.Exists(strPPDocument) Then
			Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPPDocument & " does not exist.")
			Exit Sub
		End If
		Dim objPresentation As Object
		Dim objApp As Object
		Dim strPSFileFinal As String
		Dim strOldPrinter As String

		'Open the Document
		Try
			objApp = CreateObject("Powerpoint.Application")
			objApp.Visible = -1
			objApp.WindowState = 2
			objPresentation = objApp.Presentations.Open(strPPDocument)
			objPresentation.PrintOptions.PrintInBackground = 0
			objPresentation.PrintOptions.PrintColorType = 1 'ppPrintColor

			strOldPrinter = objPresentation.PrintOptions.ActivePrinter
			objPresentation.PrintOptions.ActivePrinter = PrinterName()

			strPSFileFinal = strPSFile

			'Delete existing file
			If System.IO.File.Exists(strPSFileFinal) Then
				Kill(strPSFileFinal)
			End If

			'If the parameters start and end slide are there but they are 0 or negative, set them to -1: all slides
			If lngStartSlide < 1 Then
				' Each bound is checked on its own; e.g. start 0 and end 5 become From -1 and To
				' 5, while start 3 and end 5 pass through unchanged.
				lngStartSlide = -1
			End If
			If lngEndSlide < 1 Then
				lngEndSlide = -1
			End If

			'Print the file to postscript
			objPresentation.PrintOut(PrintToFile:=strPSFileFinal, From:=lngStartSlide, [To]:=lngEndSlide)

			WaitForFileCreation(strPSFileFinal)

			'Switch the Printer Back
			objPresentation.PrintOptions.ActivePrinter = strOldPrinter

		Catch appException As Exception
			Throw New Exception(appException.ToString(), appException)
		Finally
			If Not objPresentation Is Nothing Then
				objPresentation.Close()
				Marshal.ReleaseComObject(objPresentation)
				objPresentation = Nothing
			End If

			If Not objApp Is Nothing Then
				objApp.Quit()
				Marshal.ReleaseComObject(objApp)
				objApp = Nothing
			End If
		End Try
	End Sub

	''' <summary>
	''' Adds a printer choice: strDistiller is used when it holds any non-space text, otherwise
	''' PrinterName is used.
	''' </summary>
	Public Sub CreatePSfromPowerPoint(ByVal strPSFile As String, ByVal strPPDocument As String, ByVal lngStartSlide As Integer, ByVal lngEndSlide As Integer, ByVal strDistiller As String)

		'v1.0.01 - prevent creating a ps from a non existent ppt file.
		If Not System.IO.File.Exists(strPPDocument) Then
			Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPPDocument & " does not exist.")
			Exit Sub
		End If
		Dim objPresentation As Object
		Dim objApp As Object
		Dim strPSFileFinal As String
		Dim strOldPrinter As String

		'Open the Document
		Try
			objApp = CreateObject("Powerpoint.Application")
			objApp.Visible = -1
			objApp.WindowState = 2
			objPresentation = objApp.Presentations.Open(strPPDocument)
			objPresentation.PrintOptions.PrintInBackground = 0
			objPresentation.PrintOptions.PrintColorType = 1 'ppPrintColor

			strOldPrinter = objPresentation.PrintOptions.ActivePrinter

			If Len(Trim(strDistiller)) Then
				' Same blank test as in G_CreatePSfromPub: Nothing or spaces trim to length 0 and
				' fall through to PrinterName.
				objPresentation.PrintOptions.ActivePrinter = strDistiller
			Else
				objPresentation.PrintOptions.ActivePrinter = PrinterName()
			End If

			strPSFileFinal = strPSFile

			'Delete existing file
			If System.IO.File.Exists(strPSFileFinal) Then
				Kill(strPSFileFinal)
			End If

			'If the parameters start and end slide are there but they are 0 or negative, set them to -1: all slides
			If lngStartSlide < 1 Then
				lngStartSlide = -1
			End If
			If lngEndSlide < 1 Then
				lngEndSlide = -1
			End If

			'Print the file to postscript
			objPresentation.PrintOut(PrintToFile:=strPSFileFinal, From:=lngStartSlide, [To]:=lngEndSlide)
			' Called after PrintOut returns and before the printer is switched back.
			WaitForFileCreation(strPSFileFinal)

			'Switch the Printer Back
			objPresentation.PrintOptions.ActivePrinter = strOldPrinter

		Catch appException As Exception
			' Same wrapping as the other methods, so callers see one exception type for automation
			' and file errors alike.
			Throw New Exception(appException.ToString(), appException)
		Finally
			If Not objPresentation Is Nothing Then
				objPresentation.Close()
				Marshal.ReleaseComObject(objPresentation)
				objPresentation = Nothing
			End If

			If Not objApp Is Nothing Then
				objApp.Quit()
				Marshal.ReleaseComObject(objApp)
				objApp = Nothing
			End If
		End Try
	End Sub

#End Region

End Class
