' Converts a web page, a snapshot file or a diagram file to PDF by driving Acrobat, a snapshot
' viewer object or Visio through late-bound COM calls, then waits for the output file. Each public
' method follows the same order: delete any old output, start the pdfosend.exe helper in the
' background with tilde-separated window captions and text, trigger the conversion or print, and
' call WaitForFileCreation on the target path. Errors are raised with the APP_ERROR number, and
' inside Try blocks they are rewrapped as a plain Exception whose message is the full text of the
' original.
Imports System.Threading
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.IO
Imports System.Net.Mail
Imports System.Windows.Forms

Partial Public NotInheritable Class CreatePDF

#Region " Constants and Variables "
  ' Variables and Constants

  ' Private variables

  ' Messages
#End Region

#Region " Public Functions "

  ''' <summary>
  ''' Opens strURL with Acrobat's web capture command, waits up to 120 seconds for a main window
  ''' whose title contains the URL, then saves the active document to strPDFFile and waits until the
  ''' file exists. The helper instances start before the menu command, so they are already running
  ''' when Acrobat shows its prompt and error dialogs. The Finally block runs on success, timeout
  ''' and failure alike.
  ''' </summary>
  Public Sub CreatePDFfromWebPage(ByVal strURL As String, ByVal strPDFFile As String)
    Dim objAcroApp As Object = Nothing                                  ' Late-bound Acrobat application object
    Dim objAVDoc As Object = Nothing                                    ' Acrobat AVDoc object
    Dim blnTimeout As Boolean = False
    Dim objPDDoc As Object = Nothing                                    ' Acrobat PDDoc object
    Dim intReturn As Integer
    Dim strTitle As String
    Dim strTitleSlash As String
    Dim sngTimeout As Single

    Try
      objAcroApp = CreateObject("AcroExch.App")

      If File.Exists(m_strWinSysDir & "\" & "pdfosend.exe") Then
        ' Shell returns at once without waiting, so three helper processes run side by side: one
        ' for the "create pdf from web page" caption, which is also given strURL, and one for each
        ' of the two error captions. Fields are separated by tildes, and the trailing tilde closes
        ' the last field.
        intReturn = Shell(m_strWinSysDir & "\" & "pdfosend.exe create pdf from web page~create pdf from web page~" & strURL & "~", AppWinStyle.Hide)
        intReturn = Shell(m_strWinSysDir & "\" & "pdfosend.exe error: nothing done~error: nothing done~", AppWinStyle.Hide)
        intReturn = Shell(m_strWinSysDir & "\" & "pdfosend.exe there were errors~there were errors~", AppWinStyle.Hide)
      ElseIf File.Exists(m_strAppPath & "\" & "pdfosend.exe") Then
        intReturn = Shell(m_strAppPath & "\" & "pdfosend.exe create pdf from web page~create pdf from web page~" & strURL & "~", AppWinStyle.Hide)
        intReturn = Shell(m_strAppPath & "\" & "pdfosend.exe error: nothing done~error: nothing done~", AppWinStyle.Hide)
        intReturn = Shell(m_strAppPath & "\" & "pdfosend.exe there were errors~there were errors~", AppWinStyle.Hide)
      Else
        ' Without the helper, the URL and Enter are typed into whichever window has focus at this
        ' moment, before the menu command below runs.
        SendKeys.Send(strURL)
        SendKeys.Send("{ENTER}")
      End If

      ' Titles before version 8 wrap the URL in brackets, sometimes with a trailing slash, so both
      ' forms are built: for strURL "abc" they are "[abc]" and "[abc/]".
      strTitle = "[" & strURL & "]"
      strTitleSlash = "[" & strURL & "/]"

      ' An existing file is deleted first, so a file at this path after the save can only come
      ' from this run.
      If File.Exists(strPDFFile) Then Kill(strPDFFile)

      objAcroApp.MenuItemExecute("Web2PDF:OpnURL")

      ' Wait for the web page to be loaded into Acrobat
      sngTimeout = DateAndTime.Timer + 120
      ' FindWindow returns a nonzero handle on a match. Val reads the leading number of the
      ' version string, so "7.0" gives 7 and a non-numeric string gives 0, both taking the
      ' bracketed-title branch; version 8 and above put the URL before the product name. DoEvents
      ' keeps this thread's message queue pumped during the busy wait.
      Do
        Application.DoEvents()
        If Val(AcrobatVersion()) < 8 Then
          intReturn = FindWindow(Nothing, "adobe acrobat standard - " & strTitle)
          If intReturn > 0 Then Exit Do
          intReturn = FindWindow(Nothing, "adobe acrobat standard - " & strTitleSlash)
          If intReturn > 0 Then Exit Do
          intReturn = FindWindow(Nothing, "adobe acrobat professional - " & strTitle)
          If intReturn > 0 Then Exit Do
          intReturn = FindWindow(Nothing, "adobe acrobat professional - " & strTitleSlash)
          If intReturn > 0 Then Exit Do
        Else
          intReturn = FindWindow(Nothing, strURL & " - adobe acrobat professional")
          If intReturn > 0 Then Exit Do
          intReturn = FindWindow(Nothing, strURL & " - adobe acrobat standard")
          If intReturn > 0 Then Exit Do
        End If
        ' Deadline example: with Timer at 36000.5 seconds, sngTimeout is 36120.5, and the loop
        ' gives up once Timer passes it, about two minutes later.
        If DateAndTime.Timer > sngTimeout Then
          blnTimeout = True
          Exit Do
        End If
      Loop

      ' On timeout Acrobat is shut down here and objAcroApp cleared, so the Finally block skips
      ' it; the raised error passes through the Catch and reaches the caller wrapped.
      If blnTimeout Then
        objAcroApp.Exit()
        Marshal.ReleaseComObject(objAcroApp)
        objAcroApp = Nothing
        Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Unable to create PDF from web page.")
        Exit Sub
      End If

      ' Fixed two-second pause between the title appearing and reading the active document.
      Thread.Sleep(2000)

      objAVDoc = CreateObject("AcroExch.AVDoc")
      ' GetActiveDoc replaces the object created on the line above; only a document reporting
      ' IsValid is saved.
      objAVDoc = objAcroApp.GetActiveDoc()

      If objAVDoc.IsValid() Then
        objPDDoc = objAVDoc.GetPDDoc()
        ' Save with flags 37 must return True before the method waits for the file; on False, or
        ' with no valid active document, an error is raised.
        If objPDDoc.Save(37, strPDFFile) = True Then
          WaitForFileCreation(strPDFFile)
        Else
          Err.Raise(APP_ERROR, Nothing, "Acrobat could not save " & strPDFFile & ".")
        End If
        objPDDoc.Close()
      Else
        Err.Raise(APP_ERROR, Nothing, "Acrobat has no valid active document.")
      End If

    Catch ex As Exception
      ' Rewraps every failure, including those raised with Err.Raise above, keeping the original
      ' as InnerException and its full text, stack trace included, as the message.
      Throw New Exception(ex.ToString, ex)

    Finally
      ' Release objects

      If Not objAVDoc Is Nothing Then
        objAVDoc.Close(True)
        objAVDoc = Nothing
      End If

      If Not objPDDoc Is Nothing Then
        objPDDoc.Close()
        objPDDoc = Nothing
      End If

      ' Acrobat is exited and its COM reference released explicitly instead of being left to
      ' garbage collection.
      If Not objAcroApp Is Nothing Then
        objAcroApp.Exit()
        Marshal.ReleaseComObject(objAcroApp)
        objAcroApp = Nothing
      End If

      ' Close any remaining Acrobat windows
      If Val(AcrobatVersion()) < 8 Then
        ' The window class differs by version, so only one of the two classes is searched; each
        ' window found by class or by exact title then gets WM_CLOSE.
        intReturn = FindWindow("AdobeAcrobat", Nothing)
      Else
        intReturn = FindWindow("AcrobatSDIWindow", Nothing)
      End If
      If intReturn > 0 Then
        intReturn = SendMessage(intReturn, 16, 0, 0)  ' WM_CLOSE
      End If

      intReturn = FindWindow(Nothing, "adobe acrobat standard")
      If intReturn > 0 Then
        intReturn = SendMessage(intReturn, 16, 0, 0)  ' WM_CLOSE
      End If

      intReturn = FindWindow(Nothing, "adobe acrobat professional")
      If intReturn > 0 Then
        intReturn = SendMessage(intReturn, 16, 0, 0)  ' WM_CLOSE
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Same flow as the two-argument overload, with Acrobat shown unless blnHideAcrobat is True,
  ''' caller-supplied captions for the three dialogs, and a caller-chosen pause before the document
  ''' is read.
  ''' </summary>
  Public Sub CreatePDFfromWebPage(ByVal strURL As String, ByVal strPDFFile As String, ByVal blnHideAcrobat As Boolean, ByVal intSecsToWaitForPDF As Short, ByVal strCreateWindowCaption As String, ByVal strErrorWindowCaption As String, ByVal strError2WindowCaption As String)
    Dim objAcroApp As Object = Nothing                                  ' Late-bound Acrobat application object
    Dim objAVDoc As Object = Nothing                                    ' Acrobat AVDoc object
    Dim blnTimeout As Boolean = False
    Dim objPDDoc As Object = Nothing                                    ' Acrobat PDDoc object
    Dim intReturn As Integer
    Dim strTitle As String
    Dim strTitleSlash As String
    Dim sngTimeout As Single

    Try
      objAcroApp = CreateObject("AcroExch.App")

      If Not blnHideAcrobat Then
        objAcroApp.Show()
      End If

      ' Default window captions
      If Trim(strCreateWindowCaption) = "" Then
        ' Trim of Nothing yields an empty string, so a Nothing caption also gets its default here.
        strCreateWindowCaption = "create pdf from web page"
      End If
      If Trim(strErrorWindowCaption) = "" Then
        strErrorWindowCaption = "error: nothing done"
      End If
      If Trim(strError2WindowCaption) = "" Then
        strError2WindowCaption = "there were errors"
      End If

      If File.Exists(m_strWinSysDir & "\" & "pdfosend.exe") Then
        ' The first field stays fixed while the second carries the caller's caption, so a dialog
        ' with a different title can still be matched.
        intReturn = Shell(m_strWinSysDir & "\" & "pdfosend.exe create pdf from web page~" & strCreateWindowCaption & "~" & strURL & "~", AppWinStyle.Hide)
        intReturn = Shell(m_strWinSysDir & "\" & "pdfosend.exe error: nothing done~" & strErrorWindowCaption & "~", AppWinStyle.Hide)
        intReturn = Shell(m_strWinSysDir & "\" & "pdfosend.exe there were errors~" & strError2WindowCaption & "~", AppWinStyle.Hide)
      ElseIf File.Exists(m_strAppPath & "\" & "pdfosend.exe") Then
        intReturn = Shell(m_strAppPath & "\" & "pdfosend.exe create pdf from web page~" & strCreateWindowCaption & "~" & strURL & "~", AppWinStyle.Hide)
        intReturn = Shell(m_strAppPath & "\" & "pdfosend.exe error: nothing done~" & strErrorWindowCaption & "~", AppWinStyle.Hide)
        intReturn = Shell(m_strAppPath & "\" & "pdfosend.exe there were errors~" & strError2WindowCaption & "~", AppWinStyle.Hide)
      Else
        SendKeys.Send(strURL)
        SendKeys.Send("{ENTER}")
      End If

      strTitle = "[" & strURL & "]"
      strTitleSlash = "[" & strURL & "/]"

      If File.Exists(strPDFFile) Then Kill(strPDFFile)

      objAcroApp.MenuItemExecute("Web2PDF:OpnURL")

      ' Wait for the web page to be loaded into Acrobat
      sngTimeout = DateAndTime.Timer + 120
      Do
        Application.DoEvents()
        If Val(AcrobatVersion()) < 8 Then
          intReturn = FindWindow(Nothing, "adobe acrobat standard - " & strTitle)
          If intReturn > 0 Then Exit Do
          intReturn = FindWindow(Nothing, "adobe acrobat standard - " & strTitleSlash)
          If intReturn > 0 Then Exit Do
          intReturn = FindWindow(Nothing, "adobe acrobat professional - " & strTitle)
          If intReturn > 0 Then Exit Do
          intReturn = FindWindow(Nothing, "adobe acrobat professional - " & strTitleSlash)
          If intReturn > 0 Then Exit Do
        Else
          intReturn = FindWindow(Nothing, strURL & " - adobe acrobat professional")
          If intReturn > 0 Then Exit Do
          intReturn = FindWindow(Nothing, strURL & " - adobe acrobat standard")
          If intReturn > 0 Then Exit Do
        End If
        If DateAndTime.Timer > sngTimeout Then
          blnTimeout = True
          Exit Do
        End If
      Loop

      If blnTimeout Then
        objAcroApp.Exit()
        Marshal.ReleaseComObject(objAcroApp)
        objAcroApp = Nothing
        Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Unable to create PDF from web page.")
        Exit Sub
      End If

      ' Zero means the default two seconds; 5 gives Thread.Sleep(5000). A negative value yields a
      ' negative sleep, which Thread.Sleep rejects with ArgumentOutOfRangeException, caught and
      ' rewrapped below.
      If intSecsToWaitForPDF = 0 Then intSecsToWaitForPDF = 2
      Thread.Sleep(intSecsToWaitForPDF * 1000)

      objAVDoc = CreateObject("AcroExch.AVDoc")
      objAVDoc = objAcroApp.GetActiveDoc()

      If objAVDoc.IsValid() Then
        objPDDoc = objAVDoc.GetPDDoc()
        If objPDDoc.Save(37, strPDFFile) = True Then
          WaitForFileCreation(strPDFFile)
        Else
          Err.Raise(APP_ERROR, Nothing, "Acrobat could not save " & strPDFFile & ".")
        End If
        objPDDoc.Close()
      Else
        Err.Raise(APP_ERROR, Nothing, "Acrobat has no valid active document.")
      End If

    Catch ex As Exception
      Throw New Exception(ex.ToString, ex)

    Finally
      ' Release objects

      If Not objAVDoc Is Nothing Then
        objAVDoc.Close(True)
        objAVDoc = Nothing
      End If

      If Not objPDDoc Is Nothing Then
        objPDDoc.Close()
        objPDDoc = Nothing
      End If

      If Not objAcroApp Is Nothing Then
        objAcroApp.Exit()
        Marshal.ReleaseComObject(objAcroApp)
        objAcroApp = Nothing
      End If

      ' Close any remaining Acrobat windows
      If Val(AcrobatVersion()) < 8 Then
        intReturn = FindWindow("AdobeAcrobat", Nothing)
      Else
        intReturn = FindWindow("AcrobatSDIWindow", Nothing)
      End If
      If intReturn > 0 Then
        intReturn = SendMessage(intReturn, 16, 0, 0)  ' WM_CLOSE
      End If

      intReturn = FindWindow(Nothing, "adobe acrobat standard")
      If intReturn > 0 Then
        intReturn = SendMessage(intReturn, 16, 0, 0)  ' WM_CLOSE
      End If

      intReturn = FindWindow(Nothing, "adobe acrobat professional")
      If intReturn > 0 Then
        intReturn = SendMessage(intReturn, 16, 0, 0)  ' WM_CLOSE
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Loads strSnapshotFile into the caller's viewer object, which must expose SnapshotPath,
  ''' ReadyState and PrintSnapshotDirect since they are called late-bound, prints it to the Adobe
  ''' PDF printer and waits for strPDFFile. There is no Try here, so errors reach the caller
  ''' unwrapped.
  ''' </summary>
  Public Sub CreatePDFfromSnapshotFile(ByVal objSnapshotViewer As Object, ByVal strPDFFile As String, ByVal strSnapshotFile As String)
    Dim intReturn As Integer
    Dim prnDoc As PrintDocument
    Dim sngTimeout As Single

    ' Check if input file is there
    If Not File.Exists(strSnapshotFile) Then
      Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strSnapshotFile & " does not exist.")
      Exit Sub
    End If

    If File.Exists(strPDFFile) Then Kill(strPDFFile)

    ' The helper starts before printing so it is waiting when the printer's save dialog appears,
    ' and it is given strPDFFile to enter. Unlike the web methods, a missing helper is an error
    ' here.
    If File.Exists(m_strWinSysDir & "\" & "pdfosend.exe") Then
      intReturn = Shell(m_strWinSysDir & "\" & "pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & "~", AppWinStyle.Hide)
    ElseIf File.Exists(m_strAppPath & "\" & "pdfosend.exe") Then
      intReturn = Shell(m_strAppPath & "\" & "pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & "~", AppWinStyle.Hide)
    Else
      Err.Raise(APP_ERROR, , PDFSEND_MSG)
    End If

    ' Load the snapshot file and wait until it is ready
    objSnapshotViewer.SnapshotPath = strSnapshotFile
    ' Polls until the viewer reports ReadyState 4, and raises if it has not after two minutes.
    sngTimeout = DateAndTime.Timer + 120
    Do While objSnapshotViewer.ReadyState <> 4
      Application.DoEvents()
      If DateAndTime.Timer > sngTimeout Then Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Unable to load " & strSnapshotFile & ".")
    Loop

    prnDoc = New PrintDocument
    prnDoc.PrinterSettings.PrinterName = "Adobe PDF"

    ' Prints straight to the printer named Adobe PDF through winspool and the given port string,
    ' not through the default printer.
    objSnapshotViewer.PrintSnapshotDirect("winspool", "Adobe PDF", "Ne02:")

    WaitForFileCreation(strPDFFile)
  End Sub

  ''' <summary>
  ''' Opens strVisioFile in a hidden Visio instance, points the document's printer at the name
  ''' PrinterName returns, prints, and waits for strPDFFile. The missing-file check sits outside the
  ''' Try, so that error reaches the caller unwrapped, while later failures are rewrapped.
  ''' </summary>
  Public Sub CreatePDFfromVisio(ByVal strPDFFile As String, ByVal strVisioFile As String)
    Dim objVisioApp As Object                                           ' Late-bound Visio application object
    Dim objDoc As Object                                                ' Visio Document object

    Dim objPage As Object
    Dim strPrnName As String                                            ' Name of Printer
    Dim intReturn As Integer
    Dim strDocName As String

    ' Check if input file is there
    If Not File.Exists(strVisioFile) Then
      Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly.GetName.Name, "File " & strVisioFile & " does not exist.")
    End If

    Try
      objVisioApp = CreateObject("Visio.Application")

      objVisioApp.Visible = False

      objDoc = objVisioApp.Documents.Open(strVisioFile)

      strPrnName = PrinterName()
      If File.Exists(strPDFFile) Then Kill(strPDFFile)

      ' The Printer property is set on the opened document object itself.
      objPage = objDoc
      ' Change the default printer
      objPage.Printer = strPrnName

      If File.Exists(m_strWinSysDir & "\" & "pdfosend.exe") Then
        intReturn = Shell(m_strWinSysDir & "\" & "pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & "~", AppWinStyle.Hide)
        ' A second helper handles a window captioned "adobe pdf - security", alongside the save
        ' dialog.
        intReturn = Shell(m_strWinSysDir & "\" & "pdfosend.exe adobe pdf - security~adobe pdf - security~", AppWinStyle.Hide)
      ElseIf File.Exists(m_strAppPath & "\" & "pdfosend.exe") Then
        intReturn = Shell(m_strAppPath & "\" & "pdfosend.exe save pdf file as~save pdf file as~" & strPDFFile & "~", AppWinStyle.Hide)
        intReturn = Shell(m_strAppPath & "\" & "pdfosend.exe adobe pdf - security~adobe pdf - security~", AppWinStyle.Hide)
      Else
        Err.Raise(APP_ERROR, , PDFSEND_MSG)
      End If

      ' Print the document based on the printer's settings
      strDocName = objPage.Print()

      WaitForFileCreation(strPDFFile)

    Catch ex As Exception
      Throw New Exception(ex.ToString, ex)

    Finally
      ' Release objects

      If Not objDoc Is Nothing Then
        ' The document is closed before Quit, and both COM references are released explicitly.
        objDoc.Close()
        Marshal.ReleaseComObject(objDoc)
        objDoc = Nothing
      End If

      If Not objVisioApp Is Nothing Then
        objVisioApp.Quit()
        Marshal.ReleaseComObject(objVisioApp)
        objVisioApp = Nothing
      End If

    End Try
  End Sub

#End Region

End Class
