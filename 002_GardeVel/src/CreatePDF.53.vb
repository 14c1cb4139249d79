' Turns a report in an Access database into a PDF by starting Access through late-bound COM,
' pointing it at a PDF or PostScript printer, and opening the report so that it prints. Before the
' report opens, a hidden pdfosend.exe process is started so that it can fill in the save dialog
' with the target path, which is why it has to run first. G_CreatePDFfromAccessReport prints to a
' temporary PostScript file, waits for it and passes it to BuildPDF with the job options and
' security flags. The two CreatePDFfromAccessReport overloads print straight to the Acrobat
' printer and differ only in passing a database password. Once Access has been started, each
' method's Finally restores the saved default printer on older Access versions and quits Access.
#Region " Option Statements "
Option Explicit On
#End Region

#Region " Imports Statements "
Imports Microsoft.Win32
Imports System.IO
#End Region

Partial Public NotInheritable Class CreatePDF

#Region " Private Constants "
    ''' <summary>
    ''' Error number used by every Err.Raise here; a raise inside a Try is caught and rethrown as a
    ''' System.Exception, while the missing-database raise, which comes before the Try, reaches the
    ''' caller directly.
    ''' </summary>
#End Region

#Region " Private Fields "
#End Region

#Region " Methods "

    '********************************************************************
    ' Procedure:        G_CreatePDFfromAccessReport                           
    ' Purpose:          This procedure is used to generate a PDF from a
    '                   an Access (97, 2000/XP, 2003, 2007) report
    '                   the PDF will be generated using the Generic PostScript Printer driver
    '                   with a job options file to specify document properties and security properties                 
    '********************************************************************
    Public Sub G_CreatePDFfromAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal strReportName As String, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String, ByVal strPassword As String, ByVal strFilter As String, ByVal strWhereCondition As String, ByVal strSaveWindowCaption As String, ByVal blnSpoolJobs As Boolean, ByVal strJobOptionsFile As String)

        ' Held As Object so members are resolved at run time, which lets the same code call
        ' Printer and the password argument only on versions above 9.
        Dim accCurProd As Object
        Dim lRetVal As Integer
        Dim strPostScriptFile As String

        'Check whether source access database file exists
        If File.Exists(strDatabase) = False Then
            ' Raised before the Try, so no Access instance exists yet, the Finally does not run
            ' and the default printer is left untouched.
            Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        ' The order inside is printer, database, helper, report, so the job goes to the chosen
        ' printer and the helper is already running when the save dialog appears.
        Try

            'Get a reference to the Access object
            accCurProd = CreateObject("Access.Application")

            'If no printer name is specified then make sure that we use the Generic Postscript printer
            If Trim(strPrinter) = "" Then
                ' In Visual Basic, Trim of Nothing yields an empty string, so an unset printer
                ' name also falls back to the generic PostScript driver.
                strPrinter = PRINT_DRIVER
            End If

            'Change Active Printer depending on which version of Access you are using
            If m_AccVer < 10 Then
                Call SetDefPrinter(strPrinter)
            Else
                ' Printers is indexed by name, so strPrinter has to name a printer known to
                ' Access; an error here is rewrapped by the Catch.
                accCurProd.Printer = accCurProd.Printers(strPrinter)
            End If

            'Open the Database
            If m_AccVer > 9 Then
                accCurProd.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                ' On this older-version path strPassword is not used.
                accCurProd.OpenCurrentDatabase(strDatabase)
            End If

            'Generate a unique PS filename in the Temp file path
            strPostScriptFile = TempFilePath
            ' The .ps file is the intermediate output that WaitForFileCreation waits for and
            ' BuildPDF converts.
            strPostScriptFile = strPostScriptFile & UniqueFileName() & ".ps"

            If File.Exists(strPostScriptFile) = True Then
                ' Removes a file left under the same name, so the print-to-file output is written
                ' fresh.
                Kill(strPostScriptFile)
            End If

            If Trim$(strSaveWindowCaption) = "" Then
                ' Default dialog title; it becomes the second "~" field of the helper's argument.
                strSaveWindowCaption = "print to file"    ' Save Dialog window title.
            End If

            'Will only work on Windows 2000/XP
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") = True Then
                ' Shell returns at once and the helper runs hidden; its argument has three fields,
                ' each ended by "~": the fixed "print to file", the caption and the .ps path, e.g.
                ' "print to file~print to file~x.ps~".
                lRetVal = Shell(m_strWinSysDir & "\pdfosend.exe " & _
                              "print to file~" & strSaveWindowCaption & "~" & strPostScriptFile & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") = True Then
                lRetVal = Shell(m_strAppPath & "\pdfosend.exe " & _
                              "print to file~" & strSaveWindowCaption & "~" & strPostScriptFile & "~", AppWinStyle.Hide)
            Else
                ' Raised inside the Try, so it leaves as a wrapped System.Exception while the
                ' Finally still restores the printer and quits Access.
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If


            'Open the report
            If m_AccVer > 9 Then
                ' This call produces the print job on the printer chosen above; strFilter and
                ' strWhereCondition pass through unchanged.
                accCurProd.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition, 1)
            Else
                accCurProd.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition)
            End If

            'Close the report
            accCurProd.DoCmd.Close(3, strReportName, 2)

            ' BuildPDF must not start until the .ps file written through the save dialog exists.
            WaitForFileCreation(strPostScriptFile)

            ' Clears any old PDF so BuildPDF writes a new file at strPDFFile.
            If File.Exists(strPDFFile) Then Kill(strPDFFile)

            'Create PDF
            BuildPDF(strPostScriptFile, strPDFFile, strJobOptionsFile, blnApplySecurity, False, blnSpoolJobs)


        Catch ex As Exception

            ' Every failure in the Try is rethrown with the original's full ToString text (type,
            ' message and stack) as its message and the original as InnerException.
            Throw New System.Exception(ex.ToString, ex)

        Finally

            If m_AccVer < 10 Then
                ' Runs on both success and failure once the Try has been entered.
                Call SetDefPrinter(m_strDefPrinter)
            End If

            'Close the current database and quit Access
            If (Not accCurProd Is Nothing) Then
                accCurProd.CloseCurrentDatabase()
                accCurProd.Quit()
                ' The Nothing check covers a failure in CreateObject, when there is nothing to
                ' close; releasing only follows Quit.
                Marshal.ReleaseComObject(accCurProd)
                accCurProd = Nothing
            End If

        End Try

    End Sub


    '********************************************************************
    ' Procedure:        CreatePDFfromAccessReport                           
    ' Purpose:          This procedure is used to generate a PDF from a
    '                   an Access (97, 2000/XP, 2003, 2007) report                   
    '********************************************************************
    Public Sub CreatePDFfromAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal strReportName As String)

        ' Prints straight to the Acrobat printer with no PostScript step or password. The Acrobat
        ' version picks the printer and how the path is supplied: "7.0" gives Val 7, so
        ' PrinterName() and pdfosend.exe are used, while "5.0" gives 5, so "Acrobat PDFWriter" is
        ' used and the path goes into the registry.
        Dim accCurProd As Object
        Dim lRetVal As Integer
        Dim strMyPrinter As String
        Dim regKeyAdobe As RegistryKey

        'Check whether source access database file exists
        If File.Exists(strDatabase) = False Then
            Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        Try

            'Get a reference to the Access object
            accCurProd = CreateObject("Access.Application")

            'Find out software printer name according to Acrobat version
            If Val(AcrobatVersion()) > 5 Then 'Acrobat 6.0 & 7.0
                strMyPrinter = PrinterName()
            Else 'Acrobat 5.0
                strMyPrinter = "Acrobat PDFWriter"
            End If

            'Change Active Printer depending on which version of Access you are using
            If m_AccVer < 10 Then
                Call SetDefPrinter(strMyPrinter)
            Else
                accCurProd.Printer = accCurProd.Printers(strMyPrinter)
            End If

            'Open the Database
            accCurProd.OpenCurrentDatabase(filepath:=strDatabase)

            'Write PDF file
            If Val(AcrobatVersion()) < 6 Then 'Acrobat 5.0
                ' OpenSubKey returns Nothing when the key is absent, so SetValue would then throw
                ' and the Catch would rewrap the error; the value is written before the report
                ' prints.
                regKeyAdobe = Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                regKeyAdobe.SetValue("PDFFilename", strPDFFile)
                regKeyAdobe.Close()
                regKeyAdobe = Nothing
            End If

            ' The old file is removed before printing, so the wait below sees the new output.
            If File.Exists(strPDFFile) = True Then Kill(strPDFFile)

            If Val(AcrobatVersion()) > 5 Then 'Acrobat 6.0 & 7.0
                'Remove the print dialog and the acknowledgement dialog when saving the file
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") = True Then
                    'Will only work on Windows 2000/XP
                    lRetVal = Shell(m_strWinSysDir & "\pdfosend.exe " & _
                                        "save pdf file as~save pdf file as~" & strPDFFile & "~", AppWinStyle.Hide)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") = True Then
                    'Will only work on Windows 2000/XP
                    lRetVal = Shell(m_strAppPath & "\pdfosend.exe " & _
                                        "save pdf file as~save pdf file as~" & strPDFFile & "~", AppWinStyle.Hide)
                Else
                    ' As in the PostScript method, this leaves through the Catch wrapper with
                    ' cleanup still done.
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If
            End If

            'Open the report
            If m_AccVer > 9 Then
                ' No filter or where condition is applied in this overload.
                accCurProd.DoCmd.OpenReport(strReportName, 0, "", "", 1)
            Else
                accCurProd.DoCmd.OpenReport(strReportName, 0, "", "")
            End If

            'Close the report
            accCurProd.DoCmd.Close(3, strReportName, 2)

            If Val(AcrobatVersion()) > 5 Then 'Acrobat 6.0 & 7.0
                ' Only the Acrobat 6 and later path waits for the PDF; the PDFWriter path returns
                ' as soon as the report is closed.
                WaitForFileCreation(strPDFFile)
            End If

        Catch ex As Exception

            ' Same wrapping as the other methods, so callers should read InnerException for the
            ' original error.
            Throw New System.Exception(ex.ToString, ex)

        Finally

            If m_AccVer < 10 Then
                ' Puts back the default printer saved in m_strDefPrinter even after a failure.
                Call SetDefPrinter(m_strDefPrinter)
            End If

            'Close the current database and quit Access
            If (Not accCurProd Is Nothing) Then
                accCurProd.CloseCurrentDatabase()
                accCurProd.Quit()
                Marshal.ReleaseComObject(accCurProd)
                accCurProd = Nothing
            End If

        End Try

    End Sub

    '********************************************************************
    ' Procedure:        CreatePDFfromAccessReport                           
    ' Purpose:          This procedure is used to generate a PDF from a
    '                   an Access (97, 2000/XP, 2003, 2007) report 
    '                   using a password for the database                  
    '********************************************************************
    Public Sub CreatePDFfromAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal strReportName As String, ByVal strPassword As String)

        ' Same flow as the three-argument overload, except that strPassword goes to
        ' OpenCurrentDatabase when m_AccVer is above 9.
        Dim accCurProd As Object
        Dim lRetVal As Integer
        Dim strMyPrinter As String
        Dim regKeyAdobe As RegistryKey

        'Check whether source access database file exists
        If File.Exists(strDatabase) = False Then
            Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strDatabase & " does not exist.")
            Exit Sub
        End If

        Try

            'Get a reference to the Access object
            accCurProd = CreateObject("Access.Application")

            'Find out software printer name according to Acrobat version
            If Val(AcrobatVersion()) > 5 Then 'Acrobat 6.0 & 7.0
                strMyPrinter = PrinterName()
            Else 'Acrobat 5.0
                strMyPrinter = "Acrobat PDFWriter"
            End If

            'Change Active Printer depending on which version of Access you are using
            If m_AccVer < 10 Then
                Call SetDefPrinter(strMyPrinter)
            Else
                accCurProd.Printer = accCurProd.Printers(strMyPrinter)
            End If

            'Open the Database
            If m_AccVer > 9 Then
                accCurProd.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                accCurProd.OpenCurrentDatabase(strDatabase)
            End If

            'Write PDF file
            If Val(AcrobatVersion()) < 6 Then 'Acrobat 5.0
                ' Same PDFWriter registry handoff as the overload without a password.
                regKeyAdobe = Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                regKeyAdobe.SetValue("PDFFilename", strPDFFile)
                regKeyAdobe.Close()
                regKeyAdobe = Nothing
            End If

            If File.Exists(strPDFFile) = True Then Kill(strPDFFile)

            If Val(AcrobatVersion()) > 5 Then 'Acrobat 6.0 & 7.0
                'Remove the print dialog and the acknowledgement dialog when saving the file
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") = True Then
                    ' The helper's first two fields are both "save pdf file as", followed by the
                    ' PDF path.
                    lRetVal = Shell(m_strWinSysDir & "\pdfosend.exe " & _
                                        "save pdf file as~save pdf file as~" & strPDFFile & "~", AppWinStyle.Hide)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") = True Then
                    lRetVal = Shell(m_strAppPath & "\pdfosend.exe " & _
                                        "save pdf file as~save pdf file as~" & strPDFFile & "~", AppWinStyle.Hide)
                Else
                    Err.Raise(APP_ERROR, , PDFSEND_MSG)
                End If
            End If

            'Open the report
            If m_AccVer > 9 Then
                accCurProd.DoCmd.OpenReport(strReportName, 0, "", "", 1)
            Else
                accCurProd.DoCmd.OpenReport(strReportName, 0, "", "")
            End If

            'Close the report
            accCurProd.DoCmd.Close(3, strReportName, 2)

            If Val(AcrobatVersion()) > 5 Then 'Acrobat 6.0 & 7.0
                ' On older Acrobat no wait happens, so the PDF may not exist yet when this method
                ' returns.
                WaitForFileCreation(strPDFFile)
            End If

        Catch ex As Exception

            Throw New System.Exception(ex.ToString, ex)

        Finally

            If m_AccVer < 10 Then
                Call SetDefPrinter(m_strDefPrinter)
            End If

            'Close the current database and quit Access
            If (Not accCurProd Is Nothing) Then
                accCurProd.CloseCurrentDatabase()
                accCurProd.Quit()
                ' Releases this method's reference only after CloseCurrentDatabase and Quit have
                ' been called.
                Marshal.ReleaseComObject(accCurProd)
                accCurProd = Nothing
            End If

        End Try

    End Sub

#End Region

End Class
