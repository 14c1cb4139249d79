' Drives an installed Acrobat through OLE Automation to open an existing PDF, optionally jump to a
' bookmark and a page, and start reading aloud. The three OpenPDF overloads follow one sequence:
' check that the file exists, create the Acrobat App, open the file through an AVDoc, take the
' active document and its JavaScript object, then navigate. The bookmark step may go through
' ExecuteBookmark, which walks the bookmark tree recursively. The bookmark method and read-aloud
' both depend on the version string returned by AcrobatVersion. The password overload also
' launches the pdfosend.exe helper from the system or application folder before the document is
' opened, and the remaining members expose settings kept in fields of Module1.
#Region " Imports "

Imports ADODB.DataTypeEnum
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Imports ADODB.CommandTypeEnum
Imports ADODB.ExecuteOptionEnum

Imports System.Management
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.IO

#End Region

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Error number raised for this component's own failures, such as a missing PDF or a missing
    ''' helper program; the error handlers re-raise every other error with its original number.
    ''' </summary>

    Private m_blnBookmarkFound As Boolean

#Region " Public Function OpenPDF "

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function:
    '   OpenPDF(strPDFFile as String, lngGoToPage as Long)
    '       -   Open an existing PDF file and goes to a specified page
    ' Parameters:
    '   strPDFFile      =>  Pdf file name with full path
    '   lngGoToPageNo   =>  Page number to jump
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public Sub OpenPDF(ByVal strPDFFile As String, ByVal lngGoToPageNo As Integer)
        Dim objApp              As Object
        Dim objAVDoc            As Object
        Dim objPDDoc            As Object
        Dim objJSO              As Object

        ' The existence check runs before On Error GoTo, so a missing file raises APP_ERROR
        ' straight to the caller without passing through the cleanup handler, and no Acrobat
        ' object is created.
        If Not (File.Exists(strPDFFile)) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName.Name, "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If

        On Error GoTo ErrHandler

        '*** Create a new instance for Acrobat
        objApp = CreateObject("AcroExch.App")
        objPDDoc = CreateObject("AcroExch.PDDoc")
        objAVDoc = CreateObject("AcroExch.AVDoc")

        '*** Open a specified PDF file
        objAVDoc.Open(strPDFFile, "")

        ' The document opened by AVDoc.Open is taken back from the App as its active document, and
        ' its PDDoc replaces the one created above; the JavaScript object comes from this PDDoc.
        objAVDoc = objApp.GetActiveDoc
        objPDDoc = objAVDoc.GetPDDoc

        '*** Show a new instance of Acrobat
        objApp.Show()

        '*** Access the Java Script Object
        objJSO = objPDDoc.GetJSObject

        '*** Go to a specific page
        If lngGoToPageNo > 0 AndAlso lngGoToPageNo <= objJSO.NumPages Then
            ' Page numbers are one-based for the caller and zero-based for the JavaScript object:
            ' a request for page 3 sets PageNum to 2. A value of 0, a negative number or one above
            ' NumPages leaves the document on the page it opened at.
            objJSO.PageNum = lngGoToPageNo - 1
        End If

        '*** Release Acrobat Pdf objects
        objJSO = Nothing : objAVDoc = Nothing : objPDDoc = Nothing
        ' Only the App reference is released explicitly; the document and JavaScript references
        ' are just dropped.
        Marshal.ReleaseComObject(objApp) : objApp = Nothing
        Exit Sub

