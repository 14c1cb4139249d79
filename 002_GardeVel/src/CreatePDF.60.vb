' Two overloads run the same flow and differ only in passing a database password. Shared fields
' steer it: m_AccVer chooses between switching the system default printer and setting the Access
' session's own printer, and the number Val reads from AcrobatVersion chooses between naming the
' output through a registry value and launching pdfosend.exe for each report. The order of steps
' matters: each report's output path is prepared before it prints, the session closes before the
' merge, and temporary files are deleted only after the merge.
#Region " Imports "
Imports System
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Management
Imports System.Windows.Forms
#End Region

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Error number used by every Err.Raise in this class, both for a missing database and for a
    ''' missing pdfosend.exe.
    ''' </summary>

    ' *****************************************************************************
    ' Procedure : CreatePDFfromMultiAccessReport
    ' DateTime  : 10/15/2002 13:22
    ' Purpose   : Create Multiple Access Report file into one PDF file.
    '             Require PDFOSend.exe for Acrobat 6 or higher.
    ' *****************************************************************************
    Public Sub CreatePDFfromMultiAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal varReportNames As Array)
        Dim objApp As Object
        Dim strPDFfn As String
        Dim iI As Short
        Dim iRetID As Integer
        Dim reg As Microsoft.Win32.RegistryKey
        Dim astrPDF() As String

        ' The check runs before Try, so the error is not wrapped by the Catch, and no Access
        ' session is started or printer changed.
        If System.IO.File.Exists(strDatabase) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        Try
            ' Calls on objApp are late-bound and resolved at run time against whatever Access
            ' version is registered.
            objApp = CreateObject("Access.Application")

            Dim PName As String

            ' Val reads the leading number of the returned string, so "6.0" gives 6 and selects
            ' PrinterName; 5 or less selects the fixed printer name.
            If Val(AcrobatVersion()) > 5 Then
                PName = PrinterName()
            Else
                PName = "Acrobat PDFWriter"
            End If

            ' Below 10 the report prints to the system default printer, so that default is
            ' switched here and switched back in Finally; from 10 on, only this session's Printer
            ' is set.
            If m_AccVer < 10 Then
                SetDefPrinter(PName)
            Else
                objApp.Printer = objApp.Printers(PName)
            End If

            objApp.OpenCurrentDatabase(filepath:=strDatabase)

            ' LBound and UBound let the caller pass an array whose lower bound is not zero.
            For iI = LBound(varReportNames) To UBound(varReportNames)

                ' Lets the calling form process pending messages between reports.
                System.Windows.Forms.Application.DoEvents()

                ' The parts are joined with no separator, so TempFilePath must end with a path
                ' separator; for example "C:\Temp\" plus "abc" gives "C:\Temp\abc.pdf".
                strPDFfn = TempFilePath
                'Change the filename
                strPDFfn = strPDFfn & UniqueFileName() & ".pdf"

                ' For values below 6 the output file name is written to the registry before
                ' printing, with no helper program involved.
                If Val(AcrobatVersion()) < 6 Then
                    reg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                    reg.SetValue("PDFFilename", strPDFfn)
                    reg.Close()
                    reg = Nothing
                End If

                ' Removes any leftover file of that name so it cannot be taken for this report's
                ' output.
                If File.Exists(strPDFfn) = True Then
                    Kill(strPDFfn)
                End If
                ' The helper is started hidden and not waited on (third argument False), so it
                ' runs alongside the print that follows; m_strWinSysDir is searched first, and if
                ' neither folder holds it, PDFSEND_MSG is raised.
                If Val(AcrobatVersion()) > 5 Then
                    If File.Exists(m_strWinSysDir & "\pdfosend.exe") = True Then
                        iRetID = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~" & _
                                    "save pdf file as~" & strPDFfn & "~", AppWinStyle.Hide, False)
                    ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") = True Then
                        iRetID = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~" & _
                                    "save pdf file as~" & strPDFfn & "~", AppWinStyle.Hide, False)
                    Else
                        Err.Raise(APP_ERROR, , PDFSEND_MSG)
                    End If
                End If
                ' View 0 prints the report directly; WindowMode 1 also keeps it hidden on newer
                ' versions. Close(3, name, 2) closes the report without saving it.
                If m_AccVer > 9 Then
                    objApp.DoCmd.OpenReport(varReportNames(iI), View:=0, WindowMode:=1)
                Else
                    objApp.DoCmd.OpenReport(varReportNames(iI), View:=0)
                End If
                objApp.DoCmd.Close(3, varReportNames(iI), 2)

                ' Waits for the new file only on the helper path, before its name is recorded for
                ' the merge.
                If Val(AcrobatVersion()) > 5 Then
                    Call WaitForFileCreation(strPDFfn)
                End If

                ' Grows the list by one on each pass, so the list starts at index zero whatever the
                ' lower bound of the report array.
                ReDim Preserve astrPDF(iI - LBound(varReportNames))
                astrPDF(iI - LBound(varReportNames)) = strPDFfn
            Next

            ' The session is closed and released before the merge, and setting objApp to Nothing
            ' stops Finally from closing it a second time.
            objApp.CloseCurrentDatabase()
            objApp.Quit()

            Marshal.ReleaseComObject(objApp)
            objApp = Nothing

            If File.Exists(strPDFFile) = True Then
                Kill(strPDFFile)
            End If
            ' Temporary files are merged in report order into the requested file.
            Call CreatePDFfromMultiPDF(strPDFFile, astrPDF)

            ' Runs only after a successful merge; if an earlier step fails, the temporary files
            ' stay on disk.
            For iI = LBound(astrPDF) To UBound(astrPDF)
                Kill(astrPDF(iI))
            Next

        Catch ex As Exception
            ' Rethrow the exception.
            Throw New Exception(ex.ToString(), ex)
        Finally
            ' Uses the same test as the switch, so the default printer is restored only when it
            ' was changed, even after an error.
            If m_AccVer < 10 Then
                SetDefPrinter(m_strDefPrinter)
            End If

            ' Reached only when an error left the session open.
            If Not objApp Is Nothing Then
                objApp.CloseCurrentDatabase()
                objApp.Quit()
                Marshal.ReleaseComObject(objApp)
                objApp = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Works like the overload above, except that the password is passed to OpenCurrentDatabase
    ''' when m_AccVer is above 8.
    ''' </summary>
    Public Sub CreatePDFfromMultiAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal varReportNames As Array, ByVal strPassword As String)
        Dim objApp As Object
        Dim strPDFfn As String
        Dim iI As Short
        Dim iRetID As Integer
        Dim reg As Microsoft.Win32.RegistryKey
        Dim astrPDF() As String

        If System.IO.File.Exists(strDatabase) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        Try
            objApp = CreateObject("Access.Application")

            Dim PName As String

            If Val(AcrobatVersion()) > 5 Then
                PName = PrinterName()
            Else
                PName = "Acrobat PDFWriter"
            End If

            If m_AccVer < 10 Then
                SetDefPrinter(PName)
            Else
                objApp.Printer = objApp.Printers(PName)
            End If

            ' At 8 or below the password is not passed, so the database is opened with only its
            ' path.
            If m_AccVer > 8 Then
                objApp.OpenCurrentDatabase(strDatabase, False, strPassword)
            Else
                objApp.OpenCurrentDatabase(strDatabase)
            End If

            For iI = LBound(varReportNames) To UBound(varReportNames)

                System.Windows.Forms.Application.DoEvents()

                strPDFfn = TempFilePath
                'Change the filename
                strPDFfn = strPDFfn & UniqueFileName() & ".pdf"

                If Val(AcrobatVersion()) < 6 Then
                    reg = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                    reg.SetValue("PDFFilename", strPDFfn)
                    reg.Close()
                    reg = Nothing
                End If

                If File.Exists(strPDFfn) = True Then
                    Kill(strPDFfn)
                End If
                If Val(AcrobatVersion()) > 5 Then
                    If File.Exists(m_strWinSysDir & "\pdfosend.exe") = True Then
                        iRetID = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~" & _
                                    "save pdf file as~" & strPDFfn & "~", AppWinStyle.Hide, False)
                    ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") = True Then
                        iRetID = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~" & _
                                    "save pdf file as~" & strPDFfn & "~", AppWinStyle.Hide, False)
                    Else
                        Err.Raise(APP_ERROR, , PDFSEND_MSG)
                    End If
                End If
                If m_AccVer > 9 Then
                    objApp.DoCmd.OpenReport(varReportNames(iI), View:=0, WindowMode:=1)
                Else
                    objApp.DoCmd.OpenReport(varReportNames(iI), View:=0)
                End If
                objApp.DoCmd.Close(3, varReportNames(iI), 2)

                If Val(AcrobatVersion()) > 5 Then
                    Call WaitForFileCreation(strPDFfn)
                End If

                ' Same as above: the list starts at index zero.
                ReDim Preserve astrPDF(iI - LBound(varReportNames))
                astrPDF(iI - LBound(varReportNames)) = strPDFfn
            Next

            objApp.CloseCurrentDatabase()
            objApp.Quit()

            Marshal.ReleaseComObject(objApp)
            objApp = Nothing

            If File.Exists(strPDFFile) = True Then
                Kill(strPDFFile)
            End If
            ' As above, the session is closed first, and any existing output file is deleted
            ' before the merge.
            Call CreatePDFfromMultiPDF(strPDFFile, astrPDF)

            For iI = LBound(astrPDF) To UBound(astrPDF)
                Kill(astrPDF(iI))
            Next

        Catch ex As Exception
            ' Rethrow the exception.
            Throw New Exception(ex.ToString(), ex)
        Finally
            ' Restores the default printer only when it was switched, even after an error.
            If m_AccVer < 10 Then
                SetDefPrinter(m_strDefPrinter)
            End If

            If Not objApp Is Nothing Then
                objApp.CloseCurrentDatabase()
                objApp.Quit()
                Marshal.ReleaseComObject(objApp)
                objApp = Nothing
            End If
        End Try
    End Sub


End Class
