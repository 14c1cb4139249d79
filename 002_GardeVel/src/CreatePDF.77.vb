' Builds PDF files from several PostScript files, moves files to and from an FTP server through a
' caller-supplied transfer object, and runs a use-counting trial check each time the class is
' constructed. The three CreatePDFfromMultiPS overloads write a wrapper PostScript file next to
' the target PDF. The wrapper defines a prun procedure and calls it once for each input file that
' exists, and the overloads then hand the wrapper to BuildPDF. The constructor reads the default
' printer and the Acrobat viewer version, and from registry keys under that version it derives the
' distiller printer name and install path. It then reads and bumps a use counter under a registry
' key, and once the trial is marked expired every later construction shows a purchase prompt and
' throws. UploadFile and DownloadFile follow one pattern: build an ftp URL, optionally change
' directory, run one command, then pump Windows messages until the object stops executing.
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Public NotInheritable Class CreatePDF


    Private m_disposed As Boolean = False


    'Create PDF From Multiple PS Files
    Public Sub CreatePDFfromMultiPS(ByVal strPDFFile As String, ByVal varPSFiles As Array, ByVal blnApplySecurity As Boolean)
        ' Uses no job options file; the last two BuildPDF flags are fixed at False here.
        Try
            Dim lngCount As Short
            Dim strPSFile As String
            Dim strTemp As String
            Dim lngFile As Short

            ' Swaps the last three characters for "ps", so "C:\out\report.pdf" gives
            ' "C:\out\report.ps". The PDF name must therefore have a three-letter extension, and a
            ' name shorter than three characters makes Left throw.
            strPSFile = Left(strPDFFile, Len(strPDFFile) - 3) + "ps"
            lngFile = FreeFile()
            ' Output mode truncates any existing file of that name.
            FileOpen(lngFile, strPSFile, OpenMode.Output)

            ' prun saves the interpreter state, echoes the file name, runs it through RunFile,
            ' then clears the stacks and restores the state. Each input file therefore starts
            ' clean, and definitions made by one file cannot leak into the next.
            PrintLine(lngFile, "/prun { /mysave save def")
            PrintLine(lngFile, "dup = flush")
            PrintLine(lngFile, "RunFile")
            PrintLine(lngFile, "clear cleardictstack")
            PrintLine(lngFile, "mysave restore")
            PrintLine(lngFile, "} def")
            PrintLine(lngFile, "")

            ' LBound and UBound let arrays with any lower bound work. Paths that do not exist are
            ' skipped without any error.
            For lngCount = LBound(varPSFiles) To UBound(varPSFiles)
                System.Windows.Forms.Application.DoEvents()

                If System.IO.File.Exists(varPSFiles(lngCount)) Then
                    strTemp = varPSFiles(lngCount)

                    'Replace backward slashes to forward slashes for file path.
                    strTemp = Replace(strTemp, "\", "/")
                    ' A PostScript string treats the backslash as an escape character, so
                    ' "C:\ps\a.ps" is written as "(C:/ps/a.ps) prun".
                    PrintLine(lngFile, "(" + strTemp + ") prun")
                End If
            Next

            ' The wrapper must be closed so its lines are flushed before the distiller reads it.
            FileClose(lngFile)

            BuildPDF(strPSFile, strPDFFile, "", blnApplySecurity, False, False)

        Catch error_Renamed As Exception
            ' The new message carries the whole ToString text, stack trace included, and keeps the
            ' original as InnerException.
            Throw New Exception(error_Renamed.ToString(), error_Renamed)
        End Try
    End Sub


    'Create PDF From Multiple PS Files
    Public Sub CreatePDFfromMultiPS(ByVal strPDFFile As String, ByVal varPSFiles As Array, ByVal blnApplySecurity As Boolean, ByVal _
        strJobOptionsFile As String)
        ' Same as the first overload, except the job options file is forwarded to BuildPDF.
        Try

            Dim lngCount As Short
            Dim strPSFile As String
            Dim strTemp As String
            Dim lngFile As Short

            strPSFile = Left(strPDFFile, Len(strPDFFile) - 3) + "ps"
            lngFile = FreeFile()
            FileOpen(lngFile, strPSFile, OpenMode.Output)

            PrintLine(lngFile, "/prun { /mysave save def")
            PrintLine(lngFile, "dup = flush")
            PrintLine(lngFile, "RunFile")
            PrintLine(lngFile, "clear cleardictstack")
            PrintLine(lngFile, "mysave restore")
            PrintLine(lngFile, "} def")
            PrintLine(lngFile, "")

            For lngCount = LBound(varPSFiles) To UBound(varPSFiles)
                System.Windows.Forms.Application.DoEvents()

                If System.IO.File.Exists(varPSFiles(lngCount)) Then
                    strTemp = varPSFiles(lngCount)

                    'Replace backward slashes to forward slashes for file path.
                    strTemp = Replace(strTemp, "\", "/")
                    PrintLine(lngFile, "(" + strTemp + ") prun")
                End If
            Next

            FileClose(lngFile)

            BuildPDF(strPSFile, strPDFFile, strJobOptionsFile, blnApplySecurity, False, False)

        Catch error_Renamed As Exception
            Throw New Exception(error_Renamed.ToString(), error_Renamed)
        End Try
    End Sub


    'Create PDF From Multiple PS Files
    Public Sub CreatePDFfromMultiPS(ByVal strPDFFile As String, ByVal varPSFiles As Array, ByVal strDistiller As String, ByVal _
        blnApplySecurity As Boolean, ByVal strJobOptionsFile As String, ByVal blnSpoolJobs As Boolean)
        Try

            Dim lngCount As Short
            Dim strPSFile As String
            Dim strTemp As String
            Dim lngFile As Short

            strPSFile = Left(strPDFFile, Len(strPDFFile) - 3) + "ps"
            lngFile = FreeFile()
            FileOpen(lngFile, strPSFile, OpenMode.Output)

            PrintLine(lngFile, "/prun { /mysave save def")
            PrintLine(lngFile, "dup = flush")
            PrintLine(lngFile, "RunFile")
            PrintLine(lngFile, "clear cleardictstack")
            PrintLine(lngFile, "mysave restore")
            PrintLine(lngFile, "} def")
            PrintLine(lngFile, "")

            For lngCount = LBound(varPSFiles) To UBound(varPSFiles)
                System.Windows.Forms.Application.DoEvents()

                If System.IO.File.Exists(varPSFiles(lngCount)) Then
                    strTemp = varPSFiles(lngCount)

                    'Replace backward slashes to forward slashes for file path.
                    strTemp = Replace(strTemp, "\", "/")
                    PrintLine(lngFile, "(" + strTemp + ") prun")
                End If
            Next

            FileClose(lngFile)

            ' A distiller name that is blank or only whitespace falls back to PrinterName().
            If Trim(strDistiller) = "" Then
                strDistiller = PrinterName()
            End If

            ' Only this overload forwards blnSpoolJobs, as the last BuildPDF argument.
            BuildPDF(strPSFile, strPDFFile, strJobOptionsFile, blnApplySecurity, False, blnSpoolJobs)

        Catch error_Renamed As Exception
            Throw New Exception(error_Renamed.ToString(), error_Renamed)
        End Try
    End Sub

    ''' <summary>
    ''' inet is late bound, so it needs URL, UserName, Password, Protocol, Execute and
    ''' StillExecuting members. A missing member fails at run time and is rethrown as a wrapped
    ''' exception.
    ''' </summary>
    Public Sub UploadFile(ByVal inet As Object, ByVal strRemoteHost As String, ByVal strRemoteDirectory As String, ByVal strLocalFile As _
    String, ByVal strRemoteFile As String, Optional ByVal strUsername As String = "", Optional ByVal strUserPassword As String = "")

        Dim strTemp As String
        Dim strURL As String     'Ex: URL = "ftp://ftp.myserver.com

        Try

            strURL = "ftp://"

            'Set Remote Host
            inet.URL = strRemoteHost

            'Unless, otherwise specified, the default called value is "Anonymous".
            strTemp = Trim(strUsername)

            If Len(strTemp) <> 0 Then
                inet.UserName = strTemp
                strURL = strURL + strTemp
            End If

            'Set Password
            strTemp = Trim(strUserPassword)

            If Len(strTemp) <> 0 Then
                inet.Password = strTemp
                strURL = strURL & ":" & strTemp & "@"
            ElseIf Len(Trim(strUsername)) <> 0 Then
                strURL = strURL & "@"
            End If

            'Add Remote Host to url string
            strURL = strURL & Trim(strRemoteHost)

            'Set to Transfer files in Binary Mode
            inet.Protocol = 2

            ' Changing the directory
            strTemp = Trim(strRemoteDirectory)

            ' A blank directory skips the CD step. When a directory is given, the untrimmed value
            ' is what gets sent.
            If Len(strTemp) <> 0 Then

                'Execute Change Directory Command
                inet.Execute(strURL, "CD " & strRemoteDirectory)

                ' Execute returns before the command finishes, so the PUT must wait here or it
                ' would be issued while CD is still running.
                Do While inet.StillExecuting
                    System.Windows.Forms.Application.DoEvents()
                Loop

            End If

            ' Put usage: executes "PUT localfilename remoteFileName"
            'Execute file upload.
            inet.Execute(strURL, "PUT " & Chr(34) & strLocalFile & Chr(34) & " " & Chr(34) & strRemoteFile & Chr(34))

            ' Looping until end of file transfer
            ' Otherwise the cmdExecute will stop transfer in midway
            Do While inet.StillExecuting
                ' Pumping messages keeps the calling form responsive while the transfer runs.
                System.Windows.Forms.Application.DoEvents()
            Loop
        Catch error_Renamed As Exception
            Throw New Exception(error_Renamed.ToString(), error_Renamed)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors UploadFile, but the GET command puts the remote name before the local name.
    ''' </summary>
    Public Sub DownloadFile(ByVal inet As Object, ByVal strRemoteHost As String, ByVal strRemoteDirectory As String, ByVal strLocalFile _
        As String, ByVal strRemoteFile As String, Optional ByVal strUsername As String = "", Optional ByVal strUserPassword As String = "")

        Dim strTemp As String
        Dim strURL As String     'Ex: URL = "ftp://ftp.myserver.com

        Try

            strURL = "ftp://"

            'Set Remote Host
            inet.URL = strRemoteHost

            'Unless, otherwise specified, the default called value is "Anonymous".
            strTemp = Trim(strUsername)

            If Len(strTemp) <> 0 Then
                inet.UserName = strTemp
                strURL = strURL + strTemp
            End If

            'Set Password
            strTemp = Trim(strUserPassword)

            If Len(strTemp) <> 0 Then
                inet.Password = strTemp
                strURL = strURL & ":" & strTemp & "@"
            ElseIf Len(Trim(strUsername)) <> 0 Then
                strURL = strURL & "@"
            End If

            'Add Remote Host to url string
            strURL = strURL & Trim(strRemoteHost)

            'Set to Transfer files in Binary Mode
            inet.Protocol = 2

            ' Changing the directory
            strTemp = Trim(strRemoteDirectory)

            If Len(strTemp) <> 0 Then

                'Execute Change Directory Command
                inet.Execute(strURL, "CD " & strRemoteDirectory)

                Do While inet.StillExecuting
                    System.Windows.Forms.Application.DoEvents()
                Loop

            End If

            ' Get usage: executes "GET remoteFileName LocalFileName"
            'Execute file downoad.
            inet.Execute(strURL, "GET " & Chr(34) & strRemoteFile & Chr(34) & " " & Chr(34) & strLocalFile & Chr(34))

            ' Looping until end of file transfer
            ' Otherwise the cmdExecute will stop transfer in midway
            Do While inet.StillExecuting
                System.Windows.Forms.Application.DoEvents()
            Loop
        Catch error_Renamed As Exception
            Throw New Exception(error_Renamed.ToString(), error_Renamed)
        End Try
    End Sub


    Public Sub New()

        Dim strTemp As String = String.Empty

        ' Any failing step, such as Acrobat not being installed or a registry key being absent, is
        ' skipped and the next line runs. Only the two Throws that come after On Error GoTo 0
        ' escape the constructor.
        On Error Resume Next

        Dim intTemp As Short
        Dim reg As RegistryKey

        Dim oPrintDoc As PrintDocument
        oPrintDoc = New PrintDocument
        Me.m_strDefPrinter = oPrintDoc.PrinterSettings.PrinterName
        oPrintDoc.Dispose()
        oPrintDoc = Nothing


        ' This is the fallback that stays in place if the Acrobat automation calls below fail.
        m_strVersion = "1.0"

        Dim AcrobatPDDoc As Object = CreateObject("AcroExch.PDDoc")
        AcrobatPDDoc.Create()
        Dim objJS As Object
        objJS = AcrobatPDDoc.GetJSObject
        m_strVersion = objJS.App.viewerVersion
        If m_strVersion.Contains(".") Then
            ' Keeps the major number, so "9.1.3" gives "9.0" and "11" gives "11.0".
            m_strVersion = m_strVersion.Substring(0, m_strVersion.IndexOf(".") + 1) & "0"
        Else
            m_strVersion = m_strVersion + ".0"
        End If

        'Cleanup.
        AcrobatPDDoc.Close()
        AcrobatPDDoc = Nothing
        objJS = Nothing

        ' If this key is absent, GetValue is called on Nothing. The error is resumed, strTemp
        ' stays empty, and the name fallback below is used.
        strTemp = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\Adobe\\Acrobat Distiller\\" & m_strVersion & _
            "\\PrinterName").GetValue("").ToString()

        If Not String.IsNullOrEmpty(strTemp) Then
            m_strPrinter = strTemp
        Else
            ' "6.0" gives "Adobe PDF", and "5.0" gives "Acrobat Distiller".
            If Val(m_strVersion) > 5 Then
                m_strPrinter = "Adobe PDF"
            Else
                m_strPrinter = "Acrobat Distiller"
            End If
        End If


        m_strDistillerPath = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(("SOFTWARE\\Adobe\\Acrobat Distiller\\" & m_strVersion & _
            "\\InstallPath")).GetValue("").ToString()
        If m_strDistillerPath.Length > 0 Then
            If Right(m_strDistillerPath, 1) <> "\" Then
                m_strDistillerPath = m_strDistillerPath & "\"
            End If

            ' The string version is converted for the numeric comparison, so "5.0" gets the
            ' Data\Fonts\ suffix.
            If m_strVersion < 6 Then
                m_strDistillerPath = m_strDistillerPath & "Data\Fonts\"
            End If

        Else
            m_strDistillerPath = "c:\temp\"
        End If

        m_AccVer = AccessVersion()
        ' If the folder already exists, MkDir raises an error, and On Error Resume Next passes
        ' over it.
        MkDir("c:\temp")
        m_strPath = "c:\temp\"

        m_strAppPath = My.Application.Info.DirectoryPath
        m_strWinSysDir = Environment.SystemDirectory

        Dim strRegNowURL As String
        strRegNowURL = "https://www.regnow.com/softsell/nph-softsell.cgi?item=YOUR_ITEM_ID"

        Dim strRegPayURL As String
        strRegPayURL = "https://www.paypal.com/xclick/business=seller@vendor.example&item_name=PDF+Maker+Class+.NET+Visual+Basic+.NET+Source+Code&amount=199.95"

        ' Opening HKLM for writing needs administrative rights. CreateSubKey makes the trial key
        ' on first run and leaves an existing one alone.
        reg = Registry.LocalMachine.OpenSubKey("SOFTWARE", True)
        reg.CreateSubKey("P1288")
        reg = Registry.LocalMachine.OpenSubKey("SOFTWARE\\P1288", True)
        strTemp = reg.GetValue("Key")

        ' This check comes before the blnRan guard, so every construction after expiry shows the
        ' prompt and throws.
        If strTemp = "9999" Then
            blnExpired = True

            If MsgBox(EXPIRE_MSG2, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Process.Start(strRegNowURL)
            Else
                Process.Start(strRegPayURL)
            End If

            ' Error trapping is switched off so that the Throw reaches the caller instead of being
            ' resumed.
            On Error GoTo 0
            Throw New System.Exception("PDF Maker Class .NET has expired. Buy it now at http://www.gardevel.com")
        End If

        If blnRan = True Then
            reg.Close()
            Exit Sub
        Else
            blnRan = True
        End If


        strTemp = reg.GetValue("String1")

        ' The marker file alone counts as expired, even when the registry Key value is absent.
        If System.IO.File.Exists(m_strWinSysDir & "\pdf_n.dll") Then
            blnExpired = True

            If MsgBox(EXPIRE_MSG2, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Process.Start(strRegNowURL)
            Else
                Process.Start(strRegPayURL)
            End If

            On Error GoTo 0
            Throw New System.Exception("PDF Maker Class .NET has expired. Buy it now at http://www.gardevel.com")
        ElseIf strTemp = "" Then
            reg.SetValue("String1", "1")
        Else
            bytUses = Val(strTemp)

            ' The remaining count is 100 minus the stored count, so a stored "40" reports 60 more
            ' uses.
            If MsgBox("You have " & 100 - bytUses & " more trial uses of PDF Maker Class .NET. Do you want to purchase the registered version now from RegNow's secure server?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.SystemModal, "Order PDF Maker Class .NET Now!") = MsgBoxResult.Yes Then
                Process.Start(strRegNowURL)
            End If


            ' A stored "99" is raised to 100, and the next construction reads 100. It then writes
            ' Key "9999" and the marker file, and later constructions throw at the expiry check.
            If bytUses > 99 Then
                reg.SetValue("Key", "9999")
                blnExpired = True
                intTemp = FreeFile()
                FileOpen(intTemp, (m_strWinSysDir & "\pdf_n.dll"), OpenMode.Output)
                Write(intTemp, "datadatadatadatadatadatadatadatadatadatadatadatadata")
                FileClose(intTemp)
            Else
                reg.SetValue("String1", bytUses + 1)
            End If

        End If

        reg.Close()
        reg = Nothing

        'Media Online Secure Shareware Regisration
        MoMoney()

    End Sub

    'Returns unique identifier based on time
    Private Function UniqueFileName() As String
        On Error Resume Next

        Dim lngNumber As Integer
        Dim iErr As Integer

        Do
            'Randomly generate number
            Randomize()
            ' Randomize reseeds from the system timer on each pass. Rnd() of 0.5 gives
            ' Int(50000000.5), which is 50000000.
            lngNumber = Int(99999999.0# * Rnd() + 1.0#)

            ' Dir looks in the current directory for a file named with that number.
            If Dir(lngNumber) = "" Then  'Checks for existence of file
                iErr = Err.Number  'Get error value
                If iErr = 0 Then Exit Do
            Else
                Continue Do
            End If
        Loop

        ' The result is only the digits, with no folder or extension.
        UniqueFileName = CStr(lngNumber)
    End Function


    ''' <summary>
    ''' Sorts the rows of a two-dimensional array through MultiSortRecur, with SortOrder checked
    ''' against the column bounds. It returns 1 on success, -1 for a non-array, and -2, -3 or -4
    ''' when SortOrderValidate returns 1, 2 or 3.
    ''' </summary>
    Private Function SortTwoDArray(ByVal arrArray As Object, ByVal ParamArray SortOrder() As Object) As Short
        On Error GoTo ErrHandler

        Dim lngRows As Short             'Will keep the upper boundary of the array
        Dim lngTrial As Short
        Dim SortOrderValue As Short         'Will keep the value of successfully executed
        'functions.

        If Not IsArray(arrArray) Then

            SortTwoDArray = -1
            Exit Function

        End If

        SortOrderValue = SortOrderValidate((LBound(arrArray, 2)), (UBound(arrArray, 2)), SortOrder)

        Select Case SortOrderValue

            Case 1

                SortTwoDArray = -2
                Exit Function

            Case 2

                SortTwoDArray = -3
                Exit Function

            Case 3

                SortTwoDArray = -4
                Exit Function

        End Select

        lngTrial = LBound(arrArray, 1)
        lngRows = UBound(arrArray, 1)

        ' The sort works across the full first-dimension range, from LBound to UBound.
        MultiSortRecur(lngTrial, lngRows, arrArray, SortOrder)

        SortTwoDArray = 1

        Exit Function

ErrHandler:

        ' Err.Raise follows this line, so callers receive the raised error rather than the -5
        ' return value.
        SortTwoDArray = -5

        'The following line should be used only in development AND removed
        'when compiling to a DLL.

        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)

    End Function
End Class
