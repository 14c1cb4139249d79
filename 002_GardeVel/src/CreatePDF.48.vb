' Converts a DWG drawing to PDF by driving AutoCAD through late-bound COM and printing one of its
' layouts. Each public method first checks that the drawing exists and starts pdfosend.exe hidden,
' before AutoCAD plots, to answer the save dialog. The two G_CreatePDFfromAutoCAD overloads plot
' to a PostScript printer, wait for the temporary .ps file and hand it to BuildPDF.
' CreatePDFfromAutoCAD plots straight to an Acrobat writer and picks its setup from
' AcrobatVersion(). Every path closes the document and quits AutoCAD in a Finally block, and any
' failure inside the Try is rethrown wrapped in a new Exception.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.IO
Imports Microsoft.Win32
Imports System.Reflection

Partial Public NotInheritable Class CreatePDF

#Region "declarations"


#End Region

#Region "autocad"

    ''' <summary>
    ''' Does not work with DWG files containing OLE objects
    ''' </summary>
    ''' <param name="strPDFFile">The full path of the PDF file that is to be created</param>
    ''' <param name="strDWGFile">The full path of the DWG file that contains the layout to be printed</param>
    ''' <param name="varLayout">varLayout should be set to the name of the layout tab that is to be printed. 
    ''' Setting varLayout to Nothing will cause the current layout to be used.</param>
    ''' <param name="strPrinter">The name of the printer that AutoCAD is to use as the PDF writer.
    ''' Default printer is: Generic PostScript Printer</param>
    ''' <param name="strPassword">The password needed to open the AutoCAD file</param>
    ''' <param name="strSaveWindowCaption">The text the Save Window caption that pops up with the 'save file' dialog</param>
    ''' <remarks>Does not work with DWG files containing OLE objects</remarks>
    Public Sub G_CreatePDFfromAutoCAD(ByVal strPDFFile As String, ByVal strDWGFile As String, _
        ByVal varLayout As Object, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String, _
        ByVal strPassword As String, ByVal strSaveWindowCaption As String)
        Dim intTimer As Integer
        Const ERROR_MSG As String = "File " & ""
        ' This check runs before the Try, so a missing drawing raises the plain Err.Raise error
        ' without the Exception wrapping done in the Catch.
        If Not File.Exists(strDWGFile) Then
            Err.Raise(APP_ERROR, _
                Assembly.GetExecutingAssembly.GetName.Name, ERROR_MSG & strDWGFile & " does not exist.")
            Exit Sub
        End If
        Dim strPSFilePath As String
        Dim objAcApp As Object, objAcDoc As Object
        Dim objLayouts As Object
        Try
            ' The temporary PostScript path is TempFilePath followed by UniqueFileName() and
            ' ".ps", so separate calls write separate files.
            strPSFilePath = TempFilePath
            strPSFilePath = strPSFilePath & UniqueFileName() & ".ps"
            ' Clearing any leftover file means the later WaitForFileCreation sees only the file
            ' this plot writes.
            If File.Exists(strPSFilePath) Then
                Kill(strPSFilePath)
            End If
            ' A blank caption falls back to "print to file", which is also the fixed first
            ' tilde-separated argument passed to the helper.
            If Trim(strSaveWindowCaption) = "" Then
                strSaveWindowCaption = "print to file"
            End If
            ' The helper starts before AutoCAD plots, so it is already running when the save
            ' dialog appears. Its arguments are tilde-separated: "print to file", the caption and
            ' the .ps path, each followed by "~".
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                intTimer = Shell(m_strWinSysDir & "\pdfosend.exe " & _
                                    "print to file~" & strSaveWindowCaption & "~" & strPSFilePath & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                intTimer = Shell(m_strAppPath & "\pdfosend.exe " & _
                                    "print to file~" & strSaveWindowCaption & "~" & strPSFilePath & "~", AppWinStyle.Hide)
            Else
                ' This raise sits inside the Try, so the Catch below rewraps it in a new
                ' Exception.
                Err.Raise(APP_ERROR, _
                    Nothing, PDFSEND_MSG)
            End If
            ' Option Strict Off lets these Object variables call AutoCAD members that are resolved
            ' only at run time.
            objAcApp = CreateObject("AutoCAD.Application")
            ' A blank or whitespace password opens the drawing with two arguments. Otherwise the
            ' password is passed as the third argument.
            If Trim(strPassword) = "" Then
                objAcDoc = objAcApp.Application.Documents.Open(strDWGFile, True)
            Else
                objAcDoc = objAcApp.Application.Documents.Open(strDWGFile, True, strPassword)
            End If

            ' A Nothing layout keeps whatever layout the drawing opens with. Otherwise the value
            ' indexes the Layouts collection and becomes the active layout, so a name that does
            ' not exist fails there and is wrapped by the Catch.
            If Not (varLayout Is Nothing) Then
                objLayouts = objAcDoc.Layouts(varLayout)
                objAcDoc.ActiveLayout = objLayouts
            End If

            If Trim(strPrinter) = "" Then
                strPrinter = PRINT_DRIVER
            End If

            ' The printer writes its output through the save dialog, which the helper fills with
            ' strPSFilePath.
            objAcDoc.Plot.PlotToDevice(strPrinter)

            ' Conversion must not start until the PostScript file exists, so this wait comes
            ' between the plot and BuildPDF.
            WaitForFileCreation(strPSFilePath)

            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            ' This overload passes no job options file and False for both trailing flags. The
            ' spooling overload passes its strJobOptionsFile and blnSpoolJobs instead.
            BuildPDF(strPSFilePath, strPDFFile, "", blnApplySecurity, False, False)
            Exit Sub
        Catch ex As Exception
            ' Both the message and the inner exception keep the original error text, so callers
            ' always receive a System.Exception.
            Throw New Exception(ex.ToString, ex)
        Finally
            ' The document is closed without saving before AutoCAD quits. Each COM reference is
            ' released so the AutoCAD process is not held open. This runs on both success and
            ' failure.
            If Not objAcDoc Is Nothing Then
                objAcDoc.Close(False)
                Marshal.ReleaseComObject(objAcDoc)
                objAcDoc = Nothing
            End If
            If Not objAcApp Is Nothing Then
                objAcApp.Quit()
                Marshal.ReleaseComObject(objAcApp)
                objAcApp = Nothing
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Same steps as the overload above, except that strJobOptionsFile and blnSpoolJobs are
    ''' forwarded to BuildPDF.
    ''' </summary>
    Public Sub G_CreatePDFfromAutoCAD(ByVal strPDFFile As String, _
        ByVal strDWGFile As String, ByVal varLayout As Object, _
        ByVal blnApplySecurity As Boolean, _
        ByVal strPrinter As String, _
        ByVal strPassword As String, _
        ByVal strSaveWindowCaption As String, _
        ByVal blnSpoolJobs As Boolean, _
        ByVal strJobOptionsFile As String)
        Dim intTimer As Integer
        Const ERROR_MSG As String = "File " & ""
        If Not File.Exists(strDWGFile) Then
            Err.Raise(APP_ERROR, _
                Assembly.GetExecutingAssembly.GetName.Name, ERROR_MSG & strDWGFile & " does not exist.")
            Exit Sub
        End If
        Dim strPSFilePath As String
        Dim objAcApp As Object, objAcDoc As Object
        Dim objLayouts As Object
        Try
            strPSFilePath = TempFilePath
            strPSFilePath = strPSFilePath & UniqueFileName() & ".ps"
            If File.Exists(strPSFilePath) Then
                Kill(strPSFilePath)
            End If
            If Trim(strSaveWindowCaption) = "" Then
                strSaveWindowCaption = "print to file"
            End If
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                intTimer = Shell(m_strWinSysDir & "\pdfosend.exe " & _
                                    "print to file~" & strSaveWindowCaption & "~" & strPSFilePath & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                intTimer = Shell(m_strAppPath & "\pdfosend.exe " & _
                                    "print to file~" & strSaveWindowCaption & "~" & strPSFilePath & "~", AppWinStyle.Hide)
            Else
                ' As in the other overload, this raise is caught and rewrapped at the Catch below.
                Err.Raise(APP_ERROR, _
                    Nothing, PDFSEND_MSG)

            End If
            objAcApp = CreateObject("AutoCAD.Application")
            If Trim(strPassword) = "" Then
                objAcDoc = objAcApp.Application.Documents.Open(strDWGFile, True)
            Else
                objAcDoc = objAcApp.Application.Documents.Open(strDWGFile, True, strPassword)
            End If

            If Not (varLayout Is Nothing) Then
                objLayouts = objAcDoc.Layouts(varLayout)
                objAcDoc.ActiveLayout = objLayouts
            End If

            If Trim(strPrinter) = "" Then
                strPrinter = PRINT_DRIVER
            End If

            objAcDoc.Plot.PlotToDevice(strPrinter)

            WaitForFileCreation(strPSFilePath)

            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            ' The job options file and the spooling flag differ from the first overload. The third
            ' flag stays False here as well.
            BuildPDF(strPSFilePath, strPDFFile, strJobOptionsFile, blnApplySecurity, False, blnSpoolJobs)
            Exit Sub
        Catch ex As Exception
            ' Wraps any failure, including the helper-missing raise, in a new Exception that keeps
            ' the original as its inner exception.
            Throw New Exception(ex.ToString, ex)
        Finally
            If Not objAcDoc Is Nothing Then
                objAcDoc.Close(False)
                Marshal.ReleaseComObject(objAcDoc)
                objAcDoc = Nothing
            End If
            If Not objAcApp Is Nothing Then
                objAcApp.Quit()
                Marshal.ReleaseComObject(objAcApp)
                objAcApp = Nothing
            End If

        End Try

    End Sub


    ''' <summary>
    ''' IMPORTANT NOTES: 
    ''' 1. If you are unable to create PDF files with font embedded from ACAD 2000 or from ACAD LT 2002/2st, 
    ''' you need to set the "Override PDFWriter settings for DWF, DWG, and DXF files in the Adobe Acrobat (PDFWriter) 
    ''' TSR Setup"  > "Options" to NO.
    ''' 2. Your Acrobat Distiller security settings is overriden by Autocad's Acrobat PDFWriter settings. 
    ''' So if you must use 40/128 bit encryption, set both Acrobat PDFWriter and Acrobat Distiller settings 
    ''' to password protect the file.
    ''' 3. All AutoCAD version prints the layout from the top left corner instead of from paper center.
    ''' </summary>
    ''' <param name="strPDFFile">The full path of the PDF file to be created.</param>
    ''' <param name="strDWGFile">The full patch of the DWG file that contains the layout to be printed.</param>
    ''' <param name="varLayout">The varLayout should be set to the name of the layout tab that is to be printed. 
    ''' Setting varLayout to Nothing will cause the current layout to be used.</param>
    ''' <param name="strPDFWriter">Please note that in AutoCAD, the PDF Writer may also be used as an 
    ''' input file to the PDFMaker program or to a non-Adobe PDF conversion program. In AutoCAD LT, the PDF Writer 
    ''' may only be used as an input file to Adobe Acrobat Distiller or to a non-Adobe PDF conversion program.</param>
    ''' <param name="blnCloseAcrobat">This is just so you know that Acrobat PDFWriter is currently maintained 
    ''' open waiting for the next print jobs. Set blnCloseAcrobat to true, if you want to close Acrobat PDFWriter
    ''' to release the system resources.</param>
    ''' <param name="strSaveWindowCaption">The text that you would like to changed from the 
    ''' default Save on Window caption that pops up with the Save dialog of Acrobat PDFWriter 
    ''' to save the output file to. If you are maintaining your Save window caption as created 
    ''' and you need this functionality, then set strSaveWindowCaption = "".</param> 
    Public Sub CreatePDFfromAutoCAD(ByVal strPDFFile As String, ByVal strDWGFile As String, _
                        ByVal varLayout As Object, ByVal strPDFWriter As String, _
                        ByVal blnCloseAcrobat As Boolean, _
                        ByVal strSaveWindowCaption As String)

        'Create PDF from AutoCAD

        Dim intTimer As Integer
        Const ERROR_MSG As String = "File " & ""

        If Not File.Exists(strDWGFile) Then
            Err.Raise(APP_ERROR, _
                Assembly.GetExecutingAssembly.GetName.Name, ERROR_MSG & strDWGFile & " does not exist.")
            Exit Sub
        End If
        Dim objAcApp As Object, objAcDoc As Object
        Dim objLayouts As Object
        Dim regkey As RegistryKey

        Try
            'Set PDFWRITER
            If Val(AcrobatVersion()) > 5 Then
                ' Val reads the leading number of AcrobatVersion(). For example, "6.0" gives 6 and
                ' takes this path, where the writer name comes from PrinterName() and the caller's
                ' strPDFWriter is ignored. "5" gives 5 and takes the Else path.
                strPDFWriter = PrinterName()
            Else
                ' Only the older-writer path honours the caller's strPDFWriter, defaulting to
                ' "Acrobat PDFWriter" when it is blank.
                If Trim(strPDFWriter) = "" Then
                    strPDFWriter = "Acrobat PDFWriter"
                End If
                'Set the Output PDF FileName
                regkey = Registry.CurrentUser.OpenSubKey _
                ("Software\\Adobe\\Acrobat PDFWriter", True)
                ' The older writer gets its output name from the PDFFilename value under the
                ' current user's Acrobat PDFWriter key, so no helper is started on this path.
                regkey.SetValue("PDFFilename", strPDFFile)
                regkey.Close()
                regkey = Nothing
            End If

            ' Removing an old PDF lets the later wait detect the new one. On the older path, it
            ' also stops a stale file from being mistaken for output.
            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            If Val(AcrobatVersion()) > 5 Then
                If Trim(strSaveWindowCaption) = "" Then
                    strSaveWindowCaption = "save pdf file as"
                End If
                ' The helper is used only for the newer writer. It receives "save pdf file as",
                ' the caption and the final PDF path, so this path writes the PDF directly with no
                ' PostScript step.
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    intTimer = Shell(m_strWinSysDir & "\pdfosend.exe " & _
                                        "save pdf file as~" & strSaveWindowCaption & "~" & strPDFFile & "~", AppWinStyle.Hide)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    intTimer = Shell(m_strAppPath & "\pdfosend.exe " & _
                                        "save pdf file as~" & strSaveWindowCaption & "~" & strPDFFile & "~", AppWinStyle.Hide)
                Else
                    Err.Raise(APP_ERROR, _
                        Nothing, PDFSEND_MSG)
                End If

            End If
            objAcApp = CreateObject("AutoCAD.Application")
            ' Unlike the G_ overloads, no password is passed here.
            objAcDoc = objAcApp.Application.Documents.Open(strDWGFile, True)


            If Not (varLayout Is Nothing) Then
                objLayouts = objAcDoc.Layouts(varLayout)
                objAcDoc.ActiveLayout = objLayouts
            End If
            objAcDoc.Plot.PlotToDevice(strPDFWriter)
            ' Only the newer writer path waits for the PDF and may close Acrobat. On the older
            ' path the method returns right after the plot call, and blnCloseAcrobat has no
            ' effect.
            If Val(AcrobatVersion()) > 5 Then
                WaitForFileCreation(strPDFFile)
                If blnCloseAcrobat Then
                    CloseAcrobat()
                End If
            End If
            Exit Sub
        Catch ex As Exception
            ' As in the G_ overloads, every failure inside the Try reaches the caller as a wrapped
            ' System.Exception.
            Throw New Exception(ex.ToString, ex)
        Finally
            If Not objAcDoc Is Nothing Then
                objAcDoc.Close(False)
                Marshal.ReleaseComObject(objAcDoc)
                objAcDoc = Nothing
            End If
            If Not objAcApp Is Nothing Then
                objAcApp.Quit()
                Marshal.ReleaseComObject(objAcApp)
                objAcApp = Nothing
            End If
        End Try

    End Sub
#End Region

End Class
