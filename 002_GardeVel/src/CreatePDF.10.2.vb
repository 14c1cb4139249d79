Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.compatibility
Imports System.IO
Imports System.Text

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Prints each named report to its own temporary PDF, merges them in report order into
    ''' strPDFFile, then deletes the temporary files. An existing strPDFFile is overwritten.
    ''' </summary>
    Public Sub CreatePDFfromMultiAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal varReportNames As Array, ByVal strPassword As String, ByVal strPDFWriter As String, ByVal blnCloseAcrobat As Boolean)
        If Not File.Exists(strDatabase) Then
            Err.Raise(&H80004100, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, EncodedText.Decoder.Decode("RgBpAGwAZQAgAA==") + strDatabase + EncodedText.Decoder.Decode("IABkAG8AZQBzACAAbgBvAHQAIABlAHgAaQBzAHQALgA="))
            Exit Sub
        End If
        Dim objAccess As Object = Nothing
        Dim strFiles() As String = Nothing
        Try
            Dim iPID As Integer
            Dim strFile As String
            Dim objRegistry As RegistryKey
            objAccess = CreateObject(EncodedText.Decoder.Decode("QQBjAGMAZQBzAHMALgBBAHAAcABsAGkAYwBhAHQAaQBvAG4A"))
            If Val(AcrobatVersion()) > 5 Then
                strPDFWriter = PrinterName()
            ElseIf Trim(strPDFWriter) = "" Then
                strPDFWriter = EncodedText.Decoder.Decode("QQBjAHIAbwBiAGEAdAAgAFAARABGAFcAcgBpAHQAZQByAA==")
            End If
            ' This condition must stay in step with the one in Finally, which restores s as the
            ' default printer only in this same case.
            If v < 10 Then
                SetDefPrinter(strPDFWriter)
            Else
                objAccess.Printer = objAccess.Printers(strPDFWriter)
            End If
            If v > 8 Then
                objAccess.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
            Else
                objAccess.OpenCurrentDatabase(strDatabase)
            End If
            ' The loop counter is a Short, so report array bounds must fit in the Short range.
            For iLoop As Short = LBound(varReportNames) To UBound(varReportNames)
                Application.DoEvents()

                ' Each report gets a new unique temporary name.
                strFile = TempFilePath
                strFile = strFile & UniqueFileName() & EncodedText.Decoder.Decode("LgBwAGQAZgA=")

                If Val(AcrobatVersion()) < 6 Then
                    objRegistry = Registry.CurrentUser.OpenSubKey(EncodedText.Decoder.Decode("UwBvAGYAdAB3AGEAcgBlAFwAXABBAGQAbwBiAGUAXABcAEEAYwByAG8AYgBhAHQAIABQAEQARgBXAHIAaQB0AGUAcgA="), True)
                    objRegistry.SetValue(EncodedText.Decoder.Decode("UABEAEYARgBpAGwAZQBuAGEAbQBlAA=="), strFile)
                    objRegistry.Close()
                    objRegistry = Nothing
                End If

                ' A leftover file with this name is deleted so only this run's output gets merged.
                If File.Exists(strFile) Then Kill(strFile)

                If Val(AcrobatVersion()) > 5 Then
                    If File.Exists(u & EncodedText.Decoder.Decode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                        iPID = Shell(u & EncodedText.Decoder.Decode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHMAYQB2AGUAIABwAGQAZgAgAGYAaQBsAGUAIABhAHMAfgBzAGEAdgBlACAAcABkAGYAIABmAGkAbABlACAAYQBzAH4A") & strFile & EncodedText.Decoder.Decode("fgA="), AppWinStyle.Hide)
                    ElseIf File.Exists(t & EncodedText.Decoder.Decode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                        iPID = Shell(t & EncodedText.Decoder.Decode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHMAYQB2AGUAIABwAGQAZgAgAGYAaQBsAGUAIABhAHMAfgBzAGEAdgBlACAAcABkAGYAIABmAGkAbABlACAAYQBzAH4A") & strFile & EncodedText.Decoder.Decode("fgA="), AppWinStyle.Hide)
                    Else
                        Err.Raise(&H80004100, , EncodedText.Decoder.Decode("RQByAHIAbwByACEAIABDAGEAbgAnAHQAIABmAGkAbgBkACAAZgBpAGwAZQAgAFAARABGAE8AUwBFAE4ARAAuAEUAWABFAC4AIABQAGwAZQBhAHMAZQAgAGMAbwBwAHkAIAB0AGgAaQBzACAAZgBpAGwAZQAgAGkAbgB0AG8AIAB0AGgAZQAgAHMAYQBtAGUAIABwAGEAdABoACAAYQBzACAAUABEAEYATQBDAEwAUwAuAEQATABMACAAbwByACAAaQBuAHQAbwAgAHkAbwB1AHIAIABXAGkAbgBkAG8AdwAnAHMAIABTAHkAcwB0AGUAbQAzADIAIABEAGkAcgBlAGMAdABvAHIAeQAuAA=="))
                    End If
                End If

                If v > 9 Then
                    objAccess.DoCmd.OpenReport(varReportNames(iLoop), View:=0, WindowMode:=1)
                Else
                    objAccess.DoCmd.OpenReport(varReportNames(iLoop), View:=0)
                End If
                ' 3 closes the report object and 2 closes it without saving, leaving nothing open
                ' before the next report.
                objAccess.DoCmd.Close(3, varReportNames(iLoop), 2)
                If Val(AcrobatVersion()) > 5 Then
                    KillPdfTaskFromFileName(strFile)
                    If blnCloseAcrobat Then CloseAcrobat()
                End If
                ' Stores each temporary path at the same index as its report, so the merge keeps
                ' report order.
                ReDim Preserve strFiles(iLoop)
                strFiles(iLoop) = strFile
            Next
            objAccess.CloseCurrentDatabase()
            objAccess.Quit()
            ' Setting objAccess to Nothing here stops Finally from closing and quitting the
            ' application a second time.
            Marshal.ReleaseComObject(objAccess)
            objAccess = Nothing
            If File.Exists(strPDFFile) Then Kill(strPDFFile)
            CreatePDFfromMultiPDF(strPDFFile, strFiles)
            For iLoop As Short = LBound(strFiles) To UBound(strFiles)
                Kill(strFiles(iLoop))
            Next
        Catch ex As Exception
            ' The whole original exception text, including its stack trace, becomes the message,
            ' and the original is kept as the inner exception.
            Throw New Exception(ex.ToString, ex)
        Finally
            If v < 10 Then
                SetDefPrinter(s)
            End If
            ' This is reached only if the method failed before the normal shutdown, while the
            ' application is still open.
            If Not objAccess Is Nothing Then
                objAccess.CloseCurrentDatabase()
                objAccess.Quit()
                Marshal.ReleaseComObject(objAccess)
                objAccess = Nothing
            End If
        End Try
    End Sub
End Class
