' Converts a Word document to PDF in two stages: Word prints the document to a temporary
' PostScript file, and BuildPDF turns that file into the PDF. Each overload starts its own Word
' instance through COM automation and opens the document, optionally with passwords. It swaps
' Word's active printer for the print run, then restores it before calling BuildPDF. The Finally
' block always closes the document and quits Word, even when a step throws. The G_ overloads skip
' passwords and page ranges and always print through PRINT_DRIVER.
Imports System
Imports System.IO
Imports System.Reflection

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Accepts optional open and write passwords, a page list and a printer name, where a blank or
    ''' whitespace-only string means "not given". BuildPDF is called with an empty third argument
    ''' and False for its last argument.
    ''' </summary>
    Public Sub CreatePDFfromWord(ByVal strPDFFile As String, ByVal strWordDocument As String, ByVal strPassword As String, ByVal strWritePassword As String, _
                                 ByVal strPages As String, ByVal blnApplySecurity As Boolean, ByVal strDistiller As String)

        ' Checked before Word is started, so a missing file never launches a Word process.
        If Not File.Exists(strWordDocument) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly().GetName().Name, "File " & strWordDocument & " does not exist.")
            Exit Sub
        End If

        Dim oWordDoc As Object = Nothing
        Dim oWordApp As Object = Nothing
        Dim strPSFile As String, strOrigPrinter As String

        Try
            oWordApp = CreateObject("Word.Application")
            oWordDoc = oWordApp.Documents.Open(strWordDocument, PasswordDocument:=strPassword, WritePasswordDocument:=strWritePassword)
            ' Set after Open, so this setting does not affect Open itself. Alerts are suppressed
            ' only during the printer change and the printout.
            oWordApp.DisplayAlerts = 0
            ' The user's printer is saved here so it can be put back after the printout.
            strOrigPrinter = oWordApp.ActivePrinter
            If Len(Trim(strDistiller)) <> 0 Then
                oWordApp.ActivePrinter = strDistiller
            Else
                oWordApp.ActivePrinter = PrinterName()
            End If
            ' The path is built from the temp folder and a unique name plus ".ps". Any file
            ' already at that path is deleted so the new printout never lands on an old file.
            strPSFile = TempFilePath
            strPSFile = strPSFile & UniqueFileName() & ".ps"
            If File.Exists(strPSFile) Then Kill(strPSFile)

            ' Len of a trimmed string is converted to Boolean, so "1-3,5" prints that page list,
            ' while "" or "   " gives 0 (False) and prints the whole document. Range 4 tells Word
            ' to use the Pages argument.
            If Len(Trim(strPages)) Then
                ' Background:=False makes PrintOut return only after Word has finished the print
                ' job, not while it is still printing in the background.
                oWordDoc.PrintOut(Outputfilename:=strPSFile, Range:=4, Pages:=strPages, Background:=False)
            Else
                oWordDoc.PrintOut(Outputfilename:=strPSFile, Background:=False)
            End If

            ' Runs between PrintOut and BuildPDF, so BuildPDF never starts before this wait
            ' returns.
            WaitForFileCreation(strPSFile)

            ' Restored before BuildPDF, so the user's printer comes back even if the PDF build
            ' then fails.
            oWordApp.ActivePrinter = strOrigPrinter
            oWordApp.DisplayAlerts = -1
            BuildPDF(strPSFile, strPDFFile, "", blnApplySecurity, False, False)
        Catch ex As Exception
            ' The original exception becomes the inner exception, and its full ToString text,
            ' including the stack trace, becomes the new message.
            Throw New Exception(ex.ToString, ex)
        Finally
            If oWordDoc IsNot Nothing Then
                ' False closes the document without saving, so printing never writes changes back
                ' to the source file. The document is closed and released before Word quits.
                oWordDoc.Close(False)
                Marshal.ReleaseComObject(oWordDoc)
                oWordDoc = Nothing
            End If
            If oWordApp IsNot Nothing Then
                ' Quitting the instance started by CreateObject stops a Word process from staying
                ' behind after each conversion.
                oWordApp.Quit()
                Marshal.ReleaseComObject(oWordApp)
                oWordApp = Nothing
            End If
        End Try

        Exit Sub
    End Sub

    ''' <summary>
    ''' Same steps as the seven-argument overload, but it passes strJobOptionsFile as BuildPDF's
    ''' third argument and blnSpoolJobs as its last argument.
    ''' </summary>
    Public Sub CreatePDFfromWord(ByVal strPDFFile As String, ByVal strWordDocument As String, ByVal strPassword As String, ByVal strWritePassword As String, _
                                 ByVal strPages As String, ByVal blnApplySecurity As Boolean, ByVal strDistiller As String, _
                                 ByVal blnSpoolJobs As Boolean, ByVal strJobOptionsFile As String)
        If Not File.Exists(strWordDocument) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly().GetName().Name, "File " & strWordDocument & " does not exist.")
            Exit Sub
        End If

        Dim oWordDoc As Object = Nothing
        Dim oWordApp As Object = Nothing
        Dim strPSFile As String, strOrigPrinter As String
        Try
            oWordApp = CreateObject("Word.Application")
            oWordDoc = oWordApp.Documents.Open(strWordDocument, PasswordDocument:=strPassword, WritePasswordDocument:=strWritePassword)
            oWordApp.DisplayAlerts = 0
            strOrigPrinter = oWordApp.ActivePrinter
            If Len(Trim(strDistiller)) <> 0 Then
                oWordApp.ActivePrinter = strDistiller
            Else
                oWordApp.ActivePrinter = PrinterName()
            End If
            strPSFile = TempFilePath
            strPSFile = strPSFile & UniqueFileName() & ".ps"
            If File.Exists(strPSFile) Then Kill(strPSFile)

            If Len(Trim(strPages)) Then
                oWordDoc.PrintOut(Outputfilename:=strPSFile, Range:=4, Pages:=strPages, Background:=False)
            Else
                oWordDoc.PrintOut(Outputfilename:=strPSFile, Background:=False)
            End If

            WaitForFileCreation(strPSFile)

            oWordApp.ActivePrinter = strOrigPrinter
            oWordApp.DisplayAlerts = -1

            BuildPDF(strPSFile, strPDFFile, strJobOptionsFile, blnApplySecurity, False, blnSpoolJobs)
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            If oWordDoc IsNot Nothing Then
                oWordDoc.Close(False)
                Marshal.ReleaseComObject(oWordDoc)
                oWordDoc = Nothing
            End If
            If oWordApp IsNot Nothing Then
                oWordApp.Quit()
                Marshal.ReleaseComObject(oWordApp)
                oWordApp = Nothing
            End If
        End Try

        Exit Sub
    End Sub

    ''' <summary>
    ''' Simplest form: no passwords, the whole document, the fixed PRINT_DRIVER printer, and False
    ''' for every BuildPDF flag.
    ''' </summary>
    Public Sub G_CreatePDFfromWord(ByVal strPDFFile As String, ByVal strWordDocument As String)

        If Not File.Exists(strWordDocument) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly().GetName().Name, "File " & strWordDocument & " does not exist.")
            Exit Sub
        End If

        Dim oWordDoc As Object = Nothing
        Dim oWordApp As Object = Nothing
        Dim strPSFile As String, strOrigPrinter As String

        Try
            oWordApp = CreateObject("Word.Application")
            oWordDoc = oWordApp.Documents.Open(strWordDocument)
            oWordApp.DisplayAlerts = 0
            strOrigPrinter = oWordApp.ActivePrinter
            oWordApp.ActivePrinter = PRINT_DRIVER

            strPSFile = TempFilePath
            strPSFile = strPSFile & UniqueFileName() & ".ps"
            If File.Exists(strPSFile) Then Kill(strPSFile)

            oWordDoc.PrintOut(Outputfilename:=strPSFile, Background:=False)

            WaitForFileCreation(strPSFile)

            oWordApp.ActivePrinter = strOrigPrinter
            oWordApp.DisplayAlerts = -1
            BuildPDF(strPSFile, strPDFFile, "", False, False, False)
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            If oWordDoc IsNot Nothing Then
                oWordDoc.Close(False)
                Marshal.ReleaseComObject(oWordDoc)
                oWordDoc = Nothing
            End If
            If oWordApp IsNot Nothing Then
                oWordApp.Quit()
                Marshal.ReleaseComObject(oWordApp)
                oWordApp = Nothing
            End If
        End Try

        Exit Sub
    End Sub

    ''' <summary>
    ''' Same as the two-argument overload, except that blnApplySecurity is passed through to
    ''' BuildPDF.
    ''' </summary>
    Public Sub G_CreatePDFfromWord(ByVal strPDFFile As String, ByVal strWordDocument As String, ByVal blnApplySecurity As Boolean)

        If Not File.Exists(strWordDocument) Then
            Err.Raise(APP_ERROR, Assembly.GetExecutingAssembly().GetName().Name, "File " & strWordDocument & " does not exist.")
            Exit Sub
        End If

        Dim oWordDoc As Object = Nothing
        Dim oWordApp As Object = Nothing
        Dim strPSFile As String, strOrigPrinter As String

        Try
            oWordApp = CreateObject("Word.Application")
            oWordDoc = oWordApp.Documents.Open(strWordDocument)
            oWordApp.DisplayAlerts = 0
            strOrigPrinter = oWordApp.ActivePrinter
            oWordApp.ActivePrinter = PRINT_DRIVER

            strPSFile = TempFilePath
            strPSFile = strPSFile & UniqueFileName() & ".ps"
            If File.Exists(strPSFile) Then Kill(strPSFile)

            oWordDoc.PrintOut(Outputfilename:=strPSFile, Background:=False)

            WaitForFileCreation(strPSFile)

            oWordApp.ActivePrinter = strOrigPrinter
            oWordApp.DisplayAlerts = -1
            BuildPDF(strPSFile, strPDFFile, "", blnApplySecurity, False, False)
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            If oWordDoc IsNot Nothing Then
                oWordDoc.Close(False)
                Marshal.ReleaseComObject(oWordDoc)
                oWordDoc = Nothing
            End If
            If oWordApp IsNot Nothing Then
                oWordApp.Quit()
                Marshal.ReleaseComObject(oWordApp)
                oWordApp = Nothing
            End If
        End Try

        Exit Sub
    End Sub
End Class
