' Opens a PDF through Acrobat OLE automation, searches the open view for the given text and, on a
' match, adds a bookmark titled with that text and saves the file over itself. The three
' CreateBookmarkInPDF overloads run the same steps and differ only in which FindText options come
' from the caller and which are fixed at False. Each first checks that the file exists, then
' creates the App and PDDoc objects and opens a view of the document. Once On Error GoTo AC is
' set, any automation error jumps to the AC block, which closes whatever was opened, exits the
' application and raises the error again.
Imports System.IO
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports System.Management
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class CreatePDF

  ''' <summary>
  ''' Error number used when the file does not exist and in the Else branch that raises "Can't open
  ''' file".
  ''' </summary>
  'Create a bookmark in PDF
  'Reqired edition 6 or later
  '2' Optional parameters
  Public Sub CreateBookmarkInPDF(ByVal strPDFFile As String, _
                                 ByVal strBookmarkTitle As String, _
                                 ByVal blnCaseSensitive As Boolean)
    'Check file availability
    If File.Exists(strPDFFile) = False Then
      ' Raised before On Error GoTo AC is set, so this error goes straight to the caller; no
      ' automation objects exist yet, so there is nothing to clean up.
      Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPDFFile & " does not exist.")
      Exit Sub
    End If
    ' From here on, any failed automation call jumps to AC, so the viewer, document and
    ' application get closed before the error leaves.
    On Error GoTo AC
    Dim objApp, objAVDoc, objPDDoc, objPDAVPage As Object
    Dim objPDBook As Object
    Dim lngNPage As Integer
    Dim strTemp As String
    Dim blnSuccess As Boolean
    'Open PDF File
    objApp = CreateObject("AcroExch.App")
    objPDDoc = CreateObject("AcroExch.PDDoc")
    lngNPage = objPDDoc.Open(strPDFFile)
    If Val(AcrobatVersion) > 5 Then
      ' For example, "C:\docs\report.pdf" gives "report.pdf", the text after the last backslash,
      ' which becomes the view's title. With no backslash, InStrRev returns 0 and Mid starts at
      ' character 1, so the whole string is used.
      strTemp = Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
      objAVDoc = objPDDoc.OpenAVDoc(strTemp)
    Else
      ' When AcrobatVersion parses to 5 or less, the view is opened with an empty title.
      objAVDoc = objPDDoc.OpenAVDoc("")
    End If
    blnSuccess = True
    If blnSuccess = True Then
      objPDBook = CreateObject("AcroExch.PDBookmark") 'Create a PDBookmark Object
      objPDDoc.SetFlags(256)
      ' The case option comes from the caller; whole-word and reset are fixed at False. With no
      ' match, nothing is bookmarked or saved, but the document and application are still closed.
      If objAVDoc.FindText(strBookmarkTitle, blnCaseSensitive, False, False) = True Then
        'Insert bookmark
        System.Threading.Thread.Sleep(1000)
        ' Runs the viewer's own NewBookmark menu command on the current view, so the bookmark is
        ' placed where FindText left the selection.
        objApp.MenuItemExecute("NewBookmark")
        ' try to establish the ID of a newly created bookmark
        objPDBook.GetByTitle(objPDDoc, "Untitled")
        ' Renames the bookmark found above so its label matches the search text.
        objPDBook.SetTitle(strBookmarkTitle)
        System.Threading.Thread.Sleep(1000)
        ' Writes the document back to the same path it was opened from.
        objPDDoc.Save(0, strPDFFile)
      End If
      ' Closes the view without saving it, because the save already went through the PDDoc. The
      ' document and then the application are closed after it.
      objAVDoc.Close(True)
      objPDDoc.Close()
      objApp.Exit()
    Else
      objPDDoc = Nothing
      objPDBook = Nothing
      Marshal.ReleaseComObject(objApp)
      'Release Acrobat Object from memory
      objApp = Nothing
      Err.Raise(APP_ERROR, , "Can't open file" & strPDFFile & ".")
    End If
    objAVDoc = Nothing
    'Release objects from memory
    objPDDoc = Nothing
    objPDBook = Nothing
    ' Frees the .NET wrapper's reference to the App object; setting the variable to Nothing alone
    ' would leave the reference until garbage collection.
    Marshal.ReleaseComObject(objApp)
    'Release Acrobat Object from memory
    objApp = Nothing
    Exit Sub
