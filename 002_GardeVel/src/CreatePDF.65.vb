' Turns a report file into a PDF through four overloads of one routine that differ only in how
' much of the page range and job configuration the caller controls. Each overload opens the report
' through the CrystalRuntime.Application COM object and selects a printer. It then starts the
' hidden pdfosend.exe helper with a "~"-separated command, prints, waits on the PostScript path,
' deletes any old PDF and hands both paths to BuildPDF. The two directory fields decide where the
' helper is looked for, and the COM objects are released in a Finally block whatever the outcome.
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class CreatePDF

    '// -------------------------------------------------------------------------------------- //
    '// CONSTANTS
    '// -------------------------------------------------------------------------------------- //

    '// -------------------------------------------------------------------------------------- //
    '// VARIABLES
    '// -------------------------------------------------------------------------------------- //

    '// -------------------------------------------------------------------------------------- //
    '// CrystalReportsMethods 
    '// -------------------------------------------------------------------------------------- //

    Public Sub G_CreatePDFfromCrystalReport(strPDFFile As String, strCrystalReport As String, _
                                            blnApplySecurity As Boolean, strPrinter As String, strSaveWindowCaption As String)

        ' A missing report is raised before the Try, so the caller gets this error as raised
        ' rather than rewrapped by the Catch below.
        If Not File.Exists(strCrystalReport) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strCrystalReport & " does not exist.")
            Exit Sub
        End If

        ' Declared outside the Try so the Finally block can reach them; each stays Nothing until
        ' created, so the Finally block skips whatever was never made.
        Dim m_objCR, m_objRPT As Object
        Try
            Dim m_objRet As Long
            Dim m_strPSFileName As String

            m_objCR = CreateObject("CrystalRuntime.Application")

            m_objRPT = m_objCR.OpenReport(strCrystalReport)

            ' Trim(Nothing) gives "" and vbNullString compares equal to "", so a null or
            ' whitespace-only name falls back to PRINT_DRIVER.
            If Trim(strPrinter) = vbNullString Then
                strPrinter = PRINT_DRIVER
            End If
            m_objRPT.SelectPrinter("", strPrinter, "")

            ' The temp path is joined to the unique name with no separator added, so TempFilePath
            ' has to end with a path separator.
            m_strPSFileName = TempFilePath
            m_strPSFileName = m_strPSFileName & UniqueFileName() & ".ps"

            ' Clearing any leftover file means a file at this path after printing can only come
            ' from this job.
            If File.Exists(m_strPSFileName) Then
                Kill(m_strPSFileName)
            End If

            If Trim(strSaveWindowCaption) = "" Then
                strSaveWindowCaption = "print to file"
            End If

            ' The helper gets three "~"-terminated fields: the command text, the window caption
            ' and the PostScript path. Shell returns without waiting, so the helper is already
            ' running when PrintOut starts. If the helper is in both folders, the system copy
            ' wins. If it is in neither, APP_ERROR is raised inside the Try and comes out
            ' rewrapped by the Catch.
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                m_objRet = Shell(m_strWinSysDir & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & m_strPSFileName & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                m_objRet = Shell(m_strAppPath & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & m_strPSFileName & "~", AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            ' Arguments are: no prompt to the user, one copy, not collated; with no page arguments
            ' the whole report is printed.
            m_objRPT.PrintOut(False, 1, False)

            ' Must return before BuildPDF, which reads this PostScript file.
            WaitForFileCreation(m_strPSFileName)

            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            ' The first three overloads pass an empty job options path and False for spooling;
            ' only the last overload forwards caller values for these.
            BuildPDF(m_strPSFileName, strPDFFile, "", blnApplySecurity, False, False)

        Catch ex As Exception
            ' The new message is ex.ToString(), so it carries the original type, message and stack
            ' trace, and the original stays available as InnerException.
            Throw New Exception(ex.ToString(), ex)
        Finally
            ' The report is released before the application that opened it. The application gets
            ' CanClose called before its own release.
            If m_objRPT IsNot Nothing Then
                Marshal.ReleaseComObject(m_objRPT)
                m_objRPT = Nothing
            End If
            If m_objCR IsNot Nothing Then
                m_objCR.CanClose()
                Marshal.ReleaseComObject(m_objCR)
                m_objCR = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as the first overload, plus a starting page; a value of 0 or less prints the
    ''' whole report.
    ''' </summary>
    Public Sub G_CreatePDFfromCrystalReport(strPDFFile As String, strCrystalReport As String, _
                                            blnApplySecurity As Boolean, strPrinter As String, strSaveWindowCaption As String, _
                                            lngStartPage As Integer)

        If Not File.Exists(strCrystalReport) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strCrystalReport & " does not exist.")
            Exit Sub
        End If

        Dim m_objCR, m_objRPT As Object
        Try
            Dim m_objRet As Long
            Dim m_strPSFileName As String

            m_objCR = CreateObject("CrystalRuntime.Application")

            m_objRPT = m_objCR.OpenReport(strCrystalReport)

            If Trim(strPrinter) = vbNullString Then
                strPrinter = PRINT_DRIVER
            End If
            m_objRPT.SelectPrinter("", strPrinter, "")

            m_strPSFileName = TempFilePath
            m_strPSFileName = m_strPSFileName & UniqueFileName() & ".ps"

            If File.Exists(m_strPSFileName) Then
                Kill(m_strPSFileName)
            End If

            If Trim(strSaveWindowCaption) = "" Then
                strSaveWindowCaption = "print to file"
            End If

            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                m_objRet = Shell(m_strWinSysDir & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & m_strPSFileName & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                m_objRet = Shell(m_strAppPath & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & m_strPSFileName & "~", AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            ' For example, lngStartPage = 3 calls PrintOut(False, 1, False, 3) and prints from
            ' page 3 on. A value of 0 or -1 falls to the plain call.
            If lngStartPage > 0 Then
                m_objRPT.PrintOut(False, 1, False, lngStartPage)
            Else
                m_objRPT.PrintOut(False, 1, False)
            End If

            WaitForFileCreation(m_strPSFileName)

            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            BuildPDF(m_strPSFileName, strPDFFile, "", blnApplySecurity, False, False)

        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            If m_objRPT IsNot Nothing Then
                Marshal.ReleaseComObject(m_objRPT)
                m_objRPT = Nothing
            End If
            If m_objCR IsNot Nothing Then
                m_objCR.CanClose()
                Marshal.ReleaseComObject(m_objCR)
                m_objCR = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Adds an end page to the previous overload; each bound is used only when it is greater than
    ''' 0.
    ''' </summary>
    Public Sub G_CreatePDFfromCrystalReport(strPDFFile As String, strCrystalReport As String, _
                                            blnApplySecurity As Boolean, strPrinter As String, strSaveWindowCaption As String, _
                                            lngStartPage As Integer, lngEndPage As Integer)

        If Not File.Exists(strCrystalReport) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strCrystalReport & " does not exist.")
            Exit Sub
        End If

        Dim m_objCR, m_objRPT As Object
        Try
            Dim m_objRet As Long
            Dim m_strPSFileName As String

            m_objCR = CreateObject("CrystalRuntime.Application")

            m_objRPT = m_objCR.OpenReport(strCrystalReport)

            If Trim(strPrinter) = vbNullString Then
                strPrinter = PRINT_DRIVER
            End If
            m_objRPT.SelectPrinter("", strPrinter, "")

            m_strPSFileName = TempFilePath
            m_strPSFileName = m_strPSFileName & UniqueFileName() & ".ps"

            If File.Exists(m_strPSFileName) Then
                Kill(m_strPSFileName)
            End If

            If Trim(strSaveWindowCaption) = "" Then
                strSaveWindowCaption = "print to file"
            End If

            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                m_objRet = Shell(m_strWinSysDir & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & m_strPSFileName & "~", AppWinStyle.Hide)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                m_objRet = Shell(m_strAppPath & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & m_strPSFileName & "~", AppWinStyle.Hide)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If

            ' Worked cases: (2, 5) prints pages 2 to 5; (2, 0) prints from page 2 on; (0, 5) omits
            ' the start argument and prints up to page 5; (0, 0) prints everything. Negative
            ' values act like 0.
            If lngStartPage > 0 And lngEndPage > 0 Then
                m_objRPT.PrintOut(False, 1, False, lngStartPage, lngEndPage)
            ElseIf lngStartPage > 0 Then
                m_objRPT.PrintOut(False, 1, False, lngStartPage)
            ElseIf lngEndPage > 0 Then
                ' The empty slot leaves the start-page argument out, so only the stop page is
                ' given.
                m_objRPT.PrintOut(False, 1, False, , lngEndPage)
            Else
                m_objRPT.PrintOut(False, 1, False)
            End If

            WaitForFileCreation(m_strPSFileName)

            If File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            BuildPDF(m_strPSFileName, strPDFFile, "", blnApplySecurity, False, False)

        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            If m_objRPT IsNot Nothing Then
                Marshal.ReleaseComObject(m_objRPT)
                m_objRPT = Nothing
            End If
            If m_objCR IsNot Nothing Then
                m_objCR.CanClose()
                Marshal.ReleaseComObject(m_objCR)
                m_objCR = Nothing
            End If
        End Try

    End Sub

End Class
