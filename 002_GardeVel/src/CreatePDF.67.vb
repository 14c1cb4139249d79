' Turns a Word document into a PostScript file by starting a separate Word instance through COM
' automation, opening the document and printing it to a file through a chosen printer. Each
' overload follows the same order: check that the source exists, open it (with passwords where
' given), save Word's current printer, switch printer, delete any old output, print in the
' foreground, call WaitForFileCreation, then put back the printer and alerts. The CreatePSfromWord
' overloads take the printer from PrinterName() or from the caller. The G_CreatePSfromWord
' overloads use the fixed PRINT_DRIVER name unless a printer is passed. In every overload the
' Finally block closes the document and quits Word.
#Region " Imports "

Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Security.Cryptography
Imports System.Management
Imports System.Runtime.InteropServices

#End Region

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Error number passed to Err.Raise by every overload when the input document is missing.
    ''' </summary>

    ''' <summary>
    ''' Prints the whole document to the printer returned by PrinterName(), passing both passwords
    ''' unchanged to Word's Documents.Open.
    ''' </summary>
    Public Sub CreatePSfromWord(ByVal strPSFile As String, ByVal strWordDocument As String, _
                ByVal strPassword As String, ByVal strWritePassword As String)

        '*************************************************************************************************************
        'DESCRIPTION:           Creates a PostScript file from a Word document.                      
        'PARAMETERS:            strPSFile - path and name of file to be generated
        '                       strWordDocument - name of the Word document to convert
        '                       strPassword - Password for opening the Word document
        '                       strWritePassword - Passevord for making changes to the Word document
        'RETURNS:               nothing
        'MODIFICATION HISTORY:  Created 22 JAN 2007
        '*************************************************************************************************************

        If File.Exists(strWordDocument) = False Then
            ' Err.Raise throws straight away with the assembly name as the error source, so Word
            ' is never started for a missing file.
            Err.Raise(APP_ERROR, _
                        System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "File " & strWordDocument & " does not exist.", Nothing, Nothing)
            Exit Sub
        End If

        ' Declared outside the Try so the Finally block can tell from Nothing how far setup got;
        ' if Open throws, only the application has to be quit.
        Dim objWordtDoc As Object = Nothing
        Dim objWordApp As Object = Nothing
        Try
            ' Late binding: the members called on these Object variables are looked up at run
            ' time, so a misspelt member only fails when that line runs.
            objWordApp = CreateObject("Word.Application")
            ' The named arguments map onto Word's own Open parameters; if Open throws, objWordtDoc
            ' stays Nothing and Finally skips closing it.
            objWordtDoc = objWordApp.Documents.Open(strWordDocument, PasswordDocument:=strPassword, WritePasswordDocument:=strWritePassword)
            ' 0 turns off Word's alert dialogs so that an unattended print is not held up by a
            ' prompt; the -1 set after printing turns them back on.
            objWordApp.DisplayAlerts = 0
            ' Records Word's current printer so that it can be restored once this job has printed.
            Dim strDefaultPrinter As String = objWordApp.ActivePrinter
            objWordApp.ActivePrinter = PrinterName()
            ' Removing earlier output means that whatever is at strPSFile afterwards can only have
            ' come from this print.
            If File.Exists(strPSFile) = True Then Kill(strPSFile)
            ' OutputFileName sends the printer output to that file instead of a device, and
            ' Background False makes PrintOut return only after Word has processed the job.
            objWordtDoc.PrintOut(Outputfilename:=strPSFile, Background:=False)
            Call WaitForFileCreation(strPSFile)
            ' Puts back the printer recorded before the switch.
            objWordApp.ActivePrinter = strDefaultPrinter
            objWordApp.DisplayAlerts = -1
        Catch ex As Exception
            ' The new exception's message holds the full text of the original, stack trace
            ' included, and the original stays reachable as InnerException.
            Throw New Exception(ex.ToString, ex)
        Finally
            ' Close(False) discards any changes so Word does not ask to save, and ReleaseComObject
            ' then drops the .NET reference to the COM document.
            If objWordtDoc IsNot Nothing Then
                objWordtDoc.Close(False)
                Marshal.ReleaseComObject(objWordtDoc)
                objWordtDoc = Nothing
            End If
            ' Runs after the document is closed, so Quit ends the Word instance created above with
            ' nothing left open in it.
            If objWordApp IsNot Nothing Then
                objWordApp.Quit()
                Marshal.ReleaseComObject(objWordApp)
                objWordApp = Nothing
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Adds a page range and a printer choice: a blank strDistiller falls back to PrinterName(),
    ''' and a blank strPages prints the whole document.
    ''' </summary>
    Public Sub CreatePSfromWord(ByVal strPSFile As String, ByVal strWordDocument As String, _
                ByVal strPassword As String, ByVal strWritePassword As String, _
                ByVal strPages As String, ByVal strDistiller As String)

        '*************************************************************************************************************
        'DESCRIPTION:           Creates a PostScript file from a Word document.                      
        'PARAMETERS:            strPSFile - path and name of file to be generated
        '                       strWordDocument - name of the Word document to convert
        '                       strPassword - Password for opening the Word document
        '                       strWritePassword - Passevord for making changes to the Word document
        'RETURNS:               nothing
        'MODIFICATION HISTORY:  Created 22 JAN 2007
        '*************************************************************************************************************

        If File.Exists(strWordDocument) = False Then
            Err.Raise(APP_ERROR, _
                        System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "File " & strWordDocument & " does not exist.", Nothing, Nothing)
            Exit Sub
        End If

        Dim objWordtDoc As Object = Nothing
        Dim objWordApp As Object = Nothing
        Try
            objWordApp = CreateObject("Word.Application")
            objWordtDoc = objWordApp.Documents.Open(strWordDocument, PasswordDocument:=strPassword, WritePasswordDocument:=strWritePassword)
            objWordApp.DisplayAlerts = 0
            Dim strDefaultPrinter As String = objWordApp.ActivePrinter
            ' VB's Trim returns an empty string for Nothing, so Nothing, "" and whitespace-only
            ' names all choose PrinterName().
            If Len(Trim(strDistiller)) <> 0 Then
                objWordApp.ActivePrinter = strDistiller
            Else
                objWordApp.ActivePrinter = PrinterName()
            End If
            If File.Exists(strPSFile) = True Then Kill(strPSFile)
            ' Example: strPages "1-3,5" prints pages one to three and page five, while "" or "   "
            ' takes the Else branch and prints every page.
            If Len(Trim(strPages)) <> 0 Then
                ' Range 4 is Word's setting for printing only the pages listed in Pages.
                objWordtDoc.PrintOut(Outputfilename:=strPSFile, Range:=4, Pages:=strPages, Background:=False)
            Else
                objWordtDoc.PrintOut(Outputfilename:=strPSFile, Background:=False)
            End If
            Call WaitForFileCreation(strPSFile)
            objWordApp.ActivePrinter = strDefaultPrinter
            objWordApp.DisplayAlerts = -1
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            If objWordtDoc IsNot Nothing Then
                objWordtDoc.Close(False)
                Marshal.ReleaseComObject(objWordtDoc)
                objWordtDoc = Nothing
            End If
            If objWordApp IsNot Nothing Then
                objWordApp.Quit()
                Marshal.ReleaseComObject(objWordApp)
                objWordApp = Nothing
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Simplest form: no passwords, the whole document, and always the fixed PRINT_DRIVER printer.
    ''' </summary>
    Public Sub G_CreatePSfromWord(ByVal strPSFile As String, ByVal strWordDocument As String)

        '*************************************************************************************************************
        'DESCRIPTION:           Creates a PostScript file from a Word document.                      
        'PARAMETERS:            strPSFile - path and name of file to be generated
        '                       strWordDocument - name of the Word document to convert
        'RETURNS:               nothing
        'MODIFICATION HISTORY:  Created 22 JAN 2007
        '*************************************************************************************************************

        If File.Exists(strWordDocument) = False Then
            Err.Raise(APP_ERROR, _
                        System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "File " & strWordDocument & " does not exist.", Nothing, Nothing)
            Exit Sub
        End If

        Dim objWordtDoc As Object = Nothing
        Dim objWordApp As Object = Nothing
        Try
            objWordApp = CreateObject("Word.Application")
            ' No password arguments are passed here; the overloads below take them.
            objWordtDoc = objWordApp.Documents.Open(strWordDocument)
            objWordApp.DisplayAlerts = 0
            Dim strDefaultPrinter As String = objWordApp.ActivePrinter
            ' Unlike the CreatePSfromWord overloads, this uses the constant and not PrinterName().
            objWordApp.ActivePrinter = PRINT_DRIVER
            If File.Exists(strPSFile) = True Then Kill(strPSFile)
            objWordtDoc.PrintOut(Outputfilename:=strPSFile, Background:=False)
            Call WaitForFileCreation(strPSFile)
            objWordApp.ActivePrinter = strDefaultPrinter
            objWordApp.DisplayAlerts = -1
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            If objWordtDoc IsNot Nothing Then
                objWordtDoc.Close(False)
                Marshal.ReleaseComObject(objWordtDoc)
                objWordtDoc = Nothing
            End If
            If objWordApp IsNot Nothing Then
                objWordApp.Quit()
                Marshal.ReleaseComObject(objWordApp)
                objWordApp = Nothing
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Same steps as the two-argument G_ overload, with the open and modify passwords forwarded to
    ''' Word.
    ''' </summary>
    Public Sub G_CreatePSfromWord(ByVal strPSFile As String, ByVal strWordDocument As String, _
                ByVal strPassword As String, ByVal strWritePassword As String)

        '*************************************************************************************************************
        'DESCRIPTION:           Creates a PostScript file from a Word document.                      
        'PARAMETERS:            strPSFile - path and name of file to be generated
        '                       strWordDocument - name of the Word document to convert
        '                       strPassword - Password for opening the Word document
        '                       strWritePassword - Passevord for making changes to the Word document
        'RETURNS:               nothing
        'MODIFICATION HISTORY:  Created 22 JAN 2007
        '*************************************************************************************************************

        If File.Exists(strWordDocument) = False Then
            Err.Raise(APP_ERROR, _
                        System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "File " & strWordDocument & " does not exist.", Nothing, Nothing)
            Exit Sub
        End If

        Dim objWordtDoc As Object = Nothing
        Dim objWordApp As Object = Nothing
        Try
            objWordApp = CreateObject("Word.Application")
            objWordtDoc = objWordApp.Documents.Open(strWordDocument, PasswordDocument:=strPassword, WritePasswordDocument:=strWritePassword)
            objWordApp.DisplayAlerts = 0
            Dim strDefaultPrinter As String = objWordApp.ActivePrinter
            objWordApp.ActivePrinter = PRINT_DRIVER
            If File.Exists(strPSFile) = True Then Kill(strPSFile)
            objWordtDoc.PrintOut(Outputfilename:=strPSFile, Background:=False)
            Call WaitForFileCreation(strPSFile)
            objWordApp.ActivePrinter = strDefaultPrinter
            objWordApp.DisplayAlerts = -1
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            If objWordtDoc IsNot Nothing Then
                objWordtDoc.Close(False)
                Marshal.ReleaseComObject(objWordtDoc)
                objWordtDoc = Nothing
            End If
            If objWordApp IsNot Nothing Then
                objWordApp.Quit()
                Marshal.ReleaseComObject(objWordApp)
                objWordApp = Nothing
            End If
        End Try

    End Sub


    ''' <summary>
    ''' The most general G_ overload: a non-blank strPrinter replaces PRINT_DRIVER, and a non-blank
    ''' strPages limits which pages are printed.
    ''' </summary>
    Public Sub G_CreatePSfromWord(ByVal strPSFile As String, ByVal strWordDocument As String, _
                ByVal strPassword As String, ByVal strWritePassword As String, _
                ByVal strPages As String, ByVal strPrinter As String)

        '*************************************************************************************************************
        'DESCRIPTION:           Creates a PostScript file from a Word document.                      
        'PARAMETERS:            strPSFile - path and name of file to be generated
        '                       strWordDocument - name of the Word document to convert
        '                       strPassword - Password for opening the Word document
        '                       strWritePassword - Passevord for making changes to the Word document
        'RETURNS:               nothing
        'MODIFICATION HISTORY:  Created 22 JAN 2007
        '*************************************************************************************************************

        If File.Exists(strWordDocument) = False Then
            Err.Raise(APP_ERROR, _
                        System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                        "File " & strWordDocument & " does not exist.", Nothing, Nothing)
            Exit Sub
        End If

        Dim objWordtDoc As Object = Nothing
        Dim objWordApp As Object = Nothing
        Try
            objWordApp = CreateObject("Word.Application")
            objWordtDoc = objWordApp.Documents.Open(strWordDocument, PasswordDocument:=strPassword, WritePasswordDocument:=strWritePassword)
            objWordApp.DisplayAlerts = 0
            Dim strDefaultPrinter As String = objWordApp.ActivePrinter
            ' Because Trim turns Nothing into an empty string, Nothing and whitespace-only
            ' strPrinter both fall back to PRINT_DRIVER, the same outcome as the Len test used for
            ' the pages.
            If Trim(strPrinter) <> "" Then
                objWordApp.ActivePrinter = strPrinter
            Else
                objWordApp.ActivePrinter = PRINT_DRIVER
            End If
            If File.Exists(strPSFile) = True Then Kill(strPSFile)
            If Len(Trim(strPages)) <> 0 Then
                ' Same page-range call as in the six-argument CreatePSfromWord; strPages is handed
                ' to Word without any checking here.
                objWordtDoc.PrintOut(Outputfilename:=strPSFile, Range:=4, Pages:=strPages, Background:=False)
            Else
                objWordtDoc.PrintOut(Outputfilename:=strPSFile, Background:=False)
            End If
            ' Reached only after PrintOut returns, and before the printer is switched back and
            ' Word is closed.
            Call WaitForFileCreation(strPSFile)
            ' A printer passed in strPrinter is used for this job only, because Word's earlier
            ' printer is put back here.
            objWordApp.ActivePrinter = strDefaultPrinter
            objWordApp.DisplayAlerts = -1
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        Finally
            ' The Finally block runs both after success and after the Catch has rethrown, so a
            ' failed conversion still closes the document and quits Word.
            If objWordtDoc IsNot Nothing Then
                objWordtDoc.Close(False)
                Marshal.ReleaseComObject(objWordtDoc)
                objWordtDoc = Nothing
            End If
            If objWordApp IsNot Nothing Then
                objWordApp.Quit()
                Marshal.ReleaseComObject(objWordApp)
                objWordApp = Nothing
            End If
        End Try

    End Sub


End Class
