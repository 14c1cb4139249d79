' Drives Excel and Acrobat through late-bound COM objects. One method copies a rectangular block
' of worksheet cells into a zero-based two-dimensional Object array and reports the outcome as a
' Short status code. The two PDF methods start Acrobat, open the document, and then either read
' its page count or run the Reduce File Size command. When a password or dialog has to be
' answered, they launch pdfosend.exe hidden and without waiting, looking in m_strWinSysDir before
' m_strAppPath, and then trigger the Acrobat menu command whose window the helper acts on. The PDF
' methods report failures by raising errors rather than returning codes, after a cleanup label
' closes the document and exits Acrobat.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Error number given to each error these methods raise themselves, as opposed to errors passed
    ''' on from Acrobat.
    ''' </summary>

    ''' <summary>
    ''' Returns 1 on success, -1 if Excel cannot be reached or started, -2 if varArray is not
    ''' object-typed, -3 if the workbook will not open, and -4 if varWorksheet is not a usable sheet
    ''' name or index or names a missing sheet. On success varArray holds (lngEndRow - lngStartRow +
    ''' 1) by (lngEndCol - lngStartCol + 1) cells: displayed text by default, raw values when
    ''' blnCellValue is True.
    ''' </summary>
    Public Function ExcelToTwoDArray(ByVal strWorkbook As String, _
                                     ByVal varWorksheet As Object, _
                                     ByVal lngStartRow As Integer, ByVal lngStartCol As Integer, _
                                     ByVal lngEndRow As Integer, ByVal lngEndCol As Integer, _
                                     ByRef varArray As Object, Optional ByVal blnCellValue As Boolean = False, _
                                     Optional ByVal strPassword As String = "", _
                                     Optional ByVal strWriteResPassword As String = "") As Short

        Dim objExcel As Object
        Dim blnStartedExcel As Boolean
        Dim objWorkbook As Object
        Dim objWorksheet As Object
        Dim varType As Short
        Dim ii As Integer
        Dim iX As Boolean
        Dim lngRow As Integer
        Dim shtCol As Short
        Dim i As Short

        ' Resume Next stays active for the whole method, so failures are detected only by the
        ' Err.Number checks after the steps that matter, and a cell read that fails later just
        ' leaves that array element Nothing.
        On Error Resume Next

        ' Attaches to an Excel instance that is already running; when there is none, the object
        ' stays Nothing and a new instance is created below.
        objExcel = VB.GetObject(vbNullString, "Excel.Application")

        If objExcel Is Nothing Then
            ' Clears the error left by the failed attach so the check after CreateObject sees only
            ' its own failure.
            Err.Clear()
            objExcel = VB.CreateObject("Excel.Application")

            If Err.Number Then

                ExcelToTwoDArray = -1
                Exit Function

            End If

            blnStartedExcel = True

        End If

        ' varArray must come in as an object-typed value such as Nothing; a String or numeric
        ' argument has another VariantType and ends the call with -2 after Excel is quit.
        If VB.VarType(varArray).ToString() <> "Object" Then

            If blnStartedExcel Then objExcel.Quit()
            Marshal.ReleaseComObject(objExcel)
            objExcel = Nothing

            ExcelToTwoDArray = -2
            Exit Function

        End If

        ' Any failure here, whether a wrong path or a wrong password, yields -3.
        objWorkbook = objExcel.Workbooks.Open(strWorkbook, Password:=strPassword, WriteResPassword:=strWriteResPassword)

        If Err.Number Then

            If blnStartedExcel Then objExcel.Quit()
            Marshal.ReleaseComObject(objExcel)
            objExcel = Nothing

            ExcelToTwoDArray = -3
            Exit Function

        End If

        ' Only a non-empty String (sheet name) or a positive Short or Integer (one-based sheet
        ' index) is accepted; an empty name, 0, a Long or a Double all leave iX False and return
        ' -4.
        varType = VB.VarType(varWorksheet)

        Select Case varType

            Case VariantType.String
                If VB.Len(varWorksheet) > 0 Then
                    iX = True
                Else
                    iX = False
                End If

            Case VariantType.Short, VariantType.Integer
                If varWorksheet > 0 Then
                    iX = True
                Else
                    iX = False
                End If

            Case Else
                iX = False

        End Select

        If iX Then

            ' A name or index that does not exist raises an error here, which Resume Next turns
            ' into the -4 branch.
            objWorksheet = objWorkbook.Worksheets(varWorksheet)

            If Err.Number Then

                objWorkbook.Close()
                Marshal.ReleaseComObject(objWorkbook)
                objWorkbook = Nothing

                If blnStartedExcel Then objExcel.Quit()
                Marshal.ReleaseComObject(objExcel)
                objExcel = Nothing

                ExcelToTwoDArray = -4
                Exit Function

            End If

            objWorksheet.Activate()

        Else

            objWorkbook.Close()
            Marshal.ReleaseComObject(objWorkbook)
            objWorkbook = Nothing

            If blnStartedExcel Then objExcel.Quit()
            Marshal.ReleaseComObject(objExcel)
            objExcel = Nothing

            ExcelToTwoDArray = -4
            Exit Function

        End If

        ' VB array bounds are upper bounds, so rows 2 to 5 and columns 1 to 3 give Object(3, 2), a
        ' 4 by 3 array indexed from zero.
        varArray = New Object(lngEndRow - lngStartRow, lngEndCol - lngStartCol) {}

        ' ii and shtCol map sheet coordinates to array indices: ii starts at its default 0 and
        ' grows once per row, while shtCol restarts at 0 for every row.
        For lngRow = lngStartRow To lngEndRow

            shtCol = 0
            For i = lngStartCol To lngEndCol

                ' Value returns the cell's underlying value (number, date, string), while Text
                ' returns the string as displayed with its number format.
                If blnCellValue Then
                    varArray(ii, shtCol) = objWorksheet.Cells(lngRow, i).Value
                Else
                    varArray(ii, shtCol) = objWorksheet.Cells(lngRow, i).text
                End If
                shtCol = shtCol + 1

            Next i
            ii = ii + 1

        Next lngRow

        ' Quit runs only on an instance this call started; one that was already running when the
        ' call attached to it is left open.
        objWorkbook.Close()
        Marshal.ReleaseComObject(objWorkbook)
        objWorkbook = Nothing

        If blnStartedExcel Then objExcel.Quit()
        Marshal.ReleaseComObject(objExcel)
        objExcel = Nothing

        ExcelToTwoDArray = 1
        Exit Function

    End Function

    ''' <summary>
    ''' Returns the page count from Acrobat's PDDoc; a missing file or any Acrobat failure is raised
    ''' as an error. When strOpenPassword is given, the two caption arguments are handed to the
    ''' helper so it can find Acrobat's Open and password windows.
    ''' </summary>
    Public Function GetNumPagesPDF(ByVal strPDFFile As String, _
                                   Optional ByVal strOpenPassword As String = "", _
                                   Optional ByVal strOpenWindowCaption As String = "open", _
                                   Optional ByVal strPasswordWindowCaption As String = "password") As Integer

        Dim objAcrobatGeneric As Object
        Dim objAcroAVDoc As Object
        Dim objAcroPDDoc As Object
        Dim iX As Integer

        ' Checked before the error handler is set, so this error goes straight to the caller
        ' without the Acrobat cleanup.
        If Not File.Exists(strPDFFile) Then

            GetNumPagesPDF = -1
            Err.Raise(APP_ERROR, _
                       Assembly.GetExecutingAssembly.GetName.Name, _
                       "File " & strPDFFile & " does not exist.")

            Exit Function

        End If

        ' From here on, any error, including a missing helper, jumps to Err_Handler_1.
        On Error GoTo Err_Handler_1

        objAcrobatGeneric = VB.CreateObject("AcroExch.App")

        objAcroAVDoc = VB.CreateObject("AcroExch.AVDoc")

        objAcroPDDoc = VB.CreateObject("AcroExch.PDDoc")

        ' A password made only of spaces counts as none and takes the plain Open branch.
        If VB.Trim(strOpenPassword) <> "" Then

            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then

                ' Shell is called with Wait False, so both hidden helper processes are already
                ' running when the Open menu command below shows its dialog; each gets one
                ' tilde-separated argument of the form command~window caption~text~.
                iX = VB.Shell(m_strWinSysDir & "\pdfosend.exe open~" & _
                                      strOpenWindowCaption & "~" & strPDFFile & _
                                      "~", AppWinStyle.Hide, False)
                iX = VB.Shell(m_strWinSysDir & "\pdfosend.exe password~" & _
                                      strPasswordWindowCaption & "~" & strOpenPassword & _
                                      "~", AppWinStyle.Hide, False)

            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then

                iX = VB.Shell(m_strAppPath & "\pdfosend.exe open~" & _
                                      strOpenWindowCaption & "~" & strPDFFile & _
                                      "~", AppWinStyle.Hide, False)
                iX = VB.Shell(m_strAppPath & "\pdfosend.exe password~" & _
                                      strPasswordWindowCaption & "~" & strOpenPassword & _
                                      "~", AppWinStyle.Hide, False)

            Else

                Err.Raise(APP_ERROR, , PDFSEND_MSG)

            End If

            ' Acrobat's own Open command is used instead of AVDoc.Open, and the document it opens
            ' is taken from the active view, replacing the AVDoc created above.
            objAcrobatGeneric.MenuItemExecute("Open")
            objAcroAVDoc = objAcrobatGeneric.GetActiveDoc()

        Else

            ' Without a password the file is opened directly; the empty second argument is the
            ' window title.
            objAcroAVDoc.Open(strPDFFile, "")

        End If

        objAcroPDDoc = objAcroAVDoc.GetPDDoc

        GetNumPagesPDF = objAcroPDDoc.GetNumPages()

        ' Close(True) closes the view without saving, since only the page count was read.
        objAcroAVDoc.Close(True)
        objAcrobatGeneric.Exit()

        objAcroAVDoc = Nothing
        objAcroPDDoc = Nothing
        Marshal.ReleaseComObject(objAcrobatGeneric)

        objAcrobatGeneric = Nothing

        Exit Function

' Only objects that were created are closed or exited; the error is then raised again with this
' assembly's name as its source.
Err_Handler_1:

        If Not objAcroAVDoc Is Nothing Then

            objAcroAVDoc.Close(True)
            objAcroAVDoc = Nothing

        End If

        If Not objAcroPDDoc Is Nothing Then

            objAcroPDDoc = Nothing

        End If

        If Not objAcrobatGeneric Is Nothing Then

            objAcrobatGeneric.Exit()
            Marshal.ReleaseComObject(objAcrobatGeneric)
            objAcrobatGeneric = Nothing

        End If

        GetNumPagesPDF = -1
        Err.Raise(Err.Number, _
                   Assembly.GetExecutingAssembly.GetName.Name, _
                   Err.Description)

        Exit Function

    End Function

    ''' <summary>
    ''' Opens the PDF in Acrobat, starts helper processes for the Reduce File Size and Save As
    ''' dialogs, then runs the ReduceFileSize menu command. The save helper is handed strPDFFile
    ''' itself, and lngVersion is the value sent to the reduce-dialog helper.
    ''' </summary>
    Public Sub ReduceFileSize(ByVal strPDFFile As String, _
                              Optional ByVal strOpenPassword As String = "", _
                              Optional ByVal lngVersion As VersionType = VersionType.pdoVersion4, _
                              Optional ByVal strOpenWindowCaption As String = "open", _
                              Optional ByVal strPasswordWindowCaption As String = "password", _
                              Optional ByVal strReduceWindowCaption As String = "reduce file size", _
                              Optional ByVal strSaveWindowCaption As String = "save as")

        Dim objAcrobatGeneric As Object
        Dim objAcroAVDoc As Object
        Dim objAcroPDDoc As Object
        Dim strSaveFile As String
        Dim blnFileOpened As Boolean
        Dim lngErrNumber As Integer
        Dim strErrDescription As String
        Dim iX As Integer

        ' Raised before the error handler is set, so the caller gets it without any Acrobat
        ' cleanup.
        If Not File.Exists(strPDFFile) Then

            Err.Raise(APP_ERROR, _
                       Assembly.GetExecutingAssembly.GetName.Name, _
                       "File " & strPDFFile & " does not exist.")

            Exit Sub

        End If

        On Error GoTo Err_Handler_1

        objAcrobatGeneric = VB.CreateObject("AcroExch.App")

        objAcroPDDoc = VB.CreateObject("AcroExch.PDDoc")

        '  Open the source input PDF Doc
        If VB.Trim(strOpenPassword) <> "" Then

            '  Password
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then

                iX = VB.Shell(m_strWinSysDir & "\pdfosend.exe open~" & _
                                      strOpenWindowCaption & "~" & strPDFFile & _
                                      "~", AppWinStyle.Hide, False)
                iX = VB.Shell(m_strWinSysDir & "\pdfosend.exe password~" & _
                                      strPasswordWindowCaption & "~" & strOpenPassword & _
                                      "~", AppWinStyle.Hide, False)

            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then

                iX = VB.Shell(m_strAppPath & "\pdfosend.exe open~" & _
                                      strOpenWindowCaption & "~" & strPDFFile & _
                                      "~", AppWinStyle.Hide, False)
                iX = VB.Shell(m_strAppPath & "\pdfosend.exe password~" & _
                                      strPasswordWindowCaption & "~" & strOpenPassword & _
                                      "~", AppWinStyle.Hide, False)

            Else

                Err.Raise(APP_ERROR, , PDFSEND_MSG)

            End If

            ' The menu command opens the file with the helpers' input; AVDoc.Open then runs on the
            ' same path, and GetActiveDoc supplies the view whose PDDoc is used.
            objAcrobatGeneric.MenuItemExecute("Open")

            objAcroAVDoc = VB.CreateObject("AcroExch.AVDoc")

            objAcroAVDoc.Open(strPDFFile, "")
            objAcroAVDoc = objAcrobatGeneric.GetActiveDoc()
            objAcroPDDoc = objAcroAVDoc.GetPDDoc()

            blnFileOpened = True

        Else

            '  No Password
            iX = objAcroPDDoc.Open(strPDFFile)
            If iX <> 0 Then
                ' Keeps the text after the last backslash as the window title, e.g. C:\Docs\report.pdf
                ' gives report.pdf; with no backslash InStrRev returns 0 and the whole string is kept.
                strSaveFile = VB.Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
                objAcroAVDoc = objAcroPDDoc.OpenAVDoc(strSaveFile)

                blnFileOpened = True
            End If

        End If

        If blnFileOpened Then

            ' Any VersionType outside 0 to 4 is replaced by pdoVersion4 before it is sent to the
            ' helper as its numeric text.
            If lngVersion < 0 Or lngVersion > 4 Then
                lngVersion = VersionType.pdoVersion4
            End If

            ' The helper is searched in the same order as for opening; if it is in neither place,
            ' no error is raised and the menu command still runs with no helper started.
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                ' Val reads the leading number of AcrobatVersion(), so 8.1 or 9 selects the reduce
                ' file size8 command, while 7 or a non-numeric result (Val gives 0) selects the
                ' older one.
                If VB.Val(AcrobatVersion()) > 7 Then

                    iX = VB.Shell(m_strWinSysDir & "\pdfosend.exe reduce file size8~" & _
                                  strReduceWindowCaption & "~" & CType(lngVersion, String) & _
                                  "~", AppWinStyle.Hide, False)
                Else

                    iX = VB.Shell(m_strWinSysDir & "\pdfosend.exe reduce file size~" & _
                                  strReduceWindowCaption & "~" & CType(lngVersion, String) & _
                                  "~", AppWinStyle.Hide, False)
                End If

                ' The save helper is given the input's own path as the name to save under.
                iX = VB.Shell(m_strWinSysDir & "\pdfosend.exe save as~" & _
                              strSaveWindowCaption & "~" & strPDFFile & _
                              "~", AppWinStyle.Hide, False)


            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then

                If VB.Val(AcrobatVersion()) > 7 Then

                    iX = VB.Shell(m_strAppPath & "\pdfosend.exe reduce file size8~" & _
                                  strReduceWindowCaption & "~" & CType(lngVersion, String) & _
                                  "~", AppWinStyle.Hide, False)
                Else

                    iX = VB.Shell(m_strAppPath & "\pdfosend.exe reduce file size~" & _
                                  strReduceWindowCaption & "~" & CType(lngVersion, String) & _
                                  "~", AppWinStyle.Hide, False)
                End If

                iX = VB.Shell(m_strAppPath & "\pdfosend.exe save as~" & _
                              strSaveWindowCaption & "~" & strPDFFile & _
                              "~", AppWinStyle.Hide, False)

            End If


            ' Both helpers are started before this command so they are running when its dialog
            ' appears; the view is then closed without a further save and Acrobat exits.
            objAcrobatGeneric.MenuItemExecute("ReduceFileSize")
            objAcroAVDoc.Close(True)
            objAcroPDDoc.Close()
            objAcrobatGeneric.Exit()

            objAcroPDDoc = Nothing
            objAcroAVDoc = Nothing
            Marshal.ReleaseComObject(objAcrobatGeneric)
            objAcrobatGeneric = Nothing

            Exit Sub

        Else

            Err.Raise(APP_ERROR, , _
                       "Can't open file " & strPDFFile & ".")
            Exit Sub

        End If

Err_Handler_1:
        lngErrNumber = Err.Number
        strErrDescription = Err.Description
        ' Cleanup runs under Resume Next so a failing Close or Exit does not stop the remaining
        ' releases.
        On Error Resume Next

        If Not objAcroAVDoc Is Nothing Then

            objAcroAVDoc.Close(True)
            objAcroAVDoc = Nothing

        End If

        If Not objAcroPDDoc Is Nothing Then

            objAcroPDDoc.Close()
            objAcroPDDoc = Nothing

        End If

        If Not objAcrobatGeneric Is Nothing Then

            objAcrobatGeneric.Exit()
            Marshal.ReleaseComObject(objAcrobatGeneric)
            objAcrobatGeneric = Nothing

        End If

        On Error GoTo 0
        Err.Raise(lngErrNumber, _
                   Assembly.GetExecutingAssembly.GetName.Name, _
                   strErrDescription)

        Exit Sub

    End Sub
End Class
