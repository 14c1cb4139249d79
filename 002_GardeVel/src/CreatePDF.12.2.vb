Imports System.IO
Imports System.IO.Path


Imports ADODB
Imports ADODB.DataTypeEnum
Imports System.Management

Imports System.Runtime.InteropServices

Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Partial Public NotInheritable Class CreatePDF
    ''' <summary>
    ''' Sends the report to a PostScript printer, captures the output to a temporary file, then
    ''' converts that file into strPDFFile. A start or end page of 0 or less means that end of the
    ''' range is open.
    ''' </summary>
    Public Sub G_CreatePDFfromCrystalReport(ByVal strPDFFile As String, ByVal strCrystalReport As String, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String, ByVal strSaveWindowCaption As String, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnSpoolJobs As Boolean, ByVal strJobOptionsFile As String)

        ' A missing report raises before any Crystal object exists, so the Finally block has
        ' nothing to release.
        If ( _
        File.Exists(strCrystalReport) = False _
        ) Then
            Err.Raise(-2147467008, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strCrystalReport & " does not exist.")
            Exit Sub
        End If

        Dim objCrystalApp As Object = Nothing
        Dim objReport As Object = Nothing
        Dim strPostScriptFile As String
        Dim lngProcessID As Long

        Try


            objCrystalApp = CreateObject("CrystalRuntime.Application")
            objReport = objCrystalApp.OpenReport(strCrystalReport)

            ' A blank or whitespace-only printer name falls back to the generic PostScript driver,
            ' because the capture helper expects PostScript output.
            If (Trim(strPrinter) = "") Then
                strPrinter = "Generic PostScript Printer"
            End If
            objReport.SelectPrinter("", strPrinter, "")

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''TEMP FILE DELETE
            'delete the output file if it exists
            strPostScriptFile = TempFilePath
            ' The temporary file gets a new name on each call, so separate runs write to separate
            ' capture files.
            strPostScriptFile = strPostScriptFile & UniqueFileName() & BduSX.TextCodec.DecodeBase64Unicode("LgBwAHMA")
            If File.Exists(strPostScriptFile) = True Then
                'delete the file
                Kill(strPostScriptFile)
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''PRINT TO PS FILE
            If (Trim(strSaveWindowCaption) = "") Then strSaveWindowCaption = BduSX.TextCodec.DecodeBase64Unicode("cAByAGkAbgB0ACAAdABvACAAZgBpAGwAZQA=")
            ' The folder in u is checked before t, so if both hold the helper, the copy under u is
            ' used.
            If File.Exists(m_strWinSysDir & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                'shell gs, redirect print to the file, and pre-supply the name
                'of the print file so the Save File window is not shown
                lngProcessID = Shell(m_strWinSysDir & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgA=") & _
                strSaveWindowCaption & BduSX.TextCodec.DecodeBase64Unicode("fgA=") & strPostScriptFile & BduSX.TextCodec.DecodeBase64Unicode("fgA="), _
                vbHide)
            ElseIf _
                File.Exists(m_strAppPath & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                'shell gs, redirect print to the file, and pre-supply the name
                'of the print file so the Save File window is not shown
                lngProcessID = Shell(m_strAppPath & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgA=") & _
                strSaveWindowCaption & BduSX.TextCodec.DecodeBase64Unicode("fgA=") & strPostScriptFile & BduSX.TextCodec.DecodeBase64Unicode("fgA="), _
                vbHide)
            Else
                ' If neither folder has the helper, this raises before PrintOut, so no print job
                ' is sent.
                Err.Raise(-2147467008, , BduSX.TextCodec.DecodeBase64Unicode("RQByAHIAbwByACEAIABDAGEAbgAnAHQAIABmAGkAbgBkACAAZgBpAGwAZQAgAFAARABGAE8AUwBFAE4ARAAuAEUAWABFAC4AIABQAGwAZQBhAHMAZQAgAGMAbwBwAHkAIAB0AGgAaQBzACAAZgBpAGwAZQAgAGkAbgB0AG8AIAB0AGgAZQAgAHMAYQBtAGUAIABwAGEAdABoACAAYQBzACAAUABEAEYATQBDAEwAUwAuAEQATABMACAAbwByACAAaQBuAHQAbwAgAHkAbwB1AHIAIABXAGkAbgBkAG8AdwAnAHMAIABTAHkAcwB0AGUAbQAzADIAIABEAGkAcgBlAGMAdABvAHIAeQAuAA=="))
            End If
            ' Zero or less leaves that end of the range open. For example, start 3 and end 0
            ' prints from page 3 to the last page, and start 0 and end 5 prints pages 1 to 5.
            If (lngStartPage > 0 And lngEndPage > 0) Then
                objReport.PrintOut(False, 1, False, lngStartPage, lngEndPage)
            ElseIf (lngStartPage > 0) Then
                objReport.PrintOut(False, 1, False, lngStartPage)
            ElseIf (lngEndPage > 0) Then
                objReport.PrintOut(False, 1, False, , lngEndPage)
            Else
                objReport.PrintOut(False, 1, False)
            End If
            ' The conversion below reads strPostScriptFile, so it must not start until this wait
            ' on the same path returns.
            WaitForFileCreation(strPostScriptFile)
            'delete the output file if it exists
            If File.Exists(strPDFFile) = True Then
                'delete the file
                Kill(strPDFFile)
            End If
            ' Any old PDF was deleted just above, so an existing strPDFFile afterwards comes from
            ' this conversion.
            Call BuildPDF(strPostScriptFile, strPDFFile, strJobOptionsFile, blnApplySecurity, False, blnSpoolJobs)

        Catch expError As Exception
            ' The new message holds the full text of the original error, and the original is kept
            ' as the inner exception.
            Throw New Exception(expError.ToString, expError)

        Finally
            ' The report is released before the application that opened it.
            If Not objReport Is Nothing Then
                Marshal.ReleaseComObject(objReport)
                objReport = Nothing
            End If
            If Not objCrystalApp Is Nothing Then
                'Shut down the OLE server (EXE). (VERY important!)
                CallByName(objCrystalApp, BduSX.TextCodec.DecodeBase64Unicode("QwBhAG4AQwBsAG8AcwBlAA=="), CallType.Method)
                Marshal.ReleaseComObject(objCrystalApp)
                objCrystalApp = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Writes the whole report to strPSFile through the generic PostScript driver. Any file already
    ''' at strPSFile is deleted first.
    ''' </summary>
    Public Sub G_CreatePSfromCrystalReport(ByVal strPSFile As String, _
    ByVal strCrystalReport As String)

        If ( _
        File.Exists(strCrystalReport) = False _
        ) Then
            Err.Raise(-2147467008, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strCrystalReport & " does not exist.")
            Exit Sub
        End If

        Dim objCrystalApp As Object = Nothing
        Dim objReport As Object = Nothing
        Dim lngProcessID As Integer

        Try


            objCrystalApp = CreateObject("CrystalRuntime.Application")
            objReport = objCrystalApp.OpenReport(strCrystalReport)

            ' This overload has no printer parameter, so the generic PostScript driver is always
            ' used.
            objReport.SelectPrinter("", "Generic PostScript Printer", "")

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''PRINT TO PS FILE
            If (File.Exists(strPSFile) = True) Then
                'delete the file
                Kill(strPSFile)
            End If

            If File.Exists(m_strWinSysDir & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                'shell gs, redirect print to the file
                'pre-supply the name of the ps file to bypass the Save File window
                lngProcessID = Shell(m_strWinSysDir & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgBwAHIAaQBuAHQAIAB0AG8AIABmAGkAbABlAH4A") & _
                strPSFile & BduSX.TextCodec.DecodeBase64Unicode("fgA="), vbHide)
            ElseIf File.Exists(m_strAppPath & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                'shell gs, redirect print to the file
                'pre-supply the name of the ps file to bypass the Save File window
                lngProcessID = Shell(m_strAppPath & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgBwAHIAaQBuAHQAIAB0AG8AIABmAGkAbABlAH4A") & _
                strPSFile & BduSX.TextCodec.DecodeBase64Unicode("fgA="), vbHide)
            Else
                Err.Raise(-2147467008, , BduSX.TextCodec.DecodeBase64Unicode("RQByAHIAbwByACEAIABDAGEAbgAnAHQAIABmAGkAbgBkACAAZgBpAGwAZQAgAFAARABGAE8AUwBFAE4ARAAuAEUAWABFAC4AIABQAGwAZQBhAHMAZQAgAGMAbwBwAHkAIAB0AGgAaQBzACAAZgBpAGwAZQAgAGkAbgB0AG8AIAB0AGgAZQAgAHMAYQBtAGUAIABwAGEAdABoACAAYQBzACAAUABEAEYATQBDAEwAUwAuAEQATABMACAAbwByACAAaQBuAHQAbwAgAHkAbwB1AHIAIABXAGkAbgBkAG8AdwAnAHMAIABTAHkAcwB0AGUAbQAzADIAIABEAGkAcgBlAGMAdABvAHIAeQAuAA=="))
            End If
            objReport.PrintOut(False, 1, False)
            ' The helper was given strPSFile on its command line, so this waits on the same path
            ' the helper writes to.
            WaitForFileCreation(strPSFile)
        Catch expError As Exception
            Throw New Exception(expError.ToString, expError)
        Finally
            ' 8 Jan 2004: Added to shutdown
            ' run-away instance of Crystal
            If Not objReport Is Nothing Then
                Marshal.ReleaseComObject(objReport)
                objReport = Nothing
            End If
            If Not objCrystalApp Is Nothing Then
                'Shut down the OLE server (EXE). (VERY important!)

                CallByName(objCrystalApp, BduSX.TextCodec.DecodeBase64Unicode("QwBhAG4AQwBsAG8AcwBlAA=="), CallType.Method)
                Marshal.ReleaseComObject(objCrystalApp)
                objCrystalApp = Nothing
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Same as the overload above, but printing starts at lngStartPage. A value of 0 or less prints
    ''' every page.
    ''' </summary>
    Public Sub G_CreatePSfromCrystalReport(ByVal strPSFile As String, _
ByVal strCrystalReport As String, ByVal lngStartPage As Integer)

        If ( _
        File.Exists(strCrystalReport) = False _
        ) Then
            Err.Raise(-2147467008, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strCrystalReport & " does not exist.")
            Exit Sub
        End If

        Dim objCrystalApp As Object = Nothing
        Dim objReport As Object = Nothing
        Dim lngProcessID As Integer

        Try


            objCrystalApp = CreateObject("CrystalRuntime.Application")
            objReport = objCrystalApp.OpenReport(strCrystalReport)

            objReport.SelectPrinter("", "Generic PostScript Printer", "")

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''PRINT TO PS FILE
            If (File.Exists(strPSFile) = True) Then
                'delete the file
                Kill(strPSFile)
            End If

            If File.Exists(m_strWinSysDir & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                'shell gs, redirect print to the file
                'pre-supply the name of the ps file to bypass the Save File window
                lngProcessID = Shell(m_strWinSysDir & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgBwAHIAaQBuAHQAIAB0AG8AIABmAGkAbABlAH4A") & _
                strPSFile & BduSX.TextCodec.DecodeBase64Unicode("fgA="), vbHide)
            ElseIf File.Exists(m_strAppPath & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                'shell gs, redirect print to the file
                'pre-supply the name of the ps file to bypass the Save File window
                lngProcessID = Shell(m_strAppPath & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgBwAHIAaQBuAHQAIAB0AG8AIABmAGkAbABlAH4A") & _
                strPSFile & BduSX.TextCodec.DecodeBase64Unicode("fgA="), vbHide)
            Else
                Err.Raise(-2147467008, , BduSX.TextCodec.DecodeBase64Unicode("RQByAHIAbwByACEAIABDAGEAbgAnAHQAIABmAGkAbgBkACAAZgBpAGwAZQAgAFAARABGAE8AUwBFAE4ARAAuAEUAWABFAC4AIABQAGwAZQBhAHMAZQAgAGMAbwBwAHkAIAB0AGgAaQBzACAAZgBpAGwAZQAgAGkAbgB0AG8AIAB0AGgAZQAgAHMAYQBtAGUAIABwAGEAdABoACAAYQBzACAAUABEAEYATQBDAEwAUwAuAEQATABMACAAbwByACAAaQBuAHQAbwAgAHkAbwB1AHIAIABXAGkAbgBkAG8AdwAnAHMAIABTAHkAcwB0AGUAbQAzADIAIABEAGkAcgBlAGMAdABvAHIAeQAuAA=="))
            End If
            ' There is no end page, so a positive start prints from that page to the last page.
            If (lngStartPage > 0) Then
                objReport.PrintOut(False, 1, False, lngStartPage)
            Else
                objReport.PrintOut(False, 1, False)
            End If
            WaitForFileCreation(strPSFile)
        Catch expError As Exception
            Throw New Exception(expError.ToString, expError)
        Finally
            ' 8 Jan 2004: Added to shutdown
            ' run-away instance of Crystal
            If Not objReport Is Nothing Then
                Marshal.ReleaseComObject(objReport)
                objReport = Nothing
            End If
            If Not objCrystalApp Is Nothing Then
                'Shut down the OLE server (EXE). (VERY important!)

                CallByName(objCrystalApp, BduSX.TextCodec.DecodeBase64Unicode("QwBhAG4AQwBsAG8AcwBlAA=="), CallType.Method)
                Marshal.ReleaseComObject(objCrystalApp)
                objCrystalApp = Nothing
            End If
        End Try

    End Sub


End Class
