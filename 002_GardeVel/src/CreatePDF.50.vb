' Converts drawing files to PostScript and database reports to PDF by driving the desktop programs
' through late-bound COM objects. Each public routine checks that its input file exists, deletes
' any old output and starts pdfosend.exe hidden with a tilde-separated argument naming the dialog
' caption and the target path. Only then does it make the program print, so the helper is already
' running when printing begins. Control then waits in WaitForFileCreation, and the report routines
' go on to call BuildPDF on a PostScript file in the temp folder. Every routine shuts down the
' program it started in a Finally block, and the report routines also restore the default printer
' when they changed it.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports ADODB

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Error number raised through Err.Raise when an input file or pdfosend.exe is missing.
    ''' </summary>
#Region "Declarations"
#End Region

#Region "Public Converter Procedures"

    ''' <summary>
    ''' Plots one drawing layout to a PostScript file through the named printer. A varLayout of
    ''' Nothing keeps the layout the drawing opened with, and a blank printer falls back to
    ''' PRINT_DRIVER. A missing drawing raises APP_ERROR before anything is started. Any later
    ''' failure is rethrown as a new Exception whose message is the full text of the original, and
    ''' the Finally block still closes the drawing and quits the program.
    ''' </summary>
    Public Sub G_CreatePSfromAutoCAD(ByVal strPSFile As String, ByVal strDWGFile As String, ByVal varLayout As Object, ByVal strPrinter As String, ByVal strSaveWindowCaption As String)
        Dim m_objAutoCAD As Object
        Dim m_objDoc As Object

        'Check if file exists
        If File.Exists(strDWGFile) = False Then
            'Return message
            Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strDWGFile & " does not exist.")
            Exit Sub
        End If

        Try
            ' The old file is removed because WaitForFileCreation is later called on this same
            ' path.
            If File.Exists(strPSFile) = True Then
                Kill(strPSFile)
            End If

            ' A blank or whitespace-only caption becomes "print to file", and that caption is
            ' handed to the helper.
            If Trim(strSaveWindowCaption) = "" Then
                strSaveWindowCaption = "print to file"
            End If

            'Call PDFSEND to capture Printer's Common Dialog
            Dim RetVar As Integer
            ' For example, caption "print to file" and path C:\out\a.ps give the argument "print
            ' to file~print to file~C:\out\a.ps~". Shell returns without waiting, so the helper is
            ' launched before PlotToDevice runs. A copy in the system folder is used ahead of one
            ' beside the library.
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") = True Then
                RetVar = Shell(m_strWinSysDir & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strPSFile & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") = True Then
                RetVar = Shell(m_strAppPath & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strPSFile & "~", AppWinStyle.Hide)
            Else
                ' Raised inside Try, so it passes through the Catch and Finally blocks like any
                ' other failure; nothing has been opened yet at this point.
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            'Open AutoCAD file
            m_objAutoCAD = CreateObject("AutoCAD.Application")
            m_objDoc = m_objAutoCAD.Application.Documents.Open(strDWGFile, True)

            'Switch Layout to view
            If Not varLayout Is Nothing Then
                ' varLayout goes straight to the Layouts collection as its key, and the chosen
                ' layout is made active before plotting.
                Dim m_objLayout As Object = m_objDoc.Layouts(varLayout)
                m_objDoc.ActiveLayout = m_objLayout
            End If

            'Call plot procedure
            If Trim(strPrinter) = "" Then strPrinter = PRINT_DRIVER
            m_objDoc.Plot.PlotToDevice(strPrinter)

            ' Called with the same path that was handed to pdfosend.exe; the Finally block that
            ' closes the drawing runs only after this call returns.
            WaitForFileCreation(strPSFile)

        Catch errProc As Exception
            Throw New Exception(errProc.ToString, errProc)
        Finally
            ' The document is closed and released before the application quits. A failure before
            ' Open leaves m_objDoc as Nothing, so only the application is shut down.
            If Not m_objDoc Is Nothing Then
                m_objDoc.Close()
                Marshal.ReleaseComObject(m_objDoc)
                m_objDoc = Nothing
            End If
            If Not m_objAutoCAD Is Nothing Then
                m_objAutoCAD.Quit()
                Marshal.ReleaseComObject(m_objAutoCAD)
                m_objAutoCAD = Nothing
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Same steps as the overload above, except that a non-blank strPassword is passed as the third
    ''' argument of Documents.Open. A blank or whitespace-only password uses the two-argument call.
    ''' </summary>
    Public Sub G_CreatePSfromAutoCAD(ByVal strPSFile As String, ByVal strDWGFile As String, ByVal varLayout As Object, ByVal strPrinter As String, ByVal strSaveWindowCaption As String, ByVal strPassword As String)
        Dim m_objAutoCAD As Object
        Dim m_objDoc As Object

        'Check if file exists
        If File.Exists(strDWGFile) = False Then
            'Return message
            Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strDWGFile & " does not exist.")
            Exit Sub
        End If

        Try
            If File.Exists(strPSFile) = True Then
                Kill(strPSFile)
            End If

            If Trim(strSaveWindowCaption) = "" Then
                strSaveWindowCaption = "print to file"
            End If

            'Call PDFSEND to capture Printer's Common Dialog
            Dim RetVar As Integer
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") = True Then
                RetVar = Shell(m_strWinSysDir & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strPSFile & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") = True Then
                RetVar = Shell(m_strAppPath & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strPSFile & "~", AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            'Open AutoCAD file
            m_objAutoCAD = CreateObject("AutoCAD.Application")

            If Trim(strPassword) = "" Then
                m_objDoc = m_objAutoCAD.Application.Documents.Open(strDWGFile, True)
            Else
                m_objDoc = m_objAutoCAD.Application.Documents.Open(strDWGFile, True, strPassword)
            End If

            'Switch Layout to view
            If Not varLayout Is Nothing Then
                Dim m_objLayout As Object = m_objDoc.Layouts(varLayout)
                m_objDoc.ActiveLayout = m_objLayout
            End If

            'Call plot procedure
            If Trim(strPrinter) = "" Then strPrinter = PRINT_DRIVER
            m_objDoc.Plot.PlotToDevice(strPrinter)

            WaitForFileCreation(strPSFile)

        Catch errProc As Exception
            Throw New Exception(errProc.ToString, errProc)
        Finally
            If Not m_objDoc Is Nothing Then
                m_objDoc.Close()
                Marshal.ReleaseComObject(m_objDoc)
                m_objDoc = Nothing
            End If
            If Not m_objAutoCAD Is Nothing Then
                m_objAutoCAD.Quit()
                Marshal.ReleaseComObject(m_objAutoCAD)
                m_objAutoCAD = Nothing
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Prints an Access report to a uniquely named PostScript file and builds strPDFFile from it,
    ''' passing False for every BuildPDF flag. The printer is selected before the database is opened
    ''' and the report is printed, and the PDF is built only after the wait on the PostScript file.
    ''' </summary>
    Public Sub G_CreatePDFfromAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal strReportName As String)
        Dim strPSFile As String
        Dim RetVar As Integer
        Dim m_objAccess As Object

        'Check if file exists
        If File.Exists(strDatabase) = False Then
            'Return message
            Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        Try
            m_objAccess = CreateObject("Access.Application")
            ' When m_AccVer is below 10, the system default printer is changed, which affects
            ' other programs until Finally restores it. From 10 up, only this Access object's
            ' Printer property is set. The doubled parentheses pass the value as an expression, so
            ' a ByRef parameter cannot write back.
            If m_AccVer < 10 Then
                SetDefPrinter((PRINT_DRIVER))
            Else
                m_objAccess.Printer = m_objAccess.Printers(PRINT_DRIVER)
            End If
            m_objAccess.OpenCurrentDatabase(filepath:=strDatabase)

            'Open PostScript file for code template
            strPSFile = TempFilePath
            ' If TempFilePath were "C:\Temp\" and UniqueFileName returned "a1", the path would be
            ' "C:\Temp\a1.ps". No separator is added here, so TempFilePath has to end with one.
            strPSFile = strPSFile & UniqueFileName() & ".ps"
            If File.Exists(strPSFile) = True Then
                Kill(strPSFile)
            End If

            'Call PDFSEND to capture Printer's Common Dialog
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") = True Then
                ' Here the caption is fixed at "print to file" and is not taken from the caller as
                ' in the drawing routines.
                RetVar = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & strPSFile & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") = True Then
                RetVar = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & strPSFile & "~", AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            'Open & Close Report
            If m_AccVer > 9 Then
                ' The report is closed straight after it is opened; the printed output is awaited
                ' afterwards in WaitForFileCreation.
                m_objAccess.DoCmd.OpenReport(strReportName, 0, "", "", 1)
            Else
                m_objAccess.DoCmd.OpenReport(strReportName, 0, "", "")
            End If
            m_objAccess.DoCmd.Close(3, strReportName, 2) ' Close

            WaitForFileCreation(strPSFile)

            ' An existing PDF is deleted before BuildPDF writes the new one.
            If File.Exists(strPDFFile) Then Kill(strPDFFile)
            BuildPDF(strPSFile, strPDFFile, "", False, False, False)

        Catch errProc As Exception
            Throw New Exception(errProc.ToString, errProc)
        Finally
            ' Restores m_strDefPrinter under the same version test that switched the printer; the
            ' doubled parentheses keep the field from being changed through a ByRef parameter.
            If m_AccVer < 10 Then SetDefPrinter((m_strDefPrinter))
            If Not m_objAccess Is Nothing Then
                ' The database is closed before Access quits and the COM reference is released.
                m_objAccess.CloseCurrentDatabase()
                m_objAccess.Quit()
                Marshal.ReleaseComObject(m_objAccess)
                m_objAccess = Nothing
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Same steps as the three-argument overload, except that blnApplySecurity is passed to
    ''' BuildPDF in place of False.
    ''' </summary>
    Public Sub G_CreatePDFfromAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal strReportName As String, ByVal blnApplySecurity As Boolean)
        Dim strPSFile As String
        Dim RetVar As Integer
        Dim m_objAccess As Object

        'Check if file exists
        If File.Exists(strDatabase) = False Then
            'Return message
            Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        Try
            m_objAccess = CreateObject("Access.Application")
            If m_AccVer < 10 Then
                SetDefPrinter((PRINT_DRIVER))
            Else
                m_objAccess.Printer = m_objAccess.Printers(PRINT_DRIVER)
            End If
            m_objAccess.OpenCurrentDatabase(filepath:=strDatabase)

            'Open PostScript file for code template
            strPSFile = TempFilePath
            strPSFile = strPSFile & UniqueFileName() & ".ps"
            If File.Exists(strPSFile) = True Then
                Kill(strPSFile)
            End If

            'Call PDFSEND to capture Printer's Common Dialog
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") = True Then
                RetVar = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & strPSFile & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") = True Then
                RetVar = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & strPSFile & "~", AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            'Open & Close Report
            If m_AccVer > 9 Then
                m_objAccess.DoCmd.OpenReport(strReportName, 0, "", "", 1)
            Else
                m_objAccess.DoCmd.OpenReport(strReportName, 0, "", "")
            End If
            m_objAccess.DoCmd.Close(3, strReportName, 2) ' Close

            WaitForFileCreation(strPSFile)

            If File.Exists(strPDFFile) Then Kill(strPDFFile)
            BuildPDF(strPSFile, strPDFFile, "", blnApplySecurity, False, False)

        Catch errProc As Exception
            Throw New Exception(errProc.ToString, errProc)
        Finally
            If m_AccVer < 10 Then SetDefPrinter((m_strDefPrinter))
            If Not m_objAccess Is Nothing Then
                m_objAccess.CloseCurrentDatabase()
                m_objAccess.Quit()
                Marshal.ReleaseComObject(m_objAccess)
                m_objAccess = Nothing
            End If
        End Try

    End Sub
#End Region

End Class