ErrHandler:
        '*** Release Acrobat Pdf objects
        objJSO = Nothing : objAVDoc = Nothing : objPDDoc = Nothing
        ' objApp may still be Nothing if CreateObject failed, hence the check before releasing it.
        If objApp IsNot Nothing Then Marshal.ReleaseComObject(objApp)
        objApp = Nothing
        ' Re-raises the original error number and description with this assembly's name as source,
        ' so callers see Acrobat failures as errors from this component.
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly().GetName.Name, Err.Description)
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function:
    '   OpenPDF(strPDFFile as String, strBookmark as String, lngGoToPage as Long, _
    '           lngReadType As ReadType)
    '       -   Open an existing PDF file, goes to a specified page,
    '           you can also specify if the document must be readed automaticaly
    '           or not
    ' Parameters:
    '   strPDFFile      =>  Pdf file name with full path
    '   strBookmark     =>  Bookmark for enabling it on document it will appear
    '                       on the position of the bookmark in the document
    '   lngGoToPageNo   =>  Page number to jump
    '   lngReadType     =>  Constant for starting or not the reading of
    '                       the document. Default will be pdReadNone = 0
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public Sub OpenPDF(ByVal strPDFFile As String, ByVal strBookmark As String, ByVal lngGoToPageNo As Integer, ByVal lngReadType As ReadType)

        Dim objApp              As Object
        Dim objAVDoc            As Object
        Dim objPDDoc            As Object
        Dim objJSO              As Object
        Dim objBkM              As Object

        If Not (File.Exists(strPDFFile)) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName.Name, "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If

        On Error GoTo ErrHandler

        '*** Create a new instance for Acrobat
        objApp = CreateObject("AcroExch.App")
        objPDDoc = CreateObject("AcroExch.PDDoc")
        objAVDoc = CreateObject("AcroExch.AVDoc")

        '*** Open a specified PDF file
        objAVDoc.Open(strPDFFile, "")

        objAVDoc = objApp.GetActiveDoc
        objPDDoc = objAVDoc.GetPDDoc

        '*** Show a new instance of Acrobat
        objApp.Show()

        '*** Access the Java Script Object
        objJSO = objPDDoc.GetJSObject

        If Trim(strBookmark) <> "" Then
            ' Val reads the leading number of the version string, so "4" gives 4 and takes the
            ' PDBookmark route, while "5" or "6" goes through ExecuteBookmark with
            ' case-insensitive, whole-name matching: "intro" finds a bookmark named "Intro" but
            ' not "Introduction". A non-numeric version gives 0 and also uses PDBookmark.
            If Val(AcrobatVersion) < 5 Then
                objBkM = CreateObject("AcroExch.PDBookmark")
                objBkM.GetByTitle(objPDDoc, strBookmark)

                ' Perform runs the action of the bookmark looked up by title in the PDDoc, in the
                ' view of this AVDoc.
                objBkM.Perform(objAVDoc)
                objBkM = Nothing
            Else
                'For Acrobat 5.0 and Pdf File Format 1.2, use bookmark name,
                'otherwise, use bookmark title
                ExecuteBookmark(objPDDoc, strBookmark, False, True)
            End If
        End If

        '*** Go to a specific page
        If lngGoToPageNo > 0 AndAlso lngGoToPageNo <= objJSO.NumPages Then
            ' The page jump runs after the bookmark, so a valid page number overrides the position
            ' the bookmark moved to.
            objJSO.PageNum = lngGoToPageNo - 1
        End If

        '*** After all, we need to start the pdf's reading?????
        If Val(AcrobatVersion) > 5 Then
            ' Read-aloud is only attempted when the version is above 5, so version "5" never
            ' reads. Values outside 0 to 2 fall back to pdoReadNone; pdoReadCurrentPage reads the
            ' current page, and any other remaining value reads to the end of the document.
            If (lngReadType < 0) Or (lngReadType > 2) Then lngReadType = ReadType.pdoReadNone
            If lngReadType <> ReadType.pdoReadNone Then
                If lngReadType = ReadType.pdoReadCurrentPage Then
                    '*** Request the reading of the current page
                    objApp.MenuItemExecute("ADBE:ReadAloudStart")
                Else
                    '*** Request reading of the entire document
                    objApp.MenuItemExecute("ADBE:ReadAloudToEnd")
                End If
            End If
        End If

        '*** Release Acrobat Pdf objects
        objJSO = Nothing : objAVDoc = Nothing : objPDDoc = Nothing
        Marshal.ReleaseComObject(objApp) : objApp = Nothing
        Exit Sub

