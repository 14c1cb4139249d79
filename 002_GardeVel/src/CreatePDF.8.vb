' Drives Adobe Acrobat through late-bound COM objects (AcroExch.App, AVDoc, PDDoc) to print or
' display PDF files. PrintPDFinDir gathers the files matching a pattern into a table of name, size
' and date, optionally sorts it, and prints each whole file. PrintPDF prints one file by page
' range, using the pdfosend.exe helper when an open password is given. The two OpenPDF overloads
' show a file in Acrobat, and the second can also jump to a bookmark. Every method traps errors
' with On Error GoTo, drops its Acrobat objects in the handler and re-raises the error with the
' assembly name as source.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Drawing.Printing

Partial Public NotInheritable Class CreatePDF

    Public Sub PrintPDFinDir(ByVal strDirectory As String, Optional ByVal strFiles As String = "*.pdf", Optional ByVal strPrinter As String = "", Optional ByVal blnSilent As Boolean = False, Optional ByVal lngSortType As SortType = SortType.pdoSortNone, Optional ByVal lngSortOrder As SortOrderType = SortOrderType.pdoSortOrderAscending)
        Dim AcroAVDoc As Object, AcroPDDoc As Object
        Dim lngJSObj As Object
        Dim strOldPrinter As String
        Dim strFileName As String
        Dim strFilePath As String
        Dim udtPDFfiles(,) As Object
        Dim iNoOfFiles As Short
        Dim iFirstPage As Short
        Dim iLastPage As Short
        Dim iSortType As Short

        Dim objPD As New Printing.PrintDocument

        On Error GoTo ErrorHandler
        strFilePath = strDirectory
        ' Guarantees a separator so both the Dir pattern and the FileLen and FileDateTime paths
        ' join correctly, e.g. "C:\Docs" becomes "C:\Docs\".
        If Right(strFilePath, 1) <> "\" Then
            strFilePath = strFilePath & "\"
        End If
        strFileName = Dir(strFilePath & strFiles)
        ' When no file matches, the method returns without changing the printer or starting
        ' Acrobat.
        If strFileName <> "" Then
            '   change printer
            If Trim(strPrinter) <> "" Then
                ' A new PrintDocument reports the current default printer, so its name is kept for
                ' restoring later.
                strOldPrinter = objPD.PrinterSettings.PrinterName
                Call SetDefPrinter(strPrinter)
            End If
            ' The first match was already consumed by Dir above, so this counts only the rest: 3
            ' files give 2, and ReDim(2, 2) then yields rows 0 to 2, one per file.
            Do
                strFileName = Dir()
                If strFileName = "" Then Exit Do
                iNoOfFiles = iNoOfFiles + 1
            Loop
            ReDim udtPDFfiles(iNoOfFiles, 2)
            iNoOfFiles = 0
            ' Dir must be restarted with the pattern because the counting loop exhausted its
            ' enumeration.
            strFileName = Dir(strFilePath & strFiles)
            If strFileName <> "" Then
                ' Column 0 holds the lowercased name, column 1 the size in bytes, column 2 the
                ' last-modified time.
                udtPDFfiles(iNoOfFiles, 0) = LCase(strFileName)
                udtPDFfiles(iNoOfFiles, 1) = FileLen(strFilePath & strFileName)
                udtPDFfiles(iNoOfFiles, 2) = FileDateTime(strFilePath & strFileName)
                iNoOfFiles = iNoOfFiles + 1
            End If
            Do
                strFileName = Dir()
                If strFileName = "" Then Exit Do
                udtPDFfiles(iNoOfFiles, 0) = LCase(strFileName)
                udtPDFfiles(iNoOfFiles, 1) = FileLen(strFilePath & strFileName)
                udtPDFfiles(iNoOfFiles, 2) = FileDateTime(strFilePath & strFileName)
                iNoOfFiles = iNoOfFiles + 1
            Loop
            iSortType = lngSortType
            ' Out-of-range sort values fall back to 0, which leaves the files in Dir order.
            If iSortType < 0 Or iSortType > 3 Then
                iSortType = 0
            End If
            If iSortType <> 0 Then
                ' The sort type minus one picks the column, so 1 sorts by name, 2 by size and 3 by
                ' date; any order other than ascending is passed as "dec".
                iNoOfFiles = SortTwoDArray(udtPDFfiles, iSortType - 1, IIf(lngSortOrder = SortOrderType.pdoSortOrderAscending, "asc", "dec"))
            End If
            ' One AVDoc is reused for every file; each is closed without saving after printing.
            AcroAVDoc = CreateObject("AcroExch.AVDoc")
            AcroPDDoc = CreateObject("AcroExch.PDDoc")
            For iNoOfFiles = 0 To UBound(udtPDFfiles, 1)
                AcroAVDoc.Open(strFilePath & udtPDFfiles(iNoOfFiles, 0), "")
                AcroPDDoc = AcroAVDoc.GetPDDoc()
                iLastPage = AcroPDDoc.GetNumPages() - 1
                If blnSilent Then
                    ' Acrobat page indices are zero-based, so 0 to GetNumPages()-1 prints the
                    ' whole file; the other arguments ask for PostScript level 2, binary data
                    ' allowed, no shrink to fit.
                    AcroAVDoc.PrintPagesSilent(0, iLastPage, 2, True, False)
                Else
                    AcroAVDoc.PrintPages(0, iLastPage, 2, True, False)
                End If
                AcroAVDoc.Close(True)
            Next
            AcroAVDoc = Nothing
            AcroPDDoc = Nothing
            If Trim(strPrinter) <> "" Then
                '   restore printer
                Call SetDefPrinter(strOldPrinter)
            End If
        End If
        Exit Sub
