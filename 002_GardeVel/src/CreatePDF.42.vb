' Prints database reports to PostScript files, and plots drawing layouts into one merged PDF, by
' driving the report and drawing applications as late-bound COM objects. Each method opens the
' application and points its output at a printer. It then starts pdfosend.exe hidden so the helper
' can fill in the save dialog with the target path, triggers the print, and quits and releases the
' COM object in Finally. The version, folder and default-printer fields are only read here, so
' they must hold values before any method runs. Errors inside Try are rethrown wrapped in a new
' Exception.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class CreatePDF
    'Error constant

    ''' <summary>
    ''' Same as the first overload, except that a blank or whitespace strPrinter falls back to
    ''' PRINT_DRIVER. A blank caption falls back to "print to file", the caption the helper then
    ''' looks for.
    ''' </summary>
    Public Sub G_CreatePSfromAccessReport(ByVal strPSFile As String, ByVal strDatabase As String, ByVal strReportName As String, ByVal strPassword As String, ByVal strFilter As String, ByVal strWhereCondition As String, ByVal strPrinter As String, ByVal strSaveWindowCaption As String)
        Dim m As Integer
        Dim myApp As Object

        If Not File.Exists(strDatabase) Then
            Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        'Initialize Microsoft Access
        Try
            myApp = CreateObject("Access.Application")
            If Trim(strPrinter) = "" Then strPrinter = PRINT_DRIVER
            If m_AccVer < 10 Then
                'For Access 2000 and older version
                Call SetDefPrinter(strPrinter)
            Else
                myApp.Printer = myApp.Printers(strPrinter)
            End If
            If m_AccVer > 9 Then
                myApp.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                myApp.OpenCurrentDatabase(strDatabase)
            End If

            If File.Exists(strPSFile) Then Kill(strPSFile)
            If Trim(strSaveWindowCaption) = "" Then strSaveWindowCaption = "print to file"
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                m = Shell(m_strWinSysDir & "\pdfosend.exe " & "print to file~" & strSaveWindowCaption & "~" & strPSFile & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                m = Shell(m_strAppPath & "\pdfosend.exe " & "print to file~" & strSaveWindowCaption & "~" & strPSFile & "~", AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , "Error! Can't find file PDFOSEND.EXE. Please copy this file into the same path as PDFO.OCX or into your Window's System Directory.")
            End If
            If m_AccVer > 9 Then
                myApp.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition, 1)
            Else
                myApp.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition)
            End If
            myApp.DoCmd.Close(3, strReportName, 2)

        Catch e As Exception
            Throw New Exception(e.ToString, e)
        Finally
            'Quit Microsoft Access
            If m_AccVer < 10 Then
                Call SetDefPrinter(m_strDefPrinter)
            End If
            If Not myApp Is Nothing Then
                myApp.CloseCurrentDatabase()
                myApp.Quit()
                Marshal.ReleaseComObject(myApp)
                myApp = Nothing
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Plots each named layout of a drawing to its own temporary PDF, merges them in order into
    ''' strPDFFile, then deletes the temporaries.
    ''' </summary>
    Public Sub CreatePDFfromMultiAutoCAD(ByVal strPDFFile As String, _
                ByVal strDWGFile As String, ByVal varLayouts As System.Array)
        Dim m As Short
        Dim n As Integer
        Dim strPSFile() As String
        Dim strFile As String
        Dim objApp, objDrwDoc, objLayout As Object
        Dim strPrinterName As String

        If Not File.Exists(strDWGFile) Then
            Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strDWGFile & " does not exist.")
            Exit Sub
        End If

        Try
            objApp = CreateObject("AutoCAD.Application")
            ' The second argument True opens the drawing read-only.
            objDrwDoc = objApp.Application.Documents.Open(strDWGFile, True)

            ' Acrobat 6 and later use the printer from PrinterName plus the helper for the save
            ' dialog. Older versions print to PDFWriter, which takes its output path from the
            ' registry.
            If Val(AcrobatVersion) > 5 Then
                strPrinterName = PrinterName()
            Else
                strPrinterName = "Acrobat PDFWriter"
            End If

            For m = LBound(varLayouts) To UBound(varLayouts)
                ' Lets pending window messages run between layouts.
                System.Windows.Forms.Application.DoEvents()
                'Use the temp directory to store the created PDF file first
                strFile = TempFilePath
                ' A fresh unique name for each layout keeps one plot from overwriting another.
                strFile = strFile & UniqueFileName() & ".pdf"

                If Val(AcrobatVersion) < 6 Then
                    'For Acrobat version 5.0 or older
                    Dim myReg As Microsoft.Win32.RegistryKey
                    myReg = Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                    ' PDFWriter reads its output path from this value, so it is rewritten before
                    ' every layout.
                    myReg.SetValue("PDFFilename", strFile)
                    myReg.Close()
                    myReg = Nothing
                End If

                If File.Exists(strFile) Then Kill(strFile)

                If Val(AcrobatVersion) > 5 Then
                    If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                        n = Shell(m_strWinSysDir & "\pdfosend.exe " & "save pdf file as~save pdf file as~" & strFile & "~", AppWinStyle.Hide)
                    ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                        n = Shell(m_strAppPath & "\pdfosend.exe " & "save pdf file as~save pdf file as~" & strFile & "~", AppWinStyle.Hide)
                    Else
                        Err.Raise(APP_ERROR, , PDFSEND_MSG)
                    End If
                End If

                ' Layouts is indexed by each element of varLayouts, taken in array order.
                objLayout = objDrwDoc.Layouts(varLayouts(m))
                objDrwDoc.ActiveLayout = objLayout
                objDrwDoc.Plot.PlotToDevice(strPrinterName)
                If Val(AcrobatVersion) > 5 Then
                    ' Waits for the output file to exist before going on; only the helper path
                    ' waits.
                    Call WaitForFileCreation(strFile)
                End If
                ' Grows the list up to index m. With bounds 0 to 2 it ends holding three paths in
                ' layout order, and that is the merge order.
                ReDim Preserve strPSFile(m)
                strPSFile(m) = strFile
            Next m

            ' Closed without saving and set to Nothing, so Finally skips it on success.
            objDrwDoc.Close(False)
            Marshal.ReleaseComObject(objDrwDoc)
            objDrwDoc = Nothing

            objApp.Quit()
            Marshal.ReleaseComObject(objApp)
            objApp = Nothing

            If File.Exists(strPDFFile) Then Kill(strPDFFile)
            ' The merge runs only after the drawing application has quit.
            Call CreatePDFfromMultiPDF(strPDFFile, strPSFile)

            ' Temporaries are deleted only after a successful merge; after an error they stay in
            ' the temp folder.
            For m = LBound(strPSFile) To UBound(strPSFile)
                Kill(strPSFile(m))
            Next
        Catch e As Exception
            Throw New Exception(e.ToString, e)
        Finally
            ' Still holds an object only when an error came before the normal cleanup above.
            If Not objDrwDoc Is Nothing Then
                objDrwDoc.Close(False)
                Marshal.ReleaseComObject(objDrwDoc)
                objDrwDoc = Nothing
            End If

            If Not objApp Is Nothing Then
                objApp.Quit()
                Marshal.ReleaseComObject(objApp)
                objApp = Nothing
            End If
        End Try
    End Sub
End Class
