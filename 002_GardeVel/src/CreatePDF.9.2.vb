Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.Drawing.Printing
Imports System.IO

Partial Public NotInheritable Class CreatePDF

	''' <summary>
	''' Reports are taken by index from varReportNames, so varFilters and varWhereConditions must
	''' hold an entry at every index it uses.
	''' </summary>
	Public Sub G_CreatePDFfromMultiAccessReport(ByVal strPDFFile As String, ByVal strDatabase As String, ByVal varReportNames As System.Array, ByVal varFilters As System.Array, ByVal varWhereConditions As System.Array, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String, ByVal strPassword As String, ByVal strSaveWindowCaption As String, ByVal blnSpoolJobs As Boolean, ByVal strJobOptionsFile As String)
		Dim intReport As Short
		Dim lngProcessId As Integer
		Dim strPSFile As String
		Dim ex As Exception
		If System.IO.File.Exists(strDatabase) = False Then
			VB.Information.Err.Raise(-2147467008, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Obfuscation.BduSX.TextCodec.DecodeBase64Unicode("RgBpAGwAZQAgAA==") & strDatabase & Obfuscation.BduSX.TextCodec.DecodeBase64Unicode("IABkAG8AZQBzACAAbgBvAHQAIABlAHgAaQBzAHQALgA="))
			Exit Sub
		End If
		Dim objAccess As Object
		Dim strPSFiles As String()
		Try
			objAccess = VB.Interaction.CreateObject(Obfuscation.BduSX.TextCodec.DecodeBase64Unicode("QQBjAGMAZQBzAHMALgBBAHAAcABsAGkAYwBhAHQAaQBvAG4A"), "")
			If VB.Strings.Trim(strPrinter) = "" Then
				strPrinter = Obfuscation.BduSX.TextCodec.DecodeBase64Unicode("RwBlAG4AZQByAGkAYwAgAFAAbwBzAHQAUwBjAHIAaQBwAHQAIABQAHIAaQBuAHQAZQByAA==")
			End If
			If v < 10 Then
				SetDefPrinter(strPrinter)
			Else
				objAccess.Printer = objAccess.Printers(strPrinter)
			End If
			If v > 9 Then
				objAccess.OpenCurrentDatabase(filepath:=strDatabase, bstrPassword:=strPassword)
			Else
				objAccess.OpenCurrentDatabase(strDatabase)
			End If
			For intReport = VB.Information.LBound(varReportNames) To VB.Information.UBound(varReportNames)
				System.Windows.Forms.Application.DoEvents()
				strPSFile = TempFilePath
				strPSFile = strPSFile & NewGuidOordre() & Obfuscation.BduSX.TextCodec.DecodeBase64Unicode("LgBwAHMA")
				' A fresh GUID name should never exist, but an old file is removed before printing
				' to it.
				If System.IO.File.Exists(strPSFile) Then VB.FileSystem.Kill(strPSFile)
				If VB.Strings.Trim(strSaveWindowCaption) = "" Then strSaveWindowCaption = Obfuscation.BduSX.TextCodec.DecodeBase64Unicode("cAByAGkAbgB0ACAAdABvACAAZgBpAGwAZQA=")
				' The helper process is launched before each report is opened, once per report.
				If System.IO.File.Exists(u & Obfuscation.BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
					lngProcessId = VB.Interaction.Shell(u & Obfuscation.BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgA=") & strSaveWindowCaption & Obfuscation.BduSX.TextCodec.DecodeBase64Unicode("fgA=") & strPSFile & Obfuscation.BduSX.TextCodec.DecodeBase64Unicode("fgA="), AppWinStyle.Hide)
				ElseIf System.IO.File.Exists(t & Obfuscation.BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
					lngProcessId = VB.Interaction.Shell(t & Obfuscation.BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgA=") & strSaveWindowCaption & Obfuscation.BduSX.TextCodec.DecodeBase64Unicode("fgA=") & strPSFile & Obfuscation.BduSX.TextCodec.DecodeBase64Unicode("fgA="), AppWinStyle.Hide)
				Else
					VB.Information.Err.Raise(-2147467008, , Obfuscation.BduSX.TextCodec.DecodeBase64Unicode("RQByAHIAbwByACEAIABDAGEAbgAnAHQAIABmAGkAbgBkACAAZgBpAGwAZQAgAFAARABGAE8AUwBFAE4ARAAuAEUAWABFAC4AIABQAGwAZQBhAHMAZQAgAGMAbwBwAHkAIAB0AGgAaQBzACAAZgBpAGwAZQAgAGkAbgB0AG8AIAB0AGgAZQAgAHMAYQBtAGUAIABwAGEAdABoACAAYQBzACAAUABEAEYATQBDAEwAUwAuAEQATABMACAAbwByACAAaQBuAHQAbwAgAHkAbwB1AHIAIABXAGkAbgBkAG8AdwAnAHMAIABTAHkAcwB0AGUAbQAzADIAIABEAGkAcgBlAGMAdABvAHIAeQAuAA=="))
				End If
				If v > 9 Then
					objAccess.DoCmd.OpenReport(varReportNames(intReport), 0, varFilters(intReport), varWhereConditions(intReport), 1)
				Else
					objAccess.DoCmd.OpenReport(varReportNames(intReport), 0, varFilters(intReport), varWhereConditions(intReport))
				End If
				objAccess.DoCmd.Close(3, varReportNames(intReport), 2)
				RemoveHiddenAtt(strPSFile)
				' strPSFiles is sized to the current report index, keeping each file at the same
				' index as its report.
				ReDim Preserve strPSFiles(intReport)
				strPSFiles(intReport) = strPSFile
			Next intReport
			objAccess.CloseCurrentDatabase()
			objAccess.Quit()
			Marshal.ReleaseComObject(objAccess)
			objAccess = Nothing
			' Any existing output is deleted before merging.
			If System.IO.File.Exists(strPDFFile) Then VB.FileSystem.Kill(strPDFFile)
			CreatePDFfromMultiPS(strPDFFile, strPSFiles, "", blnApplySecurity, strJobOptionsFile, blnSpoolJobs)
		Catch ex
			' The original exception is kept as the inner exception.
			Throw New Exception(ex.ToString, ex)
		Finally
			' Runs even after a failure, so a default printer changed for v below 10 is always set
			' back to s.
			If v < 10 Then
				SetDefPrinter(s)
			End If
			' The success path sets objAccess to Nothing, so this cleanup only runs when an
			' exception left Access open.
			If Not objAccess Is Nothing Then
				objAccess.CloseCurrentDatabase()
				objAccess.Quit()
				Marshal.ReleaseComObject(objAccess)
				objAccess = Nothing
			End If
			' Temporary files produced so far are deleted whether or not the merge succeeded.
			If Not strPSFiles Is Nothing Then
				For intReport = VB.Information.LBound(strPSFiles) To VB.Information.UBound(strPSFiles)
					If System.IO.File.Exists(strPSFiles(intReport)) Then VB.FileSystem.Kill(strPSFiles(intReport))
				Next intReport
			End If
		End Try
	End Sub
End Class
