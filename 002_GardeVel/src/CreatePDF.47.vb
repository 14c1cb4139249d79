' Converts a drawing to PDF by driving the CAD application through late-bound COM calls, which is
' why Option Strict is off and every CAD object is typed as Object. Each G_CreatePDFfromAutoCAD
' overload runs the same steps in the same order: check that the drawing exists, build a fresh
' PostScript temp path and delete any stale copy, start the pdfosend helper hidden with that path,
' open the drawing read-only, optionally switch layout, plot, wait for the PostScript file, delete
' any old PDF and pass the file to BuildPDF. The overloads differ only in the security flag given
' to BuildPDF, an optional printer name and an optional drawing password. The helper is looked for
' in m_strWinSysDir first and m_strAppPath second, and the Finally block closes any opened drawing
' without saving and quits any started CAD instance.
Option Strict Off
Option Explicit On

Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Runtime.InteropServices

Imports System
Imports System.Management

Partial Public NotInheritable Class CreatePDF

    ' Local constants

    ' Local error message constants

    ' Name of generic print driver

    ' Path where this software located.
    ' we used to get this through App.Path,
    ' but that doesn't work in DLLs.

    ' Path where Windows System is

#Region " CREATE PDF FROM AUTOCAD "
    '-----------------------------------------------------------------------------
    ' Function  : G_CreatePDFfromAutoCAD
    ' Purpose   : Creates PDF file from the given AutoCAD drawing
    '-----------------------------------------------------------------------------
    Public Sub G_CreatePDFfromAutoCAD(ByVal strPDFFile As String, _
        ByVal strDWGFile As String, ByVal varLayout As Object)

        ' The check runs before the Try, so a missing drawing reaches the caller as this raised
        ' error without being wrapped by the Catch, and no COM objects exist yet that need
        ' cleanup.
        If Not File.Exists(strDWGFile) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                "File " + strDWGFile + " does not exist.")
            Exit Sub
        End If

        Dim strPSfile As String
        Dim intShell As Integer
        ' The CAD references are declared outside the Try so the Finally block can reach them;
        ' they stay Nothing until creation succeeds, and the cleanup tests for exactly that.
        Dim oAcadApp As Object
        Dim oAcadDoc As Object
        Dim obj As Object

        Try
            ' Build the temp file name and remove any old copy
            strPSfile = Me.TempFilePath & Me.UniqueFileName & ".ps"
            ' Removing a leftover file with the same name means the file waited for below can only
            ' come from this plot.
            If File.Exists(strPSfile) Then Kill(strPSfile)

            ' Shell pdfosend.exe in the background
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                ' The helper is started before the plot begins and with window style 0, so it runs
                ' hidden; its whole argument is one tilde-separated string, so a temp path P gives
                ' "print to file~print to file~P~".
                intShell = Shell(m_strWinSysDir & "\pdfosend.exe" & _
                    " print to file~print to file~" & strPSfile & "~", 0)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                ' Fallback to the library's own folder, used only when the helper is not in the
                ' system directory.
                intShell = Shell(m_strAppPath & "\pdfosend.exe" & _
                    " print to file~print to file~" & strPSfile & "~", 0)
            Else
                ' Raised inside the Try, so the Catch wraps it, and the Finally block finds both
                ' CAD references still Nothing and does nothing.
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            ' Create Autocad application object
            oAcadApp = CreateObject("AutoCAD.Application")

            ' Open AutoCAD document
            obj = oAcadApp.Application.Documents
            ' The second argument True opens the drawing read-only, so the layout switch below is
            ' never written back, and Close(False) discards it.
            oAcadDoc = obj.Open(strDWGFile, True)

            ' Set the active layout
            If Not (varLayout Is Nothing) Then
                ' The Layouts collection is indexed by varLayout, so it can be a layout name or an
                ' index; when varLayout is Nothing, the layout that is active when the drawing
                ' opens is plotted.
                Dim objActiveLayout As Object = oAcadDoc.Layouts(varLayout)
                oAcadDoc.ActiveLayout = objActiveLayout
            End If

            ' Print to file
            oAcadDoc.Plot.PlotToDevice(PRINT_DRIVER)

            ' Wait for the PS and temp files to be created
            Me.WaitForFileCreation(strPSfile)

            ' Overwrite if PDF already exists
            If File.Exists(strPDFFile) Then Kill(strPDFFile)

            ' Distill PS file
            Me.BuildPDF(strPSfile, strPDFFile, "", False, False, False)

        Catch ex As Exception
            ' The new message is ex.ToString, so it carries the original type, message and stack
            ' trace as text, and the original exception stays available as InnerException.
            Throw New Exception(ex.ToString, ex)

        Finally
            ' Cleanup 
            If Not (oAcadDoc Is Nothing) Then
                ' False closes without saving; this runs after a successful conversion and after
                ' any failure once the drawing is open.
                oAcadDoc.Close(False)
                ' ReleaseComObject drops this process's reference through the runtime callable
                ' wrapper at once instead of waiting for garbage collection.
                Marshal.ReleaseComObject(oAcadDoc)
                oAcadDoc = Nothing
            End If

            If Not (oAcadApp Is Nothing) Then
                ' Quit comes only after the document is closed, because the document object
                ' belongs to this application instance.
                oAcadApp.Quit()
                Marshal.ReleaseComObject(oAcadApp)
                oAcadApp = Nothing
            End If
        End Try


    End Sub

    '-----------------------------------------------------------------------------
    ' Function  : G_CreatePDFfromAutoCAD
    ' Purpose   : overload version of G_CreatePDFfromAutoCAD with the extra library
    '             blnApplySecurity
    '-----------------------------------------------------------------------------
    Public Sub G_CreatePDFfromAutoCAD(ByVal strPDFFile As String, _
            ByVal strDWGFile As String, ByVal varLayout As Object, _
            ByVal blnApplySecurity As Boolean)

        ' As in the first overload, a missing drawing is raised before any temp file or COM object
        ' is created.
        If Not File.Exists(strDWGFile) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                "File " + strDWGFile + " does not exist.")
            Exit Sub
        End If

        Dim strPSfile As String
        Dim intShell As Integer
        Dim oAcadApp As Object
        Dim oAcadDoc As Object
        Dim obj As Object

        Try
            ' Build the temp file name and remove any old copy
            strPSfile = Me.TempFilePath & Me.UniqueFileName & ".ps"
            If File.Exists(strPSfile) Then Kill(strPSfile)

            ' Shell pdfosend.exe in the background
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                intShell = Shell(m_strWinSysDir & "\pdfosend.exe" & _
                    " print to file~print to file~" & strPSfile & "~", 0)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                intShell = Shell(m_strAppPath & "\pdfosend.exe" & _
                    " print to file~print to file~" & strPSfile & "~", 0)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            ' Create Autocad application object
            oAcadApp = CreateObject("AutoCAD.Application")

            ' Open AutoCAD document
            obj = oAcadApp.Application.Documents
            ' Opened read-only, as in the first overload; this overload differs only in passing
            ' blnApplySecurity to BuildPDF.
            oAcadDoc = obj.Open(strDWGFile, True)

            ' Set the active layout
            If Not (varLayout Is Nothing) Then
                Dim objActiveLayout As Object = oAcadDoc.Layouts(varLayout)
                oAcadDoc.ActiveLayout = objActiveLayout
            End If

            ' Print to file
            oAcadDoc.Plot.PlotToDevice(PRINT_DRIVER)

            ' Wait for the PS and temp files to be created
            Me.WaitForFileCreation(strPSfile)

            ' Overwrite if PDF already exists
            If File.Exists(strPDFFile) Then Kill(strPDFFile)

            ' Distill PS file
            Me.BuildPDF(strPSfile, strPDFFile, "", blnApplySecurity, False, False)

        Catch ex As Exception
            ' Failures are rethrown with the full original text as the message, and the Finally
            ' block still closes the drawing and the CAD instance.
            Throw New Exception(ex.ToString, ex)

        Finally
            ' Cleanup 
            If Not (oAcadDoc Is Nothing) Then
                ' The drawing is closed unsaved before its application quits, which keeps the
                ' release order the same as in every overload.
                oAcadDoc.Close(False)
                Marshal.ReleaseComObject(oAcadDoc)
                oAcadDoc = Nothing
            End If

            If Not (oAcadApp Is Nothing) Then
                ' Quits only a CAD instance this call created, since oAcadApp is set only by the
                ' CreateObject call above.
                oAcadApp.Quit()
                Marshal.ReleaseComObject(oAcadApp)
                oAcadApp = Nothing
            End If
        End Try
    End Sub

    ' Version 2
    '-----------------------------------------------------------------------------
    ' Function  : G_CreatePDFfromAutoCAD
    ' Purpose   : overload version of G_CreatePDFfromAutoCAD with the extra library
    '             blnApplySecurity and string strPrinter
    '-----------------------------------------------------------------------------
    Public Sub G_CreatePDFfromAutoCAD(ByVal strPDFFile As String, _
            ByVal strDWGFile As String, ByVal varLayout As Object, _
            ByVal blnApplySecurity As Boolean, _
            ByVal strPrinter As String)

        ' Existence check for the drawing, outside the Try so the error is not wrapped.
        If Not File.Exists(strDWGFile) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                "File " + strDWGFile + " does not exist.")
            Exit Sub
        End If

        Dim strPSfile As String
        Dim intShell As Integer
        Dim oAcadApp As Object
        Dim oAcadDoc As Object
        Dim obj As Object

        Try
            ' Build the temp file name and remove any old copy
            strPSfile = Me.TempFilePath & Me.UniqueFileName & ".ps"
            If File.Exists(strPSfile) Then Kill(strPSfile)

            ' Shell pdfosend.exe in the background
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                intShell = Shell(m_strWinSysDir & "\pdfosend.exe" & _
                    " print to file~print to file~" & strPSfile & "~", 0)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                intShell = Shell(m_strAppPath & "\pdfosend.exe" & _
                    " print to file~print to file~" & strPSfile & "~", 0)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            ' Create Autocad application object
            oAcadApp = CreateObject("AutoCAD.Application")

            ' Open AutoCAD document
            obj = oAcadApp.Application.Documents
            oAcadDoc = obj.Open(strDWGFile, True)

            ' Set the active layout
            If Not (varLayout Is Nothing) Then
                Dim objActiveLayout As Object = oAcadDoc.Layouts(varLayout)
                oAcadDoc.ActiveLayout = objActiveLayout
            End If

            ' Print to file
            If Trim(strPrinter) = "" Then
                ' Trim returns an empty string for Nothing, so a null, empty or all-space name all
                ' fall back to the generic driver; for example "  " trims to "" and the default is
                ' used, while any other name is passed unchanged.
                strPrinter = PRINT_DRIVER
            End If

            ' Whatever printer is chosen, the wait below is still for strPSfile, the path handed
            ' to the helper.
            oAcadDoc.Plot.PlotToDevice(strPrinter)

            ' Wait for the PS and temp files to be created
            Me.WaitForFileCreation(strPSfile)

            ' Overwrite if PDF already exists
            If File.Exists(strPDFFile) Then Kill(strPDFFile)

            ' Distill PS file
            Me.BuildPDF(strPSfile, strPDFFile, "", blnApplySecurity, False, False)

        Catch ex As Exception
            ' Wrapped the same way as the other overloads, with the original as InnerException.
            Throw New Exception(ex.ToString, ex)

        Finally
            ' Cleanup 
            If Not (oAcadDoc Is Nothing) Then
                ' Closing without saving keeps the read-only drawing untouched on disk.
                oAcadDoc.Close(False)
                Marshal.ReleaseComObject(oAcadDoc)
                oAcadDoc = Nothing
            End If

            If Not (oAcadApp Is Nothing) Then
                ' Quit and release run even when plotting or conversion failed, because this is
                ' inside Finally.
                oAcadApp.Quit()
                Marshal.ReleaseComObject(oAcadApp)
                oAcadApp = Nothing
            End If
        End Try

    End Sub

    ' Version 3
    '-----------------------------------------------------------------------------
    ' Function  : G_CreatePDFfromAutoCAD
    ' Purpose   : overload version of G_CreatePDFfromAutoCAD with the extra library
    '             blnApplySecurity and string strPrinter
    '             AND strPassword if teh acad dwg is encrypted (V26 or so)
    '-----------------------------------------------------------------------------
    Public Sub G_CreatePDFfromAutoCAD(ByVal strPDFFile As String, _
            ByVal strDWGFile As String, ByVal varLayout As Object, _
            ByVal blnApplySecurity As Boolean, _
            ByVal strPrinter As String, _
            ByVal strPassword As String)

        ' Checked before the Try, so a wrong path is reported plainly and no password is ever sent
        ' to the CAD application.
        If Not File.Exists(strDWGFile) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                "File " + strDWGFile + " does not exist.")
            Exit Sub
        End If

        Dim strPSfile As String
        Dim intShell As Integer
        Dim oAcadApp As Object
        Dim oAcadDoc As Object
        Dim obj As Object

        Try
            ' Build the temp file name and remove any old copy
            strPSfile = Me.TempFilePath & Me.UniqueFileName & ".ps"
            If File.Exists(strPSfile) Then Kill(strPSfile)

            ' Shell pdfosend.exe in the background
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                intShell = Shell(m_strWinSysDir & "\pdfosend.exe" & _
                    " print to file~print to file~" & strPSfile & "~", 0)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                intShell = Shell(m_strAppPath & "\pdfosend.exe" & _
                    " print to file~print to file~" & strPSfile & "~", 0)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            ' Create Autocad application object
            oAcadApp = CreateObject("AutoCAD.Application")

            ' Open AutoCAD document
            If Trim(strPassword) = "" Then
                ' Open without password
                obj = oAcadApp.Application.Documents
                ' A blank, all-space or Nothing password uses the same two-argument Open as the
                ' other overloads; any other value is passed as the third argument to Open, still
                ' read-only.
                oAcadDoc = obj.Open(strDWGFile, True)
            Else
                ' Open with password
                oAcadDoc = oAcadApp.Application.Documents.Open(strDWGFile, True, strPassword)
            End If

            ' Set the active layout
            If Not (varLayout Is Nothing) Then
                ' The layout is chosen only after the drawing is open, so a wrong password fails
                ' in Open before any layout lookup.
                Dim objActiveLayout As Object = oAcadDoc.Layouts(varLayout)
                oAcadDoc.ActiveLayout = objActiveLayout
            End If

            ' Print to file
            If Trim(strPrinter) = "" Then
                ' Same fallback as the printer overload: a blank or Nothing name becomes the
                ' generic PostScript driver.
                strPrinter = PRINT_DRIVER
            End If

            ' Plotting happens after the layout switch, so the chosen layout is the one printed.
            oAcadDoc.Plot.PlotToDevice(strPrinter)

            ' Wait for the PS and temp files to be created
            Me.WaitForFileCreation(strPSfile)

            ' Overwrite if PDF already exists
            If File.Exists(strPDFFile) Then Kill(strPDFFile)

            ' Distill PS file
            Me.BuildPDF(strPSfile, strPDFFile, "", blnApplySecurity, False, False)

        Catch ex As Exception
            ' The message holds the full text of the original exception, which is kept as
            ' InnerException.
            Throw New Exception(ex.ToString, ex)

        Finally
            ' Cleanup 
            If Not (oAcadDoc Is Nothing) Then
                ' Runs only if Open returned a document, so a failed password open skips straight
                ' to quitting the application.
                oAcadDoc.Close(False)
                Marshal.ReleaseComObject(oAcadDoc)
                oAcadDoc = Nothing
            End If

            If Not (oAcadApp Is Nothing) Then
                ' The CAD instance started by this call is quit and its COM reference released,
                ' even after an error.
                oAcadApp.Quit()
                Marshal.ReleaseComObject(oAcadApp)
                oAcadApp = Nothing
            End If
        End Try
    End Sub


#End Region
End Class
