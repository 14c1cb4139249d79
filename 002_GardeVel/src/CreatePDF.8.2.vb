Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Prints one report to the PDF printer. A missing database raises an error before any COM
    ''' object is created.
    ''' </summary>
    Public Sub CreatePDFfromAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal strReportName As String, ByVal strPassword As String, ByVal strFilter As String, ByVal strWhereCondition As String, ByVal strPDFWriter As String, ByVal blnCloseAcrobat As Boolean, ByVal strSaveWindowCaption As String)
        If System.IO.File.Exists(strDatabase) = False Then
            Err.Raise(-2147467008, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, BduSX.TextCodec.DecodeBase64Unicode("RgBpAGwAZQAgAA==") + strDatabase + BduSX.TextCodec.DecodeBase64Unicode("IABkAG8AZQBzACAAbgBvAHQAIABlAHgAaQBzAHQALgA="))
            Return
        End If
        Dim objPDFApp As System.Object

        Try
            Dim lngScheduleID As Integer
            Dim regReg As Microsoft.Win32.RegistryKey

            objPDFApp = CreateObject(BduSX.TextCodec.DecodeBase64Unicode("QQBjAGMAZQBzAHMALgBBAHAAcABsAGkAYwBhAHQAaQBvAG4A"))
            ' Above version 5, PrinterName() replaces the strPDFWriter argument. Otherwise the
            ' argument is used, with a default when it is blank.
            If Val(AcrobatVersion()) > 5 Then
                strPDFWriter = PrinterName()
            Else
                If Trim(strPDFWriter) = "" Then
                    strPDFWriter = BduSX.TextCodec.DecodeBase64Unicode("QQBjAHIAbwBiAGEAdAAgAFAARABGAFcAcgBpAHQAZQByAA==")
                End If
            End If
            ' When v is below 10, the system default printer is changed. Finally restores it from
            ' s, even after an error.
            If v < 10 Then
                SetDefPrinter(strPDFWriter)
            Else
                objPDFApp.Printer = objPDFApp.Printers(strPDFWriter)
            End If

            ' strPassword is passed only when v is above 9 and is ignored otherwise.
            If v > 9 Then
                objPDFApp.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                objPDFApp.OpenCurrentDatabase(strDatabase)
            End If

            If Val(AcrobatVersion()) < 6 Then
                regReg = Registry.CurrentUser.OpenSubKey(BduSX.TextCodec.DecodeBase64Unicode("UwBvAGYAdAB3AGEAcgBlAFwAXABBAGQAbwBiAGUAXABcAEEAYwByAG8AYgBhAHQAIABQAEQARgBXAHIAaQB0AGUAcgA="), True)
                regReg.SetValue(BduSX.TextCodec.DecodeBase64Unicode("UABEAEYARgBpAGwAZQBuAGEAbQBlAA=="), strPDFFile)
                regReg.Close()
                regReg = Nothing
            End If

            ' The old output is deleted before printing, because WaitForFile later waits on this
            ' same path.
            If System.IO.File.Exists(strPDFFile) Then
                Call Kill(strPDFFile)
            End If

            ' The helper must be running before OpenReport so it can fill the save dialog that
            ' printing opens. u is tried before t, and a raised error aborts if neither holds the
            ' helper.
            If Val(AcrobatVersion()) > 5 Then
                If Trim(strSaveWindowCaption) = "" Then
                    strSaveWindowCaption = BduSX.TextCodec.DecodeBase64Unicode("cwBhAHYAZQAgAHAAZABmACAAZgBpAGwAZQAgAGEAcwA=")
                End If
                If System.IO.File.Exists(u + BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                    lngScheduleID = Shell(u + BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHMAYQB2AGUAIABwAGQAZgAgAGYAaQBsAGUAIABhAHMAfgA=") + strSaveWindowCaption + BduSX.TextCodec.DecodeBase64Unicode("fgA=") + strPDFFile + BduSX.TextCodec.DecodeBase64Unicode("fgA="), AppWinStyle.Hide)
                ElseIf System.IO.File.Exists(t + BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                    lngScheduleID = Shell(t + BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHMAYQB2AGUAIABwAGQAZgAgAGYAaQBsAGUAIABhAHMAfgA=") + strSaveWindowCaption + BduSX.TextCodec.DecodeBase64Unicode("fgA=") + strPDFFile + BduSX.TextCodec.DecodeBase64Unicode("fgA="), AppWinStyle.Hide)
                Else
                    Err.Raise(-2147467008, , BduSX.TextCodec.DecodeBase64Unicode("RQByAHIAbwByACEAIABDAGEAbgAnAHQAIABmAGkAbgBkACAAZgBpAGwAZQAgAFAARABGAE8AUwBFAE4ARAAuAEUAWABFAC4AIABQAGwAZQBhAHMAZQAgAGMAbwBwAHkAIAB0AGgAaQBzACAAZgBpAGwAZQAgAGkAbgB0AG8AIAB0AGgAZQAgAHMAYQBtAGUAIABwAGEAdABoACAAYQBzACAAUABEAEYATQBDAEwAUwAuAEQATABMACAAbwByACAAaQBuAHQAbwAgAHkAbwB1AHIAIABXAGkAbgBkAG8AdwAnAHMAIABTAHkAcwB0AGUAbQAzADIAIABEAGkAcgBlAGMAdABvAHIAeQAuAA=="))
                End If
            End If

            If v > 9 Then
                objPDFApp.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition, 1)
            Else
                objPDFApp.DoCmd.OpenReport(strReportName, 0, strFilter, strWhereCondition)
            End If

            objPDFApp.DoCmd.Close(3, strReportName, 2)

            ' Only above version 5 does the method wait for the file. At version 5 or lower it
            ' returns as soon as the report is closed.
            If Val(AcrobatVersion()) > 5 Then
                WaitForFile(strPDFFile)
                If blnCloseAcrobat Then CloseAcrobat()
            End If

        Catch ex As Exception
            ' ex.ToString keeps the original stack trace in the message, and ex stays as
            ' InnerException.
            Throw New Exception(ex.ToString, ex)
        Finally
            If v < 10 Then
                SetDefPrinter(s)
            End If
            ' The COM object is released here on both success and failure.
            If Not (objPDFApp Is Nothing) Then
                objPDFApp.CloseCurrentDatabase()
                objPDFApp.Quit()
                Marshal.ReleaseComObject(objPDFApp)
                objPDFApp = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Prints each report to its own temporary file, merges them into strPDFFile and deletes the
    ''' temporary files. No password, filter or where condition is passed.
    ''' </summary>
    Public Sub G_CreatePDFfromMultiAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal varReportNames As System.Array)
        If System.IO.File.Exists(strDatabase) = False Then
            Err.Raise(-2147467008, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, BduSX.TextCodec.DecodeBase64Unicode("RgBpAGwAZQAgAA==") + strDatabase + BduSX.TextCodec.DecodeBase64Unicode("IABkAG8AZQBzACAAbgBvAHQAIABlAHgAaQBzAHQALgA="))
            Return
        End If
        Dim objPDFApp As System.Object
        Dim varPDFFiles() As String

        Try
            ' i is Short, so report indexes must stay within Short range.
            Dim i As Short
            Dim lngScheduleID As Integer
            Dim strPrinterFilename As String

            objPDFApp = CreateObject(BduSX.TextCodec.DecodeBase64Unicode("QQBjAGMAZQBzAHMALgBBAHAAcABsAGkAYwBhAHQAaQBvAG4A"))
            If v < 10 Then
                SetDefPrinter(BduSX.TextCodec.DecodeBase64Unicode("RwBlAG4AZQByAGkAYwAgAFAAbwBzAHQAUwBjAHIAaQBwAHQAIABQAHIAaQBuAHQAZQByAA=="))
            Else
                objPDFApp.Printer = objPDFApp.Printers(BduSX.TextCodec.DecodeBase64Unicode("RwBlAG4AZQByAGkAYwAgAFAAbwBzAHQAUwBjAHIAaQBwAHQAIABQAHIAaQBuAHQAZQByAA=="))
            End If

            objPDFApp.OpenCurrentDatabase(filepath:=strDatabase)

            For i = VB.LBound(varReportNames) To VB.UBound(varReportNames)
                ' Lets the UI process messages between reports.
                System.Windows.Forms.Application.DoEvents()
                strPrinterFilename = TempFilePath
                ' A unique name per report keeps earlier outputs from being overwritten.
                strPrinterFilename = strPrinterFilename + GetUniqueName() + BduSX.TextCodec.DecodeBase64Unicode("LgBwAHMA")
                If System.IO.File.Exists(strPrinterFilename) Then
                    Call Kill(strPrinterFilename)
                End If

                ' The helper is started again for every report, before that report is printed.
                If System.IO.File.Exists(u + BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                    lngScheduleID = Shell(u + BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgBwAHIAaQBuAHQAIAB0AG8AIABmAGkAbABlAH4A") + strPrinterFilename + BduSX.TextCodec.DecodeBase64Unicode("fgA="), AppWinStyle.Hide)
                ElseIf System.IO.File.Exists(t + BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                    lngScheduleID = Shell(t + BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgBwAHIAaQBuAHQAIAB0AG8AIABmAGkAbABlAH4A") + strPrinterFilename + BduSX.TextCodec.DecodeBase64Unicode("fgA="), AppWinStyle.Hide)
                Else
                    Err.Raise(-2147467008, , BduSX.TextCodec.DecodeBase64Unicode("RQByAHIAbwByACEAIABDAGEAbgAnAHQAIABmAGkAbgBkACAAZgBpAGwAZQAgAFAARABGAE8AUwBFAE4ARAAuAEUAWABFAC4AIABQAGwAZQBhAHMAZQAgAGMAbwBwAHkAIAB0AGgAaQBzACAAZgBpAGwAZQAgAGkAbgB0AG8AIAB0AGgAZQAgAHMAYQBtAGUAIABwAGEAdABoACAAYQBzACAAUABEAEYATQBDAEwAUwAuAEQATABMACAAbwByACAAaQBuAHQAbwAgAHkAbwB1AHIAIABXAGkAbgBkAG8AdwAnAHMAIABTAHkAcwB0AGUAbQAzADIAIABEAGkAcgBlAGMAdABvAHIAeQAuAA=="))
                End If

                If v > 9 Then
                    objPDFApp.DoCmd.OpenReport(varReportNames(i), View:=0, WindowMode:=1)
                Else
                    objPDFApp.DoCmd.OpenReport(varReportNames(i), View:=0)
                End If

                objPDFApp.DoCmd.Close(3, varReportNames(i), 2)
                WaitForFile(strPrinterFilename)
                ' Using i as the index gives varPDFFiles the same upper bound as varReportNames.
                ReDim Preserve varPDFFiles(i)
                varPDFFiles(i) = strPrinterFilename
            Next i

            ' Quits before merging. Setting objPDFApp to Nothing stops Finally from closing it
            ' twice.
            objPDFApp.CloseCurrentDatabase()
            objPDFApp.Quit()
            Marshal.ReleaseComObject(objPDFApp)
            objPDFApp = Nothing
            If System.IO.File.Exists(strPDFFile) Then
                Call Kill(strPDFFile)
            End If
            CreatePDFfromMultiPS(strPDFFile, varPDFFiles)

        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            If v < 10 Then
                SetDefPrinter(s)
            End If
            If Not (objPDFApp Is Nothing) Then
                objPDFApp.CloseCurrentDatabase()
                objPDFApp.Quit()
                Marshal.ReleaseComObject(objPDFApp)
                objPDFApp = Nothing
            End If
            ' Temporary files are deleted whether or not printing and the merge succeed.
            If Not (varPDFFiles Is Nothing) Then
                For Each strTempFile As String In varPDFFiles
                    If System.IO.File.Exists(strTempFile) Then
                        Call Kill(strTempFile)
                    End If
                Next
            End If
        End Try
    End Sub

End Class