ErrorHandler:
        ' Restores the printer before rethrowing, so a failure mid-batch does not leave the
        ' temporary printer in place.
        If Trim(strPrinter) <> "" And strOldPrinter <> "" Then
            '   restore printer
            Call SetDefPrinter(strOldPrinter)
        End If
        If Not (AcroAVDoc Is Nothing) Then
            AcroAVDoc.Close(True)
            AcroAVDoc = Nothing
        End If
        If Not (AcroPDDoc Is Nothing) Then
            AcroPDDoc = Nothing
        End If
        Err.Raise(Err.Number, Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Sub

    Public Sub PrintPDF(ByVal strPDFFile As String, Optional ByVal strPrinter As String = "", Optional ByVal blnSilent As Boolean = False, Optional ByVal lngFirstPageNo As Integer = 0, Optional ByVal lngLastPageNo As Integer = 0, Optional ByVal strOpenPassword As String = "", Optional ByVal strOpenWindowCaption As String = "open", Optional ByVal strPasswordWindowCaption As String = "password")
        Dim AcroApp As Object
        Dim AcroAVDoc As Object
        Dim AcroPDDoc As Object
        Dim lngJSObj As Object
        Dim strOldPrinter As String
        Dim lngTaskID As Integer
        Dim iLastPage As Integer
        Dim iFirstPage As Integer

        ' Raised before On Error is set, so a missing file goes straight to the caller without
        ' entering the handler.
        If Not System.IO.File.Exists(strPDFFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If
        On Error GoTo ErrorHandler

        AcroApp = CreateObject("AcroExch.App")
        AcroAVDoc = CreateObject("AcroExch.AVDoc")
        AcroPDDoc = CreateObject("AcroExch.PDDoc")

        ' With a password, the file is not opened through AVDoc.Open; instead two pdfosend.exe
        ' processes get tilde-separated arguments (action, window caption, then file path or
        ' password), and Acrobat's Open menu command runs afterwards.
        If Trim(strOpenPassword) <> "" Then
            ' The copy in m_strWinSysDir wins over the one in m_strAppPath; if neither exists
            ' PDFSEND_MSG is raised.
            If System.IO.File.Exists(m_strWinSysDir & "\pdfosend.exe") Then
                lngTaskID = Shell(m_strWinSysDir & "\pdfosend.exe open~" & strOpenWindowCaption & "~" & strPDFFile & "~")
                lngTaskID = Shell(m_strWinSysDir & "\pdfosend.exe password~" & strPasswordWindowCaption & "~" & strOpenPassword & "~")
            ElseIf System.IO.File.Exists(m_strAppPath & "\pdfosend.exe") Then
                lngTaskID = Shell(m_strAppPath & "\pdfosend.exe open~" & strOpenWindowCaption & "~" & strPDFFile & "~")
                lngTaskID = Shell(m_strAppPath & "\pdfosend.exe password~" & strPasswordWindowCaption & "~" & strOpenPassword & "~")
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If
            AcroApp.MenuItemExecute("Open")
            ' The document opened by the menu command is taken from the application as its active
            ' document.
            AcroAVDoc = AcroApp.GetActiveDoc()
        Else
            AcroAVDoc.Open(strPDFFile, "")
        End If
        AcroPDDoc = AcroAVDoc.GetPDDoc()
        Dim objPD As New Printing.PrintDocument
        '   change printer
        If Trim(strPrinter) <> "" Then
            strOldPrinter = objPD.PrinterSettings.PrinterName
            Call SetDefPrinter(strPrinter)
        End If
        ' Page arguments are one-based and 0 means unset: first 2 and last 5 become indices 1 to
        ' 4; both 0 on a 10-page file give 0 to 9.
        If lngLastPageNo > 0 Then
            iLastPage = lngLastPageNo - 1
        Else
            iLastPage = AcroPDDoc.GetNumPages() - 1
        End If
        If lngFirstPageNo > 0 Then
            iFirstPage = lngFirstPageNo - 1
        Else
            iFirstPage = 0
        End If
        If blnSilent Then
            AcroAVDoc.PrintPagesSilent(iFirstPage, iLastPage, 2, True, False)
        Else
            AcroAVDoc.PrintPages(iFirstPage, iLastPage, 2, True, False)
        End If
        If Trim(strPrinter) <> "" Then
            '   restore printer
            Call SetDefPrinter(strOldPrinter)
        End If
        AcroAVDoc.Close(True)
        ' Acrobat is told to exit and its COM reference released, unlike OpenPDF, which leaves the
        ' viewer running.
        AcroApp.Exit()
        AcroAVDoc = Nothing
        AcroPDDoc = Nothing
        Marshal.ReleaseComObject(AcroApp)
        AcroApp = Nothing
        Exit Sub
ErrorHandler:
        If Trim(strPrinter) <> "" And strOldPrinter <> "" Then
            '   restore printer
            Call SetDefPrinter(strOldPrinter)
        End If
        If Not (AcroAVDoc Is Nothing) Then
            AcroAVDoc.Close(True)
            AcroAVDoc = Nothing
        End If
        If Not (AcroPDDoc Is Nothing) Then
            AcroPDDoc = Nothing
        End If
        ' Exits Acrobat only if it was created, since the error may come from CreateObject itself.
        If Not (AcroApp Is Nothing) Then
            AcroApp.Exit()
            Marshal.ReleaseComObject(AcroApp)
            AcroApp = Nothing
        End If
        Err.Raise(Err.Number, Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Sub

    Public Sub OpenPDF(ByVal strPDFFile As String)
        Dim AcroApp As Object
        Dim AcroAVDoc As Object
        Dim AcroPDDoc As Object
        Dim lngJSObj As Object

        If Not System.IO.File.Exists(strPDFFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If
        On Error GoTo ErrorHandler
        AcroApp = CreateObject("AcroExch.App")
        AcroPDDoc = CreateObject("AcroExch.PDDoc")
        AcroAVDoc = CreateObject("AcroExch.AVDoc")
        AcroAVDoc.Open(strPDFFile, "")
        ' The document is re-read from the application as its active document after opening.
        AcroAVDoc = AcroApp.GetActiveDoc()
        AcroPDDoc = AcroAVDoc.GetPDDoc()
        ' The application object is released without calling Exit, so Acrobat stays visible with
        ' the file open for the user.
        AcroApp.Show()
        lngJSObj = AcroPDDoc.GetJSObject()
        lngJSObj = Nothing
        AcroAVDoc = Nothing
        AcroPDDoc = Nothing
        Marshal.ReleaseComObject(AcroApp)
        AcroApp = Nothing
        Exit Sub
ErrorHandler:
        lngJSObj = Nothing
        AcroAVDoc = Nothing
        AcroPDDoc = Nothing
        If Not (AcroApp Is Nothing) Then
            Marshal.ReleaseComObject(AcroApp)
        End If
        AcroApp = Nothing
        Err.Raise(Err.Number, Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Sub

    Public Sub OpenPDF(ByVal strPDFFile As String, ByVal strBookmark As String)
        Dim AcroApp As Object
        Dim AcroAVDoc As Object
        Dim AcroPDDoc As Object
        Dim lngJSObj As Object
        Dim AcroBm As Object

        If Not System.IO.File.Exists(strPDFFile) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly.GetName.Name, "File " & strPDFFile & " does not exist.")
            Exit Sub
        End If
        On Error GoTo ErrorHandler
        AcroApp = CreateObject("AcroExch.App")
        AcroPDDoc = CreateObject("AcroExch.PDDoc")
        AcroAVDoc = CreateObject("AcroExch.AVDoc")

        AcroAVDoc.Open(strPDFFile, "")
        AcroAVDoc = AcroApp.GetActiveDoc()
        AcroPDDoc = AcroAVDoc.GetPDDoc()
        AcroApp.Show()
        lngJSObj = AcroPDDoc.GetJSObject()
        ' A blank or whitespace-only bookmark skips navigation and just shows the file.
        If Trim(strBookmark) <> "" Then
            ' Val reads the leading number of the version text, so "4.05" gives 4.05 and takes the
            ' PDBookmark path; 5 and above use ExecuteBookmark.
            If Val(AcrobatVersion()) < 5 Then
                AcroBm = CreateObject("AcroExch.PDBookmark")
                ' GetByTitle looks the bookmark up by its title in this PDDoc, and Perform then
                ' runs its action in the open view.
                AcroBm.GetByTitle(AcroPDDoc, strBookmark)
                AcroBm.Perform(AcroAVDoc)
                AcroBm = Nothing
            Else
                Call ExecuteBookmark(AcroPDDoc, strBookmark, False, True)
            End If
        End If
        lngJSObj = Nothing
        AcroAVDoc = Nothing
        AcroPDDoc = Nothing
        Marshal.ReleaseComObject(AcroApp)
        AcroApp = Nothing
        Exit Sub
ErrorHandler:
        lngJSObj = Nothing
        AcroAVDoc = Nothing
        AcroPDDoc = Nothing
        If Not (AcroApp Is Nothing) Then
            Marshal.ReleaseComObject(AcroApp)
        End If
        AcroApp = Nothing
        Err.Raise(Err.Number, Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Sub

End Class
