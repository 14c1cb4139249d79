Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports Microsoft.Win32
Imports System.Threading.Thread
Imports System.Runtime.InteropServices
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Drawing.Printing
Imports System.Management
Imports ADODB
Imports System.Data.OleDb
Partial Public NotInheritable Class CreatePDF
    'Variable holding the Current Default Printer Name

    ''' <summary>
    ''' Prints each named report to a PDF printer as a temporary file, merges them into strPDFFile,
    ''' then deletes the temporaries. The default printer and Access are restored in Finally.
    ''' </summary>
    Public Sub CreatePDFfromMultiAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal varReportNames As System.Array, ByVal strPassword As String, ByVal strPDFWriter As String, ByVal blnCloseAcrobat As Boolean, ByVal strSaveWindowCaption As String)
        Dim varTempPDF As String
        Dim imReportLoop As System.Int16
        Dim varTempPDFFiles() As String, typNum As Integer
        Dim reg As RegistryKey
        Dim objErr As Exception

        Dim objAccApp As Object

        ' This raise is outside the Try, so it happens before any printer change and nothing needs
        ' restoring.
        If Not File.Exists(strDatabase) Then
            Err.Raise(-2147467008, Reflection.Assembly.GetExecutingAssembly.GetName.Name, BduSX.TextCodec.DecodeBase64Unicode("RgBpAGwAZQAgAA==") & strDatabase & BduSX.TextCodec.DecodeBase64Unicode("IABkAG8AZQBzACAAbgBvAHQAIABlAHgAaQBzAHQALgA="))
            Exit Sub
        End If

        Try
            objAccApp = CreateObject(BduSX.TextCodec.DecodeBase64Unicode("QQBjAGMAZQBzAHMALgBBAHAAcABsAGkAYwBhAHQAaQBvAG4A"), "")

            ' Val returns 0 for a non-numeric version string, which selects the older-version
            ' branch.
            If Val(AcrobatVersion()) > 5 Then
                strPDFWriter = PrinterName()
            Else
                If Trim(strPDFWriter) = "" Then strPDFWriter = BduSX.TextCodec.DecodeBase64Unicode("QQBjAHIAbwBiAGEAdAAgAFAARABGAFcAcgBpAHQAZQByAA==")
            End If

            ' The printer must be switched before any report is opened. Finally restores it under
            ' the same condition.
            If v < 10 Then
                SetDefPrinter(strPDFWriter)
            Else
                objAccApp.Printer = objAccApp.Printers(strPDFWriter)
            End If

            If v > 8 Then
                objAccApp.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                objAccApp.OpenCurrentDatabase(strDatabase)
            End If

            For imReportLoop = LBound(varReportNames) To UBound(varReportNames)

                System.Windows.Forms.Application.DoEvents()
                varTempPDF = Me.TempFilePath
                varTempPDF = varTempPDF & AHFHDqLbOlymw() & BduSX.TextCodec.DecodeBase64Unicode("LgBwAGQAZgA=")

                If Val(AcrobatVersion()) < 6 Then
                    reg = Registry.CurrentUser.OpenSubKey(BduSX.TextCodec.DecodeBase64Unicode("UwBvAGYAdAB3AGEAcgBlAFwAXABBAGQAbwBiAGUAXABcAEEAYwByAG8AYgBhAHQAIABQAEQARgBXAHIAaQB0AGUAcgA="), True)
                    reg.SetValue(BduSX.TextCodec.DecodeBase64Unicode("UABEAEYARgBpAGwAZQBuAGEAbQBlAA=="), varTempPDF) 'passing the File Name
                    reg.Close()
                    reg = Nothing
                End If

                'Delete the temp file name if it aleady exits
                If File.Exists(varTempPDF) Then Kill(varTempPDF)

                If Val(AcrobatVersion()) > 5 Then

                    If Trim(strSaveWindowCaption) = "" Then strSaveWindowCaption = BduSX.TextCodec.DecodeBase64Unicode("cwBhAHYAZQAgAHAAZABmACAAZgBpAGwAZQAgAGEAcwA=")
                    If File.Exists(Me.u & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                        ' Shell does not wait here, so the helper keeps running while the report
                        ' below is printed.
                        typNum = Shell(Me.u & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHMAYQB2AGUAIABwAGQAZgAgAGYAaQBsAGUAIABhAHMAfgA=") & strSaveWindowCaption & BduSX.TextCodec.DecodeBase64Unicode("fgA=") & varTempPDF & BduSX.TextCodec.DecodeBase64Unicode("fgA="), 0, False)
                    ElseIf File.Exists(Me.t & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                        typNum = Shell(Me.t & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHMAYQB2AGUAIABwAGQAZgAgAGYAaQBsAGUAIABhAHMAfgA=") & strSaveWindowCaption & BduSX.TextCodec.DecodeBase64Unicode("fgA=") & varTempPDF & BduSX.TextCodec.DecodeBase64Unicode("fgA="), 0, False)
                    Else
                        Err.Raise(-2147467008, Nothing, BduSX.TextCodec.DecodeBase64Unicode("RQByAHIAbwByACEAIABDAGEAbgAnAHQAIABmAGkAbgBkACAAZgBpAGwAZQAgAFAARABGAE8AUwBFAE4ARAAuAEUAWABFAC4AIABQAGwAZQBhAHMAZQAgAGMAbwBwAHkAIAB0AGgAaQBzACAAZgBpAGwAZQAgAGkAbgB0AG8AIAB0AGgAZQAgAHMAYQBtAGUAIABwAGEAdABoACAAYQBzACAAUABEAEYATQBDAEwAUwAuAEQATABMACAAbwByACAAaQBuAHQAbwAgAHkAbwB1AHIAIABXAGkAbgBkAG8AdwAnAHMAIABTAHkAcwB0AGUAbQAzADIAIABEAGkAcgBlAGMAdABvAHIAeQAuAA=="), Nothing, Nothing)
                    End If

                End If

                If v > 9 Then
                    objAccApp.DoCmd.OpenReport(varReportNames(imReportLoop), View:=0, WindowMode:=1)
                Else
                    objAccApp.DoCmd.OpenReport(varReportNames(imReportLoop), View:=0)
                End If
                objAccApp.DoCmd.Close(3, varReportNames(imReportLoop), 2)

                If Val(AcrobatVersion()) > 5 Then
                    '3. Change the name and copy it to the required location
                    APC0sYJ01(varTempPDF)
                    If blnCloseAcrobat Then CloseAcrobat()
                End If

                ' The array grows by one slot per printed report, so an early failure leaves
                ' nothing to merge.
                ReDim Preserve varTempPDFFiles(imReportLoop)
                varTempPDFFiles(imReportLoop) = varTempPDF

            Next imReportLoop

            ' Access is closed and set to Nothing before merging, so Finally does not close it a
            ' second time.
            objAccApp.CloseCurrentDatabase()
            objAccApp.Quit()
            Marshal.ReleaseComObject(objAccApp)
            objAccApp = Nothing

            If File.Exists(strPDFFile) Then Kill(strPDFFile)
            CreatePDFfromMultiPDF(strPDFFile, varTempPDFFiles)
            ' Temporary files are deleted only after the merge returns. If the merge throws, they
            ' stay on disk.
            For imReportLoop = LBound(varTempPDFFiles) To UBound(varTempPDFFiles)
                Kill(varTempPDFFiles(imReportLoop))
            Next imReportLoop

        Catch objErr

            ' The original exception is kept as the inner exception.
            Throw New Exception(objErr.ToString, objErr)

        Finally
            If v < 10 Then
                SetDefPrinter(s)
            End If
            ' This runs only if an error occurred while Access was still open.
            If Not objAccApp Is Nothing Then
                objAccApp.CloseCurrentDatabase()
                objAccApp.Quit()
                Marshal.ReleaseComObject(objAccApp)
                objAccApp = Nothing
            End If

        End Try

    End Sub

End Class