ErrHandler:

        '*** Release Acrobat Pdf objects
        objJSO = Nothing : objAVDoc = Nothing : objPDDoc = Nothing
        If objApp IsNot Nothing Then Marshal.ReleaseComObject(objApp)
        objApp = Nothing
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly().GetName.Name, Err.Description)
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function:
    '   OpenPDF(strPDFFile as String, strBookmark as String, lngGoToPage as Long, _
    '           lngReadType As ReadType, strOpenPassword as String, strOpenWindowCaption as String, _
    '           strPasswordWindowCaption as String)
    '       -   Open an existing PDF file, goes to a specified page,
    '           you can also specify if the document must be readed automaticaly
    '           or not. In case you need to open a pdf file with password you
    '           can call this method with the password to enter, and the caption
    '           of the windows (open and password).
    '           NOTE, for enabling this tool you must install pdfosend.exe
    '           on Windows\System32 folder.
    ' Parameters:
    '   strPDFFile                  =>  Pdf file name with full path
    '   strBookmark                 =>  Bookmark for enabling it on document it will appear
    '                                   on the position of the bookmark in the document
    '   lngGoToPageNo               =>  Page number to jump
    '   lngReadType                 =>  Constant for starting or not the reading of
    '                                   the document. Default will be pdReadNone = 0
    '   strOpenPassword             =>  Password to open the document
    '   strOpenWindowCaption        =>  Caption of windows of open document
    '   strPasswordWindowCaption    =>  Caption of windows of password document
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public Sub OpenPDF(ByVal strPDFFile As String, ByVal strBookmark As String, ByVal lngGoToPageNo As Integer, ByVal lngReadType As ReadType, ByVal strOpenPassword As String, ByVal strOpenWindowCaption As String, ByVal strPasswordWindowCaption As String)
        '*** added for VB.NET
        Dim objApp              As Object
        Dim objAVDoc            As Object
        Dim objPDDoc            As Object
        Dim objJSO              As Object
        Dim objBkM              As Object

        Dim lngPid              As Integer

        If Not (File.Exists(strPDFFile)) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName.Name, "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If

        On Error GoTo ErrHandler

        '*** Create a new instance for Acrobat
        objApp = CreateObject("AcroExch.App")
        ' The AVDoc is created only after the password step, so the helper and the Open menu
        ' command run before this method opens the file itself.
        objPDDoc = CreateObject("AcroExch.PDDoc")

        ' The helper is only used when a non-blank password is given; blank captions default to
        ' "open" and "password".
        If Trim(strOpenPassword) <> "" Then
            If Trim(strOpenWindowCaption) = "" Then strOpenWindowCaption = "open"
            If Trim(strPasswordWindowCaption) = "" Then strPasswordWindowCaption = "password"

            ' Each launch passes a tilde-separated argument string. For C:\a.pdf with default
            ' captions, the two commands are "pdfosend.exe open~open~C:\a.pdf~" and "pdfosend.exe
            ' password~password~" followed by the password and a tilde, both with a hidden window.
            ' Shell returns without waiting, so both helpers are running when the Open menu
            ' command is issued.
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                lngPid = Shell(m_strWinSysDir & "\pdfosend.exe open~" & strOpenWindowCaption & "~" & strPDFFile & "~", AppWinStyle.Hide)
                lngPid = Shell(m_strWinSysDir & "\pdfosend.exe password~" & strPasswordWindowCaption & "~" & strOpenPassword & "~", AppWinStyle.Hide)
                objApp.MenuItemExecute("Open")
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") Then
                lngPid = Shell(m_strAppPath & "\pdfosend.exe open~" & strOpenWindowCaption & "~" & strPDFFile & "~", AppWinStyle.Hide)
                lngPid = Shell(m_strAppPath & "\pdfosend.exe password~" & strPasswordWindowCaption & "~" & strOpenPassword & "~", AppWinStyle.Hide)
                objApp.MenuItemExecute("Open")
            Else
                ' Raised after On Error GoTo, so it goes through the handler, which releases the
                ' App and re-raises the error with this assembly as source.
                Err.Raise(APP_ERROR, Nothing, PDFSEND_MSG)
            End If
        End If

        objAVDoc = CreateObject("AcroExch.AVDoc")

        '*** Open a specified PDF file
        objAVDoc.Open(strPDFFile, "")

        objAVDoc = objApp.GetActiveDoc
        objPDDoc = objAVDoc.GetPDDoc

        '*** Show a new instance of Acrobat
        objApp.Show()

        '*** Access the Java Script Object
        objJSO = objPDDoc.GetJSObject

        ' The bookmark, page and read-aloud steps below behave as in the previous overload,
        ' including the version checks.
        If Trim(strBookmark) <> "" Then
            If Val(AcrobatVersion) < 5 Then
                objBkM = CreateObject("AcroExch.PDBookmark")
                objBkM.GetByTitle(objPDDoc, strBookmark)

                objBkM.Perform(objAVDoc)
                objBkM = Nothing
            Else
                'For Acrobat 5.0 and Pdf File Format 1.2, use bookmark name,
                'otherwise, use bookmark title
                ExecuteBookmark(objPDDoc, strBookmark, False, True)
            End If
        End If

        '*** Go to a specific page
        If lngGoToPageNo > 0 AndAlso lngGoToPageNo <= objJSO.NumPages Then
            objJSO.PageNum = lngGoToPageNo - 1
        End If

        '*** After all, we need to start the pdf's reading?????
        If Val(AcrobatVersion) > 5 Then
            If (lngReadType < 0) Or (lngReadType > 2) Then lngReadType = ReadType.pdoReadNone
            If lngReadType <> ReadType.pdoReadNone Then
                If lngReadType = ReadType.pdoReadCurrentPage Then
                    '*** Request the reading of the current page
                    objApp.MenuItemExecute("ADBE:ReadAloudStart")
                Else
                    '*** Request reading of the entire document
                    objApp.MenuItemExecute("ADBE:ReadAloudToEnd")
                End If
            End If
        End If

        '*** Release Acrobat Pdf objects
        objJSO = Nothing : objAVDoc = Nothing : objPDDoc = Nothing
        Marshal.ReleaseComObject(objApp) : objApp = Nothing
        Exit Sub

