' Plots chosen layouts of an AutoCAD drawing one at a time to a PDF printer, then merges the
' per-layout files into one PDF. Each overload starts AutoCAD through COM, opens the drawing, and
' for every layout name builds a temporary path, tells the printer where to save, plots, and
' records the path. AcrobatVersion picks the route: above 5 the printer comes from PrinterName and
' pdfosend.exe is launched before each plot, below 6 the save path is written to the registry.
' Afterwards AutoCAD is shut down, CreatePDFfromMultiPDF merges the recorded files, and they are
' deleted.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports System.Management
Imports System.Drawing.Printing
Imports Microsoft
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Windows.Forms

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Error number passed to Err.Raise both when the drawing is missing and when pdfosend.exe
    ''' cannot be found in either searched folder.
    ''' </summary>
    ''' <summary>
    ''' Message raised when the Acrobat 6+ route needs pdfosend.exe and it is in neither
    ''' m_strWinSysDir nor m_strAppPath.
    ''' </summary>

#Region "CreatePDFfromMultiAutoCAD"

    ''' <summary>
    ''' Base overload, which takes the layout names as a late-bound Object and never closes Acrobat
    ''' between plots. Because the missing-drawing check runs before the Try, that error reaches the
    ''' caller as raised rather than wrapped by the Catch below.
    ''' </summary>
    Public Sub CreatePDFfromMultiAutoCAD(ByVal strPDFFile As String, ByVal strDWGFile As String, _
                                 ByVal varLayouts As Object, ByVal strPDFWriter As String)
        'Convert an AutoCAD Layouts to big A file and then compress it into 1 pdf file
        'strPDFFile - Full path for the PDF file, this routine will delete existing files.
        'strDWGFile - Full path for the AutoCAD file
        'varLayouts- Variant containing layout names
        '
        'This routine will create a temp file in TempFilePath for each layout then delete them after it combines them into the PDF

        Dim lngRet As Integer, objAutoCADApplication, objActiveDocument
        Dim objLayout As Object, i As Short

        If Not (File.Exists(strDWGFile)) Then
            Err.Raise(APP_ERROR, _
                      System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                      "File " & strDWGFile & " does not exist.")
            Exit Sub
        End If

        ' Temporary PDF path for the layout currently being plotted; rebuilt on every pass, so
        ' each layout gets its own file.
        Dim m_pdfURL As String

        ' Grows by one slot per layout and is handed to the merge, so the merged page order
        ' follows the order of the layout names.
        Dim arrayPDFFile() As String
        Try
            objAutoCADApplication = CreateObject("AutoCAD.Application")
            ' The second argument opens the drawing read-only, and Close(False) later discards
            ' changes, so switching the active layout never alters the file on disk.
            objActiveDocument = objAutoCADApplication.Application.Documents.Open(strDWGFile, True)

            ' Val turns the version text into a number, so "7.0" gives 7 and takes the printer
            ' from PrinterName, ignoring the caller's strPDFWriter. "5.0" gives 5 and keeps the
            ' caller's printer, falling back to "Acrobat PDFWriter" when it is blank. Text that
            ' Val cannot read gives 0 and takes the second route.
            If Val(AcrobatVersion()) > 5 Then
                strPDFWriter = PrinterName()
            Else
                If Trim(strPDFWriter) = "" Then strPDFWriter = "Acrobat PDFWriter"
            End If

            For i = LBound(varLayouts) To UBound(varLayouts)
                ' Lets pending window messages run between plots, since the loop blocks the
                ' calling thread for as long as AutoCAD plots.
                Application.DoEvents()

                ' The unique name keeps the temporary files of one run, and of separate runs, from
                ' overwriting each other.
                m_pdfURL = TempFilePath
                m_pdfURL = m_pdfURL & UniqueFileName() & ".pdf"

                'Create PDF
                If Val(AcrobatVersion()) < 6 Then 'need to set reg key
                    ' For versions below 6, the printer's save path is handed over through the
                    ' PDFFilename value under the current user's key before each plot. If the key
                    ' is absent, OpenSubKey returns Nothing, the SetValue call fails, and the
                    ' error surfaces through the Catch.
                    Dim rk As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                    rk.SetValue("PDFFilename", m_pdfURL)
                    rk.Close()
                    rk = Nothing
                End If

                ' Removes any file already at this path, so the file present after the plot was
                ' written by this plot.
                If File.Exists(m_pdfURL) Then Kill(m_pdfURL)
                If Val(AcrobatVersion()) > 5 Then
                    If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                        ' Started hidden and before PlotToDevice, so the helper is already running
                        ' when the plot begins. Its single argument is tilde-separated: a fixed
                        ' phrase, then the temporary path. Shell does not wait for it to exit.
                        lngRet = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~" & _
                                    "save pdf file as~" & m_pdfURL & "~", AppWinStyle.Hide)
                    ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                        lngRet = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~" & _
                                    "save pdf file as~" & m_pdfURL & "~", AppWinStyle.Hide)
                    Else
                        ' Raised inside the Try, so the caller receives it wrapped by the Catch,
                        ' and the Finally still shuts down AutoCAD.
                        Err.Raise(APP_ERROR, , PDFSEND_MSG)
                    End If
                End If

                ' The layout is looked up by the name in varLayouts(i) and made active first,
                ' because PlotToDevice plots the active layout.
                objLayout = objActiveDocument.Layouts(varLayouts(i))
                objActiveDocument.ActiveLayout = objLayout
                objActiveDocument.Plot.PlotToDevice(strPDFWriter)

                ' Only the version 6+ route waits for the file before moving on. Without the wait,
                ' the next layout's plot could start before this one's file exists.
                If Val(AcrobatVersion()) > 5 Then 'internet ver. works slower
                    WaitForFileCreation(m_pdfURL)
                End If

                ' The index is the layout's offset from the lower bound, so layout names indexed 0
                ' and 1 leave two temporary paths in the same order.
                ReDim Preserve arrayPDFFile(i - LBound(varLayouts))
                arrayPDFFile(i - LBound(varLayouts)) = m_pdfURL
            Next

            ' Closing and quitting here, then setting both references to Nothing, makes the
            ' Finally skip them on success. The Finally only does the shutdown when an error left
            ' them set.
            objActiveDocument.Close(False)
            Marshal.ReleaseComObject(objActiveDocument)
            objActiveDocument = Nothing

            objAutoCADApplication.Quit()
            Marshal.ReleaseComObject(objAutoCADApplication)
            objAutoCADApplication = Nothing

            ' Removes any existing target so the merge writes a new file.
            If File.Exists(strPDFFile) Then Kill(strPDFFile)

            CreatePDFfromMultiPDF(strPDFFile, arrayPDFFile)

            'delete all the temp files associated with the layouts
            For i = LBound(arrayPDFFile) To UBound(arrayPDFFile)
                ' Runs only after the merge returns. If the merge fails, the temporary files stay
                ' on disk.
                Kill(arrayPDFFile(i))
            Next
        Catch ex As Exception
            ' Wraps every failure in a plain Exception whose message is the full text of the
            ' original, kept as InnerException.
            Throw New System.Exception(ex.ToString(), ex)
        Finally
            ' Reached with live references only when the Try failed part-way, so AutoCAD is not
            ' left running in the background.
            If (objActiveDocument Is Nothing = False) Then
                objActiveDocument.Close(False)
                Marshal.ReleaseComObject(objActiveDocument)
                objActiveDocument = Nothing
            End If

            If (objAutoCADApplication Is Nothing = False) Then
                objAutoCADApplication.Quit()
                Marshal.ReleaseComObject(objAutoCADApplication)
                objAutoCADApplication = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the base overload, but the layout names arrive as an Array, and blnCloseAcrobat
    ''' chooses whether CloseAcrobat runs after each layout's file appears.
    ''' </summary>
    Public Sub CreatePDFfromMultiAutoCAD(ByVal strPDFFile As String, ByVal strDWGFile As String, _
                                 ByVal varLayouts As Array, ByVal strPDFWriter As String, _
                                 ByVal blnCloseAcrobat As Boolean)
        'Convert an AutoCAD Layouts to big A file and then compress it into 1 pdf file
        'strPDFFile - Full path for the PDF file, this routine will delete existing files.
        'strDWGFile - Full path for the AutoCAD file
        'varLayouts- Variant containing layout names
        '
        'This routine will create a temp file in TempFilePath for each layout then delete them after it combines them into the PDF

        Dim lngRet As Integer, objAutoCADApplication, objActiveDocument
        Dim objLayout As Object, i As Short

        If Not (File.Exists(strDWGFile)) Then
            Err.Raise(APP_ERROR, _
                      System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                      "File " & strDWGFile & " does not exist.")
            Exit Sub
        End If

        Dim m_pdfURL As String

        Dim arrayPDFFile() As String
        Try
            objAutoCADApplication = CreateObject("AutoCAD.Application")
            objActiveDocument = objAutoCADApplication.Application.Documents.Open(strDWGFile, True)

            If Val(AcrobatVersion()) > 5 Then
                strPDFWriter = PrinterName()
            Else
                If Trim(strPDFWriter) = "" Then strPDFWriter = "Acrobat PDFWriter"
            End If

            ' Uses the bounds of the array, with i as Short, so at most 32767 is reachable as an
            ' index.
            For i = LBound(varLayouts) To UBound(varLayouts)
                Application.DoEvents()

                m_pdfURL = TempFilePath
                m_pdfURL = m_pdfURL & UniqueFileName() & ".pdf"

                'Create PDF
                If Val(AcrobatVersion()) < 6 Then 'need to set reg key
                    Dim rk As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                    rk.SetValue("PDFFilename", m_pdfURL)
                    rk.Close()
                    rk = Nothing
                End If

                If File.Exists(m_pdfURL) Then Kill(m_pdfURL)
                If Val(AcrobatVersion()) > 5 Then
                    If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                        lngRet = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~" & _
                                    "save pdf file as~" & m_pdfURL & "~", AppWinStyle.Hide)
                    ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                        lngRet = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~" & _
                                    "save pdf file as~" & m_pdfURL & "~", AppWinStyle.Hide)
                    Else
                        Err.Raise(APP_ERROR, , PDFSEND_MSG)
                    End If
                End If

                objLayout = objActiveDocument.Layouts(varLayouts(i))
                objActiveDocument.ActiveLayout = objLayout
                objActiveDocument.Plot.PlotToDevice(strPDFWriter)

                If Val(AcrobatVersion()) > 5 Then 'internet ver. works slower
                    WaitForFileCreation(m_pdfURL)
                    ' Runs only on the version 6+ route and only after WaitForFileCreation
                    ' returns, so CloseAcrobat is never reached before that layout's file exists.
                    If blnCloseAcrobat Then CloseAcrobat()
                End If

                ReDim Preserve arrayPDFFile(i - LBound(varLayouts))
                arrayPDFFile(i - LBound(varLayouts)) = m_pdfURL
            Next

            objActiveDocument.Close(False)
            Marshal.ReleaseComObject(objActiveDocument)
            objActiveDocument = Nothing

            objAutoCADApplication.Quit()
            Marshal.ReleaseComObject(objAutoCADApplication)
            objAutoCADApplication = Nothing

            If File.Exists(strPDFFile) Then Kill(strPDFFile)

            CreatePDFfromMultiPDF(strPDFFile, arrayPDFFile)

            'delete all the temp files associated with the layouts
            For i = LBound(arrayPDFFile) To UBound(arrayPDFFile)
                Kill(arrayPDFFile(i))
            Next
        Catch ex As Exception
            Throw New System.Exception(ex.ToString(), ex)
        Finally
            If (objActiveDocument Is Nothing = False) Then
                objActiveDocument.Close(False)
                Marshal.ReleaseComObject(objActiveDocument)
                objActiveDocument = Nothing
            End If

            If (objAutoCADApplication Is Nothing = False) Then
                objAutoCADApplication.Quit()
                Marshal.ReleaseComObject(objAutoCADApplication)
                objAutoCADApplication = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds strSaveWindowCaption, which replaces the second phrase in the pdfosend.exe argument. A
    ''' blank caption falls back to the same phrase the other overloads always send.
    ''' </summary>
    Public Sub CreatePDFfromMultiAutoCAD(ByVal strPDFFile As String, ByVal strDWGFile As String, _
                                 ByVal varLayouts As Object, ByVal strPDFWriter As String, _
                                 ByVal blnCloseAcrobat As Boolean, ByVal strSaveWindowCaption As String)
        'Convert an AutoCAD Layouts to big A file and then compress it into 1 pdf file
        'strPDFFile - Full path for the PDF file, this routine will delete existing files.
        'strDWGFile - Full path for the AutoCAD file
        'varLayouts- Variant containing layout names
        '
        'This routine will create a temp file in TempFilePath for each layout then delete them after it combines them into the PDF

        Dim lngRet As Integer, objAutoCADApplication, objActiveDocument
        Dim objLayout As Object, i As Short

        If Not (File.Exists(strDWGFile)) Then
            Err.Raise(APP_ERROR, _
                      System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                      "File " & strDWGFile & " does not exist.")
            Exit Sub
        End If

        Dim m_pdfURL As String

        Dim arrayPDFFile() As String
        Try
            objAutoCADApplication = CreateObject("AutoCAD.Application")
            objActiveDocument = objAutoCADApplication.Application.Documents.Open(strDWGFile, True)

            If Val(AcrobatVersion()) > 5 Then
                strPDFWriter = PrinterName()
            Else
                If Trim(strPDFWriter) = "" Then strPDFWriter = "Acrobat PDFWriter"
            End If

            For i = LBound(varLayouts) To UBound(varLayouts)
                Application.DoEvents()

                m_pdfURL = TempFilePath
                m_pdfURL = m_pdfURL & UniqueFileName() & ".pdf"

                'Create PDF
                If Val(AcrobatVersion()) < 6 Then 'need to set reg key
                    Dim rk As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                    rk.SetValue("PDFFilename", m_pdfURL)
                    rk.Close()
                    rk = Nothing
                End If

                If File.Exists(m_pdfURL) Then Kill(m_pdfURL)
                If Val(AcrobatVersion()) > 5 Then
                    ' Trim means a caption of only spaces counts as blank, and the fallback is
                    ' assigned once and then kept for every later layout.
                    If Trim(strSaveWindowCaption) = "" Then strSaveWindowCaption = "save pdf file as"
                    If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                        ' With the caption "Save As" and a temporary path P, the argument becomes
                        ' "save pdf file as~Save As~P~".
                        lngRet = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~" & _
                                    strSaveWindowCaption & "~" & m_pdfURL & "~", AppWinStyle.Hide)
                    ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                        lngRet = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~" & _
                                    strSaveWindowCaption & "~" & m_pdfURL & "~", AppWinStyle.Hide)
                    Else
                        Err.Raise(APP_ERROR, , PDFSEND_MSG)
                    End If
                End If

                objLayout = objActiveDocument.Layouts(varLayouts(i))
                objActiveDocument.ActiveLayout = objLayout
                objActiveDocument.Plot.PlotToDevice(strPDFWriter)

                If Val(AcrobatVersion()) > 5 Then 'internet ver. works slower
                    WaitForFileCreation(m_pdfURL)
                    ' Same placement as in the Array overload: CloseAcrobat runs only after the
                    ' file for this layout has been waited for.
                    If blnCloseAcrobat Then CloseAcrobat()
                End If

                ReDim Preserve arrayPDFFile(i - LBound(varLayouts))
                arrayPDFFile(i - LBound(varLayouts)) = m_pdfURL
            Next

            objActiveDocument.Close(False)
            Marshal.ReleaseComObject(objActiveDocument)
            objActiveDocument = Nothing

            objAutoCADApplication.Quit()
            Marshal.ReleaseComObject(objAutoCADApplication)
            objAutoCADApplication = Nothing

            If File.Exists(strPDFFile) Then Kill(strPDFFile)

            ' Receives the paths in layout order. The target was already deleted, so a failure
            ' here leaves no output PDF, and the temporary files are not removed.
            CreatePDFfromMultiPDF(strPDFFile, arrayPDFFile)

            'delete all the temp files associated with the layouts
            For i = LBound(arrayPDFFile) To UBound(arrayPDFFile)
                Kill(arrayPDFFile(i))
            Next
        Catch ex As Exception
            ' Same wrapping as in the other overloads, so callers see one exception type whichever
            ' step failed.
            Throw New System.Exception(ex.ToString(), ex)
        Finally
            If (objActiveDocument Is Nothing = False) Then
                objActiveDocument.Close(False)
                Marshal.ReleaseComObject(objActiveDocument)
                objActiveDocument = Nothing
            End If

            If (objAutoCADApplication Is Nothing = False) Then
                objAutoCADApplication.Quit()
                Marshal.ReleaseComObject(objAutoCADApplication)
                objAutoCADApplication = Nothing
            End If
        End Try
    End Sub

#End Region

End Class
