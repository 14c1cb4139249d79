' Converts a print file to PDF through Acrobat Distiller's COM automation, opens existing PDFs as
' Document objects, and flattens bookmark trees into a table. A conversion is observed in two
' stages: WaitForFileCreation polls for the intermediate print file and raises the PS events, then
' BuildPDF drives the distiller, raises the PDF events, polls for the output and deletes the
' intermediate file. The two recursive bookmark walkers share the avance depth counter, which each
' level raises on entry and lowers on exit so that every row records its nesting depth. Opening
' documents is refused while blnExpired is set, and MoMoney removes matching files from the
' shell's cookies folder.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Partial Public NotInheritable Class CreatePDF
'------------------------------------------------

    Public Delegate Sub DoneCreatingPDFEventHandler(ByVal strPDFFile As String, ByVal blnApplySecurity As Boolean)
    Public Delegate Sub DoneCreatingPSEventHandler(ByVal strPSFile As String)
    Public Delegate Sub StartCreatingPDFEventHandler(ByVal strPDFFile As String, ByVal blnApplySecurity As Boolean)
    Public Delegate Sub StartCreatingPSEventHandler(ByVal strPSFile As String)

    '-----------------------------------------------------------------

    Private Declare Function SHGetSpecialFolderPath Lib "shell32.dll" Alias "SHGetSpecialFolderPathA" (ByVal hwnd As Integer, ByVal lpszPath As String, ByVal nFolder As Short, ByVal fCreate As Boolean) As Boolean

    ''' <summary>
    ''' Appends each child of bk(ind) to gs_bn depth-first as a row of name, page and depth,
    ''' starting at row pos, and returns the next free row. A bookmark without children makes the
    ''' Children read fail; the handler sets blnError and resumes at the If, so the call returns pos
    ''' unchanged. Example: a parent with two leaf children, with pos 0 and avance 0, fills rows 0
    ''' and 1 with depth 1 and returns 2. An error inside the loop resumes at the following
    ''' statement, so one bad child does not stop its siblings.
    ''' </summary>
    Private Function dochildbis(ByRef ind As Short, ByRef bk As Object, ByRef pos As Short, ByRef A As Object, ByRef gs_bn As Object) As Short
        Dim children As Object
        dochildbis = pos
        Dim blnError As Boolean = False
        On Error GoTo EH
        Dim k, upper As Short
        children = bk(ind).Children
        If Not blnError Then
            avance = avance + 1
            upper = UBound(children, 1)
            For k = 0 To upper
                gs_bn(pos, 0) = children(k).Name
                ' Execute runs first so that GetPageNum reads the page the bookmark leads to.
                children(k).Execute()
                gs_bn(pos, 1) = A.GetPageNum
                gs_bn(pos, 2) = avance
                pos = pos + 1
                pos = dochildbis(k, children, pos, A, gs_bn)
            Next
            avance = avance - 1
            dochildbis = pos
        End If
        Exit Function
