' Opens a publishing document through late-bound COM automation, points its active printer at a
' PostScript printer, prints to a file, puts the document's original printer back and closes the
' application. The G_CreatePDFfromPub overloads print to a uniquely named file under TempFilePath
' and then hand that file to BuildPDF. CreatePSfromPub and G_CreatePSfromPub print to a path the
' caller supplies and stop there. Every method checks that the source file exists before starting
' the application, and each releases the COM object either inline or in its Finally block. Option
' Strict Off is what lets these calls on an Object variable bind at run time.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public NotInheritable Class CreatePDF

#Region "Class Level Variable For Property"
    ''' <summary>
    ''' Error number passed to Err.Raise when the source document is missing; Err.Raise throws, so
    ''' the caller gets it as an exception before any application is started.
    ''' </summary>
#End Region


#Region "Create PDF from Publisher"

#Region " From GreenStreet "

#Region " Using PostScript "
    ''' <summary>
    ''' Prints the document to a temporary PostScript file through strPrinter, or through
    ''' PRINT_DRIVER when strPrinter is blank. It then converts that file to strPDFFile through
    ''' BuildPDF, with an empty job options file and spooling off.
    ''' </summary>
    Public Sub G_CreatePDFfromPub(ByVal strPDFFile As String, ByVal strPubFile As String, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String)

        'Purpose   : This method creates the PostScript file of the Publisher file
        'Variables :
        '  strPubFile  = Publisher file, e.g. C:\Text.pub
        Dim strPrinterName As String
        Dim strTempPS As String
        Dim objPB As Object

        ' The existence check runs outside the Try, so a missing file surfaces as the raised error
        ' itself, not as the wrapped exception from the Catch below.
        If File.Exists(strPubFile) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                       "File " & strPubFile & " " & "does not exist.")
            Exit Sub
        End If

        Try
            ' The application is started on each call and the document opened before ActivePrinter
            ' is read, so the printer saved for restoring is that document's own setting.
            objPB = CreateObject("Publisher.Application")
            'open the Publisher File
            objPB.Open(strPubFile)
            'Get the current default printer
            strPrinterName = objPB.ActiveDocument.ActivePrinter
            'assign a Publisher printer
            If Trim(strPrinter) <> "" Then
                objPB.ActiveDocument.ActivePrinter = strPrinter
            Else
                ' Reached when strPrinter is empty, Nothing or only spaces, because Trim turns
                ' each of these into an empty string, e.g. "  " becomes "".
                objPB.ActiveDocument.ActivePrinter = PRINT_DRIVER
            End If

            ' Builds a fresh unique name under TempFilePath and deletes any file already there, so
            ' the file present after printing comes from this job. The temp path goes to PrintOut
            ' as its third argument, the file to print to, with the first two arguments omitted.
            strTempPS = TempFilePath & UniqueFileName() & ".ps"
            'Delete the file if it exists
            If File.Exists(strTempPS) Then Kill(strTempPS)

            'convert Publisher to PostScript
            objPB.ActiveDocument.PrintOut(, , strTempPS)
            '  display progress
            WaitForFileCreation(strTempPS)
            'Restore default printer
            objPB.ActiveDocument.ActivePrinter = strPrinterName
            'close Publisher
            objPB.ActiveDocument.Close()
            ' The printer is put back before the document closes, because the restore goes through
            ' ActiveDocument and needs the document still open.
            objPB.Quit()
            Marshal.ReleaseComObject(objPB)
            ' Clearing the reference on success means the Finally block finds Nothing and does no
            ' second shutdown. If BuildPDF fails after this point, there is no application left to
            ' clean up.
            objPB = Nothing
            'Convert PostScript to PDF

            BuildPDF(strTempPS, strPDFFile, "", blnApplySecurity, False, False)

        Catch ex As Exception
            ' Wraps any failure in a new exception whose message is the full text of the original,
            ' stack trace included, and keeps the original as InnerException.
            Throw New Exception(ex.ToString(), ex)
        Finally
            ' Holds a live reference only when an error struck before the inline shutdown above,
            ' so the application is still closed on that path.
            If Not objPB Is Nothing Then
                'close Publisher
                Try
                    objPB.ActiveDocument.Close()
                Catch
                End Try
                objPB.Quit()
                Marshal.ReleaseComObject(objPB)
                objPB = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the four-argument overload, except that strJobOptionsFile and blnSpoolJobs are
    ''' passed on to BuildPDF.
    ''' </summary>
    Public Sub G_CreatePDFfromPub(ByVal strPDFFile As String, ByVal strPubFile As String, ByVal blnApplySecurity As Boolean, ByVal strPrinter As String, ByVal blnSpoolJobs As Boolean, ByVal strJobOptionsFile As String)

        'Purpose   : This method creates the PostScript file of the Publisher file
        'Variables :
        '  strPubFile  = Publisher file, e.g. C:\Text.pub
        Dim strPrinterName As String
        Dim strTempPS As String
        Dim objPB As Object

        If File.Exists(strPubFile) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                       "File " & strPubFile & " " & "does not exist.")
            Exit Sub
        End If

        Try
            objPB = CreateObject("Publisher.Application")
            'open the Publisher File
            objPB.Open(strPubFile)
            'Get the current default printer
            strPrinterName = objPB.ActiveDocument.ActivePrinter
            'assign a Publisher printer
            If Trim(strPrinter) <> "" Then
                objPB.ActiveDocument.ActivePrinter = strPrinter
            Else
                objPB.ActiveDocument.ActivePrinter = PRINT_DRIVER
            End If

            strTempPS = TempFilePath & UniqueFileName() & ".ps"
            'Delete the file if it exists
            If File.Exists(strTempPS) Then Kill(strTempPS)

            'convert Publisher to PostScript
            objPB.ActiveDocument.PrintOut(, , strTempPS)
            '  display progress
            WaitForFileCreation(strTempPS)
            'Restore default printer
            objPB.ActiveDocument.ActivePrinter = strPrinterName
            'close Publisher
            objPB.ActiveDocument.Close()
            objPB.Quit()
            Marshal.ReleaseComObject(objPB)
            objPB = Nothing
            'Convert PostScript to PDF

            BuildPDF(strTempPS, strPDFFile, strJobOptionsFile, blnApplySecurity, False, blnSpoolJobs)

        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            If Not objPB Is Nothing Then
                'close Publisher
                Try
                    objPB.ActiveDocument.Close()
                Catch
                End Try
                objPB.Quit()
                Marshal.ReleaseComObject(objPB)
                objPB = Nothing
            End If
        End Try
    End Sub
#End Region

#Region " Using Conventional Method "
    ''' <summary>
    ''' Prints the document to the caller's strPSFile through the printer returned by PrinterName,
    ''' restores the original printer and makes no PDF. Unlike the G_ methods, it shuts the
    ''' application down only in Finally, on success as well as on failure.
    ''' </summary>
    Public Sub CreatePSfromPub(ByVal strPSFile As String, ByVal strPubFile As String)
        'Purpose : Create the PS file from Publisher file
        'Inputs  :  strPSFile, Name of the PS file
        '           strPubFile, Name of the Publisher file

        Dim strPrinterName As String
        Dim objPub As Object

        If File.Exists(strPubFile) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                    "File " & strPubFile & " " & "does not exist.")
            Exit Sub
        End If

        Try
            objPub = CreateObject("Publisher.Application")
            objPub.Open(strPubFile)
            strPrinterName = objPub.ActiveDocument.ActivePrinter
            'assign a Publisher printer
            objPub.ActiveDocument.ActivePrinter = PrinterName()
            ' Deleting an existing strPSFile first means the file found after printing is new
            ' output, not a leftover.
            If File.Exists(strPSFile) Then Kill(strPSFile)
            objPub.ActiveDocument.PrintOut(, , strPSFile)
            '  display progress
            WaitForFileCreation(strPSFile)
            'Restore default printer
            objPub.ActiveDocument.ActivePrinter = strPrinterName
        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            ' objPub is never cleared inside the Try, so this block is the one shutdown path for
            ' both outcomes.
            If Not objPub Is Nothing Then
                Try
                    objPub.ActiveDocument.Close()
                Catch
                End Try
                objPub.Quit()
                Marshal.ReleaseComObject(objPub)
                objPub = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Like the two-argument CreatePSfromPub, but a non-blank strDistiller is used as the printer
    ''' in place of PrinterName().
    ''' </summary>
    Public Sub CreatePSfromPub(ByVal strPSFile As String, ByVal strPubFile As String, ByVal strDistiller As String)
        'Purpose : Create the PS file from Publisher file
        'Inputs  :  strPSFile, Name of the PS file
        '           strPubFile, Name of the Publisher file

        Dim strPrinterName As String
        Dim objPub As Object

        If File.Exists(strPubFile) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                    "File " & strPubFile & " " & "does not exist.")
            Exit Sub
        End If

        Try
            objPub = CreateObject("Publisher.Application")
            objPub.Open(strPubFile)
            strPrinterName = objPub.ActiveDocument.ActivePrinter
            'assign a Publisher printer
            If Len(Trim(strDistiller)) Then
                ' Len returns a count that the non-strict If treats as True when non-zero, so a
                ' name of only spaces (Len 0 after Trim) falls through to PrinterName().
                objPub.ActiveDocument.ActivePrinter = strDistiller
            Else
                objPub.ActiveDocument.ActivePrinter = PrinterName()
            End If
            If File.Exists(strPSFile) Then Kill(strPSFile)
            objPub.ActiveDocument.PrintOut(, , strPSFile)
            '  display progress
            WaitForFileCreation(strPSFile)
            'Restore default printer
            objPub.ActiveDocument.ActivePrinter = strPrinterName
        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            If Not objPub Is Nothing Then
                Try
                    objPub.ActiveDocument.Close()
                Catch
                End Try
                objPub.Quit()
                Marshal.ReleaseComObject(objPub)
                objPub = Nothing
            End If
        End Try
    End Sub

