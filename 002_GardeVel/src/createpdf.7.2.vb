Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.Management

Partial Public NotInheritable Class CreatePDF
    ''' <summary>
    ''' Opens the drawing, prints each layout named in varLayouts to its own temporary PostScript
    ''' file, merges the files into strPDFFile and then deletes them. varLayouts must be an array,
    ''' and i is Short, so indices above 32767 overflow.
    ''' </summary>
    Public Sub G_CreatePDFfromMultiAutoCAD(ByVal strPDFFile As String, ByVal strDWGFile As String, ByVal varLayouts As Object, ByVal blnApplySecurity As Boolean)

        Dim i As Short
        Dim intShellStatus As Integer
        Dim objAutoCADApp As Object = Nothing
        Dim objAutoCADObj As Object = Nothing

        Dim strPSFile As String
        Dim strPSFiles() As String
        Dim objLayout As Object

        If Not System.IO.File.Exists(strDWGFile) Then
            Err.Raise(-2147467008, Reflection.Assembly.GetExecutingAssembly.GetName.Name, EncodedText.Decoder.Decode("RgBpAGwAZQAgAA==") + strDWGFile + EncodedText.Decoder.Decode("IABkAG8AZQBzACAAbgBvAHQAIABlAHgAaQBzAHQALgA="))
            Exit Sub
        End If

        Try
            objAutoCADApp = CreateObject(EncodedText.Decoder.Decode("QQB1AHQAbwBDAEEARAAuAEEAcABwAGwAaQBjAGEAdABpAG8AbgA="), "")
            ' The second argument opens the drawing read-only, so plotting never alters the file
            ' on disk.
            objAutoCADObj = objAutoCADApp.Application.Documents.Open(strDWGFile, True)

            For i = LBound(varLayouts) To UBound(varLayouts)
                ' Lets the UI process messages between layouts, which can take long to plot.
                System.Windows.Forms.Application.DoEvents()
                strPSFile = TempFilePath
                strPSFile = strPSFile & GetUniqueFileName() & EncodedText.Decoder.Decode("LgBwAHMA")

                ' Removes any leftover file with the same name before the helper writes to it.
                If System.IO.File.Exists(strPSFile) Then
                    Kill(strPSFile)
                End If


                ' The folder in u is tried before t, and the first match is used. If neither
                ' folder has the helper, the raised error goes through Catch, and Finally still
                ' closes the drawing.
                If System.IO.File.Exists(u & EncodedText.Decoder.Decode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                    ' Shell returns without waiting, so the helper is already running when the
                    ' plot below is sent.
                    intShellStatus = Shell(u & EncodedText.Decoder.Decode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgBwAHIAaQBuAHQAIAB0AG8AIABmAGkAbABlAH4A") & strPSFile & EncodedText.Decoder.Decode("fgA="), vbHide)
                ElseIf System.IO.File.Exists(t & EncodedText.Decoder.Decode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                    intShellStatus = Shell(t & EncodedText.Decoder.Decode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgBwAHIAaQBuAHQAIAB0AG8AIABmAGkAbABlAH4A") & strPSFile & EncodedText.Decoder.Decode("fgA="), vbHide)
                Else
                    Err.Raise(-2147467008, , EncodedText.Decoder.Decode("RQByAHIAbwByACEAIABDAGEAbgAnAHQAIABmAGkAbgBkACAAZgBpAGwAZQAgAFAARABGAE8AUwBFAE4ARAAuAEUAWABFAC4AIABQAGwAZQBhAHMAZQAgAGMAbwBwAHkAIAB0AGgAaQBzACAAZgBpAGwAZQAgAGkAbgB0AG8AIAB0AGgAZQAgAHMAYQBtAGUAIABwAGEAdABoACAAYQBzACAAUABEAEYATQBDAEwAUwAuAEQATABMACAAbwByACAAaQBuAHQAbwAgAHkAbwB1AHIAIABXAGkAbgBkAG8AdwAnAHMAIABTAHkAcwB0AGUAbQAzADIAIABEAGkAcgBlAGMAdABvAHIAeQAuAA=="))
                End If

                objLayout = objAutoCADObj.Layouts(varLayouts(i))

                ' The layout must be active before PlotToDevice, which prints only the active
                ' layout.
                objAutoCADObj.ActiveLayout = objLayout


                objAutoCADObj.Plot.PlotToDevice(EncodedText.Decoder.Decode("RwBlAG4AZQByAGkAYwAgAFAAbwBzAHQAUwBjAHIAaQBwAHQAIABQAHIAaQBuAHQAZQByAA=="))

                ExportPS(strPSFile)

                ' The array grows by one slot per pass, and its indices follow those of
                ' varLayouts.
                ReDim Preserve strPSFiles(i)
                strPSFiles(i) = strPSFile
            Next

            ' Changes are discarded, and the references are set to Nothing so Finally does not
            ' close or quit a second time.
            objAutoCADObj.Close(False)
            Marshal.ReleaseComObject(objAutoCADObj)
            objAutoCADObj = Nothing
            objAutoCADApp.Quit()
            Marshal.ReleaseComObject(objAutoCADApp)
            objAutoCADApp = Nothing

            ' Deletes any existing PDF before the merge writes a new one.
            If System.IO.File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            CreatePDFfromMultiPS(strPDFFile, strPSFiles, "", blnApplySecurity, "", False)

            ' Temporary files are deleted only on success. After an exception they stay in the
            ' temp folder.
            For i = LBound(strPSFiles) To UBound(strPSFiles)
                Kill(strPSFiles(i))
            Next

        Catch ex As Exception
            ' The message holds the full text of the first error, including its stack trace, and
            ' that error is kept as the inner exception.
            Throw New System.Exception(ex.ToString, ex)
        Finally
            ' Only reached with live objects when the normal cleanup above did not run.
            If Not (objAutoCADObj Is Nothing) Then
                objAutoCADObj.Close()
                Marshal.ReleaseComObject(objAutoCADObj)
                objAutoCADObj = Nothing
            End If
            If Not (objAutoCADApp Is Nothing) Then
                objAutoCADApp.Quit()
                Marshal.ReleaseComObject(objAutoCADApp)
                objAutoCADApp = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Same as the overload above, but plots to strPrinter.
    ''' </summary>
    Public Sub G_CreatePDFfromMultiAutoCAD(ByVal strPDFFile As String, ByVal strDWGFile As String, ByVal varLayouts As Object, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String)
        Dim i As Short
        Dim intShellStatus As Integer
        Dim objAutoCADApp As Object = Nothing
        Dim objAutoCADObj As Object = Nothing

        Dim strPSFile As String
        Dim strPSFiles() As String

        Dim objLayout As Object

        If Not System.IO.File.Exists(strDWGFile) Then
            Err.Raise(-2147467008, Reflection.Assembly.GetExecutingAssembly.GetName.Name, EncodedText.Decoder.Decode("RgBpAGwAZQAgAA==") + strDWGFile + EncodedText.Decoder.Decode("IABkAG8AZQBzACAAbgBvAHQAIABlAHgAaQBzAHQALgA="))
            Exit Sub
        End If

        Try
            objAutoCADApp = CreateObject(EncodedText.Decoder.Decode("QQB1AHQAbwBDAEEARAAuAEEAcABwAGwAaQBjAGEAdABpAG8AbgA="), "")
            objAutoCADObj = objAutoCADApp.Application.Documents.Open(strDWGFile, True)

            ' A blank or whitespace-only printer name falls back to the same device the other
            ' overload always uses.
            If Trim(strPrinter) = "" Then
                strPrinter = EncodedText.Decoder.Decode("RwBlAG4AZQByAGkAYwAgAFAAbwBzAHQAUwBjAHIAaQBwAHQAIABQAHIAaQBuAHQAZQByAA==")
            End If

            For i = LBound(varLayouts) To UBound(varLayouts)

                System.Windows.Forms.Application.DoEvents()

                strPSFile = TempFilePath
                strPSFile = strPSFile & GetUniqueFileName() & EncodedText.Decoder.Decode("LgBwAHMA")

                If System.IO.File.Exists(strPSFile) Then
                    Kill(strPSFile)
                End If

                If System.IO.File.Exists(u & EncodedText.Decoder.Decode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                    intShellStatus = Shell(u & EncodedText.Decoder.Decode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgBwAHIAaQBuAHQAIAB0AG8AIABmAGkAbABlAH4A") & strPSFile & EncodedText.Decoder.Decode("fgA="), vbHide)
                ElseIf System.IO.File.Exists(t & EncodedText.Decoder.Decode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) Then
                    intShellStatus = Shell(t & EncodedText.Decoder.Decode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHAAcgBpAG4AdAAgAHQAbwAgAGYAaQBsAGUAfgBwAHIAaQBuAHQAIAB0AG8AIABmAGkAbABlAH4A") & strPSFile & EncodedText.Decoder.Decode("fgA="), vbHide)
                Else
                    Err.Raise(-2147467008, , EncodedText.Decoder.Decode("RQByAHIAbwByACEAIABDAGEAbgAnAHQAIABmAGkAbgBkACAAZgBpAGwAZQAgAFAARABGAE8AUwBFAE4ARAAuAEUAWABFAC4AIABQAGwAZQBhAHMAZQAgAGMAbwBwAHkAIAB0AGgAaQBzACAAZgBpAGwAZQAgAGkAbgB0AG8AIAB0AGgAZQAgAHMAYQBtAGUAIABwAGEAdABoACAAYQBzACAAUABEAEYATQBDAEwAUwAuAEQATABMACAAbwByACAAaQBuAHQAbwAgAHkAbwB1AHIAIABXAGkAbgBkAG8AdwAnAHMAIABTAHkAcwB0AGUAbQAzADIAIABEAGkAcgBlAGMAdABvAHIAeQAuAA=="))
                End If

                objLayout = objAutoCADObj.Layouts(varLayouts(i))

                objAutoCADObj.ActiveLayout = objLayout

                objAutoCADObj.Plot.PlotToDevice(strPrinter)

                ExportPS(strPSFile)

                ReDim Preserve strPSFiles(i)
                strPSFiles(i) = strPSFile
            Next

            objAutoCADObj.Close(False)
            Marshal.ReleaseComObject(objAutoCADObj)
            objAutoCADObj = Nothing
            objAutoCADApp.Quit()
            Marshal.ReleaseComObject(objAutoCADApp)
            objAutoCADApp = Nothing

            If System.IO.File.Exists(strPDFFile) Then
                Kill(strPDFFile)
            End If

            CreatePDFfromMultiPS(strPDFFile, strPSFiles, "", blnApplySecurity, "", False)

            For i = LBound(strPSFiles) To UBound(strPSFiles)
                Kill(strPSFiles(i))
            Next

        Catch ex As Exception
            Throw New System.Exception(ex.ToString, ex)
        Finally
            If Not (objAutoCADObj Is Nothing) Then
                objAutoCADObj.Close()
                Marshal.ReleaseComObject(objAutoCADObj)
                objAutoCADObj = Nothing
            End If
            If Not (objAutoCADApp Is Nothing) Then
                objAutoCADApp.Quit()
                Marshal.ReleaseComObject(objAutoCADApp)
                objAutoCADApp = Nothing
            End If

        End Try

    End Sub

End Class
