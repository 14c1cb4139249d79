' Prints a Crystal Reports file through a printer driver while a hidden pdfosend.exe process
' answers the driver's dialog, then waits for the output file to appear. The
' CreatePDFfromCrystalReport overloads have the selected printer write the PDF directly, with
' optional page limits. The G_ overloads print to a temporary PostScript file through a PostScript
' driver and pass it to BuildPDF. Every overload follows the same order: check the report exists,
' open it over COM, select the printer, clear old output, start the helper, call PrintOut, wait,
' then release the COM objects in Finally.
Imports System.IO

Partial Public NotInheritable Class CreatePDF

#Region " Private Constants "

    ''' <summary>
    ''' Raised when pdfosend.exe is in neither m_strWinSysDir nor m_strAppPath.
    ''' </summary>

#End Region

#Region " Private Members "

#End Region

#Region " Public Functions "

#Region " CreatePDFfromCrystalReport Functions "


    ''' <summary>
    ''' The printer writes strPDFFile itself. A blank strDistiller becomes PrinterName() and a blank
    ''' caption becomes "save pdf file as". A start page of zero or less prints the whole report.
    ''' </summary>
    Public Sub CreatePDFfromCrystalReport( _
        ByVal strPDFFile As String, _
        ByVal strCrystalReport As String, _
        ByVal strDistiller As String, _
        ByVal blnCloseAcrobat As Boolean, _
        ByVal strSaveWindowCaption As String, _
        ByVal lngStartPage As Integer)

        ' The check runs before any COM object is created. Err.Raise throws here, outside the Try,
        ' so the caller gets the raw error and not the wrapped exception built in Catch.
        If Not File.Exists(strCrystalReport) Then
            Err.Raise(APP_ERROR, _
                      Reflection.Assembly. _
                          GetExecutingAssembly.GetName.Name, _
                       "File " & strCrystalReport & " does not exist.")
            Return
        End If

        Dim oCRApp As Object
        Dim oCrReport As Object
        Dim lngTemp As Integer

        Try

            'create CrystalRuntime.Application object
            oCRApp = CreateObject("CrystalRuntime.Application")


            'Opens the Crystal Report definition file, ReportFile, and
            'returns the properties of that report.
            oCrReport = oCRApp.OpenReport(strCrystalReport)

            'set printer to Distiller
            If Trim(strDistiller) = "" Then strDistiller = PrinterName()

            'delete existing output file
            If File.Exists(strPDFFile) Then FileSystem.Kill(strPDFFile)

            'change printer to Distiller
            oCrReport.SelectPrinter("", strDistiller, "")


            'save the PDF
            If Trim(strSaveWindowCaption) = "" Then _
             strSaveWindowCaption = "save pdf file as"

            ' Shell returns without waiting for the process, so the helper is already running when
            ' PrintOut raises the save dialog. That is why it must start before printing. Its
            ' command line is three tilde-separated fields: the literal "save pdf file as", the
            ' dialog caption, and the output path.
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                lngTemp = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~" & _
                       strSaveWindowCaption & "~" & strPDFFile & "~", _
                            AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                lngTemp = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~" & _
                      strSaveWindowCaption & "~" & strPDFFile & "~", _
                           AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            'create PDF
            If lngStartPage > 0 Then
                ' The arguments mean no print prompt, one copy and not collated. The fourth
                ' argument is the first page, and the last page is left at the report's default.
                oCrReport.PrintOut(False, 1, False, lngStartPage)
            Else
                oCrReport.PrintOut(False, 1, False)
            End If

            'wait for created pdf to finishing generating
            WaitForFileCreation(strPDFFile)

            ' CloseAcrobat runs only after the wait returns, so the file is in place first.
            If blnCloseAcrobat Then
                CloseAcrobat()
            End If
        Catch ex As Exception
            ' Errors inside the Try, including the Err.Raise for a missing helper, come out as a
            ' plain Exception. Its message is the full ToString of the original, stack trace
            ' included, and the original is kept as InnerException.
            Throw New Exception(ex.ToString(), ex)
        Finally

            'clean up code here
            If oCrReport IsNot Nothing Then
                ' The report is released before the application that opened it. Both variables
                ' start as Nothing, so an early failure skips whichever object was never created.
                Marshal.ReleaseComObject(oCrReport)
                oCrReport = Nothing
            End If
            If oCRApp IsNot Nothing Then
                ' CanClose is called on the runtime application before its COM reference is
                ' released.
                oCRApp.CanClose()
                Marshal.ReleaseComObject(oCRApp)
                oCRApp = Nothing
            End If

        End Try
    End Sub

    ''' <summary>
    ''' This overload is the same as the one above, except that each page limit is applied only when
    ''' it is above zero.
    ''' </summary>
    Public Sub CreatePDFfromCrystalReport( _
        ByVal strPDFFile As String, _
        ByVal strCrystalReport As String, _
        ByVal strDistiller As String, _
        ByVal blnCloseAcrobat As Boolean, _
        ByVal strSaveWindowCaption As String, _
        ByVal lngStartPage As Integer, _
        ByVal lngEndPage As Integer)

        If Not File.Exists(strCrystalReport) Then
            Err.Raise(APP_ERROR, _
                      Reflection.Assembly. _
                          GetExecutingAssembly.GetName.Name, _
                       "File " & strCrystalReport & " does not exist.")
            Return
        End If

        Dim oCRApp As Object
        Dim oCrReport As Object
        Dim lngTemp As Integer

        Try

            'create CrystalRuntime.Application object
            oCRApp = CreateObject("CrystalRuntime.Application")

            'Opens the Crystal Report definition file, ReportFile, and
            'returns the properties of that report.
            oCrReport = oCRApp.OpenReport(strCrystalReport)

            'set printer to Distiller
            If Trim(strDistiller) = "" Then strDistiller = PrinterName()

            'delete existing output file
            If File.Exists(strPDFFile) Then FileSystem.Kill(strPDFFile)

            'change printer to Distiller
            oCrReport.SelectPrinter("", strDistiller, "")

            'save the PDF
            If Trim(strSaveWindowCaption) = "" Then _
             strSaveWindowCaption = "save pdf file as"

            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                lngTemp = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~" & _
                       strSaveWindowCaption & "~" & strPDFFile & "~", _
                            AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                lngTemp = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~" & _
                      strSaveWindowCaption & "~" & strPDFFile & "~", _
                           AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            'create PDF
            If lngStartPage > 0 And lngEndPage > 0 Then
                ' Each of the four branches depends on which limits are positive. Start 3 with end
                ' 7 prints pages 3 to 7. Start 3 with end 0 takes the next branch and prints from
                ' page 3 onward. Negative values count as unset.
                oCrReport.PrintOut(False, 1, False, lngStartPage, lngEndPage)

            ElseIf lngStartPage > 0 Then
                oCrReport.PrintOut(False, 1, False, lngStartPage)

            ElseIf lngEndPage > 0 Then
                ' The empty fourth argument leaves the start page at its default, so start 0 with
                ' end 5 prints up to page 5.
                oCrReport.PrintOut(False, 1, False, , lngEndPage)

            Else
                ' Neither limit is above zero, so the whole report is printed.
                oCrReport.PrintOut(False, 1, False)

            End If

            'wait for created pdf to finishing generating
            WaitForFileCreation(strPDFFile)

            If blnCloseAcrobat Then
                CloseAcrobat()
            End If
        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally

            'clean up code here
            If oCrReport IsNot Nothing Then
                Marshal.ReleaseComObject(oCrReport)
                oCrReport = Nothing
            End If
            If oCRApp IsNot Nothing Then
                oCRApp.CanClose()
                Marshal.ReleaseComObject(oCRApp)
                oCRApp = Nothing
            End If

        End Try
    End Sub


#End Region
    ''' <summary>
    ''' The report is printed through PRINT_DRIVER to a uniquely named .ps file, and BuildPDF is
    ''' called with no security and both trailing flags False.
    ''' </summary>
    Public Sub G_CreatePDFfromCrystalReport( _
       ByVal strPDFFile As String, _
       ByVal strCrystalReport As String)

        If Not File.Exists(strCrystalReport) Then
            Err.Raise(APP_ERROR, _
                      Reflection.Assembly. _
                          GetExecutingAssembly.GetName.Name, _
                       "File " & strCrystalReport & " does not exist.")
            Return
        End If

        Dim oCRApp As Object
        Dim oCrReport As Object
        Dim lngTemp As Long
        Dim strPostScriptFile As String

        Try

            'create CrystalRuntime.Application object
            oCRApp = CreateObject("CrystalRuntime.Application")

            'Opens the Crystal Report definition file, ReportFile, and
            'returns the properties of that report.
            oCrReport = oCRApp.OpenReport(strCrystalReport)

            'set printer to Distiller
            oCrReport.SelectPrinter("", PRINT_DRIVER, "")


            ' The unique name is appended with no separator added here, so TempFilePath must
            ' already end in one for the file to land inside that directory.
            strPostScriptFile = TempFilePath

            strPostScriptFile += UniqueFileName() & ".ps"

            'delete existing file
            If File.Exists(strPostScriptFile) Then FileSystem.Kill(strPostScriptFile)


            ' The helper is started before PrintOut for the same reason as in the direct
            ' overloads. Here the first two fields are both "print to file" and the third is the
            ' PostScript path, so the dialog it answers differs from the save-as one.
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                lngTemp = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & _
                       strPostScriptFile & "~", _
                            AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                lngTemp = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & _
                       strPostScriptFile & "~", _
                           AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            'print the report to the postscript file
            oCrReport.PrintOut(False, 1, False)


            'wait for the postscript file to finish generating
            WaitForFileCreation(strPostScriptFile)
            ' Unlike the direct overloads, the old PDF is removed only after the PostScript file
            ' exists and just before BuildPDF runs.
            If File.Exists(strPDFFile) Then FileSystem.Kill(strPDFFile)

            'create PDF
            BuildPDF(strPostScriptFile, strPDFFile, "", False, False, False)

        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally

            'clean up code here
            If oCrReport IsNot Nothing Then
                Marshal.ReleaseComObject(oCrReport)
                oCrReport = Nothing
            End If
            If oCRApp IsNot Nothing Then
                oCRApp.CanClose()
                Marshal.ReleaseComObject(oCRApp)
                oCRApp = Nothing
            End If

        End Try
    End Sub
    ''' <summary>
    ''' This overload is identical to the two-argument one, except that blnApplySecurity is
    ''' forwarded as BuildPDF's fourth argument.
    ''' </summary>
    Public Sub G_CreatePDFfromCrystalReport( _
         ByVal strPDFFile As String, _
         ByVal strCrystalReport As String, _
        ByVal blnApplySecurity As Boolean)


        If Not File.Exists(strCrystalReport) Then
            Err.Raise(APP_ERROR, _
                      Reflection.Assembly. _
                          GetExecutingAssembly.GetName.Name, _
                       "File " & strCrystalReport & " does not exist.")
            Return
        End If

        Dim oCRApp As Object
        Dim oCrReport As Object
        Dim lngTemp As Long
        Dim strPostScriptFile As String

        Try

            'create CrystalRuntime.Application object
            oCRApp = CreateObject("CrystalRuntime.Application")

            'Opens the Crystal Report definition file, ReportFile, and
            'returns the properties of that report.
            oCrReport = oCRApp.OpenReport(strCrystalReport)

            'set printer to Distiller
            oCrReport.SelectPrinter("", PRINT_DRIVER, "")


            strPostScriptFile = TempFilePath

            strPostScriptFile += UniqueFileName() & ".ps"

            'delete existing file
            If File.Exists(strPostScriptFile) Then FileSystem.Kill(strPostScriptFile)


            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                lngTemp = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & _
                       strPostScriptFile & "~", _
                            AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                lngTemp = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & _
                       strPostScriptFile & "~", _
                           AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            'print the report to the postscript file
            oCrReport.PrintOut(False, 1, False)


            'wait for the postscript file to finish generating
            WaitForFileCreation(strPostScriptFile)
            If File.Exists(strPDFFile) Then FileSystem.Kill(strPDFFile)

            'create PDF
            BuildPDF(strPostScriptFile, strPDFFile, "", blnApplySecurity, False, False)

        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally

            'clean up code here
            If oCrReport IsNot Nothing Then
                Marshal.ReleaseComObject(oCrReport)
                oCrReport = Nothing
            End If
            If oCRApp IsNot Nothing Then
                oCRApp.CanClose()
                Marshal.ReleaseComObject(oCRApp)
                oCRApp = Nothing
            End If

        End Try
    End Sub

    ''' <summary>
    ''' This overload lets the caller name the printer. Whatever printer is chosen, the helper still
    ''' answers a "print to file" dialog, and the result is still treated as the PostScript input
    ''' for BuildPDF.
    ''' </summary>
    Public Sub G_CreatePDFfromCrystalReport( _
            ByVal strPDFFile As String, _
            ByVal strCrystalReport As String, _
            ByVal blnApplySecurity As Boolean, _
            ByVal strPrinter As String)


        If Not File.Exists(strCrystalReport) Then
            Err.Raise(APP_ERROR, _
                      Reflection.Assembly. _
                          GetExecutingAssembly.GetName.Name, _
                       "File " & strCrystalReport & " does not exist.")
            Return
        End If

        Dim oCRApp As Object
        Dim oCrReport As Object
        Dim lngTemp As Long
        Dim strPostScriptFile As String

        Try

            'create CrystalRuntime.Application object
            oCRApp = CreateObject("CrystalRuntime.Application")

            'Opens the Crystal Report definition file, ReportFile, and
            'returns the properties of that report.
            oCrReport = oCRApp.OpenReport(strCrystalReport)

            'set printer to Distiller
            If Trim(strPrinter) = "" Then strPrinter = PRINT_DRIVER

            ' A blank or all-space strPrinter was replaced by PRINT_DRIVER on the line above, so
            ' SelectPrinter always receives a name.
            oCrReport.SelectPrinter("", strPrinter, "")


            strPostScriptFile = TempFilePath
            strPostScriptFile += UniqueFileName() & ".ps"

            'delete existing file
            If File.Exists(strPostScriptFile) Then FileSystem.Kill(strPostScriptFile)


            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                lngTemp = Shell(m_strWinSysDir & "\pdfosend.exe print to file~print to file~" & _
                       strPostScriptFile & "~", _
                            AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                lngTemp = Shell(m_strAppPath & "\pdfosend.exe print to file~print to file~" & _
                       strPostScriptFile & "~", _
                           AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            'print the report to the postscript file
            oCrReport.PrintOut(False, 1, False)

            'wait for the postscript file to finish generating
            WaitForFileCreation(strPostScriptFile)
            If File.Exists(strPDFFile) Then FileSystem.Kill(strPDFFile)

            'create PDF
            BuildPDF(strPostScriptFile, strPDFFile, "", blnApplySecurity, False, False)


        Catch ex As Exception
            ' The same wrapping as the other overloads applies: the message is the inner ToString
            ' and the cause stays in InnerException.
            Throw New Exception(ex.ToString(), ex)
        Finally

            'clean up code here
            If oCrReport IsNot Nothing Then
                Marshal.ReleaseComObject(oCrReport)
                oCrReport = Nothing
            End If
            If oCRApp IsNot Nothing Then
                oCRApp.CanClose()
                Marshal.ReleaseComObject(oCRApp)
                oCRApp = Nothing
            End If

        End Try
    End Sub

#End Region


End Class