#End Region

#Region " From GreenStreet"
    ''' <summary>
    ''' Prints the document to strPSFile, always through PRINT_DRIVER since there is no printer
    ''' parameter, then restores the original printer and leaves any conversion to PDF to the
    ''' caller.
    ''' </summary>
    Public Sub G_CreatePSfromPub(ByVal strPSFile As String, ByVal strPubFile As String)
        'Purpose   : This method creates the PostScript file of the Publisher file
        'Variables :
        '  strPubFile  = Publisher file, e.g. C:\Text.pub
        Dim strPrinterName As String
        Dim objPB As Object

        If File.Exists(strPubFile) = False Then
            Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                       "File " & strPubFile & " " & "does not exist.")
            Exit Sub
        End If

        Try
            objPB = CreateObject("Publisher.Application")
            'open the Publisher File
            objPB.Open(strPubFile)
            'Get the current default printer
            strPrinterName = objPB.ActiveDocument.ActivePrinter
            'assign a Publisher printer
            objPB.ActiveDocument.ActivePrinter = PRINT_DRIVER
            'Delete the file if it exists
            If File.Exists(strPSFile) Then Kill(strPSFile)
            'convert Publisher to PostScript
            objPB.ActiveDocument.PrintOut(, , strPSFile)
            '  display progress
            WaitForFileCreation(strPSFile)
            'Restore default printer
            objPB.ActiveDocument.ActivePrinter = strPrinterName
        Catch ex As Exception
            Throw New Exception(ex.ToString(), ex)
        Finally
            ' Closes, quits and releases the application on every run that got past CreateObject,
            ' because objPB is not cleared earlier in this method.
            If Not objPB Is Nothing Then
                'close Publisher
                Try
                    objPB.ActiveDocument.Close()
                Catch
                End Try
                objPB.Quit()
                Marshal.ReleaseComObject(objPB)
                objPB = Nothing
            End If
        End Try
    End Sub

#End Region

#End Region

#End Region

End Class
