' Converts a Publisher document to PDF in two stages. Each public routine starts Publisher through
' COM automation, swaps the document's active printer for a PostScript driver, prints to a
' temporary .ps file and waits for it. It then puts the previous printer back, shuts Publisher
' down and only afterwards hands the file to BuildPDF. The CreatePDFfromPub overloads take the
' driver name from PrinterName, though the widest one may use a printer the caller names; the G_
' routines use the fixed PRINT_DRIVER name. Overloads otherwise differ only in the security,
' spooling and job-options values passed on to BuildPDF.
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class CreatePDF
    ''' <summary>
    ''' Error number given to Err.Raise when the input document is missing, with the executing
    ''' assembly's name as the error source.
    ''' </summary>

    ''' <summary>
    ''' Simplest form: passes an empty job-options path and False for every flag of BuildPDF.
    ''' </summary>
    Public Sub CreatePDFfromPub(ByVal strPDFFile As String, ByVal strPubFile As String)
        ' A missing input is reported through Err.Raise before Publisher is started, so no COM
        ' instance exists to clean up; the raised error reaches the caller as an exception.
        If Not File.Exists(strPubFile) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPubFile & " does not exist.")
        Else
            ' Left unassigned, it starts as Nothing, which is what lets the Finally block tell
            ' whether Publisher was started and not yet released.
            Dim objPUB As Object
            Dim sOldPrinter As String ' to capture the original default printer
            Dim strTempPSFile As String

            ' Order matters here: the old printer is read and restored through ActiveDocument, so
            ' it has to be put back before the document is closed, and Publisher is released
            ' before BuildPDF reads the .ps file.
            Try
                ' Set current object to an instance of the publisher application
                objPUB = CreateObject("Publisher.Application")

                ' Open publisher document in background
                objPUB.Open(strPubFile)

                ' Save current default printer (most likely a PDF writer.
                sOldPrinter = objPUB.ActiveDocument.ActivePrinter

                ' Set print driver to the "Generic PostScript" driver
                objPUB.ActiveDocument.ActivePrinter = PrinterName()

                ' Delete tempfile if it already exists
                strTempPSFile = TempFilePath & UniqueFileName() & ".ps"
                ' Removing a leftover file of the same name means the file present after printing
                ' is the one this print wrote.
                If File.Exists(strTempPSFile) Then Kill(strTempPSFile)

                ' Generate PS file
                objPUB.ActiveDocument.PrintOut(, , strTempPSFile)

                ' Wait until intermediary file has been created before proceeding
                WaitForFileCreation(strTempPSFile)

                ' Change current default printer to the PDF writer
                objPUB.ActiveDocument.ActivePrinter = sOldPrinter

                ' Close document without saving any changes
                objPUB.ActiveDocument.Close()
                ' On success Publisher is quit and released here, and the variable is cleared so
                ' the Finally block skips a second shutdown.
                objPUB.Quit()
                Marshal.ReleaseComObject(objPUB)
                objPUB = Nothing

                ' Create the PDF file from the above postscript file
                BuildPDF(strTempPSFile, strPDFFile, "", False, False, False)

            Catch ex As Exception
                ' The new exception's message is the whole text of the original, stack trace
                ' included, and the original is kept as the inner exception.
                Throw New Exception(ex.ToString, ex)
            Finally

                ' Release process from memory
                If Not IsNothing(objPUB) Then
                    ' Reached only when a step failed after Publisher was created and before the
                    ' success path released it; the same close, quit and release sequence is then
                    ' repeated.
                    objPUB.ActiveDocument.Close()
                    objPUB.Quit()
                    Marshal.ReleaseComObject(objPUB)
                    objPUB = Nothing
                End If

            End Try
        End If
    End Sub


    ''' <summary>
    ''' Same flow as the two-argument form, except blnApplySecurity is passed on to BuildPDF.
    ''' </summary>
    Public Sub CreatePDFfromPub(ByVal strPDFFile As String, ByVal strPubFile As String, ByVal blnApplySecurity As Boolean)
        If Not File.Exists(strPubFile) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPubFile & " does not exist.")
        Else
            Dim objPUB As Object
            Dim sOldPrinter As String ' to capture the original default printer
            Dim strTempPSFile As String

            Try
                ' Set current object to an instance of the publisher application
                objPUB = CreateObject("Publisher.Application")

                ' Open publisher document in background
                objPUB.Open(strPubFile)

                ' Save current default printer (most likely a PDF writer.
                sOldPrinter = objPUB.ActiveDocument.ActivePrinter

                ' Set print driver to the "Generic PostScript" driver
                objPUB.ActiveDocument.ActivePrinter = PrinterName()

                ' Delete tempfile if it already exists
                strTempPSFile = TempFilePath & UniqueFileName() & ".ps"
                ' PrintOut is then called with its first two arguments, the page range, left empty
                ' and the .ps path as the third, so the whole document is printed to that file.
                If File.Exists(strTempPSFile) Then Kill(strTempPSFile)


                ' Generate PS file
                objPUB.ActiveDocument.PrintOut(, , strTempPSFile)

                ' Wait until intermediary file has been created before proceeding
                WaitForFileCreation(strTempPSFile)

                ' Change current default printer to the PDF writer
                objPUB.ActiveDocument.ActivePrinter = sOldPrinter

                ' Close document without saving any changes
                objPUB.ActiveDocument.Close()
                ' Quit ends the Publisher instance this call started; ReleaseComObject then drops
                ' the runtime's reference to it.
                objPUB.Quit()
                Marshal.ReleaseComObject(objPUB)
                objPUB = Nothing


                ' Create the PDF file from the above postscript file
                BuildPDF(strTempPSFile, strPDFFile, "", blnApplySecurity, False, False)

            Catch ex As Exception
                Throw New Exception(ex.ToString, ex)
            Finally

                ' Release process from memory
                If Not IsNothing(objPUB) Then
                    objPUB.ActiveDocument.Close()
                    objPUB.Quit()
                    Marshal.ReleaseComObject(objPUB)
                    objPUB = Nothing
                End If

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Widest overload: strDistiller may name the printer to print through, and blnSpoolJobs and
    ''' strJobOptionsFile go to BuildPDF along with blnApplySecurity, while the fifth BuildPDF
    ''' argument stays False as in every routine here.
    ''' </summary>
    Public Sub CreatePDFfromPub(ByVal strPDFFile As String, ByVal strPubFile As String, ByVal blnApplySecurity As Boolean, ByVal strDistiller As String, ByVal blnSpoolJobs As Boolean, ByVal strJobOptionsFile As String)
        If Not File.Exists(strPubFile) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPubFile & " does not exist.")
        Else
            Dim objPUB As Object
            Dim sOldPrinter As String ' to capture the original default printer
            Dim strTempPSFile As String

            ' The printer choice trims only for the test: a name of "   " counts as empty and
            ' falls back to PrinterName(), while " PS Office " is non-blank and is assigned with
            ' its spaces kept.
            Try
                ' Set current object to an instance of the publisher application
                objPUB = CreateObject("Publisher.Application")

                ' Open publisher document in background
                objPUB.Open(strPubFile)

                ' Save current default printer (most likely a PDF writer.
                sOldPrinter = objPUB.ActiveDocument.ActivePrinter

                'Distiller or Generic.
                If Trim(strDistiller) <> "" Then
                    'set the active printer to distiller
                    objPUB.ActiveDocument.ActivePrinter = strDistiller
                Else
                    ' Set print driver to the "Generic PostScript" driver
                    objPUB.ActiveDocument.ActivePrinter = PrinterName()
                End If


                ' Delete tempfile if it already exists
                strTempPSFile = TempFilePath & UniqueFileName() & ".ps"
                ' The path is plain concatenation with no separator added, so with TempFilePath
                ' "C:\Temp\" and a unique name "abc" the file is C:\Temp\abc.ps.
                If File.Exists(strTempPSFile) Then Kill(strTempPSFile)


                ' Generate PS file
                objPUB.ActiveDocument.PrintOut(, , strTempPSFile)

                ' Wait until intermediary file has been created before proceeding
                WaitForFileCreation(strTempPSFile)

                ' Change current default printer to the PDF writer
                objPUB.ActiveDocument.ActivePrinter = sOldPrinter

                ' Close document without saving any changes
                objPUB.ActiveDocument.Close()
                objPUB.Quit()
                Marshal.ReleaseComObject(objPUB)
                objPUB = Nothing


                ' Create the PDF file from the above postscript file
                BuildPDF(strTempPSFile, strPDFFile, strJobOptionsFile, blnApplySecurity, False, blnSpoolJobs)

            Catch ex As Exception
                Throw New Exception(ex.ToString, ex)
            Finally

                ' Release process from memory
                If Not IsNothing(objPUB) Then
                    objPUB.ActiveDocument.Close()
                    objPUB.Quit()
                    Marshal.ReleaseComObject(objPUB)
                    objPUB = Nothing
                End If

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Like the two-argument CreatePDFfromPub, but selects the printer by the fixed PRINT_DRIVER
    ''' name rather than by PrinterName().
    ''' </summary>
    Public Sub G_CreatePDFfromPub(ByVal strPDFFile As String, ByVal strPubFile As String)
        If Not File.Exists(strPubFile) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPubFile & " does not exist.")
        Else
            Dim objPUB As Object
            Dim sOldPrinter As String ' to capture the original default printer
            Dim strTempPSFile As String

            Try
                ' Set current object to an instance of the publisher application
                objPUB = CreateObject("Publisher.Application")

                ' Open publisher document in background
                objPUB.Open(strPubFile)

                ' Save current default printer (most likely a PDF writer.
                sOldPrinter = objPUB.ActiveDocument.ActivePrinter

                ' Set print driver to the "Generic PostScript" driver
                objPUB.ActiveDocument.ActivePrinter = PRINT_DRIVER

                ' Delete tempfile if it already exists
                strTempPSFile = TempFilePath & UniqueFileName() & ".ps"
                If File.Exists(strTempPSFile) Then Kill(strTempPSFile)

                ' Generate PS file
                objPUB.ActiveDocument.PrintOut(, , strTempPSFile)

                ' Wait until intermediary file has been created before proceeding
                WaitForFileCreation(strTempPSFile)

                ' Change current default printer to the PDF writer
                objPUB.ActiveDocument.ActivePrinter = sOldPrinter

                ' Close document without saving any changes
                objPUB.ActiveDocument.Close()
                objPUB.Quit()
                Marshal.ReleaseComObject(objPUB)
                objPUB = Nothing

                ' Create the PDF file from the above postscript file
                BuildPDF(strTempPSFile, strPDFFile, "", False, False, False)

            Catch ex As Exception
                Throw New Exception(ex.ToString, ex)
            Finally

                ' Release process from memory
                If Not IsNothing(objPUB) Then
                    objPUB.ActiveDocument.Close()
                    objPUB.Quit()
                    Marshal.ReleaseComObject(objPUB)
                    objPUB = Nothing
                End If

            End Try
        End If
    End Sub


    ''' <summary>
    ''' Fixed-driver counterpart of the three-argument CreatePDFfromPub: PRINT_DRIVER is selected
    ''' and blnApplySecurity goes to BuildPDF, with no job options and no spooling.
    ''' </summary>
    Public Sub G_CreatePDFfromPub(ByVal strPDFFile As String, ByVal strPubFile As String, ByVal blnApplySecurity As Boolean)
        If Not File.Exists(strPubFile) Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "File " & strPubFile & " does not exist.")
        Else
            Dim objPUB As Object
            Dim sOldPrinter As String ' to capture the original default printer
            Dim strTempPSFile As String

            Try
                ' Set current object to an instance of the publisher application
                objPUB = CreateObject("Publisher.Application")

                ' Open publisher document in background
                objPUB.Open(strPubFile)

                ' Save current default printer (most likely a PDF writer.
                sOldPrinter = objPUB.ActiveDocument.ActivePrinter

                ' Set print driver to the "Generic PostScript" driver
                objPUB.ActiveDocument.ActivePrinter = PRINT_DRIVER

                ' Delete tempfile if it already exists
                strTempPSFile = TempFilePath & UniqueFileName() & ".ps"
                If File.Exists(strTempPSFile) Then Kill(strTempPSFile)

                ' Generate PS file
                objPUB.ActiveDocument.PrintOut(, , strTempPSFile)

                ' Wait until intermediary file has been created before proceeding
                WaitForFileCreation(strTempPSFile)

                ' Change current default printer to the PDF writer
                objPUB.ActiveDocument.ActivePrinter = sOldPrinter

                ' Close document without saving any changes
                objPUB.ActiveDocument.Close()
                objPUB.Quit()
                Marshal.ReleaseComObject(objPUB)
                objPUB = Nothing

                ' Create the PDF file from the above postscript file
                BuildPDF(strTempPSFile, strPDFFile, "", blnApplySecurity, False, False)

            Catch ex As Exception
                Throw New Exception(ex.ToString, ex)
            Finally

                ' Release process from memory
                If Not IsNothing(objPUB) Then
                    objPUB.ActiveDocument.Close()
                    objPUB.Quit()
                    Marshal.ReleaseComObject(objPUB)
                    objPUB = Nothing
                End If

            End Try
        End If
    End Sub

End Class
