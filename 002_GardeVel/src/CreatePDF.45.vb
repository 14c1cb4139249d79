' Drives AutoCAD through late-bound COM to plot a drawing and turn the output into PDF. The two
' G_CreatePDFfromMultiAutoCAD overloads open the drawing read-only and handle each requested
' layout in turn. For each one they start pdfosend.exe hidden, make the layout active and plot it
' to a PostScript printer into a uniquely named .ps file. They then pass the collected .ps paths
' to CreatePDFfromMultiPS and delete them. CreatePDFfromAutoCAD plots one drawing straight to a
' PDF printer, choosing by Acrobat version between pdfosend.exe and the older PDFWriter registry
' route, and each method releases the COM objects on both success and failure.
Option Explicit On 
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System
Imports System.IO
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms


Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Error number passed to Err.Raise for the class's own failures: a missing drawing file and a
    ''' missing pdfosend.exe.
    ''' </summary>



    ''' <summary>
    ''' Create a multilayouts pdf file from a Multilayouts AutoCAD file.
    ''' </summary>
    ''' <param name="strPDFFile">PDF File Name/Path</param>
    ''' <param name="strDWGFile">AutoCAD File Name/Path</param>
    ''' <param name="varLayouts">String Array of Layout Names</param>
    ''' <param name="blnApplySecurity">Apply Security Template</param>
    ''' <param name="strPrinter">PostScript Printer Name</param>
    ''' <param name="strSaveWindowCaption">Window caption captioning whether layout will be save to as</param>
    Public Sub G_CreatePDFfromMultiAutoCAD(ByVal strPDFFile As String, _
        ByVal strDWGFile As String, _
        ByVal varLayouts As Object, _
        ByVal blnApplySecurity As Boolean, _
        ByVal strPrinter As String, _
        ByVal strSaveWindowCaption As String)

        ' Checked before the Try, so a missing drawing raises APP_ERROR directly, without the
        ' Catch wrapping, and before AutoCAD is started.
        If Not File.Exists(strDWGFile) Then
            Err.Raise(APP_ERROR, _
                System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                "File " & strDWGFile & " does not exist.")
            Exit Sub
        End If

        Dim objAcad As Object
        Dim objAcadDWG As Object
        Dim objObj As Object

        Dim strPSFile As String
        Dim strPSFileArray() As String
        Dim varLayoutName As Object

        Dim shIndex As Short
        Dim intPid As Integer

        Try
            objAcad = CreateObject("AutoCAD.Application")
            objObj = objAcad.Application.Documents()
            ' The second argument opens the drawing read-only, and it is later closed without
            ' saving, so the .dwg on disk is left as it was.
            objAcadDWG = objObj.Open(strDWGFile, True)
            If Trim(strPrinter) = "" Then
                strPrinter = PRINT_DRIVER
            End If

            ' varLayouts must be an array of layout names, and shIndex also indexes
            ' strPSFileArray, so layouts {"Model","Layout1"} produce .ps entries 0 and 1.
            For shIndex = LBound(varLayouts) To UBound(varLayouts)

                ' Lets pending Windows messages run between plots so the host UI keeps responding
                ' during a long run.
                Application.DoEvents()

                ' Val turns the version text into a number: "8.0" gives 8 and selects
                ' m_strDistillerPath, while text that does not start with a digit gives 0 and
                ' falls back to TempFilePath.
                If Val(AcrobatVersion) > 7 Then
                    strPSFile = m_strDistillerPath
                Else
                    strPSFile = TempFilePath
                End If

                ' The folder and the unique name are joined with no separator added, so the base
                ' path has to end with one.
                strPSFile = strPSFile & UniqueFileName() & ".ps"

                If File.Exists(strPSFile) Then Kill(strPSFile)
                ' Once defaulted, the caption stays set for the remaining layouts because the
                ' parameter itself is overwritten.
                If Trim(strSaveWindowCaption) = "" Then strSaveWindowCaption = "print to file"
                ' pdfosend.exe is started hidden before the plot call so it is already running
                ' when the save dialog appears; its argument string carries "print to file", the
                ' caption and the target path, separated by tildes.
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    intPid = Shell(m_strWinSysDir & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strPSFile & "~", AppWinStyle.Hide)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    intPid = Shell(m_strAppPath & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strPSFile & "~", AppWinStyle.Hide)
                Else
                    Err.Raise(APP_ERROR, vbNullString, PDFSEND_MSG)
                End If
                ' Looks the layout up by name in the drawing's Layouts collection and makes it
                ' active, because PlotToDevice plots the active layout.
                varLayoutName = objAcadDWG.Layouts(varLayouts(shIndex))
                objAcadDWG.ActiveLayout = varLayoutName
                objAcadDWG.Plot.PlotToDevice(strPrinter)

                ' Called with the expected .ps path before that path is recorded and before the
                ' next layout's helper and plot are started.
                WaitForFileCreation(strPSFile)


                ' ReDim Preserve grows the array by one slot per layout while keeping the paths
                ' already gathered.
                ReDim Preserve strPSFileArray(shIndex)
                strPSFileArray(shIndex) = strPSFile
            Next shIndex

            ' Closes without saving and releases the COM objects, then sets them to Nothing so the
            ' Finally block skips them on this success path.
            objAcadDWG.Close(False)
            Marshal.ReleaseComObject(objAcadDWG)
            objAcadDWG = Nothing

            objAcad.Quit()
            Marshal.ReleaseComObject(objAcad)
            objAcad = Nothing


            ' Removes any earlier PDF at the target path before the .ps files are merged into it.
            If File.Exists(strPDFFile) Then Kill(strPDFFile)

            ' Passes empty strings and False for the remaining options, so this overload never
            ' spools jobs or uses a job options file.
            CreatePDFfromMultiPS(strPDFFile, strPSFileArray, "", blnApplySecurity, "", False)

            ' The .ps files are deleted only after the merge returns; if it throws, they stay on
            ' disk.
            For shIndex = LBound(strPSFileArray) To UBound(strPSFileArray)
                Kill(strPSFileArray(shIndex))
            Next shIndex

        Catch ex As Exception
            ' Wraps every failure, Err.Raise errors included, in a new Exception whose message is
            ' the original's full text, and keeps the original as InnerException.
            Throw New System.Exception(ex.ToString, ex)
        Finally
            ' there is a risk that the AutoCAD file could be left open
            If Not objAcadDWG Is Nothing Then
                ' Live objects reach this point only when an error stopped the run before the
                ' normal close, so AutoCAD is not left running.
                objAcadDWG.Close(False)
                Marshal.ReleaseComObject(objAcadDWG)
                objAcadDWG = Nothing
            End If
            If Not objAcad Is Nothing Then
                objAcad.Quit()
                Marshal.ReleaseComObject(objAcad)
                objAcad = Nothing
            End If

        End Try

    End Sub


    ''' <summary>
    ''' Create a multilayouts pdf file from a Multilayouts AutoCAD file.
    ''' </summary>
    ''' <param name="strPDFFile">PDF File Name/Path</param>
    ''' <param name="strDWGFile">AutoCAD File Name/Path</param>
    ''' <param name="varLayouts">String Array of Layout Names</param>
    ''' <param name="blnApplySecurity">Apply Security Template</param>
    ''' <param name="strPrinter">PostScript Printer Name</param>
    ''' <param name="strSaveWindowCaption">Window caption captioning whether layout will be save to as</param>
    ''' <param name="blnSpoolJobs">Indicates whether Jobs will be spooled, in preparation to create a pdf from 
    ''' the spooled files.</param>
    ''' <param name="strJobOptionsFile">Job Options File Name/Path</param>
    Public Sub G_CreatePDFfromMultiAutoCAD(ByVal strPDFFile As String, _
        ByVal strDWGFile As String, _
        ByVal varLayouts As Object, _
        ByVal blnApplySecurity As Boolean, _
        ByVal strPrinter As String, _
        ByVal strSaveWindowCaption As String, _
        ByVal blnSpoolJobs As Boolean, _
        ByVal strJobOptionsFile As String)

        If Not File.Exists(strDWGFile) Then
            Err.Raise(APP_ERROR, _
                System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                "File " & strDWGFile & " does not exist.")
            Exit Sub
        End If

        Dim objAcad As Object
        Dim objAcadDWG As Object
        Dim objObj As Object

        Dim strPSFile As String
        Dim strPSFileArray() As String
        Dim varLayoutName As Object

        Dim shIndex As Short
        Dim intPid As Integer

        Try
            objAcad = CreateObject("AutoCAD.Application")
            objObj = objAcad.Application.Documents()
            objAcadDWG = objObj.Open(strDWGFile, True)
            If Trim(strPrinter) = "" Then
                strPrinter = PRINT_DRIVER
            End If

            For shIndex = LBound(varLayouts) To UBound(varLayouts)

                Application.DoEvents()

                If Val(AcrobatVersion) > 7 Then
                    strPSFile = m_strDistillerPath
                Else
                    strPSFile = TempFilePath
                End If

                strPSFile = strPSFile & UniqueFileName() & ".ps"

                If File.Exists(strPSFile) Then Kill(strPSFile)
                If Trim(strSaveWindowCaption) = "" Then strSaveWindowCaption = "print to file"
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    intPid = Shell(m_strWinSysDir & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strPSFile & "~", AppWinStyle.Hide)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    intPid = Shell(m_strAppPath & "\pdfosend.exe print to file~" & strSaveWindowCaption & "~" & strPSFile & "~", AppWinStyle.Hide)
                Else
                    Err.Raise(APP_ERROR, vbNullString, PDFSEND_MSG)
                End If
                varLayoutName = objAcadDWG.Layouts(varLayouts(shIndex))
                objAcadDWG.ActiveLayout = varLayoutName
                objAcadDWG.Plot.PlotToDevice(strPrinter)

                WaitForFileCreation(strPSFile)

                ReDim Preserve strPSFileArray(shIndex)
                strPSFileArray(shIndex) = strPSFile
            Next shIndex

            ' Document and application are released here before merging, so AutoCAD is not held
            ' open while CreatePDFfromMultiPS runs.
            objAcadDWG.Close(False)
            Marshal.ReleaseComObject(objAcadDWG)
            objAcadDWG = Nothing

            objAcad.Quit()
            Marshal.ReleaseComObject(objAcad)
            objAcad = Nothing

            If File.Exists(strPDFFile) Then Kill(strPDFFile)

            ' Differs from the shorter overload only here: the spool flag and the job options file
            ' are forwarded to CreatePDFfromMultiPS.
            CreatePDFfromMultiPS(strPDFFile, strPSFileArray, "", blnApplySecurity, strJobOptionsFile, blnSpoolJobs)

            For shIndex = LBound(strPSFileArray) To UBound(strPSFileArray)
                Kill(strPSFileArray(shIndex))
            Next shIndex

        Catch ex As Exception
            Throw New System.Exception(ex.ToString, ex)
        Finally
            ' there is a risk that the AutoCAD file could be left open
            If Not objAcadDWG Is Nothing Then
                objAcadDWG.Close(False)
                Marshal.ReleaseComObject(objAcadDWG)
                objAcadDWG = Nothing
            End If
            If Not objAcad Is Nothing Then
                objAcad.Quit()
                Marshal.ReleaseComObject(objAcad)
                objAcad = Nothing
            End If

        End Try

    End Sub


    ''' <summary>
    ''' Convert an AutoCAD File to PDF using Adobe PDFWriter or PDFOSEND.EXE. The client shell to this module must grant security permission.
    ''' </summary>
    Public Sub CreatePDFfromAutoCAD(ByVal strPDFFile As String, ByVal strDWGFile As String)

        If Not File.Exists(strDWGFile) Then
            Err.Raise(APP_ERROR, _
                System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                "File " & strDWGFile & " does not exist.")
            Exit Sub
        End If

        Dim objAcad As Object
        Dim objAcadDWG As Object
        Dim strPrinter As String
        Dim intPid As Integer
        Dim objReg As Microsoft.Win32.RegistryKey
        Dim objObj As Object

        Try

            ' Above version 5 the printer comes from PrinterName and pdfosend.exe answers the save
            ' dialog. At 5 or below, for example Val("5.0") = 5, the PDFWriter printer is used and
            ' its output file is set through the registry instead.
            If Val(AcrobatVersion) > 5 Then
                strPrinter = PrinterName()
            Else
                'Retain compatibility with older versions of Acrobat
                strPrinter = "Acrobat PDFWriter"
                ' The key is opened writable and must already exist, because OpenSubKey returns
                ' Nothing for a missing key and SetValue would then fail into the Catch.
                objReg = Registry.CurrentUser.OpenSubKey("Software\\Adobe\\Acrobat PDFWriter", True)
                objReg.SetValue("PDFFilename", strPDFFile)
                objReg.Close()
                objReg = Nothing
            End If

            If File.Exists(strPDFFile) Then Kill(strPDFFile)

            'Retain compatibility with older versions of Acrobat
            If Val(AcrobatVersion) > 5 Then
                If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                    ' The argument string gives "save pdf file as" twice and then the PDF path,
                    ' separated by tildes.
                    intPid = Shell(m_strWinSysDir & "\pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & "~", AppWinStyle.Hide)
                ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                    intPid = Shell(m_strAppPath & "\pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & "~", AppWinStyle.Hide)
                Else
                    Err.Raise(APP_ERROR, vbNullString, PDFSEND_MSG)
                End If
            End If

            objAcad = CreateObject("AutoCAD.Application")
            objObj = objAcad.Application.Documents()
            objAcadDWG = objObj.Open(strDWGFile, True)
            ' No layout is chosen, so whichever layout is active when the drawing opens is the one
            ' plotted.
            objAcadDWG.Plot.PlotToDevice(strPrinter)

            'Retain compatibility with older versions of Acrobat
            If Val(AcrobatVersion) > 5 Then
                ' Only the pdfosend.exe route is followed by WaitForFileCreation; the PDFWriter
                ' route returns right after the plot call.
                WaitForFileCreation(strPDFFile)
            End If

        Catch ex As Exception
            Throw New System.Exception(ex.ToString, ex)
        Finally
            ' there is a risk that the AutoCAD file could be left open
            If Not objAcadDWG Is Nothing Then
                ' Unlike the multi-layout methods, cleanup here is left to Finally, which closes
                ' the document without saving on both success and failure.
                objAcadDWG.Close(False)
                Marshal.ReleaseComObject(objAcadDWG)
                objAcadDWG = Nothing
            End If
            If Not objAcad Is Nothing Then
                objAcad.Quit()
                Marshal.ReleaseComObject(objAcad)
                objAcad = Nothing
            End If

        End Try

        If Not objAcadDWG Is Nothing Then
            objAcadDWG.Close()
            Marshal.ReleaseComObject(objAcadDWG)
            objAcadDWG = Nothing
        End If
        If Not objAcad Is Nothing Then
            objAcad.Quit()
            Marshal.ReleaseComObject(objAcad)
            objAcad = Nothing
        End If

        ' Re-raises any error still recorded in the Err object, using this assembly's name as the
        ' source.
        If Err.Number <> 0 Then Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)

    End Sub


End Class