ErrHandler:

        '*** Release Acrobat Pdf objects
        objJSO = Nothing : objAVDoc = Nothing : objPDDoc = Nothing
        If objApp IsNot Nothing Then Marshal.ReleaseComObject(objApp)
        objApp = Nothing
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly().GetName.Name, Err.Description)
    End Sub

#End Region

#Region " Public Functions ExecuteBookmark "

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function:
    '   ExecuteBookmark(objDoc as Object, strBookmark as String) as Boolean
    '       -   Executes a bookmark into the file as Acrobat's search does
    ' Parameters:
    '   objDoc      =>  Pdf's document variable from acrobat
    '   strBookmark =>  Bookmark's name. If the acrobat's version is under
    '                   5 use bookmark's name, otherwise use the bookmark's
    '                   title.  You can use no case sensitive, no whole word.
    ' Return Value:
    '   True if the bookmark can be choose and execute it.
    '   False, otherwise.
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public Function ExecuteBookmark(ByVal objDoc As Object, ByVal strBookmark As String) As Boolean
        ' This function will use no case sensitive and no whole word

        Dim objAppBkmRoot       As Object
        Dim objJSO              As Object

        ' With On Error Resume Next, a document without a JavaScript object or bookmark root still
        ' returns normally; ExecuteBookmarks then fails to read Children and the result is False.
        On Error Resume Next

        objJSO = objDoc.GetJSObject
        objAppBkmRoot = objJSO.BookMarkRoot

        ' This overload always matches case-insensitively on part of the name, so "intro" finds
        ' "Chapter 1 Introduction".
        ExecuteBookmark = ExecuteBookmarks(objAppBkmRoot, strBookmark, False, False)
    End Function

    '*** added for VB.NET
    Public Function ExecuteBookmark(ByVal objDoc As Object, ByVal strBookmark As String, ByVal blnCaseSensitive As Boolean, ByVal blnWholeWord As Boolean) As Boolean

        Dim objAppBkmRoot       As Object
        Dim objJSO              As Object

        On Error Resume Next

        objJSO = objDoc.GetJSObject
        objAppBkmRoot = objJSO.BookMarkRoot

        ' Passes the caller's match options through to the recursive search unchanged.
        ExecuteBookmark = ExecuteBookmarks(objAppBkmRoot, strBookmark, blnCaseSensitive, blnWholeWord)

    End Function

    ''' <summary>
    ''' Depth-first search starting at the children of bkm. Each child is tested, then its own
    ''' subtree is searched before its next sibling, and the first match is executed and ends the
    ''' search. For a root with children A (which has child A1) and B, the order is A, A1, B.
    ''' </summary>
    Private Function ExecuteBookmarks(ByRef bkm As Object, _
      ByRef strBookmark As String, ByRef blnCaseSensitive As Boolean, ByRef blnWholeWord As Boolean) As Boolean
        ' This function will be rescan by recursion

        Dim objBkMArray         As Object
        Dim i                   As Short

        On Error Resume Next

        ' A bookmark whose Children cannot be read ends this branch with False; the error is
        ' cleared so it does not remain set for the caller.
        objBkMArray = bkm.Children
        If Err.Number Then
            Err.Clear()
            Exit Function
        End If
        ' The index is a Short, so one level can be walked only up to 32,767 children.
        For i = 0 To UBound(objBkMArray)

            If blnWholeWord Then
                ' Whole-word mode requires the entire name to equal the search text; Binary
                ' compares case exactly, while Text ignores case.
                If StrComp(objBkMArray(i).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) = 0 Then
                    objBkMArray(i).Execute()
                    ExecuteBookmarks = True
                    Exit For
                End If
            Else
                ' InStr returns 0 when the text is absent and its position otherwise, and any
                ' nonzero position counts as a match.
                If InStr(1, objBkMArray(i).Name, strBookmark, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) Then
                    objBkMArray(i).Execute()
                    ExecuteBookmarks = True
                    Exit For
                End If
            End If

            ' Assigning the recursive result also resets the return value to False for a subtree
            ' with no match, so the loop goes on to the next sibling.
            ExecuteBookmarks = ExecuteBookmarks(objBkMArray(i), strBookmark, blnCaseSensitive, blnWholeWord)
            If ExecuteBookmarks Then Exit For

        Next

    End Function

#End Region

#Region " Public Functions AcrobatVersion and IsRegistered "

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function:
    '   AcrobatVersion() as String
    '       -   The acrobat version installed
    ' Parameters:
    '   None
    ' Return Value:
    '   String with the version number of the acrobat installed.
    ' Example:
    '   "5" -> Acrobat 5, "4" -> Acrobat 4, "6" -> Acrobat 6
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public Function AcrobatVersion() As String
        ' Returns the version string kept in Module1; OpenPDF reads it through Val to choose the
        ' bookmark method and to decide whether read-aloud is offered.
        Return Module1.m_strVersion
    End Function

    ''' <summary>
    ''' Exposes the Distiller path stored in Module1; this class provides no setter for it.
    ''' </summary>
    Public ReadOnly Property PostScriptFilePath() As String
        Get
            Return Module1.m_strDistillerPath
        End Get
    End Property

    <System.ComponentModel.Description("Temporary file path.")> _
    Public Property TempFilePath() As String
        Get
            Return Module1.m_strPath
        End Get
        Set(ByVal value As String)
            ' Creates the folder, then accepts the value when MkDir succeeded or the folder already
            ' exists (error 75 on Windows, 57 under Mono); any other error leaves the stored path
            ' unchanged. The stored path always ends in a backslash, so "C:\Temp" is kept as
            ' "C:\Temp\".
            On Error Resume Next
            MkDir(value)
            If Err.Number = 75 Or Err.Number = 0 Or IO.Directory.Exists(value) Then
                If Right(value, 1) <> "\" Then value &= "\"
                Module1.m_strPath = value
            End If
        End Set
    End Property

    Public Function PrinterName() As String
        ' Returns the printer name held in Module1.
        Return Module1.m_strPrinter
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   IsRegistered() as Boolean
    '       -   Pdfmerger object is registered.
    ' Parameters:
    '   None
    ' Return Value:
    '   True,true registered
    '   False,free version
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public Function IsRegistered() As Boolean
        ' Returns False unconditionally.
        Return False
    End Function

#End Region

End Class