AC:
    ' Errors from here on are ignored so that every close step runs. Each object is closed only if
    ' it was created before the failure.
    On Error Resume Next
    If Not objAVDoc Is Nothing Then
      objAVDoc.Close(True)
      objAVDoc = Nothing
    End If
    If Not objPDDoc Is Nothing Then
      objPDDoc.Close()
      objPDDoc = Nothing
    End If
    objPDBook = Nothing
    If Not objApp Is Nothing Then
      objApp.Exit()
      Marshal.ReleaseComObject(objApp)
      objApp = Nothing
    End If
    ' Raises the error again to the caller under this assembly's name, after all Acrobat objects
    ' are closed.
    Err.Raise(Err.Number, Reflection.Assembly.GetExecutingAssembly().GetName().Name, Err.Description)
    Exit Sub
  End Sub

  ''' <summary>
  ''' Same steps as the three-argument overload, but the whole-word option also comes from the
  ''' caller.
  ''' </summary>
  Public Sub CreateBookmarkInPDF(ByVal strPDFFile As String, _
                                 ByVal strBookmarkTitle As String, _
                                 ByVal blnCaseSensitive As Boolean, _
                                 ByVal blnWholeWordsOnly As Boolean)
    'Check file availability
    If File.Exists(strPDFFile) = False Then
      Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPDFFile & " does not exist.")
      Exit Sub
    End If
    On Error GoTo AC
    Dim objApp, objAVDoc, objPDDoc, objPDAVPage As Object
    Dim objPDBook As Object
    Dim lngNPage As Integer
    Dim strTemp As String
    Dim blnSuccess As Boolean
    'Open PDF File
    objApp = CreateObject("AcroExch.App")
    objPDDoc = CreateObject("AcroExch.PDDoc")
    lngNPage = objPDDoc.Open(strPDFFile)
    If Val(AcrobatVersion) > 5 Then
      strTemp = Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
      objAVDoc = objPDDoc.OpenAVDoc(strTemp)
    Else
      objAVDoc = objPDDoc.OpenAVDoc("")
    End If
    blnSuccess = True
    If blnSuccess = True Then
      objPDBook = CreateObject("AcroExch.PDBookmark") 'Create a PDBookmark Object
      objPDDoc.SetFlags(256)
      ' Whole-word matching comes from the caller here; reset stays False.
      If objAVDoc.FindText(strBookmarkTitle, blnCaseSensitive, blnWholeWordsOnly, False) = True Then
        'Insert bookmark
        System.Threading.Thread.Sleep(1000)
        objApp.MenuItemExecute("NewBookmark")
        ' try to establish the ID of a newly created bookmark
        objPDBook.GetByTitle(objPDDoc, "Untitled")
        objPDBook.SetTitle(strBookmarkTitle)
        System.Threading.Thread.Sleep(1000)
        objPDDoc.Save(0, strPDFFile)
      End If
      objAVDoc.Close(True)
      objPDDoc.Close()
      objApp.Exit()
    Else
      objPDDoc = Nothing
      objPDBook = Nothing
      Marshal.ReleaseComObject(objApp)
      'Release Acrobat Object from memory
      objApp = Nothing
      Err.Raise(APP_ERROR, , "Can't open file" & strPDFFile & ".")
    End If
    objAVDoc = Nothing
    'Release objects from memory
    objPDDoc = Nothing
    objPDBook = Nothing
    ' Frees the App wrapper after Exit, in the same order as the first overload.
    Marshal.ReleaseComObject(objApp)
    'Release Acrobat Object from memory
    objApp = Nothing
    Exit Sub
