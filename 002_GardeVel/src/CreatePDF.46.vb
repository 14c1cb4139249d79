' Converts a drawing file to PDF by driving AutoCAD through late-bound COM. Each public method
' checks that the drawing exists, starts the hidden pdfosend.exe helper without waiting, creates
' an AutoCAD instance, opens the drawing, plots it, and closes the document and quits AutoCAD in a
' Finally block. The three CreatePDFfromAutoCAD overloads plot straight to a PDF device, which
' they choose from the Acrobat version. Above 5 they use PrinterName; otherwise they use a writer
' name and set a PDFFilename registry value under the current user. G_CreatePDFfromAutoCAD instead
' plots to a PostScript device into a uniquely named temporary file and hands that file to
' BuildPDF. Any failure inside the Try comes back as a new Exception that wraps the original.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports Microsoft.Win32
Imports System.Diagnostics
Imports System.Management

Partial Public NotInheritable Class CreatePDF

    'Error constants

    'AutoCAD error constants

    'Module level variables to store app (DLL) and window system paths

    'Print AutoCAD to PDF fast
    Public Sub CreatePDFfromAutoCAD(ByVal strPDFFile As String, ByVal strDWGFile As String, ByVal varLayout As Object)
        ' Late-bound Object references: members such as Documents, Layouts and Plot are resolved
        ' at run time, so a misspelt member fails only when its line executes.
        Dim objAutoCAD As Object
        Dim objDocument As Object
        Dim objpreLayout As Object
        ' Holds the plot device name that is finally handed to PlotToDevice.
        Dim strPDFWriter As String

        ' Check if file exists
        If Not File.Exists(strDWGFile) Then
            'Error - Raise an error using the module's Name
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name, _
            "File " & strDWGFile & " does not exist.")
            Exit Sub
        End If

        ' Everything that starts AutoCAD sits inside this Try, so the Finally can close the
        ' document and quit AutoCAD even when a later step throws.
        Try
            ' Val reads only the leading number of the version text: "6.0" gives 6 and takes this
            ' branch, while "5.05" gives 5 and an empty or non-numeric string gives 0, and both of
            ' those fall to the PDFWriter branch.
            If Val(AcrobatVersion()) > 5 Then 'Acrobat 6 print (directly onto the PDF creation)
                ' No registry value is written in this branch; the output path reaches the printer
                ' only through the helper's arguments further down.
                strPDFWriter = PrinterName()
            Else
                'Set Acrobat PDFwriter default setting for the PDFFile name (Acrobat 4 and 5)
                strPDFWriter = "Acrobat PDFWriter"
                Dim AdobeACRead As RegistryKey
                ' The key is opened writable and PDFFilename is set to the target path; if the key
                ' is absent, OpenSubKey returns Nothing, SetValue then throws, and the Catch wraps
                ' that error.
                AdobeACRead = Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                AdobeACRead.SetValue("PDFFilename", strPDFFile)
                AdobeACRead.Close()
                AdobeACRead = Nothing
            End If

            'Kill current PDFFile
            If File.Exists(strPDFFile) Then Kill(strPDFFile)

            'Start PDFSEND in a new process
            If Val(AcrobatVersion()) > 5 Then 'Acrobat 6 print (directly)
                ' Shell is called with Wait set to False, so the hidden helper runs alongside this
                ' method and is already running when PlotToDevice starts. Its argument is three
                ' tilde-terminated fields: the same caption text twice, then the output path.
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    'Try to shell pdfosend first from window's system dir
                    Microsoft.VisualBasic.Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~save pdf file as~" & _
                       strPDFFile & _
                       "~", _
                       AppWinStyle.Hide, _
                       False)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    'Then, try to shell pdfosend from this dll path
                    Microsoft.VisualBasic.Shell(m_strAppPath & "\pdfosend.exe save pdf file as~save pdf file as~" & _
                       strPDFFile & _
                       "~", _
                       AppWinStyle.Hide, _
                       False)
                Else 'Error - Raise an error using the module's Name
                    ' Err.Raise throws here, inside the Try, so the Catch wraps it and the Finally
                    ' finds that AutoCAD has not yet been created.
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If
            End If

            'Create a new instance of AutoCAD
            objAutoCAD = CreateObject("AutoCAD.Application")

            'Get a reference to the Documents collection
            With objAutoCAD.Application
                ' The second argument of Documents.Open is ReadOnly, so the drawing is opened
                ' read-only.
                objDocument = .Documents.Open(strDWGFile, True)
            End With

            'Set a reference to the current layout/view
            If Not (varLayout Is Nothing) Then
                With objDocument
                    ' varLayout goes straight to the Layouts collection, so it may be a layout
                    ' name or an index; Nothing leaves the layout the drawing opened with, and an
                    ' unknown name makes this line throw.
                    objpreLayout = .Layouts(varLayout)
                    .ActiveLayout = objpreLayout
                End With
            End If

            'Plot the drawing to the PDF writer
            With objDocument
                ' PlotToDevice plots the active layout, which is the chosen one if varLayout was
                ' given, to the named device.
                .Plot.PlotToDevice(strPDFWriter)
            End With

            If Val(AcrobatVersion()) > 5 Then 'Acrobat 6 print
                ' Only the version-above-5 path waits for the PDF before the Finally quits
                ' AutoCAD; the PDFWriter path returns right after the plot call.
                WaitForFileCreation(strPDFFile)
            End If
        Catch ex As Exception
            ' The new message is the full ToString of the original, stack trace included, and the
            ' original is kept as InnerException.
            Throw New Exception(ex.ToString(), ex)
        Finally
            'Clean-up time ;-)
            If Not (objDocument Is Nothing) Then
                ' Close(False) discards any changes to the drawing; each reference is set to
                ' Nothing after release, so the checks that follow skip objects already released.
                objDocument.Close(False)
                Call Marshal.ReleaseComObject(objDocument)
                objDocument = Nothing
            End If

            'Quit and release AutoCAD
            If Not (objAutoCAD Is Nothing) Then
                ' Quit ends the AutoCAD instance this method created, and ReleaseComObject then
                ' drops this method's reference to it.
                objAutoCAD.Quit()
                Call Marshal.ReleaseComObject(objAutoCAD)
                objAutoCAD = Nothing
            End If
        End Try

        'Clean-up time ;-)
        If Not (objDocument Is Nothing) Then
            objDocument.Close()
            Call Marshal.ReleaseComObject(objDocument)
            objDocument = Nothing
        End If

        'Quit and release AutoCAD
        If Not (objAutoCAD Is Nothing) Then
            objAutoCAD.Quit()
            Call Marshal.ReleaseComObject(objAutoCAD)
            objAutoCAD = Nothing
        End If

        'Error capture
        If Err.Number <> 0 Then
            Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name, Err.Description)
        End If
    End Sub

    'Print AutoCAD to PDF fast (same as the CreatePDFfromAutoCAD above but adds a strPDFWriter parameter that can be passed in)
    Public Sub CreatePDFfromAutoCAD(ByVal strPDFFile As String, ByVal strDWGFile As String, ByVal varLayout As Object, ByVal strPDFWriter As String)
        Dim objAutoCAD As Object
        Dim objDocument As Object
        Dim objpreLayout As Object

        ' Check if file exists
        If Not File.Exists(strDWGFile) Then
            'Error - Raise an error using the module's Name
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name, _
            "File " & strDWGFile & " does not exist.")
            Exit Sub
        End If

        Try
            If Val(AcrobatVersion()) > 5 Then 'Acrobat 6 print (directly onto the PDF creation)
                ' The caller's strPDFWriter is overwritten here, so the parameter only takes
                ' effect when the version is 5 or below.
                strPDFWriter = PrinterName()
            Else
                ' A blank or whitespace-only name falls back to Acrobat PDFWriter; any other name
                ' is plotted to as given, and the PDFFilename registry value is written either
                ' way.
                If Trim(strPDFWriter) = "" Then
                    'Set Acrobat PDFwriter default setting for the PDFFile name (Acrobat 4 and 5)
                    strPDFWriter = "Acrobat PDFWriter"
                End If
                Dim AdobeACRead As RegistryKey
                AdobeACRead = Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                AdobeACRead.SetValue("PDFFilename", strPDFFile)
                AdobeACRead.Close()
                AdobeACRead = Nothing
            End If

            'Kill current PDFFile
            If File.Exists(strPDFFile) Then Kill(strPDFFile)

            'Start PDFSEND in a new process
            If Val(AcrobatVersion()) > 5 Then 'Acrobat 6 print (directly)
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    'Try to shell pdfosend first from window's system dir
                    Microsoft.VisualBasic.Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~save pdf file as~" & _
                       strPDFFile & _
                       "~", _
                       AppWinStyle.Hide, _
                       False)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    'Then, try to shell pdfosend from this dll path
                    Microsoft.VisualBasic.Shell(m_strAppPath & "\pdfosend.exe save pdf file as~save pdf file as~" & _
                       strPDFFile & _
                       "~", _
                       AppWinStyle.Hide, _
                       False)
                Else 'Error - Raise an error using the module's Name
                    ' Thrown inside the Try, so the Catch wraps it before AutoCAD is started.
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If
            End If

            'Create a new instance of AutoCAD
            objAutoCAD = CreateObject("AutoCAD.Application")

            'Get a reference to the Documents collection
            With objAutoCAD.Application
                objDocument = .Documents.Open(strDWGFile, True)
            End With

            'Set a reference to the current layout/view
            If Not (varLayout Is Nothing) Then
                With objDocument
                    objpreLayout = .Layouts(varLayout)
                    .ActiveLayout = objpreLayout
                End With
            End If

            'Plot the drawing to the PDF writer
            With objDocument
                ' In the version-5-or-below path this is the caller's device name, or the default
                ' that replaced a blank one.
                .Plot.PlotToDevice(strPDFWriter)
            End With

            If Val(AcrobatVersion()) > 5 Then 'Acrobat 6 print
                ' The wait targets strPDFFile, which was deleted before the plot, so only a newly
                ' written file can satisfy it.
                WaitForFileCreation(strPDFFile)
            End If
        Catch ex As Exception
            ' Same wrapping as the other overloads: the full text of the original becomes the
            ' message, and the original stays as InnerException.
            Throw New Exception(ex.ToString(), ex)
        Finally
            'Clean-up time ;-)
            If Not (objDocument Is Nothing) Then
                objDocument.Close(False)
                Call Marshal.ReleaseComObject(objDocument)
                objDocument = Nothing
            End If

            'Quit and release AutoCAD
            If Not (objAutoCAD Is Nothing) Then
                objAutoCAD.Quit()
                Call Marshal.ReleaseComObject(objAutoCAD)
                objAutoCAD = Nothing
            End If
        End Try

        'Clean-up time ;-)
        If Not (objDocument Is Nothing) Then
            objDocument.Close()
            Call Marshal.ReleaseComObject(objDocument)
            objDocument = Nothing
        End If

        'Quit and release AutoCAD
        If Not (objAutoCAD Is Nothing) Then
            objAutoCAD.Quit()
            Call Marshal.ReleaseComObject(objAutoCAD)
            objAutoCAD = Nothing
        End If

        'Error capture
        If Err.Number <> 0 Then
            Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name, Err.Description)
        End If
    End Sub

    'Print AutoCAD to PDF fast (same as the CreatePDFfromAutoCAD above but adds a strPDFWriter parameter that can be passed in)
    Public Sub CreatePDFfromAutoCAD(ByVal strPDFFile As String, ByVal strDWGFile As String, ByVal varLayout As Object, _
    ByVal strPDFWriter As String, ByVal blnCloseAcrobat As Boolean)
        Dim objAutoCAD As Object
        Dim objDocument As Object
        Dim objpreLayout As Object

        ' Check if file exists
        If Not File.Exists(strDWGFile) Then
            'Error - Raise an error using the module's Name
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name, _
            "File " & strDWGFile & " does not exist.")
            Exit Sub
        End If

        Try
            If Val(AcrobatVersion()) > 5 Then 'Acrobat 6 print (directly onto the PDF creation)
                ' As in the four-argument overload, a version above 5 replaces any device name the
                ' caller passed.
                strPDFWriter = PrinterName()
            Else
                ' A blank name selects Acrobat PDFWriter; a non-blank one is kept, but the
                ' PDFFilename registry value still receives the target path.
                If Trim(strPDFWriter) = "" Then
                    'Set Acrobat PDFwriter default setting for the PDFFile name (Acrobat 4 and 5)
                    strPDFWriter = "Acrobat PDFWriter"
                End If
                Dim AdobeACRead As RegistryKey
                AdobeACRead = Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                AdobeACRead.SetValue("PDFFilename", strPDFFile)
                AdobeACRead.Close()
                AdobeACRead = Nothing
            End If

            'Kill current PDFFile
            If File.Exists(strPDFFile) Then Kill(strPDFFile)

            'Start PDFSEND in a new process
            If Val(AcrobatVersion()) > 5 Then 'Acrobat 6 print (directly)
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    'Try to shell pdfosend first from window's system dir
                    Microsoft.VisualBasic.Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~save pdf file as~" & _
                       strPDFFile & _
                       "~", _
                       AppWinStyle.Hide, _
                       False)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    'Then, try to shell pdfosend from this dll path
                    Microsoft.VisualBasic.Shell(m_strAppPath & "\pdfosend.exe save pdf file as~save pdf file as~" & _
                       strPDFFile & _
                       "~", _
                       AppWinStyle.Hide, _
                       False)
                Else 'Error - Raise an error using the module's Name
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If
            End If

            'Create a new instance of AutoCAD
            objAutoCAD = CreateObject("AutoCAD.Application")

            'Get a reference to the Documents collection
            With objAutoCAD.Application
                objDocument = .Documents.Open(strDWGFile, True)
            End With

            'Set a reference to the current layout/view
            If Not (varLayout Is Nothing) Then
                With objDocument
                    objpreLayout = .Layouts(varLayout)
                    ' Setting ActiveLayout makes the chosen layout the one PlotToDevice prints.
                    .ActiveLayout = objpreLayout
                End With
            End If

            'Plot the drawing to the PDF writer
            With objDocument
                .Plot.PlotToDevice(strPDFWriter)
            End With

            If Val(AcrobatVersion()) > 5 Then 'Acrobat 6 print
                WaitForFileCreation(strPDFFile)
                ' blnCloseAcrobat acts only in the version-above-5 path and only after the wait
                ' for the PDF has returned; in the PDFWriter path it has no effect.
                If blnCloseAcrobat = True Then
                    CloseAcrobat()
                End If
            End If
        Catch ex As Exception
            ' Wrapped like the other overloads, so callers see one Exception type whatever step
            ' failed.
            Throw New Exception(ex.ToString(), ex)
        Finally
            'Clean-up time ;-)
            If Not (objDocument Is Nothing) Then
                ' The drawing is closed without saving before AutoCAD quits, so Quit is not held
                ' up by unsaved changes.
                objDocument.Close(False)
                Call Marshal.ReleaseComObject(objDocument)
                objDocument = Nothing
            End If

            'Quit and release AutoCAD
            If Not (objAutoCAD Is Nothing) Then
                objAutoCAD.Quit()
                Call Marshal.ReleaseComObject(objAutoCAD)
                objAutoCAD = Nothing
            End If
        End Try

        'Clean-up time ;-)
        If Not (objDocument Is Nothing) Then
            objDocument.Close()
            Call Marshal.ReleaseComObject(objDocument)
            objDocument = Nothing
        End If

        'Quit and release AutoCAD
        If Not (objAutoCAD Is Nothing) Then
            objAutoCAD.Quit()
            Call Marshal.ReleaseComObject(objAutoCAD)
            objAutoCAD = Nothing
        End If

        'Error capture
        If Err.Number <> 0 Then
            Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name, Err.Description)
        End If
    End Sub

    'Print AutoCAD to .ps then to PDF
    Public Sub G_CreatePDFfromAutoCAD(ByVal strPDFFile As String, ByVal strDWGFile As String)

        ' Check if file exists
        If Not File.Exists(strDWGFile) Then
            'Error - Raise an error using the module's Name
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name, _
            "File " & strDWGFile & " does not exist.")
            Exit Sub
        End If

        Dim objAutoCAD As Object
        Dim objDocument As Object

        ' Full path of the intermediate PostScript file; it is both given to the helper and waited
        ' on after the plot.
        Dim strTemp As String

        Try
            ' The name is TempFilePath followed directly by UniqueFileName() and ".ps", with no
            ' separator added here.
            strTemp = TempFilePath
            strTemp &= UniqueFileName() & ".ps"

            'Kill current a/ PS file that is the same name as an temp file
            If File.Exists(strTemp) Then Kill(strTemp)

            'Start PDFSEND in a new process
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                'Try to shell pdfosend first from window's system dir
                Microsoft.VisualBasic.Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & _
                   strTemp & _
                   "~", _
                   AppWinStyle.Hide, _
                   False)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                'Then, try to shell pdfosend from this dll path
                Microsoft.VisualBasic.Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & _
                   strTemp & _
                   "~", _
                   AppWinStyle.Hide, _
                   False)
            Else 'Error - Raise an error using the module's Name
                ' Raised inside the Try, so it is wrapped by the Catch and AutoCAD is never
                ' started.
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            'Create a new instance of AutoCAD
            objAutoCAD = CreateObject("AutoCAD.Application")

            'Get a reference to the Documents collection
            With objAutoCAD.Application
                ' Opened read-only, like the direct overloads.
                objDocument = .Documents.Open(strDWGFile, True)
            End With

            'Plot the drawing to the Generic PostScript Printer
            With objDocument
                ' No layout is selected in this path, so the layout the drawing opened with is
                ' plotted to PRINT_DRIVER. The temporary path was already handed to the helper for
                ' the print-to-file prompt.
                .Plot.PlotToDevice(PRINT_DRIVER)
            End With
            ' The wait is on the PostScript file, not on the PDF, because the PDF is produced
            ' afterwards by BuildPDF.
            WaitForFileCreation(strTemp)

            ' Any existing PDF at the target path is removed only after the plot has finished,
            ' just before conversion, rather than before plotting as in the direct overloads.
            If File.Exists(strPDFFile) Then Kill(strPDFFile)
            'Call Ghostscript and build the PDF
            BuildPDF(strTemp, strPDFFile, "", False, False, False)

        Catch ex As Exception
            ' BuildPDF failures are wrapped here too, and the Finally still closes AutoCAD
            ' afterwards.
            Throw New Exception(ex.ToString(), ex)
        Finally
            'Clean-up time ;-)
            If Not (objDocument Is Nothing) Then
                ' AutoCAD stays open through the Ghostscript step and is closed only here, after
                ' BuildPDF returns or throws.
                objDocument.Close(False)
                Call Marshal.ReleaseComObject(objDocument)
                objDocument = Nothing
            End If

            'Quit and release AutoCAD
            If Not (objAutoCAD Is Nothing) Then
                ' Quits and releases the instance created by this call; there is no cleanup code
                ' after the Try in this method.
                objAutoCAD.Quit()
                Call Marshal.ReleaseComObject(objAutoCAD)
                objAutoCAD = Nothing
            End If
        End Try
    End Sub

End Class
