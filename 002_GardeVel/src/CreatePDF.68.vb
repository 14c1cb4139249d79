' Converts a text file to PDF by driving Word through late-bound COM. Each public method checks
' that the input exists, opens it in a new Word instance, switches Word's active printer and
' prints the document to a uniquely named .ps file in the temp path. It then waits for that file,
' restores the printer and alerts, closes and releases Word, and passes the .ps path and the
' target PDF path to BuildPDF. The four methods differ only in which printer they select and which
' arguments they forward to BuildPDF. Word objects are held only in locals, and a Finally block
' closes and quits whatever is still held when a step fails.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Reflection
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports System
Imports System.Security.Permissions
Imports System.Drawing.Printing

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Error number given to Err.Raise when the input text file is missing; every public method
    ''' raises it before any Word instance is created.
    ''' </summary>


    ''' <summary>
    ''' Simplest overload: it prints with the printer from PrinterName() and calls BuildPDF with an
    ''' empty job options string and every flag False.
    ''' </summary>
    Public Sub CreatePDFfromTextFile(ByVal strPDFFile As String, ByVal strTextFile As String)
        If Not System.IO.File.Exists(strTextFile) = True Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                      "File " + strTextFile + " does not exist.")
            Exit Sub
        End If

        'UPGRADE_WARNING: Variable appWordinstance was used in an error handler before being assigned a value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Dim appWordinstance As Object
        ' These locals are Object because Word is reached through CreateObject, so every member
        ' call on them is resolved at run time under Option Strict Off.
        Dim appWordpIdentity As Object
        Dim strTempPSFile As String
        Dim OrigPrinterName As String

        ' Any failure inside is rethrown as a new Exception whose message is the full text of the
        ' original, stack trace included, with the original kept as InnerException.
        Try

            'UPGRADE_WARNING: Run-time type of appWordpIdentity is set first time this variable is referenced. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            appWordpIdentity = CreateObject("Word.Application")

            'Open the document to be printed
            appWordinstance = appWordpIdentity.Documents.Open(strTextFile)

            ' 0 turns off Word's alert dialogs so that an unattended run does not stop on a prompt
            ' while the document prints.
            appWordpIdentity.DisplayAlerts = 0

            'Get the name of the current printer to be reset again
            OrigPrinterName = appWordpIdentity.ActivePrinter

            ' OrigPrinterName was read first so that this change can be undone once the .ps file
            ' exists.
            appWordpIdentity.ActivePrinter = PrinterName()

            'Build the temp file name
            strTempPSFile = TempFilePath
            ' No separator is added here, so TempFilePath must end with one; for example
            ' "C:\Temp\" and a unique name "a1" give "C:\Temp\a1.ps".
            strTempPSFile = strTempPSFile & UniqueFileName() & ".ps"

            ' A leftover file with the same name is removed so that the wait below can only be
            ' satisfied by output from this print job.
            If System.IO.File.Exists(strTempPSFile) Then
                Kill(strTempPSFile)
            End If

            ' Outputfilename names the .ps file the job is written to, and Background:=False asks
            ' Word to print in the foreground rather than returning while printing continues.
            appWordinstance.PrintOut(Outputfilename:=strTempPSFile, Background:=False)

            'Wait until the ps file has been created
            WaitForFileCreation(strTempPSFile)

            ' On the success path this is the only place the printer and alerts are restored; the
            ' Finally block puts back only the printer before it quits Word.
            appWordpIdentity.ActivePrinter = OrigPrinterName
            ' -1 turns all of Word's alerts back on.
            appWordpIdentity.DisplayAlerts = -1

            'Clear the range and close the document
            appWordinstance.Content.Font.Reset()
            ' False closes without saving, so the Font.Reset above never reaches the text file on
            ' disk.
            appWordinstance.Close(False)
            Marshal.ReleaseComObject(appWordinstance)
            ' Clearing the locals after release tells the Finally block that cleanup is done, so
            ' the document is not closed, and Word is not quit, a second time.
            appWordinstance = Nothing

            appWordpIdentity.Quit() 'close the host application
            Marshal.ReleaseComObject(appWordpIdentity)
            appWordpIdentity = Nothing

            ' BuildPDF runs only after Word has quit, reading the temp .ps file and writing
            ' strPDFFile.
            BuildPDF(strTempPSFile, strPDFFile, "", False, False, False)

        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally

            ' A live reference reaches here only when a step failed after Documents.Open; the
            ' document is then closed unsaved and released.
            If Not appWordinstance Is Nothing Then

                'Close the document
                appWordinstance.Close(False)
                Marshal.ReleaseComObject(appWordinstance)
                appWordinstance = Nothing
            End If

            ' If CreateObject succeeded but a later step failed, this quits the Word process so it
            ' does not keep running.
            If Not appWordpIdentity Is Nothing Then
                ' Puts back the printer saved before the switch when a later step failed.
                RestoreWordPrinter(appWordpIdentity, OrigPrinterName)
                'Close the host application
                appWordpIdentity.Quit()
                Marshal.ReleaseComObject(appWordpIdentity)
                appWordpIdentity = Nothing
            End If

        End Try


    End Sub

    ''' <summary>
    ''' Same flow as the two-argument overload, except that blnApplySecurity is forwarded to
    ''' BuildPDF; the other flags stay False and no job options are passed.
    ''' </summary>
    Public Sub CreatePDFfromTextFile(ByVal strPDFFile As String, ByVal strTextFile As String, ByVal blnApplySecurity As Boolean)
        If Not System.IO.File.Exists(strTextFile) = True Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                      "File " + strTextFile + " does not exist.")
            Exit Sub
        End If

        'UPGRADE_WARNING: Variable appWordinstance was used in an error handler before being assigned a value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Dim appWordinstance As Object
        Dim appWordpIdentity As Object
        Dim strTempPSFile As String
        Dim OrigPrinterName As String

        Try

            'UPGRADE_WARNING: Run-time type of appWordpIdentity is set first time this variable is referenced. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            appWordpIdentity = CreateObject("Word.Application")

            'Open the document to be printed
            appWordinstance = appWordpIdentity.Documents.Open(strTextFile)

            appWordpIdentity.DisplayAlerts = 0

            'Get the name of the current printer to be reset again
            OrigPrinterName = appWordpIdentity.ActivePrinter

            ' As in the first overload, the printer comes from PrinterName(); the caller cannot
            ' choose it here.
            appWordpIdentity.ActivePrinter = PrinterName()

            'Build the temp file name
            strTempPSFile = TempFilePath
            strTempPSFile = strTempPSFile & UniqueFileName() & ".ps"

            If System.IO.File.Exists(strTempPSFile) Then
                Kill(strTempPSFile)
            End If

            appWordinstance.PrintOut(Outputfilename:=strTempPSFile, Background:=False)

            'Wait until the ps file has been created
            WaitForFileCreation(strTempPSFile)

            appWordpIdentity.ActivePrinter = OrigPrinterName
            appWordpIdentity.DisplayAlerts = -1

            'Clear the range and close the document
            appWordinstance.Content.Font.Reset()
            appWordinstance.Close(False)
            Marshal.ReleaseComObject(appWordinstance)
            appWordinstance = Nothing

            appWordpIdentity.Quit() 'close the host application
            Marshal.ReleaseComObject(appWordpIdentity)
            appWordpIdentity = Nothing

            ' blnApplySecurity becomes BuildPDF's fourth argument; the fifth argument is False in
            ' every method here.
            BuildPDF(strTempPSFile, strPDFFile, "", blnApplySecurity, False, False)

        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally

            If Not appWordinstance Is Nothing Then

                'Close the document
                appWordinstance.Close(False)
                Marshal.ReleaseComObject(appWordinstance)
                appWordinstance = Nothing
            End If

            If Not appWordpIdentity Is Nothing Then
                ' Puts back the printer saved before the switch when a later step failed.
                RestoreWordPrinter(appWordpIdentity, OrigPrinterName)
                'Close the host application
                appWordpIdentity.Quit()
                Marshal.ReleaseComObject(appWordpIdentity)
                appWordpIdentity = Nothing
            End If

        End Try


    End Sub

    ''' <summary>
    ''' The caller can choose the printer and forward a job options file and the spooling flag,
    ''' while the temp .ps path is still generated inside.
    ''' </summary>
    Public Sub CreatePDFfromTextFile(ByVal strPDFFile As String, ByVal strTextFile As String, ByVal blnApplySecurity As Boolean, ByVal strDistiller As String, ByVal blnSpoolJobs As Boolean, ByVal strJobOptionsFile As String)
        If Not System.IO.File.Exists(strTextFile) = True Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                      "File " + strTextFile + " does not exist.")
            Exit Sub
        End If

        'UPGRADE_WARNING: Variable appWordinstance was used in an error handler before being assigned a value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Dim appWordinstance As Object
        Dim appWordpIdentity As Object
        Dim strTempPSFile As String
        Dim OrigPrinterName As String

        Try

            'UPGRADE_WARNING: Run-time type of appWordpIdentity is set first time this variable is referenced. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            appWordpIdentity = CreateObject("Word.Application")

            'Open the document to be printed
            appWordinstance = appWordpIdentity.Documents.Open(strTextFile)

            appWordpIdentity.DisplayAlerts = 0

            'Get the name of the current printer to be reset again
            OrigPrinterName = appWordpIdentity.ActivePrinter

            ' Trim makes a blank or whitespace name such as "  " count as empty, so PrinterName()
            ' is used; any other value is assigned to ActivePrinter exactly as given.
            If Not Trim(strDistiller) = "" Then
                appWordpIdentity.ActivePrinter = strDistiller
            Else
                appWordpIdentity.ActivePrinter = PrinterName()
            End If

            'Build the temp file name
            strTempPSFile = TempFilePath
            strTempPSFile = strTempPSFile & UniqueFileName() & ".ps"

            If System.IO.File.Exists(strTempPSFile) Then
                ' Same stale-file removal as in the other overloads, so that WaitForFileCreation
                ' waits for this job's output.
                Kill(strTempPSFile)
            End If

            'UPGRADE_WARNING: Couldn't resolve default property of object appWordinstance.PrintOut. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            appWordinstance.PrintOut(Outputfilename:=strTempPSFile, Background:=False)

            'Wait until the ps file has been created
            WaitForFileCreation(strTempPSFile)

            appWordpIdentity.ActivePrinter = OrigPrinterName
            appWordpIdentity.DisplayAlerts = -1

            'Clear the range and close the document
            appWordinstance.Content.Font.Reset()
            appWordinstance.Close(False)
            Marshal.ReleaseComObject(appWordinstance)
            appWordinstance = Nothing

            appWordpIdentity.Quit() 'close the host application
            Marshal.ReleaseComObject(appWordpIdentity)
            appWordpIdentity = Nothing

            ' strJobOptionsFile goes in as the third argument, blnApplySecurity as the fourth and
            ' blnSpoolJobs as the sixth, while the fifth stays False.
            BuildPDF(strTempPSFile, strPDFFile, strJobOptionsFile, blnApplySecurity, False, blnSpoolJobs)

        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally

            ' Same failure cleanup as the other overloads; on success both locals are already
            ' Nothing and nothing runs here.
            If Not appWordinstance Is Nothing Then

                'Close the document
                appWordinstance.Close(False)
                Marshal.ReleaseComObject(appWordinstance)
                appWordinstance = Nothing
            End If

            If Not appWordpIdentity Is Nothing Then
                ' Puts back the printer saved before the switch when a later step failed.
                RestoreWordPrinter(appWordpIdentity, OrigPrinterName)
                'Close the host application
                appWordpIdentity.Quit()
                Marshal.ReleaseComObject(appWordpIdentity)
                appWordpIdentity = Nothing
            End If

        End Try


    End Sub

    ''' <summary>
    ''' Same as the two-argument overload except that the printer is the fixed PRINT_DRIVER name
    ''' rather than the result of PrinterName().
    ''' </summary>
    Public Sub G_CreatePDFfromTextFile(ByVal strPDFFile As String, ByVal strTextFile As String)
        If Not System.IO.File.Exists(strTextFile) = True Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                      "File " + strTextFile + " does not exist.")
            Exit Sub
        End If

        'UPGRADE_WARNING: Variable appWordinstance was used in an error handler before being assigned a value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Dim appWordinstance As Object
        Dim appWordpIdentity As Object
        Dim strTempPSFile As String
        Dim OrigPrinterName As String

        Try

            'UPGRADE_WARNING: Run-time type of appWordpIdentity is set first time this variable is referenced. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            appWordpIdentity = CreateObject("Word.Application")

            'Open the document to be printed
            appWordinstance = appWordpIdentity.Documents.Open(strTextFile)

            appWordpIdentity.DisplayAlerts = 0

            'Get the name of the current printer to be reset again
            OrigPrinterName = appWordpIdentity.ActivePrinter

            ' If Word rejects this name, the Catch wraps the error and the Finally block still
            ' closes the document and quits Word.
            appWordpIdentity.ActivePrinter = PRINT_DRIVER

            'Build the temp file name
            strTempPSFile = TempFilePath
            strTempPSFile = strTempPSFile & UniqueFileName() & ".ps"

            If System.IO.File.Exists(strTempPSFile) Then
                Kill(strTempPSFile)
            End If

            appWordinstance.PrintOut(Outputfilename:=strTempPSFile, Background:=False)

            'Wait until the ps file has been created
            WaitForFileCreation(strTempPSFile)

            ' The name saved before the switch to PRINT_DRIVER is put back here, before the
            ' document is closed.
            appWordpIdentity.ActivePrinter = OrigPrinterName
            appWordpIdentity.DisplayAlerts = -1

            'Clear the range and close the document
            appWordinstance.Content.Font.Reset()
            appWordinstance.Close(False)
            Marshal.ReleaseComObject(appWordinstance)
            appWordinstance = Nothing

            appWordpIdentity.Quit() 'close the host application
            Marshal.ReleaseComObject(appWordpIdentity)
            appWordpIdentity = Nothing

            ' Same BuildPDF call as the two-argument overload: no job options and every flag
            ' False.
            BuildPDF(strTempPSFile, strPDFFile, "", False, False, False)

        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally

            If Not appWordinstance Is Nothing Then

                'Close the document
                appWordinstance.Close(False)
                Marshal.ReleaseComObject(appWordinstance)
                appWordinstance = Nothing
            End If

            ' Quits the Word instance started above when a failure left it running, then releases
            ' the COM reference.
            If Not appWordpIdentity Is Nothing Then
                ' Puts back the printer saved before the switch when a later step failed.
                RestoreWordPrinter(appWordpIdentity, OrigPrinterName)
                'Close the host application
                appWordpIdentity.Quit()
                Marshal.ReleaseComObject(appWordpIdentity)
                appWordpIdentity = Nothing
            End If

        End Try


    End Sub


End Class