AC:
    On Error Resume Next
    If Not objAVDoc Is Nothing Then
      objAVDoc.Close(True)
      objAVDoc = Nothing
    End If
    If Not objPDDoc Is Nothing Then
      objPDDoc.Close()
      objPDDoc = Nothing
    End If
    objPDBook = Nothing
    If Not objApp Is Nothing Then
      objApp.Exit()
      Marshal.ReleaseComObject(objApp)
      objApp = Nothing
    End If
    ' Raises the error again with the assembly name as source once cleanup has finished.
    Err.Raise(Err.Number, Reflection.Assembly.GetExecutingAssembly().GetName().Name, Err.Description)
    Exit Sub
  End Sub

  ''' <summary>
  ''' Same steps again, with all three FindText options, including reset, taken from the caller.
  ''' </summary>
  Public Sub CreateBookmarkInPDF(ByVal strPDFFile As String, _
                                 ByVal strBookmarkTitle As String, _
                                 ByVal blnCaseSensitive As Boolean, _
                                 ByVal blnWholeWordsOnly As Boolean, _
                                 ByVal blnReset As Boolean)
    'Check file availability
    If File.Exists(strPDFFile) = False Then
      Err.Raise(APP_ERROR, Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPDFFile & " does not exist.")
      Exit Sub
    End If
    On Error GoTo AC
    Dim objApp, objAVDoc, objPDDoc, objPDAVPage As Object
    Dim objPDBook As Object
    Dim lngNPage As Integer
    Dim strTemp As String
    Dim blnSuccess As Boolean
    'Open PDF File
    objApp = CreateObject("AcroExch.App")
    objPDDoc = CreateObject("AcroExch.PDDoc")
    lngNPage = objPDDoc.Open(strPDFFile)
    If Val(AcrobatVersion) > 5 Then
      strTemp = Mid(strPDFFile, InStrRev(strPDFFile, "\") + 1)
      objAVDoc = objPDDoc.OpenAVDoc(strTemp)
    Else
      objAVDoc = objPDDoc.OpenAVDoc("")
    End If
    blnSuccess = True
    If blnSuccess = True Then
      objPDBook = CreateObject("AcroExch.PDBookmark") 'Create a PDBookmark Object
      objPDDoc.SetFlags(256)
      ' Every search option is passed through unchanged, so the caller controls case, whole-word
      ' matching and whether the search is reset.
      If objAVDoc.FindText(strBookmarkTitle, blnCaseSensitive, blnWholeWordsOnly, blnReset) = True Then
        'Insert bookmark
        System.Threading.Thread.Sleep(1000)
        objApp.MenuItemExecute("NewBookmark")
        ' try to establish the ID of a newly created bookmark
        objPDBook.GetByTitle(objPDDoc, "Untitled")
        objPDBook.SetTitle(strBookmarkTitle)
        System.Threading.Thread.Sleep(1000)
        ' Saves over the original file only when the search matched.
        objPDDoc.Save(0, strPDFFile)
      End If
      objAVDoc.Close(True)
      objPDDoc.Close()
      objApp.Exit()
    Else
      objPDDoc = Nothing
      objPDBook = Nothing
      Marshal.ReleaseComObject(objApp)
      'Release Acrobat Object from memory
      objApp = Nothing
      Err.Raise(APP_ERROR, , "Can't open file" & strPDFFile & ".")
    End If
    objAVDoc = Nothing
    'Release objects from memory
    objPDDoc = Nothing
    objPDBook = Nothing
    ' Frees the App wrapper on the normal path after the application has exited.
    Marshal.ReleaseComObject(objApp)
    'Release Acrobat Object from memory
    objApp = Nothing
    Exit Sub
AC:
    On Error Resume Next
    If Not objAVDoc Is Nothing Then
      objAVDoc.Close(True)
      objAVDoc = Nothing
    End If
    If Not objPDDoc Is Nothing Then
      objPDDoc.Close()
      objPDDoc = Nothing
    End If
    objPDBook = Nothing
    If Not objApp Is Nothing Then
      ' Exit runs before the wrapper is freed, because the COM call needs the live reference.
      objApp.Exit()
      Marshal.ReleaseComObject(objApp)
      objApp = Nothing
    End If
    ' Raises the error again to the caller after cleanup, as the other two overloads do.
    Err.Raise(Err.Number, Reflection.Assembly.GetExecutingAssembly().GetName().Name, Err.Description)
    Exit Sub
  End Sub

End Class
