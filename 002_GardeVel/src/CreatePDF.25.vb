' Converts a diagram file to PDF by driving the drawing application through late-bound COM and
' printing the open document while a hidden helper program answers the print dialogs. Each public
' method checks that the source file exists, starts a hidden application instance, opens the
' document and sets its printer. It then launches pdfosend.exe with tilde-separated arguments,
' calls Print and waits until the expected output file appears. CreatePDFfromVisio waits for the
' PDF written by the printer itself, while the G_CreatePDFfromVisio overloads print to a temporary
' PostScript file and hand it to BuildPDF. The helper is looked for in m_strWinSysDir first and
' then in m_strAppPath, and every method closes the document and quits the application in its
' Finally block.
#Region " Imports "
Imports System
Imports ADODB
Imports System.IO
Imports System.Management
Imports System.Reflection
Imports System.Runtime.InteropServices
#End Region

Partial Public NotInheritable Class CreatePDF

#Region " Variables "

    ''' <summary>
    ''' Error number passed to Err.Raise for each failure this class reports itself: a missing
    ''' source file or a missing helper program.
    ''' </summary>

#End Region

#Region " Methods "
    ''' <summary>
    ''' Prints straight to a PDF-producing printer and watches for the PDF itself. A blank
    ''' strDistiller falls back to PrinterName(), and two helper instances are started, one for the
    ''' save dialog and one for the security dialog. CloseAcrobat runs only after the file exists,
    ''' and only when blnCloseAcrobat is True.
    ''' </summary>
    Public Sub CreatePDFfromVisio(ByVal strPDFFile As String, _
                    ByVal strVisioFile As String, _
                    ByVal strDistiller As String, _
                    ByVal blnCloseAcrobat As Boolean, _
                    ByVal strSaveWindowCaption As String, _
                    ByVal strSecurityWindowCaption As String)

        ' The check runs before any COM work, so no application instance starts for a missing
        ' file; Err.Raise throws here, outside the Try, so the caller gets this error unwrapped.
        If File.Exists(strVisioFile) = False Then
            Err.Raise(APP_ERROR, _
                        Assembly.GetExecutingAssembly().GetName().Name, _
                        "File " & strVisioFile & " does not exist.")
            Exit Sub
        End If

        ' Declared as Object for late binding; they stay Nothing until assigned, which lets the
        ' Finally block skip objects that were never created.
        Dim objVisio As Object
        Dim objDocument As Object
        Dim vsoCPrint As String
        Dim iRes As Integer
        Dim vsoPrinter As Object

        Try
            ' CreateObject starts a new application instance from its ProgID, and setting Visible
            ' to False keeps its window from showing while the document prints.
            objVisio = CreateObject("Visio.Application")
            objVisio.Visible = False

            'open the file
            objDocument = objVisio.Documents.Open(strVisioFile)

            ' The VB runtime's Trim and Len treat Nothing as an empty string, so both Nothing and
            ' all-blank names select the default printer.
            If Len(Trim(strDistiller)) = 0 Then
                strDistiller = PrinterName()
            End If

            ' Delete the pdf file before printing
            ' We will see if print is done by watching this file
            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If


            ' vsoPrinter is the same document object, so setting Printer here decides where the
            ' later Print call sends its output.
            vsoPrinter = objDocument
            vsoPrinter.Printer = strDistiller

            ' With a blank caption and strPDFFile "C:\out\a.pdf", the first helper command ends in
            ' "save pdf file as~save pdf file as~C:\out\a.pdf~": a fixed dialog key, then the
            ' caption, then the target path, each closed by "~".
            If Trim(strSaveWindowCaption) = "" Then _
                strSaveWindowCaption = "save pdf file as"
            If Trim(strSecurityWindowCaption) = "" Then _
                strSecurityWindowCaption = "adobe pdf - security"

            ' Shell with Wait set to False returns at once, so both helpers are already running
            ' when Print opens the dialogs they answer; vbHide keeps their windows hidden, and the
            ' -1 timeout has no effect when not waiting.
            If File.Exists(m_strWinSysDir & "\" & "pdfosend.exe") Then
                iRes = Shell(m_strWinSysDir & "\" & "pdfosend.exe save pdf file as" & "~" & strSaveWindowCaption & "~" & strPDFFile & "~", _
                                                    vbHide, False, -1)
                iRes = Shell(m_strWinSysDir & "\" & "pdfosend.exe adobe pdf - security" & "~" & strSecurityWindowCaption & "~", _
                                                    vbHide, False, -1)
            ElseIf File.Exists(m_strAppPath & "\" & "pdfosend.exe") Then
                iRes = Shell(m_strAppPath & "\" & "pdfosend.exe save pdf file as" & "~" & strSaveWindowCaption & "~" & strPDFFile & "~", _
                                                    vbHide, False, -1)
                iRes = Shell(m_strAppPath & "\" & "pdfosend.exe adobe pdf - security" & "~" & strSecurityWindowCaption & "~", _
                                                    vbHide, False, -1)
            Else
                ' This Err.Raise is inside the Try, so the Catch wraps it like any other failure
                ' and the Finally still closes the document and quits the application.
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            ' Print triggers the dialogs the helpers answer; the printer writes the PDF
            ' asynchronously, so the file may not exist yet when this call returns.
            vsoCPrint = vsoPrinter.Print

            ' Wait until PDF file has been created
            WaitForFileCreation(strPDFFile)

            ' Runs only after WaitForFileCreation has returned, so the PDF is present before the
            ' viewer is closed.
            If blnCloseAcrobat Then
                ' Close Acrobat
                CloseAcrobat()
            End If


        Catch ex As Exception
            ' Callers receive a plain Exception whose message is the full text of the original,
            ' stack trace included, with the original kept as InnerException.
            Throw New Exception(ex.ToString, ex)
        Finally
            ' The document is closed and its COM reference released before the application quits;
            ' the same cleanup runs on success and on failure.
            If Not objDocument Is Nothing Then
                objDocument.Close()
                Marshal.ReleaseComObject(objDocument)
                objDocument = Nothing
            End If
            If Not objVisio Is Nothing Then
                objVisio.Quit()
                Marshal.ReleaseComObject(objVisio)
                objVisio = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Always prints through PRINT_DRIVER to a temporary PostScript file, with one helper answering
    ''' the "print to file" dialog. After the PostScript file appears, BuildPDF converts it with
    ''' security turned off.
    ''' </summary>
    Public Sub G_CreatePDFfromVisio(ByVal strPDFFile As String, ByVal strVisioFile As String)

        If File.Exists(strVisioFile) = False Then
            Err.Raise(APP_ERROR, _
                        Assembly.GetExecutingAssembly().GetName().Name, _
                        "File " & strVisioFile & " does not exist.")
            Exit Sub
        End If

        Dim objVisio As Object
        Dim objDocument As Object
        Dim vsoCPrint As String
        Dim iRes As Integer
        Dim vsoPrinter As Object
        Dim strPSFile As String

        Try
            objVisio = CreateObject("Visio.Application")
            objVisio.Visible = False

            'open the file
            objDocument = objVisio.Documents.Open(strVisioFile)

            ' Delete the pdf file before printing
            ' We will see if print is done by watching this file
            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            ' Printing goes through PRINT_DRIVER, so the output is the PostScript file that
            ' BuildPDF later converts.
            vsoPrinter = objDocument
            vsoPrinter.Printer = PRINT_DRIVER

            ' TempFilePath is concatenated directly with the unique name, so it must end in a
            ' separator; if TempFilePath were "C:\Temp\" and UniqueFileName returned "x1", the
            ' file would be "C:\Temp\x1.ps".
            strPSFile = TempFilePath
            strPSFile &= UniqueFileName() & ".ps"
            ' Any leftover file with that name is removed, so WaitForFileCreation reacts only to
            ' the file this print produces.
            If File.Exists(strPSFile) Then
                Kill(strPSFile)
            End If

            If File.Exists(m_strWinSysDir & "\" & "pdfosend.exe") Then
                ' The helper gets "print to file~print to file~" followed by the PostScript path
                ' and a closing "~": dialog key, caption, then the path to type into the dialog.
                iRes = Shell(m_strWinSysDir & "\" & "pdfosend.exe print to file" & "~print to file~" & strPSFile & "~", _
                             vbHide, False, -1)
            ElseIf File.Exists(m_strAppPath & "\" & "pdfosend.exe") Then
                iRes = Shell(m_strAppPath & "\" & "pdfosend.exe print to file" & "~print to file~" & strPSFile & "~", _
                             vbHide, False, -1)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            ' This will write out the .ps file, saving as specified be shell command above
            vsoCPrint = vsoPrinter.Print

            ' Wait until PS file has been created
            WaitForFileCreation(strPSFile)

            ' Delete the pdf file before printing
            ' We will see if print is done by watching this file
            If File.Exists(strPDFFile) Then
                ' The PDF is deleted a second time after the PostScript wait, so BuildPDF always
                ' starts without an existing target file.
                Kill(strPDFFile)
            End If

            ' Convert .ps file to .pdf file (no security)
            BuildPDF(strPSFile, strPDFFile, "", False, False, False)
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            If Not objDocument Is Nothing Then
                objDocument.Close()
                Marshal.ReleaseComObject(objDocument)
                objDocument = Nothing
            End If
            If Not objVisio Is Nothing Then
                objVisio.Quit()
                Marshal.ReleaseComObject(objVisio)
                objVisio = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the two-argument overload, except that blnApplySecurity is passed on to
    ''' BuildPDF to decide whether the PDF is secured.
    ''' </summary>
    Public Sub G_CreatePDFfromVisio(ByVal strPDFFile As String, _
                                      ByVal strVisioFile As String, _
                                      ByVal blnApplySecurity As Boolean)

        If File.Exists(strVisioFile) = False Then
            Err.Raise(APP_ERROR, _
                        Assembly.GetExecutingAssembly().GetName().Name, _
                        "File " & strVisioFile & " does not exist.")
            Exit Sub
        End If

        Dim objVisio As Object
        Dim objDocument As Object
        Dim vsoCPrint As String
        Dim iRes As Integer
        Dim vsoPrinter As Object
        Dim strPSFile As String

        Try
            objVisio = CreateObject("Visio.Application")
            objVisio.Visible = False

            'open the file
            objDocument = objVisio.Documents.Open(strVisioFile)

            ' Delete the pdf file before printing
            ' We will see if print is done by watching this file
            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            vsoPrinter = objDocument
            ' Printing goes through PRINT_DRIVER here, whatever printers are installed.
            vsoPrinter.Printer = PRINT_DRIVER

            strPSFile = TempFilePath
            ' The unique name keeps separate calls from writing to the same temporary PostScript
            ' file.
            strPSFile &= UniqueFileName() & ".ps"
            If File.Exists(strPSFile) Then
                Kill(strPSFile)
            End If

            If File.Exists(m_strWinSysDir & "\" & "pdfosend.exe") Then
                iRes = Shell(m_strWinSysDir & "\" & "pdfosend.exe print to file" & "~print to file~" & strPSFile & "~", _
                                            vbHide, False, -1)
            ElseIf File.Exists(m_strAppPath & "\" & "pdfosend.exe") Then
                iRes = Shell(m_strAppPath & "\" & "pdfosend.exe print to file" & "~print to file~" & strPSFile & "~", _
                                            vbHide, False, -1)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            ' This will write out the .ps file, saving as specified be shell command above
            vsoCPrint = vsoPrinter.Print

            ' Wait until PS file has been created
            WaitForFileCreation(strPSFile)

            ' Delete the pdf file before printing
            ' We will see if print is done by watching this file
            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            ' Convert .ps file to .pdf file
            BuildPDF(strPSFile, strPDFFile, "", blnApplySecurity, False, False)
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            If Not objDocument Is Nothing Then
                objDocument.Close()
                Marshal.ReleaseComObject(objDocument)
                objDocument = Nothing
            End If
            If Not objVisio Is Nothing Then
                objVisio.Quit()
                Marshal.ReleaseComObject(objVisio)
                objVisio = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds a caller-chosen printer to the secured overload; a blank or Nothing printer name falls
    ''' back to PRINT_DRIVER.
    ''' </summary>
    Public Sub G_CreatePDFfromVisio(ByVal strPDFFile As String, _
                                      ByVal strVisioFile As String, _
                                      ByVal blnApplySecurity As Boolean, _
                                      ByVal strPrinter As String)

        If File.Exists(strVisioFile) = False Then
            Err.Raise(APP_ERROR, _
                        Assembly.GetExecutingAssembly().GetName().Name, _
                        "File " & strVisioFile & " does not exist.")
            Exit Sub
        End If

        Dim objVisio As Object
        Dim objDocument As Object
        Dim vsoCPrint As String
        Dim iRes As Integer
        Dim vsoPrinter As Object
        Dim strPSFile As String

        Try
            objVisio = CreateObject("Visio.Application")
            objVisio.Visible = False

            'open the file
            objDocument = objVisio.Documents.Open(strVisioFile)

            ' Applied before the printer is set, so the document is never given an empty printer
            ' name.
            If Trim(strPrinter) = "" Then _
                strPrinter = PRINT_DRIVER

            ' Delete the pdf file before printing
            ' We will see if print is done by watching this file
            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If


            vsoPrinter = objDocument
            ' The chosen printer has to produce a "print to file" dialog with the caption the
            ' helper waits for, because only the PostScript file is watched.
            vsoPrinter.Printer = strPrinter

            strPSFile = TempFilePath
            strPSFile &= UniqueFileName() & ".ps"
            If File.Exists(strPSFile) Then
                Kill(strPSFile)
            End If

            If File.Exists(m_strWinSysDir & "\" & "pdfosend.exe") Then
                ' The caption part is fixed to "print to file" in this overload; the next overload
                ' makes it configurable.
                iRes = Shell(m_strWinSysDir & "\" & "pdfosend.exe print to file" & "~print to file~" & strPSFile & "~", _
                                vbHide, False, -1)
            ElseIf File.Exists(m_strAppPath & "\" & "pdfosend.exe") Then
                iRes = Shell(m_strAppPath & "\" & "pdfosend.exe print to file" & "~print to file~" & strPSFile & "~", _
                             vbHide, False, -1)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            ' This will write out the .ps file, saving as specified be shell command above
            vsoCPrint = vsoPrinter.Print

            ' Wait until PS file has been created
            WaitForFileCreation(strPSFile)

            ' Delete the pdf file before printing
            ' We will see if print is done by watching this file
            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            ' Convert .ps file to .pdf file
            BuildPDF(strPSFile, strPDFFile, "", blnApplySecurity, False, False)
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            If Not objDocument Is Nothing Then
                objDocument.Close()
                Marshal.ReleaseComObject(objDocument)
                objDocument = Nothing
            End If
            If Not objVisio Is Nothing Then
                objVisio.Quit()
                Marshal.ReleaseComObject(objVisio)
                objVisio = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds a caller-supplied caption for the print-to-file dialog to the printer-aware overload; a
    ''' blank caption becomes "print to file", which makes the helper command the same as in the
    ''' overloads without this parameter.
    ''' </summary>
    Public Sub G_CreatePDFfromVisio(ByVal strPDFFile As String _
                                    , ByVal strVisioFile As String _
                                    , ByVal blnApplySecurity As Boolean _
                                    , ByVal strPrinter As String _
                                    , ByVal strSaveWindowCaption As String)

        If File.Exists(strVisioFile) = False Then
            Err.Raise(APP_ERROR, _
                        Assembly.GetExecutingAssembly().GetName().Name, _
                        "File " & strVisioFile & " does not exist.")
            Exit Sub
        End If

        Dim objVisio As Object
        Dim objDocument As Object
        Dim vsoCPrint As String
        Dim iRes As Integer
        Dim vsoPrinter As Object
        Dim strPSFile As String

        Try
            objVisio = CreateObject("Visio.Application")
            objVisio.Visible = False

            'open the file
            objDocument = objVisio.Documents.Open(strVisioFile)

            ' A blank printer name falls back to PRINT_DRIVER before the document's printer is
            ' set.
            If Trim(strPrinter) = "" Then _
                strPrinter = PRINT_DRIVER

            ' Delete the pdf file before printing
            ' We will see if print is done by watching this file
            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If


            vsoPrinter = objDocument
            vsoPrinter.Printer = strPrinter

            strPSFile = TempFilePath
            strPSFile &= UniqueFileName() & ".ps"
            If File.Exists(strPSFile) Then
                Kill(strPSFile)
            End If

            ' With a caption of "Print To File" and a PostScript path of "C:\Temp\x1.ps", the
            ' helper gets "print to file~Print To File~C:\Temp\x1.ps~"; the leading key text stays
            ' fixed.
            If Trim(strSaveWindowCaption) = "" Then _
                strSaveWindowCaption = "print to file"


            If File.Exists(m_strWinSysDir & "\" & "pdfosend.exe") Then
                ' Started before Print, like the other overloads, so the helper is already running
                ' when the dialog opens.
                iRes = Shell(m_strWinSysDir & "\" & "pdfosend.exe print to file" & "~" & strSaveWindowCaption & "~" & strPSFile & "~", _
                                vbHide, False, -1)
            ElseIf File.Exists(m_strAppPath & "\" & "pdfosend.exe") Then
                iRes = Shell(m_strAppPath & "\" & "pdfosend.exe print to file" & "~" & strSaveWindowCaption & "~" & strPSFile & "~", _
                             vbHide, False, -1)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            ' This will write out the .ps file, saving as specified be shell command above
            vsoCPrint = vsoPrinter.Print

            ' Wait until PS file has been created
            WaitForFileCreation(strPSFile)

            ' Delete the pdf file before printing
            ' We will see if print is done by watching this file
            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            ' Convert .ps file to .pdf file
            BuildPDF(strPSFile, strPDFFile, "", blnApplySecurity, False, False)
        Catch ex As Exception
            ' Every failure from this point reaches the caller as a wrapped Exception rather than
            ' as a raised VB error.
            Throw New Exception(ex.ToString, ex)
        Finally
            ' Runs whether or not conversion succeeded, so no hidden application instance is left
            ' open after an error.
            If Not objDocument Is Nothing Then
                objDocument.Close()
                Marshal.ReleaseComObject(objDocument)
                objDocument = Nothing
            End If
            If Not objVisio Is Nothing Then
                objVisio.Quit()
                Marshal.ReleaseComObject(objVisio)
                objVisio = Nothing
            End If
        End Try

    End Sub
#End Region


End Class
