' Plots CAD drawings through AutoCAD COM automation to a PDF printer or to a PostScript
' print-to-file driver. Each public method checks that the drawing exists and deletes any old
' output. Where it is used, it starts the hidden pdfosend.exe helper with a tilde-separated dialog
' caption and target path. It then opens the drawing read-only, can activate a layout, plots, and
' closes the document and quits AutoCAD in Finally. The Acrobat version picks the PDF route: at 5
' or below the target name goes into the PDFWriter registry key, and above 5 it goes to the
' helper.
Imports Microsoft.Win32
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Imports System.Drawing.Printing.PrintDocument


Partial Public NotInheritable Class CreatePDF
    ''' <summary>
    ''' Error number given to every Err.Raise in this class.
    ''' </summary>

    ''' <summary>
    ''' Plots strDWGFile to a PDF at strPDFFile, or to the layout named or indexed by varLayout when
    ''' it is not Nothing, and can close Acrobat afterwards. A blank strPassword opens the drawing
    ''' without one.
    ''' </summary>
    Public Sub CreatePDFfromAutoCAD(ByVal strPDFFile As String, ByVal strDWGFile As String, _
                                             ByVal varLayout As Object, ByVal strPDFWriter As String, _
                                             ByVal blnCloseAcrobat As Boolean, _
                                             ByVal strSaveWindowCaption As String, ByVal strPassword As String)
        ' This check runs before the Try, so the raised error reaches the caller as is rather than
        ' being rewrapped by the Catch below.
        If Not File.Exists(strDWGFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " + strDWGFile + " does not exist.")
            Exit Sub
        End If

        Dim objAutoCAD As Object
        Dim varDoc As Object
        Dim varLayouts As Object
        Dim varResult As Integer
        Dim regSoftWare As RegistryKey

        Try
            ' Val reads the leading number of the version text, so "6.0" gives 6 and takes the
            ' helper route, while "5.0" gives 5 and "" gives 0, both taking the registry route.
            If Val(AcrobatVersion()) > 5 Then
                ' The caller's strPDFWriter is overwritten here, so it only matters for Acrobat 5
                ' or below.
                strPDFWriter = PrinterName()
            Else
                If Trim(strPDFWriter) = "" Then
                    strPDFWriter = "Acrobat PDFWriter"
                End If
                ' OpenSubKey opens the key writable and returns Nothing if the key is absent, so
                ' SetValue would then fail and the Catch would rewrap that failure.
                regSoftWare = Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                regSoftWare.SetValue("PDFFilename", strPDFFile)
                regSoftWare.Close()
                regSoftWare = Nothing
            End If

            ' Removing an earlier file means a file found later can only be the new plot output.
            If File.Exists(strPDFFile) Then Kill(strPDFFile)

            If Val(AcrobatVersion()) > 5 Then
                If Trim(strSaveWindowCaption) = "" Then
                    strSaveWindowCaption = "save pdf file as"
                End If
                If File.Exists(m_strWinSysDir + "\pdfosend.exe") Then
                    ' Shell returns without waiting, so the helper is already running when the
                    ' plot below opens the save dialog. Its argument is a fixed text followed by
                    ' the caption and path, each ended by "~".
                    varResult = Shell(m_strWinSysDir + "\pdfosend.exe save pdf file as~" + strSaveWindowCaption + "~" + strPDFFile + "~", AppWinStyle.Hide)
                ElseIf File.Exists(m_strAppPath + "\pdfosend.exe") Then
                    varResult = Shell(m_strAppPath + "\pdfosend.exe save pdf file as~" + strSaveWindowCaption + "~" + strPDFFile + "~", AppWinStyle.Hide)
                Else
                    ' Raised inside the Try, so the caller gets it wrapped by the Catch, with the
                    ' nothing plotted and AutoCAD never started.
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If

            End If

            objAutoCAD = CreateObject("AutoCAD.Application")
            If Trim(strPassword) = "" Then
                ' The second argument opens the drawing read-only, so the source file is not
                ' changed.
                varDoc = objAutoCAD.Application.Documents.Open(strDWGFile, True)
            Else
                varDoc = objAutoCAD.Application.Documents.Open(strDWGFile, True, strPassword)
            End If

            If Not varLayout Is Nothing Then
                ' varLayout is passed straight to the Layouts collection, which then becomes the
                ' active layout that gets plotted.
                varLayouts = varDoc.Layouts(varLayout)
                varDoc.ActiveLayout = varLayouts
            End If
            varDoc.Plot.PlotToDevice(strPDFWriter)

            ' Only the helper route waits here. On the registry route the method returns once
            ' PlotToDevice returns.
            If Val(AcrobatVersion()) > 5 Then
                WaitForFileCreation(strPDFFile)

                If blnCloseAcrobat Then
                    CloseAcrobat()
                End If
            End If

        Catch err As Exception
            ' err.ToString carries the type, message and stack trace into the new message, and the
            ' original exception is kept as InnerException.
            Throw New Exception(err.ToString, err)
        Finally
            ' The document is closed without saving before AutoCAD quits, and each COM object is
            ' released so the AutoCAD process is not held open.
            If Not varDoc Is Nothing Then
                varDoc.Close(False)
                Marshal.ReleaseComObject(varDoc)
                varDoc = Nothing
            End If

            If Not objAutoCAD Is Nothing Then
                objAutoCAD.Quit()
                Marshal.ReleaseComObject(objAutoCAD)
                objAutoCAD = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Plots the drawing's current layout to the generic PostScript driver, with the helper
    ''' answering the print-to-file dialog with strPSFile.
    ''' </summary>
    Public Sub G_CreatePSfromAutoCAD(ByVal strPSFile As String, ByVal strDWGFile As String)
        If Not File.Exists(strDWGFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " + strDWGFile + " does not exist.")
            Exit Sub
        End If
        Dim objAutoCAD As Object
        Dim varDoc As Object
        Dim varResult As Integer
        Try
            If File.Exists(strPSFile) Then Kill(strPSFile)
            If File.Exists(m_strWinSysDir + "\pdfosend.exe") Then
                ' Same helper as the PDF route but with "print to file" as both the fixed text and
                ' the caption, so it answers the driver's file prompt.
                varResult = Shell(m_strWinSysDir + "\pdfosend.exe print to file~print to file~" + strPSFile + "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath + "\pdfosend.exe") Then
                varResult = Shell(m_strAppPath + "\pdfosend.exe print to file~print to file~" + strPSFile + "~", AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            objAutoCAD = CreateObject("AutoCAD.Application")
            varDoc = objAutoCAD.Application.Documents.Open(strDWGFile, True)

            varDoc.Plot.PlotToDevice(PRINT_DRIVER)

            ' Waits because the helper writes the file after PlotToDevice has been called.
            WaitForFileCreation(strPSFile)

        Catch err As Exception
            Throw New Exception(err.ToString, err)
        Finally
            If Not varDoc Is Nothing Then
                ' Close is called with no argument here, unlike the PDF method, which passes
                ' False.
                varDoc.Close()
                Marshal.ReleaseComObject(varDoc)
                varDoc = Nothing
            End If

            If Not objAutoCAD Is Nothing Then
                objAutoCAD.Quit()
                Marshal.ReleaseComObject(objAutoCAD)
                objAutoCAD = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same as the two-argument overload, but first activates the layout named or indexed by
    ''' varLayout when it is not Nothing.
    ''' </summary>
    Public Sub G_CreatePSfromAutoCAD(ByVal strPSFile As String, ByVal strDWGFile As String, ByVal varLayout As Object)
        If Not File.Exists(strDWGFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " + strDWGFile + " does not exist.")
            Exit Sub
        End If
        Dim objAutoCAD As Object
        Dim varDoc As Object
        Dim varLayouts As Object
        Dim varResult As Integer
        Try
            If File.Exists(strPSFile) Then Kill(strPSFile)
            If File.Exists(m_strWinSysDir + "\pdfosend.exe") Then
                varResult = Shell(m_strWinSysDir + "\pdfosend.exe print to file~print to file~" + strPSFile + "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath + "\pdfosend.exe") Then
                varResult = Shell(m_strAppPath + "\pdfosend.exe print to file~print to file~" + strPSFile + "~", AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            objAutoCAD = CreateObject("AutoCAD.Application")
            varDoc = objAutoCAD.Application.Documents.Open(strDWGFile, True)

            If Not varLayout Is Nothing Then
                varLayouts = varDoc.Layouts(varLayout)
                varDoc.ActiveLayout = varLayouts
            End If
            varDoc.Plot.PlotToDevice(PRINT_DRIVER)

            WaitForFileCreation(strPSFile)

        Catch err As Exception
            Throw New Exception(err.ToString, err)
        Finally
            If Not varDoc Is Nothing Then
                varDoc.Close(False)
                Marshal.ReleaseComObject(varDoc)
                varDoc = Nothing
            End If

            If Not objAutoCAD Is Nothing Then
                objAutoCAD.Quit()
                Marshal.ReleaseComObject(objAutoCAD)
                objAutoCAD = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Same as the three-argument overload, but plots to strPrinter instead of always using the
    ''' generic PostScript driver.
    ''' </summary>
    Public Sub G_CreatePSfromAutoCAD(ByVal strPSFile As String, ByVal strDWGFile As String, ByVal varLayout As Object, ByVal strPrinter As String)
        If Not File.Exists(strDWGFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " + strDWGFile + " does not exist.")
            Exit Sub
        End If

        Dim objAutoCAD As Object
        Dim varDoc As Object
        Dim varLayouts As Object
        Dim varResult As Integer
        Try
            If File.Exists(strPSFile) Then Kill(strPSFile)
            If File.Exists(m_strWinSysDir + "\pdfosend.exe") Then
                varResult = Shell(m_strWinSysDir + "\pdfosend.exe print to file~print to file~" + strPSFile + "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath + "\pdfosend.exe") Then
                varResult = Shell(m_strAppPath + "\pdfosend.exe print to file~print to file~" + strPSFile + "~", AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            objAutoCAD = CreateObject("AutoCAD.Application")
            varDoc = objAutoCAD.Application.Documents.Open(strDWGFile, True)

            If Not varLayout Is Nothing Then
                varLayouts = varDoc.Layouts(varLayout)
                varDoc.ActiveLayout = varLayouts
            End If
            ' A blank or Nothing strPrinter falls back to the generic PostScript driver, since
            ' Trim of Nothing gives an empty string.
            If Trim(strPrinter) = "" Then
                strPrinter = PRINT_DRIVER
            End If
            varDoc.Plot.PlotToDevice(strPrinter)

            WaitForFileCreation(strPSFile)

        Catch err As Exception
            Throw New Exception(err.ToString, err)
        Finally
            ' Cleanup runs even when the plot or the wait fails, so AutoCAD is quit on every path
            ' that created it.
            If Not varDoc Is Nothing Then
                varDoc.Close(False)
                Marshal.ReleaseComObject(varDoc)
                varDoc = Nothing
            End If

            If Not objAutoCAD Is Nothing Then
                objAutoCAD.Quit()
                Marshal.ReleaseComObject(objAutoCAD)
                objAutoCAD = Nothing
            End If
        End Try
    End Sub
End Class
