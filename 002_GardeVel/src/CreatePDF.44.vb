' Opens a drawing read-only in a new AutoCAD instance over COM and plots each requested layout to
' its own uniquely named PostScript file. It then passes the ordered list of files to
' CreatePDFfromMultiPS and deletes them. Three overloads of G_CreatePDFfromMultiAutoCAD share this
' path: the second adds a security flag forwarded to the merge, and the third also lets the caller
' choose the plot device. For each layout the helper executable is started without waiting before
' the plot, and WaitForFileCreation must return before the next layout begins. The directory
' fields and m_strDistillerPath decide where the helper is looked for and where temp files go.
Option Explicit On
Imports System
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Collections
Imports System.Reflection
Imports System.Drawing.Printing

Partial Public NotInheritable Class CreatePDF

#Region "Constant and Variable Declaration"
#End Region

#Region "Class Instance Global Variables"
#End Region

#Region "Class Subs"
    ''' <summary>
    ''' Plots to the default PostScript device and merges with security off; varLayouts must be an
    ''' array whose elements are layout names or indexes accepted by the drawing's Layouts
    ''' collection.
    ''' </summary>
    Public Sub G_CreatePDFfromMultiAutoCAD(ByVal strPDFFile As String, ByVal strDWGFile As String, ByVal varLayouts As Object)
        ' Checked before AutoCAD is started, so a bad path fails without launching it.
        If Not File.Exists(strDWGFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly().GetName().Name, "File " & strDWGFile & " does not exist.")
            Exit Sub
        End If
        Dim AcadApp As Object
        Dim AcadDoc As Object
        Dim alngShell As Integer
        Dim astrDistPS() As String
        Dim strTempFileName As String
        Dim intI As Short
        Dim objTempLayout As Object

        Try
            AcadApp = CreateObject("AutoCAD.Application")
            ' The True argument opens the drawing read-only, and the later Close(False) discards
            ' any changes made by switching layouts.
            AcadDoc = AcadApp.Application.Documents.Open(strDWGFile, True)

            'create each of the PS files from a layout tab
            For intI = LBound(varLayouts) To UBound(varLayouts)
                System.Windows.Forms.Application.DoEvents()
                ' Picks the folder for the PS file. Val turns the version text into a number, so
                ' "8.0" gives 8 and uses m_strDistillerPath, while "7.0" gives 7 and text with no
                ' leading digits gives 0, both using TempFilePath. The folder string must end with
                ' a separator because the file name is appended directly.
                If Val(AcrobatVersion()) > 7 Then
                    strTempFileName = m_strDistillerPath
                Else
                    strTempFileName = TempFilePath()

                End If
                strTempFileName = strTempFileName & UniqueFileName() & ".ps"
                ' Clears any leftover file at this path so the wait below starts with nothing
                ' there.
                If File.Exists(strTempFileName) Then Kill(strTempFileName)
                ' The helper is started with Wait set to False, so it runs alongside the plot
                ' rather than blocking; its tilde-separated arguments carry the target PS path.
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    alngShell = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & strTempFileName & "~", AppWinStyle.Hide, False)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    alngShell = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & strTempFileName & "~", AppWinStyle.Hide, False)
                Else
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If

                'set the ActiveLayout to what is specified in the array
                objTempLayout = AcadDoc.Layouts(varLayouts(intI))
                ' Plot acts on the active layout, so switching here selects which tab gets
                ' printed.
                AcadDoc.ActiveLayout = objTempLayout
                AcadDoc.Plot.PlotToDevice(PRINT_DRIVER)
                'wait for the file to be created then go to
                'the next file creation
                WaitForFileCreation(strTempFileName)

                'set the name to put into the array of distiller files
                ReDim Preserve astrDistPS(intI)
                ' ReDim Preserve grows the list to the current index, so layouts 0 to 2 put their
                ' PS paths at 0 to 2 in the requested order, which is the order passed to the
                ' merge.
                astrDistPS(intI) = strTempFileName
            Next intI

            'everything is ok close and quit the application
            AcadDoc.Close(False)
            Marshal.ReleaseComObject(AcadDoc)
            ' Setting the references to Nothing on success keeps the Finally block from closing
            ' and quitting a second time.
            AcadDoc = Nothing
            AcadApp.Quit()
            Marshal.ReleaseComObject(AcadApp)
            AcadApp = Nothing

            ' Any existing output file is removed before the merge writes a new one.
            If File.Exists(strPDFFile) Then Kill(strPDFFile)
            'create the PDF from the array of PS files
            CreatePDFfromMultiPS(strPDFFile, astrDistPS, "", False, "", False)

            'kill all of temp PS files
            For intI = LBound(astrDistPS) To UBound(astrDistPS)
                ' Runs only after the merge returns without an exception.
                Kill(astrDistPS(intI))
            Next
        Catch ex As Exception
            ' Wraps any failure, including the Err.Raise errors, in a new Exception whose message
            ' is the full text of the original, which stays as the inner exception.
            Throw New Exception(ex.ToString(), ex)
        Finally
            ' References are still set here only when a failure came before the normal shutdown
            ' finished, so the drawing and AutoCAD are closed and released on that path too.
            If AcadDoc IsNot Nothing Then
                AcadDoc.Close(False)
                Marshal.ReleaseComObject(AcadDoc)
                AcadDoc = Nothing
            End If
            If AcadApp IsNot Nothing Then
                AcadApp.Quit()
                Marshal.ReleaseComObject(AcadApp)
                AcadApp = Nothing
            End If
            If astrDistPS IsNot Nothing Then
                For intI = LBound(astrDistPS) To UBound(astrDistPS)
                    If File.Exists(astrDistPS(intI)) Then Kill(astrDistPS(intI))
                Next
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same as the first overload except that blnApplySecurity is forwarded to
    ''' CreatePDFfromMultiPS.
    ''' </summary>
    Public Sub G_CreatePDFfromMultiAutoCAD(ByVal strPDFFile As String, ByVal strDWGFile As String, ByVal varLayouts As Object, ByVal blnApplySecurity As Boolean)
        If Not File.Exists(strDWGFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly().GetName().Name, "File " & strDWGFile & " does not exist.")
            Exit Sub
        End If
        Dim AcadApp As Object
        Dim AcadDoc As Object
        Dim alngShell As Integer
        Dim astrDistPS() As String
        Dim strTempFileName As String
        Dim intI As Short
        Dim objTempLayout As Object

        Try
            AcadApp = CreateObject("AutoCAD.Application")
            AcadDoc = AcadApp.Application.Documents.Open(strDWGFile, True)

            'create each of the PS files from a layout tab
            For intI = LBound(varLayouts) To UBound(varLayouts)
                System.Windows.Forms.Application.DoEvents()
                If Val(AcrobatVersion()) > 7 Then
                    strTempFileName = m_strDistillerPath
                Else
                    strTempFileName = TempFilePath()

                End If
                strTempFileName = strTempFileName & UniqueFileName() & ".ps"
                If File.Exists(strTempFileName) Then Kill(strTempFileName)
                ' Lookup order matters: a copy in the system directory wins over one beside the
                ' application.
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    alngShell = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & strTempFileName & "~", AppWinStyle.Hide, False)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    alngShell = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & strTempFileName & "~", AppWinStyle.Hide, False)
                Else
                    ' Raised inside Try, so the caller receives it wrapped by the Catch below,
                    ' after Finally has shut AutoCAD down.
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If

                'set the ActiveLayout to what is specified in the array
                objTempLayout = AcadDoc.Layouts(varLayouts(intI))
                AcadDoc.ActiveLayout = objTempLayout
                AcadDoc.Plot.PlotToDevice(PRINT_DRIVER)
                'wait for the file to be created then go to
                'the next file creation
                WaitForFileCreation(strTempFileName)

                'set the name to put into the array of distiller files
                ReDim Preserve astrDistPS(intI)
                astrDistPS(intI) = strTempFileName
            Next intI

            'everything is ok close and quit the application
            AcadDoc.Close(False)
            Marshal.ReleaseComObject(AcadDoc)
            AcadDoc = Nothing
            AcadApp.Quit()
            Marshal.ReleaseComObject(AcadApp)
            AcadApp = Nothing

            If File.Exists(strPDFFile) Then Kill(strPDFFile)
            'create the PDF from the array of PS files
            CreatePDFfromMultiPS(strPDFFile, astrDistPS, "", blnApplySecurity, "", False)

            'kill all of temp PS files
            For intI = LBound(astrDistPS) To UBound(astrDistPS)
                Kill(astrDistPS(intI))
            Next
        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            If AcadDoc IsNot Nothing Then
                AcadDoc.Close(False)
                Marshal.ReleaseComObject(AcadDoc)
                AcadDoc = Nothing
            End If
            If AcadApp IsNot Nothing Then
                AcadApp.Quit()
                Marshal.ReleaseComObject(AcadApp)
                AcadApp = Nothing
            End If
            If astrDistPS IsNot Nothing Then
                For intI = LBound(astrDistPS) To UBound(astrDistPS)
                    If File.Exists(astrDistPS(intI)) Then Kill(astrDistPS(intI))
                Next
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds strPrinter, the device passed to PlotToDevice for every layout; a blank value falls
    ''' back to PRINT_DRIVER.
    ''' </summary>
    Public Sub G_CreatePDFfromMultiAutoCAD(ByVal strPDFFile As String, ByVal strDWGFile As String, ByVal varLayouts As Object, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String)
        If Not File.Exists(strDWGFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly().GetName().Name, "File " & strDWGFile & " does not exist.")
            Exit Sub
        End If
        Dim AcadApp As Object
        Dim AcadDoc As Object
        Dim alngShell As Integer
        Dim astrDistPS() As String
        Dim strTempFileName As String
        Dim intI As Short
        Dim objTempLayout As Object

        Try
            AcadApp = CreateObject("AutoCAD.Application")
            AcadDoc = AcadApp.Application.Documents.Open(strDWGFile, True)

            ' Empty or spaces-only names count as blank, so "  " becomes the generic PostScript
            ' driver.
            If Trim$(strPrinter) = "" Then strPrinter = PRINT_DRIVER

            'create each of the PS files from a layout tab
            For intI = LBound(varLayouts) To UBound(varLayouts)
                System.Windows.Forms.Application.DoEvents()
                If Val(AcrobatVersion()) > 7 Then
                    strTempFileName = m_strDistillerPath
                Else
                    strTempFileName = TempFilePath()

                End If
                strTempFileName = strTempFileName & UniqueFileName() & ".ps"
                If File.Exists(strTempFileName) Then Kill(strTempFileName)
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    alngShell = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & strTempFileName & "~", AppWinStyle.Hide, False)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    alngShell = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & strTempFileName & "~", AppWinStyle.Hide, False)
                Else
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If

                'set the ActiveLayout to what is specified in the array
                objTempLayout = AcadDoc.Layouts(varLayouts(intI))
                AcadDoc.ActiveLayout = objTempLayout
                ' Every layout goes to the same device, chosen once before the loop.
                AcadDoc.Plot.PlotToDevice(strPrinter)

                'wait for the file to be created then go to
                'the next file creation
                WaitForFileCreation(strTempFileName)

                'set the name to put into the array of distiller files
                ReDim Preserve astrDistPS(intI)
                astrDistPS(intI) = strTempFileName
            Next intI

            'everything is ok close and quit the application
            AcadDoc.Close(False)
            Marshal.ReleaseComObject(AcadDoc)
            AcadDoc = Nothing
            AcadApp.Quit()
            Marshal.ReleaseComObject(AcadApp)
            AcadApp = Nothing

            If File.Exists(strPDFFile) Then Kill(strPDFFile)
            'create the PDF from the array of PS files
            CreatePDFfromMultiPS(strPDFFile, astrDistPS, "", blnApplySecurity, "", False)

            'kill all of temp PS files
            For intI = LBound(astrDistPS) To UBound(astrDistPS)
                ' Temp files are deleted by the paths recorded in the loop, in the same order.
                Kill(astrDistPS(intI))
            Next
        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            If AcadDoc IsNot Nothing Then
                AcadDoc.Close(False)
                Marshal.ReleaseComObject(AcadDoc)
                AcadDoc = Nothing
            End If
            If AcadApp IsNot Nothing Then
                AcadApp.Quit()
                Marshal.ReleaseComObject(AcadApp)
                AcadApp = Nothing
            End If
            If astrDistPS IsNot Nothing Then
                For intI = LBound(astrDistPS) To UBound(astrDistPS)
                    If File.Exists(astrDistPS(intI)) Then Kill(astrDistPS(intI))
                Next
            End If
        End Try
    End Sub

#End Region

End Class
