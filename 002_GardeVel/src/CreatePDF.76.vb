' Prints PowerPoint presentations to PostScript through PowerPoint COM automation, and turns
' PostScript files into PDF through BuildPDF. Each G_CreatePSfromPowerPoint overload starts
' PowerPoint, opens the presentation, and points its print options at a PostScript printer. It
' then prints to a .ps file built from TempFilePath and UniqueFileName, waits for that file, and
' in Finally closes the presentation and quits PowerPoint. The CreatePDFfromPS overloads check
' that the input file exists and pass it to BuildPDF with different security, job-options and
' spooling arguments. CreatePDFfromMultiPS writes a wrapper PostScript program that runs several
' files in turn, then distills that wrapper into one PDF.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Management
Imports ADODB
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Prints the whole presentation; only strPPDocument decides what is printed.
    ''' </summary>
    Public Overloads Sub G_CreatePSfromPowerPoint(ByVal strPSFile As String, ByVal strPPDocument As String)

        ' Purpose: Create a postscript file from a PowerPoint document
        ' Inputs:  strPSFile      String        Output PDF file name
        '          strPPDocument  String        Input PowerPoint presentation
        ' Outputs: None
        ' Returns: None

        Dim objPresentation As Object = Nothing
        Dim objApp As Object = Nothing
        Dim strDefaultPrinter As String
        Dim strPostscriptFile As String

        ' Err.Raise throws here, outside the Try, so a missing presentation raises the plain error
        ' and is not wrapped.
        If File.Exists(strPPDocument) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPPDocument & " does not exist.")
            Exit Sub
        End If

        Try

            ' Late-bound COM object, so every member used below is resolved at run time and Option
            ' Strict must stay Off.
            objApp = CreateObject("Powerpoint.Application")
            objApp.Visible = -1
            objApp.WindowState = 2

            ' open the PowerPoint presentation
            objPresentation = objApp.Presentations.Open(strPPDocument)
            ' Background printing is turned off so PrintOut spools in the foreground;
            ' WaitForFileCreation still waits for the file on disk.
            objPresentation.PrintOptions.PrintInBackground = 0
            objPresentation.PrintOptions.PrintColorType = 1
            ' Keeps the presentation's current printer so it can be put back once the file has
            ' been printed.
            strDefaultPrinter = objPresentation.PrintOptions.ActivePrinter
            objPresentation.PrintOptions.ActivePrinter = PRINT_DRIVER
            strPostscriptFile = Me.TempFilePath
            strPostscriptFile = strPostscriptFile & Me.UniqueFileName & ".ps"
            ' Deletes any leftover file at this path so the file found afterwards comes from this
            ' print job.
            If File.Exists(strPostscriptFile) = True Then
                Kill(strPostscriptFile)
            End If
            objPresentation.PrintOut(PrintToFile:=strPostscriptFile)
            ' This call is made only after PrintOut returns, so by the time PowerPoint is closed
            ' in Finally the output file exists.
            Call Me.WaitForFileCreation(strPostscriptFile)
            objPresentation.PrintOptions.ActivePrinter = strDefaultPrinter

        Catch Excep As System.Exception
            ' Rewraps the error with its full ToString text, stack trace included, as the message
            ' and keeps the original as InnerException.
            Throw New System.Exception(Excep.ToString(), Excep)
        Finally
            ' The presentation is closed and released before the application is quit, so
            ' PowerPoint has no open document when Quit runs. This cleanup happens on both success
            ' and failure.
            If Not objPresentation Is Nothing Then
                objPresentation.Close()
                Marshal.ReleaseComObject(objPresentation)
                objPresentation = Nothing
            End If
            If Not objApp Is Nothing Then
                objApp.Quit()
                Marshal.ReleaseComObject(objApp)
                objApp = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as the whole-presentation overload, but PrintOut is limited to the From and To
    ''' slide numbers.
    ''' </summary>
    Public Overloads Sub G_CreatePSfromPowerPoint(ByVal strPSFile As String, ByVal strPPDocument As String, ByVal lngStartSlide As Integer, ByVal lngEndSlide As Integer)

        ' Purpose: Create a PostScript file from a PowerPoint document
        ' Inputs:  strPSFile      String        Output PDF file name
        '          strPPDocument  String        Input PowerPoint presentation
        '          lngStartSlide  Integer       First slide to print
        '          lngEndSlide    Integer       Last slide to print
        ' Outputs: None
        ' Returns: None
        ' Remarks: If a valid Start and End slide are provided this routine
        '          will convert all slides in that range into a single PostScript
        '          file. It may be necessary to use this routine to create several
        '          PostScript files and assemble them using the CreatePDFfromMultiPS
        '          function.


        Dim objPresentation As Object = Nothing
        Dim objApp As Object = Nothing
        Dim strDefaultPrinter As String
        Dim strPostscriptFile As String

        If File.Exists(strPPDocument) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPPDocument & " does not exist.")
            Exit Sub
        End If

        Try

            objApp = CreateObject("Powerpoint.Application")
            objApp.Visible = -1
            objApp.WindowState = 2

            ' open the PowerPoint presentation
            objPresentation = objApp.Presentations.Open(strPPDocument)
            objPresentation.PrintOptions.PrintInBackground = 0
            objPresentation.PrintOptions.PrintColorType = 1
            strDefaultPrinter = objPresentation.PrintOptions.ActivePrinter
            objPresentation.PrintOptions.ActivePrinter = PRINT_DRIVER
            strPostscriptFile = Me.TempFilePath
            strPostscriptFile = strPostscriptFile & Me.UniqueFileName & ".ps"
            If File.Exists(strPostscriptFile) = True Then
                Kill(strPostscriptFile)
            End If
            ' Any slide number below 1 is replaced by -1 before it reaches PrintOut. For example,
            ' a start of 0 and an end of 5 are passed as From -1, To 5.
            If lngStartSlide < 1 Then lngStartSlide = -1
            If lngEndSlide < 1 Then lngEndSlide = -1

            ' The slide range gets no further checks here, so an end past the last slide or a
            ' start after the end is left for PowerPoint to handle.
            objPresentation.PrintOut(PrintToFile:=strPostscriptFile, From:=lngStartSlide, To:=lngEndSlide)
            Call Me.WaitForFileCreation(strPostscriptFile)
            objPresentation.PrintOptions.ActivePrinter = strDefaultPrinter

        Catch Excep As System.Exception
            Throw New System.Exception(Excep.ToString(), Excep)
        Finally
            If Not objPresentation Is Nothing Then
                objPresentation.Close()
                Marshal.ReleaseComObject(objPresentation)
                objPresentation = Nothing
            End If
            If Not objApp Is Nothing Then
                objApp.Quit()
                Marshal.ReleaseComObject(objApp)
                objApp = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Like the slide-range overload, but the caller can choose the printer instead of
    ''' PRINT_DRIVER.
    ''' </summary>
    Public Overloads Sub G_CreatePSfromPowerPoint(ByVal strPSFile As String, ByVal strPPDocument As String, ByVal lngStartSlide As Integer, ByVal lngEndSlide As Integer, ByVal strPrinter As String)

        ' Purpose: Create a PostScript file from a PowerPoint document
        ' Inputs:  strPSFile      String        Output PDF file name
        '          strPPDocument  String        Input PowerPoint presentation
        '          lngStartSlide  Integer       First slide to print
        '          lngEndSlide    Integer       Last slide to print
        '          strPrinter     String        Name of the printer to use
        ' Outputs: None
        ' Returns: None
        ' Remarks: If a valid Start and End slide are provided this routine
        '          will convert all slides in that range into a single PostScript
        '          file. It may be necessary to use this routine to create several
        '          PostScript files and assemble them using the CreatePDFfromMultiPS
        '          function.


        Dim objPresentation As Object = Nothing
        Dim objApp As Object = Nothing
        Dim strDefaultPrinter As String
        Dim strPostscriptFile As String

        If File.Exists(strPPDocument) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPPDocument & " does not exist.")
            Exit Sub
        End If

        Try

            objApp = CreateObject("Powerpoint.Application")
            objApp.Visible = -1
            objApp.WindowState = 2

            ' open the PowerPoint presentation
            objPresentation = objApp.Presentations.Open(strPPDocument)
            objPresentation.PrintOptions.PrintInBackground = 0
            objPresentation.PrintOptions.PrintColorType = 1
            strDefaultPrinter = objPresentation.PrintOptions.ActivePrinter
            ' A printer name that is empty or only spaces falls back to PRINT_DRIVER. For example,
            ' "  " trims to length 0, so Generic PostScript Printer is used.
            If Len(Trim(strPrinter)) <> 0 Then
                objPresentation.PrintOptions.ActivePrinter = strPrinter
            Else
                objPresentation.PrintOptions.ActivePrinter = PRINT_DRIVER
            End If
            strPostscriptFile = Me.TempFilePath
            strPostscriptFile = strPostscriptFile & Me.UniqueFileName & ".ps"
            If File.Exists(strPostscriptFile) = True Then
                Kill(strPostscriptFile)
            End If
            If lngStartSlide < 1 Then lngStartSlide = -1
            If lngEndSlide < 1 Then lngEndSlide = -1

            objPresentation.PrintOut(PrintToFile:=strPostscriptFile, From:=lngStartSlide, To:=lngEndSlide)
            Call Me.WaitForFileCreation(strPostscriptFile)
            objPresentation.PrintOptions.ActivePrinter = strDefaultPrinter

        Catch Excep As System.Exception
            Throw New System.Exception(Excep.ToString(), Excep)
        Finally
            If Not objPresentation Is Nothing Then
                objPresentation.Close()
                Marshal.ReleaseComObject(objPresentation)
                objPresentation = Nothing
            End If
            If Not objApp Is Nothing Then
                objApp.Quit()
                Marshal.ReleaseComObject(objApp)
                objApp = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Distills one PostScript file with no job-options file, no security and no job spooling.
    ''' </summary>
    Public Sub CreatePDFfromPS(ByVal strPDFFile As String, ByVal strPSFile As String)

        ' Purpose: Create a PDF file from one or more PostScript files
        ' Inputs:  strPDFFile    String     Name of output PDF file
        '          strPSFile     String     Name of PostScript file
        ' Outputs: None
        ' Returns: None
        '
        ' Remarks: This function uses the default compression options
        '          No embedded fonts
        '          Down sample images

        Dim strDistiller As String

        ' BuildPDF is reached only when the PostScript file exists; otherwise the error is raised
        ' outside the Try, like the PowerPoint checks.
        If File.Exists(strPSFile) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPSFile & " does not exist.")
            Exit Sub
        End If

        Try
            strDistiller = Me.PrinterName()
            Call BuildPDF(strPSFile, strPDFFile, "", False, False, False)
        Catch Excep As System.Exception
            Throw New System.Exception(Excep.ToString(), Excep)
        End Try

    End Sub

    ''' <summary>
    ''' Same as the two-argument overload except that the security flag is passed through to
    ''' BuildPDF.
    ''' </summary>
    Public Sub CreatePDFfromPS(ByVal strPDFFile As String, ByVal strPSFile As String, ByVal blnApplySecurity As Boolean)

        ' Purpose: Create a PDF file from one or more PostScript files
        ' Inputs:  strPDFFile          String     Name of output PDF file
        '          strPSFile           String     Name of PostScript file
        '          blnApplySecurity    Boolean    Set to true if PDF Security is to be applied
        ' Outputs: None
        ' Returns: None
        '
        ' Remarks: This function uses the default compression options
        '          No embedded fonts
        '          Down sample images

        Dim strDistiller As String

        If File.Exists(strPSFile) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPSFile & " does not exist.")
            Exit Sub
        End If

        Try
            strDistiller = Me.PrinterName()
            Call BuildPDF(strPSFile, strPDFFile, "", blnApplySecurity, False, False)
        Catch Excep As System.Exception
            Throw New System.Exception(Excep.ToString(), Excep)
        End Try

    End Sub

    ''' <summary>
    ''' The most general single-file overload. The job-options file goes to BuildPDF as the third
    ''' argument, the security flag as the fourth and blnSpoolJobs as the sixth; the fifth is always
    ''' False.
    ''' </summary>
    Public Sub CreatePDFfromPS(ByVal strPDFFile As String, ByVal strPSFile As String, ByVal blnApplySecurity As Boolean, ByVal strDistiller As String, ByVal blnSpoolJobs As Boolean, ByVal strJobOptionsFile As String)

        ' Purpose: Create a PDF file from one or more PostScript files
        ' Inputs:  strPDFFile          String     Name of output PDF file
        '          strPSFile           String     Name of PostScript file
        '          blnApplySecurity    Boolean    Set to true if PDF Security is to be applied
        '          strDistiller        String     Optional name of the PDF Distiller to use
        '          blnSpoolJobs        Boolean    Optional value that specifies how print jobs are treated
        '          strJobOptionsFile   String     Optional name of the Job Options file to use
        ' Outputs: None
        ' Returns: None
        '
        ' Remarks: This function uses the default compression options
        '          No embedded fonts
        '          Down sample images

        If File.Exists(strPSFile) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPSFile & " does not exist.")
            Exit Sub
        End If

        Try
            ' A blank distiller name is replaced by PrinterName.
            If Trim(strDistiller) = "" Then
                strDistiller = Me.PrinterName
            End If
            Call BuildPDF(strPSFile, strPDFFile, strJobOptionsFile, blnApplySecurity, False, blnSpoolJobs)
        Catch Excep As System.Exception
            Throw New System.Exception(Excep.ToString(), Excep)
        End Try

    End Sub

    ''' <summary>
    ''' Joins the existing files from varPSFiles into one job by writing a wrapper PostScript
    ''' program next to the PDF, then distills only that wrapper.
    ''' </summary>
    Public Sub CreatePDFfromMultiPS(ByVal strPDFFile As String, ByVal varPSFiles As System.Array)

        ' Purpose: Create a PDF file from one or more PostScript files
        ' Inputs:  strPDFFile    String          Name of output PDF file
        '          varPSFiles    System.Array    Set of PostScript files to combine
        ' Outputs: None
        ' Returns: None
        '
        ' Remarks: This function uses the default compression options
        '          No embedded fonts
        '          Down sample images

        Dim I As Short
        Dim strMultiPSFile As String
        Dim strTempFile As String
        Dim J As Short

        Try

            ' Replaces the last three characters of the PDF path with "ps", so "C:\out\deck.pdf"
            ' gives "C:\out\deck.ps". A path shorter than three characters makes Left throw, and
            ' any file already at the wrapper path is overwritten.
            strMultiPSFile = VB.Left(strPDFFile, Len(strPDFFile) - 3) & "ps"
            ' FreeFile gives an unused VB file number, which PrintLine and FileClose then use to
            ' reach the wrapper.
            J = FreeFile()
            FileOpen(J, strMultiPSFile, OpenMode.Output)
            ' Defines prun, which takes a file name from the stack, saves VM state, writes the
            ' name out, runs the file, clears the operand and dictionary stacks, and restores.
            ' This keeps definitions made by one file from leaking into the next.
            PrintLine(J, "/prun { /mysave save def")
            PrintLine(J, "dup = flush")
            PrintLine(J, "RunFile")
            PrintLine(J, "clear cleardictstack")
            PrintLine(J, "mysave restore")
            PrintLine(J, "} def")
            PrintLine(J, "")

            ' Loop through each of the temp PostScript files and
            ' build our multi-file PS file
            For I = LBound(varPSFiles) To UBound(varPSFiles)
                ' Lets the Windows Forms message loop run between files so a calling UI stays
                ' responsive during long lists.
                System.Windows.Forms.Application.DoEvents()
                ' Entries whose file does not exist are skipped silently. If none exist, the
                ' wrapper holds only the prun definition.
                If File.Exists(varPSFiles(I)) Then
                    strTempFile = varPSFiles(I)
                    ' Backslash is an escape character inside PostScript string literals, so
                    ' "C:\tmp\a.ps" is written as "(C:/tmp/a.ps) prun".
                    strTempFile = Replace(strTempFile, "\", "/")
                    PrintLine(J, "(" & strTempFile & ") prun")
                End If
            Next I
            ' The wrapper must be closed and flushed before BuildPDF reads it.
            FileClose(J)

            ' Distills the wrapper with no job options, no security and no spooling, so all listed
            ' files end up in the single strPDFFile.
            Call BuildPDF(strMultiPSFile, strPDFFile, "", False, False, False)

        Catch Excep As System.Exception
            Throw New System.Exception(Excep.ToString(), Excep)
        End Try


    End Sub


End Class