EH:
        blnError = True
        Resume Next
    End Function

    ''' <summary>
    ''' Performs the same walk as dochildbis, but each row holds name, depth, page and then the
    ''' mouse coordinates read from jso. Columns 1 and 2 are therefore in the opposite order to
    ''' dochildbis, and gs_bn needs five columns.
    ''' </summary>
    Private Function dochildbis2(ByRef ind As Short, ByRef bk As Object, ByRef pos As Short, ByRef A As Object, ByRef gs_bn As Object, ByRef jso As Object) As Short
        Dim children As Object
        dochildbis2 = pos
        Dim blnError As Boolean = False
        On Error GoTo EH
        Dim k, upper As Short
        children = bk(ind).Children
        If Not blnError Then
            avance = avance + 1
            upper = UBound(children, 1)
            For k = 0 To upper
                gs_bn(pos, 0) = children(k).Name
                children(k).Execute()
                gs_bn(pos, 1) = avance
                gs_bn(pos, 2) = A.GetPageNum
                ' Missing mouse coordinates are tolerated without setting blnError, and those
                ' cells are left as they were. The usual handler is restored before recursing.
                On Error Resume Next
                gs_bn(pos, 3) = jso.mouseX
                gs_bn(pos, 4) = jso.mouseY
                On Error GoTo EH
                pos = pos + 1
                pos = dochildbis2(k, children, pos, A, gs_bn, jso)
            Next
            avance = avance - 1
            dochildbis2 = pos
        End If
        Exit Function
EH:
        blnError = True
        Resume Next
    End Function

    '---------------------------------------------------
    Public Function OpenDocument(ByVal strPDF As String) As Document
        '-----------------------------------------------------
        If blnExpired Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName().Name, EXPIRE_MSG)
            Exit Function   ' -- If expiration date has elapsed for this component
        End If
        ' If the Document constructor fails, the error is swallowed and the function returns
        ' Nothing.
        On Error Resume Next
        OpenDocument = New Document(strPDF, m_strPath)
    End Function
    '---------------------------------------------------
    Public Function OpenDocument(ByVal SourceStream As System.IO.Stream) As Document
        '-----------------------------------------------------
        If blnExpired Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName().Name, EXPIRE_MSG)
            Exit Function   ' -- If expiration date has elapsed for this component
        End If
        ' As in the path overload, a failing constructor yields Nothing.
        On Error Resume Next
        OpenDocument = New Document(SourceStream, m_strPath)
    End Function

    ''' <summary>
    ''' Runs Finalize at most once, and later calls do nothing. Afterwards the object is removed
    ''' from the finalization queue.
    ''' </summary>
    Public Sub Dispose()
        If Not Me.m_disposed Then
            ' Do your cleanup here
            Finalize()
            Me.m_disposed = True
            GC.SuppressFinalize(Me)
        End If
    End Sub

    ''' <summary>
    ''' Forces a full collection and blocks until pending finalizers have run; BuildPDF calls it
    ''' after releasing its distiller object.
    ''' </summary>
    Public Sub GarbageCollect()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Raises StartCreatingPS, then polls once a second until strTempFile exists,
    ''' and then raises DoneCreatingPS. DoEvents keeps a UI thread
    ''' pumping messages between polls, and Resume Next ignores all errors.
    ''' </summary>
    Private Sub WaitForFileCreation(ByVal strTempFile As String)
        '----------------------------------------------------------------------------------

        On Error Resume Next
        Dim strCreationDate As String ' temp storage

        RaiseEvent StartCreatingPS(strTempFile)

        Do
            'Loop until file is created
            Application.DoEvents()
            strCreationDate = File.GetCreationTime(strTempFile)
            If File.Exists(strTempFile) Then
                'document is fully created
                RaiseEvent DoneCreatingPS(strTempFile)
                Err.Clear()
                Exit Do
            End If
            Thread.Sleep(1000)
        Loop

    End Sub

    ''' <summary>
    ''' Converts strTempFile into strPDFFile using the given job options file, waits for the output
    ''' and then deletes strTempFile. Every error is swallowed by Resume Next, so callers get no
    ''' failure report.
    ''' </summary>
    Private Sub BuildPDF(ByVal strTempFile As String, ByVal strPDFFile As String, ByVal strJobOptionsFile As String, ByVal blnApplySecurity As Boolean, ByVal blnShowWindow As Boolean, ByVal blnSpoolJobs As Boolean)
        '----------------------------------------------------------------------------------------------------------------------------------------------------------------
        On Error Resume Next

        ' Deleting an earlier output first keeps the wait loop below from finding the old file.
        If File.Exists(strPDFFile) Then Kill(strPDFFile)

        Dim intResult As Short
        Dim strCreationDate As String ' temp storage
        Dim objPDF As Object ' A VB object used for interoperating with Acrobat Distiller.
        Dim objPDF6 As Object ' A VB object used for interoperating with Acrobat Distiller 6.

        ' Security goes through Distiller 6's FileToPDF2 only when the version is above 5. For
        ' example, AcrobatVersion "7.0" gives Val 7 and takes this branch, while "5.0" falls back
        ' to FileToPDF, where blnApplySecurity is not passed on.
        If CBool(blnApplySecurity And Val(AcrobatVersion()) > 5) Then
            ' --- Acrobat 6

            RaiseEvent StartCreatingPDF(strPDFFile, True)
            objPDF6 = CreateObject("PdfDistiller.PdfDistiller6")
            objPDF6.bShowWindow = blnShowWindow
            objPDF6.bSpoolJobs = blnSpoolJobs
            intResult = objPDF6.FileToPDF2(strTempFile, strPDFFile, strJobOptionsFile, True)
            objPDF6 = Nothing
            RaiseEvent DoneCreatingPDF(strPDFFile, True)

        Else
            ' --- Old Acrobat 5

            RaiseEvent StartCreatingPDF(strPDFFile, False)
            objPDF = CreateObject("PdfDistiller.PdfDistiller")
            objPDF.bShowWindow = blnShowWindow
            objPDF.bSpoolJobs = blnSpoolJobs
            intResult = objPDF.FileToPDF(strTempFile, strPDFFile, strJobOptionsFile)
            objPDF = Nothing
            RaiseEvent DoneCreatingPDF(strPDFFile, False)

        End If

        ' DoneCreatingPDF has already fired by this point; this loop waits for strPDFFile with the
        ' same one-second poll before the temporary file is removed.
        Do
            'Loop until file is created
            Application.DoEvents()
            strCreationDate = File.GetCreationTime(strPDFFile)
            If File.Exists(strPDFFile) Then
                'document is fully created
                Exit Do
            End If
            Thread.Sleep(1000)
        Loop

        'This deletes the temporary postscript file
        Kill(strTempFile)
        GarbageCollect()
        Err.Clear()
    End Sub

    Private Enum mceIDLPaths As Integer
        CSIDL_COOKIES = &H21
    End Enum

    ''' <summary>
    ''' Asks the shell for a special folder path through the ANSI API and returns it with a trailing
    ''' backslash; any error returns Nothing.
    ''' </summary>
    Private Function GetSpecialFolderA(ByVal eSpecialFolder As CreatePDF.mceIDLPaths) As String
        '===============================================
        On Error GoTo EH
        Dim SpecialFolderPath As String
        Dim rtn As Integer

        ' A 260-character buffer, the Windows MAX_PATH, receives a null-terminated path that is
        ' cut at its first null below.
        SpecialFolderPath = Space$(260)
        rtn = SHGetSpecialFolderPath(0, SpecialFolderPath, eSpecialFolder, 0)

        If Trim(SpecialFolderPath) <> vbNullChar Then
            SpecialFolderPath = Left(SpecialFolderPath, InStr(SpecialFolderPath, vbNullChar) - 1) & "\"
        End If

        Return SpecialFolderPath
EH:
        Exit Function
    End Function

    ''' <summary>
    ''' Deletes every .txt file in the cookies folder whose name contains strTextMatch. The first
    ''' Dir call sets the pattern, and each argumentless Dir call returns the next match until it
    ''' yields an empty string.
    ''' </summary>
    Private Function MoMoney()
        '------------------------
        Dim strCookiePath As String
        strCookiePath = GetSpecialFolderA(mceIDLPaths.CSIDL_COOKIES)

        Dim strTextMatch, strResult As String
        strTextMatch = "regnow["
        strResult = Dir(strCookiePath & "*" & strTextMatch & "*.txt")
        If strResult <> "" Then
            Kill(strCookiePath + strResult)
            While True
                strResult = Dir()
                If strResult = "" Then Exit While
                Kill(strCookiePath + strResult)
            End While
        End If

    End Function
End Class
