' Prints a report or a Word document to a PostScript driver so that the output lands in a named
' file. Each report overload opens the report through COM late binding and selects the driver. It
' then deletes any old output file, starts a hidden helper program that fills in the print-to-file
' dialog, prints, and calls WaitForFileCreation on the output path. The Word method skips the
' helper and passes the output path straight to PrintOut. Each method releases its COM objects in
' Finally, the child object before its parent, and rethrows any failure inside Try as a new
' Exception carrying the original.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Error number passed to Err.Raise both for a missing input file and for a missing helper
    ''' program.
    ''' </summary>

#Region "Automation Data Communications"
    ''' <summary>
    ''' Adds an end page; each bound is passed only when it is greater than zero.
    ''' </summary>
    Public Sub G_CreatePSfromCrystalReport(ByVal strPSFile As String, ByVal strCrystalReport As String, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer)
        If Not File.Exists(strCrystalReport) Then
            Err.Raise(APP_ERROR, _
                        System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "File " & strCrystalReport & " does not exist.")
            Exit Sub
        End If

        Dim objCrApp As Object
        Dim objCrReport As Object
        Dim lngReturnID As Integer
        Try
            objCrApp = CreateObject("CrystalRuntime.Application")
            objCrReport = objCrApp.OpenReport(strCrystalReport)
            objCrReport.SelectPrinter("", PRINT_DRIVER, "")

            If File.Exists(strPSFile) Then Kill(strPSFile)

            If System.IO.File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                lngReturnID = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & strPSFile & "~", _
                        AppWinStyle.Hide)
            ElseIf System.IO.File.Exists(m_strAppPath & "\pdfosend.exe") Then
                lngReturnID = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & strPSFile & "~", _
                        AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            ' Start 2 and end 5 prints pages 2 to 5; start 2 and end 0 prints from page 2 on;
            ' start 0 and end 5 prints up to page 5; both zero or less prints everything.
            If lngStartPage > 0 And lngEndPage > 0 Then
                objCrReport.PrintOut(False, 1, False, lngStartPage, lngEndPage)
            ElseIf lngStartPage > 0 Then
                objCrReport.PrintOut(False, 1, False, lngStartPage)
            ElseIf lngEndPage > 0 Then
                ' Missing.Value leaves the start-page argument unset so that the end page can
                ' still be passed in its position.
                objCrReport.PrintOut(False, 1, False, System.Reflection.Missing.Value, lngEndPage)
            Else
                objCrReport.PrintOut(False, 1, False)
            End If

            WaitForFileCreation(strPSFile)
        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            If Not objCrReport Is Nothing Then
                Marshal.ReleaseComObject(objCrReport)
                objCrReport = Nothing
            End If
            If Not objCrApp Is Nothing Then
                objCrApp.CanClose()
                Marshal.ReleaseComObject(objCrApp)
                objCrApp = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Like the four-argument overload, but the caller also names the printer and the caption sent
    ''' to the helper as its second field.
    ''' </summary>
    Public Sub G_CreatePSfromCrystalReport(ByVal strPSFile As String, ByVal strCrystalReport As String, _
    ByVal strPrinter As String, ByVal strSaveWindowCaption As String, _
    ByVal lngStartPage As Integer, ByVal lngEndPage As Integer)
        If Not File.Exists(strCrystalReport) Then
            Err.Raise(APP_ERROR, _
                        System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "File " & strCrystalReport & " does not exist.")
            Exit Sub
        End If

        Dim objCrApp As Object
        Dim objCrReport As Object
        Dim lngReturnID As Integer
        Try
            objCrApp = CreateObject("CrystalRuntime.Application")
            objCrReport = objCrApp.OpenReport(strCrystalReport)

            ' A blank or whitespace-only printer name falls back to the generic PostScript driver.
            If Trim(strPrinter) = "" Then strPrinter = PRINT_DRIVER
            objCrReport.SelectPrinter("", strPrinter, "")

            If File.Exists(strPSFile) Then Kill(strPSFile)
            ' A blank caption falls back to the same text the other overloads send. The first
            ' field of the helper argument stays fixed as "print to file" either way.
            If Trim(strSaveWindowCaption) = "" Then strSaveWindowCaption = "print to file"

            If System.IO.File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                lngReturnID = Shell(m_strWinSysDir & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strPSFile & "~", _
                        AppWinStyle.Hide)
            ElseIf System.IO.File.Exists(m_strAppPath & "\pdfosend.exe") Then
                lngReturnID = Shell(m_strAppPath & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strPSFile & "~", _
                        AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            If lngStartPage > 0 And lngEndPage > 0 Then
                objCrReport.PrintOut(False, 1, False, lngStartPage, lngEndPage)
            ElseIf lngStartPage > 0 Then
                objCrReport.PrintOut(False, 1, False, lngStartPage)
            ElseIf lngEndPage > 0 Then
                objCrReport.PrintOut(False, 1, False, System.Reflection.Missing.Value, lngEndPage)
            Else
                objCrReport.PrintOut(False, 1, False)
            End If

            WaitForFileCreation(strPSFile)
        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            If Not objCrReport Is Nothing Then
                Marshal.ReleaseComObject(objCrReport)
                objCrReport = Nothing
            End If
            If Not objCrApp Is Nothing Then
                objCrApp.CanClose()
                Marshal.ReleaseComObject(objCrApp)
                objCrApp = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Prints a Word document to a PostScript file through Word automation. It takes no page range
    ''' and starts no helper.
    ''' </summary>
    Public Sub CreatePSfromWord(ByVal strPSFile As String, ByVal strWordDocument As String)
        If Not File.Exists(strWordDocument) Then
            Err.Raise(APP_ERROR, _
                        System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "File " & strWordDocument & " does not exist.")
            Exit Sub
        End If

        Dim objWordOLE As Object
        Dim objWordDoc As Object
        Dim strLastPrinter As String

        Try
            objWordOLE = CreateObject("Word.Application")
            objWordDoc = objWordOLE.Documents.Open(strWordDocument)
            ' Alerts are turned off after the document opens and set back to -1 only when printing
            ' completes. On failure the Word instance is quit in Finally anyway.
            objWordOLE.DisplayAlerts = 0

            ' The current active printer is saved and restored after printing on the success path.
            ' Printing uses whatever PrinterName returns.
            strLastPrinter = objWordOLE.ActivePrinter
            objWordOLE.ActivePrinter = PrinterName()

            If File.Exists(strPSFile) Then Kill(strPSFile)
            ' Outputfilename makes Word write straight to that path, so no dialog helper is
            ' needed. Background False keeps the call from returning while Word is still printing
            ' in the background.
            objWordDoc.PrintOut(Outputfilename:=strPSFile, Background:=False)
            WaitForFileCreation(strPSFile)

            objWordOLE.ActivePrinter = strLastPrinter
            objWordOLE.DisplayAlerts = -1
        Catch oErr As Exception
            Throw New Exception(oErr.ToString, oErr)
        Finally
            ' Close(False) closes the document without saving changes. The Word instance this
            ' method created is then quit and released.
            If Not objWordDoc Is Nothing Then
                objWordDoc.Close(False)
                Marshal.ReleaseComObject(objWordDoc)
                objWordDoc = Nothing
            End If
            If Not objWordOLE Is Nothing Then
                objWordOLE.Quit()
                Marshal.ReleaseComObject(objWordOLE)
                objWordOLE = Nothing
            End If
        End Try
    End Sub

#End Region


End Class
