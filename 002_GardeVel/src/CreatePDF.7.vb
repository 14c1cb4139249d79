' Converts a PDF into a plain text file through Acrobat's COM automation objects. Two public
' overloads run the same steps and differ only in the window captions handed to the helper
' program. Each call opens the output file, creates the Acrobat objects and opens the PDF. When a
' password is given, the PDF is opened through Acrobat's own Open command, with pdfosend.exe
' started beforehand; otherwise it is opened directly. Page text is then read in chunks and
' written as lines, after which the output file is closed, Acrobat is told to exit and its COM
' object is released, and any error is raised again to the caller.
Option Strict Off
Option Explicit On 

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Error number raised when pdfosend.exe is found in neither searched directory.
    ''' </summary>

#Region " Methods "

    ''' <summary>
    ''' Extract the text from a PDF file and place it into a text file
    ''' </summary>
    ''' <param name="strPDFFile">The full path of the PDF file.</param>
    ''' <param name="strTextFile">The full text name to be created from the PDF file.</param>
    ''' <param name="blnDoubleSpace">True if the new text file should be created with a double space between each line, otherwise, the text file will be single spaced.</param>
    ''' <param name="strOpenPassword">The open password to allow Acrobat to display the PDF file's password prompt.</param>
    Public Sub CreateTextfileFromPDF(ByVal strPDFFile As String, ByVal strTextFile As String, ByVal blnDoubleSpace As Boolean, ByVal strOpenPassword As String)
        ' Every error, including the one raised below for a missing helper, jumps to ErrorLabel,
        ' which cleans up and raises it again.
        On Error GoTo ErrorLabel

        Dim acroApp As Object ' Holds the Acrobat application object
        Dim acroAVDoc As Object ' Holds the Acrobat AVDoc object
        Dim blnOpenSuccess As Boolean
        Dim acroPDDoc As Object
        Dim pageCount As Integer
        Dim GetText, acroRect, jsObj As Object
        Dim strOneLine As String
        Dim obj As String
        Dim pPageNum As Object
        Dim intFileNo As Short
        Dim pIndex As Integer
        Dim Index As Integer


        ' The output file is opened before Acrobat is started, so a bad path fails before any COM
        ' object exists; Output mode creates the file or truncates an existing one.
        intFileNo = FreeFile()
        FileOpen(intFileNo, strTextFile, OpenMode.Output, OpenAccess.Default, OpenShare.Default)

        acroApp = CreateObject("AcroExch.App")
        acroPDDoc = CreateObject("AcroExch.PDDoc")


        ' Create an AcroRect Object.
        acroRect = CreateObject("AcroExch.Rect")

        ' Create a PDDoc object.
        acroPDDoc = CreateObject("AcroExch.PDDoc")

        ' A password made only of spaces counts as none, so the PDF is opened directly without any
        ' dialog.
        If Trim(strOpenPassword) <> "" Then
            If File.Exists(m_strWinSysDir & "\pdfosend.exe") = True Then
                ' Both helper instances start hidden and Shell does not wait for them, so they are
                ' already running when the Open command below is executed. Each argument is three
                ' tilde-terminated fields: a tag, a window caption and the text to enter.
                Shell(m_strWinSysDir & "\pdfosend.exe open~open~" & strPDFFile & "~", vbHide, False)
                Shell(m_strWinSysDir & "\pdfosend.exe password~password~" & strOpenPassword & "~", vbHide, False)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") = True Then
                Shell(m_strAppPath & "\pdfosend.exe open~open~" & strPDFFile & "~", vbHide, False)
                Shell(m_strAppPath & "\pdfosend.exe password~password~" & strOpenPassword & "~", vbHide, False)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If


            ' Runs Acrobat's interactive Open command; the helper instances started above enter
            ' the file path and the password.
            acroApp.MenuItemExecute("Open")

            acroAVDoc = CreateObject("AcroExch.AVDoc")
            acroAVDoc.Open(strPDFFile, "")
            ' The document used from here on is whichever one Acrobat reports as active, and its
            ' PDDoc replaces the one created earlier.
            acroAVDoc = acroApp.GetActiveDoc
            acroPDDoc = acroAVDoc.GetPDDoc
            blnOpenSuccess = True

        Else
            ' Without a password the PDF is opened straight into the PDDoc, with no Acrobat window
            ' or dialog.
            pageCount = acroPDDoc.Open(strPDFFile)
            blnOpenSuccess = (pageCount <> 0)

        End If

        'If open successful...
        If blnOpenSuccess Then
            ' Pages are zero-based, so a three-page document visits 0, 1 and 2; a document with no
            ' pages writes nothing.
            For pIndex = 0 To acroPDDoc.GetNumPages - 1 'LOOP FOR EACH PAGE!!!

                pPageNum = acroPDDoc.AcquirePage(pIndex)
                jsObj = pPageNum.GetSize()
                acroRect.Left = 0
                ' The selection rectangle runs from the origin to ten times the page width and
                ' height. For example, a 612 by 792 page gives 6120 by 7920, which reaches past
                ' every page edge, so all text on the page is selected.
                acroRect.Right = jsObj.x * 10
                acroRect.bottom = 0
                acroRect.Top = jsObj.y * 10

                'here we get the text data from the PDF file
                'and write each line into the inital text file
                GetText = acroPDDoc.CreateTextSelect(pIndex, acroRect)
                strOneLine = ""
                ' Chunks accumulate in strOneLine until one contains CR LF, which ends the line.
                ' When single spaced, the CR LF is stripped because PrintLine adds its own, so
                ' "Hello " then "world" & CR LF prints "Hello world". When double spaced, it is
                ' kept, so the same line is followed by an empty one.
                For Index = 0 To GetText.GetNumText - 1
                    ' Lets the calling application process its window messages while a long
                    ' document is extracted.
                    System.Windows.Forms.Application.DoEvents()
                    obj = GetText.GetText(Index)
                    strOneLine = strOneLine & obj
                    If InStr(1, obj, vbCrLf) Then
                        If Not blnDoubleSpace Then
                            strOneLine = Replace(strOneLine, vbCrLf, "")
                        End If

                        PrintLine(intFileNo, strOneLine)
                        strOneLine = ""
                    End If
                Next Index
                ' Writes whatever followed the last line break on the page, or an empty line if
                ' nothing did, so every page ends with a line break. Double spacing adds one more
                ' blank line between pages.
                PrintLine(intFileNo, strOneLine)
                If blnDoubleSpace Then PrintLine(intFileNo, "")

            Next pIndex
        End If

        ' The document is closed before Acrobat is told to exit. ReleaseComObject then drops the
        ' runtime's reference to the application object instead of waiting for garbage collection.
        acroPDDoc.Close()
        FileClose(intFileNo)
        acroApp.Exit()


        acroPDDoc = Nothing
        pPageNum = Nothing
        jsObj = Nothing
        acroRect = Nothing
        GetText = Nothing

        Marshal.ReleaseComObject(acroApp)
        acroApp = Nothing
        Exit Sub

ErrorLabel:
        ' Mirrors the success path, but checks each object for Nothing because the error may occur
        ' before it was created.
        FileClose(intFileNo)
        If acroPDDoc IsNot Nothing Then
            acroPDDoc.Close(True)
            acroPDDoc = Nothing
        End If


        If pPageNum IsNot Nothing Then pPageNum = Nothing
        If jsObj IsNot Nothing Then jsObj = Nothing
        If acroRect IsNot Nothing Then acroRect = Nothing
        If GetText IsNot Nothing Then GetText = Nothing

        ' Acrobat is told to exit even on failure, so a failed conversion does not leave it
        ' running for the next call.
        If acroApp IsNot Nothing Then
            acroApp.Exit()

            Marshal.ReleaseComObject(acroApp)
            acroApp = Nothing
        End If

        ' Raises the original number and description again, with the source replaced by this
        ' assembly's name, so callers see Acrobat, file and helper errors in the same form.
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, Err.Description)
    End Sub

    ''' <summary>
    ''' Extract the text from a PDF file and place it into a text file
    ''' </summary>
    ''' <param name="strPDFFile">The full path of the PDF file.</param>
    ''' <param name="strTextFile">The full text name to be created from the PDF file.</param>
    ''' <param name="blnDoubleSpace">True if the new text file should be created with a double space between each line, otherwise, the text file will be single spaced.</param>
    ''' <param name="strOpenPassword">The open password to allow Acrobat to display the PDF file's password prompt.</param>
    ''' <param name="strOpenWindowCaption">The open window's caption located in your application's resource file (locale specific).</param>
    ''' <param name="strPasswordWindowCaption">The password open window's caption located in your application's resource file (locale specific).</param>
    Public Sub CreateTextfileFromPDF(ByVal strPDFFile As String, ByVal strTextFile As String, ByVal blnDoubleSpace As Boolean, ByVal strOpenPassword As String, _
                                    ByVal strOpenWindowCaption As String, ByVal strPasswordWindowCaption As String)
        ' Follows the four-argument overload step for step; only the captions given to the helper
        ' differ.
        On Error GoTo ErrorLabel

        Dim acroApp As Object ' Holds the Acrobat application object
        Dim acroAVDoc As Object ' Holds the Acrobat AVDoc object
        Dim blnOpenSuccess As Boolean
        Dim acroPDDoc As Object
        Dim pageCount As Integer
        Dim GetText, acroRect, jsObj As Object
        Dim strOneLine As String
        Dim obj As String
        Dim pPageNum As Object
        Dim intFileNo As Short
        Dim pIndex As Integer
        Dim Index As Integer


        intFileNo = FreeFile()
        FileOpen(intFileNo, strTextFile, OpenMode.Output, OpenAccess.Default, OpenShare.Default)

        acroApp = CreateObject("AcroExch.App")
        acroPDDoc = CreateObject("AcroExch.PDDoc")


        ' Create an AcroRect Object.
        acroRect = CreateObject("AcroExch.Rect")

        ' Create a PDDoc object.
        acroPDDoc = CreateObject("AcroExch.PDDoc")

        If Trim(strOpenPassword) <> "" Then
            ' Blank captions fall back to "open" and "password", so passing two empty strings
            ' behaves exactly like the four-argument overload.
            If Trim(strOpenWindowCaption) = "" Then strOpenWindowCaption = "open"
            If Trim(strPasswordWindowCaption) = "" Then strPasswordWindowCaption = "password"

            If File.Exists(m_strWinSysDir & "\pdfosend.exe") = True Then
                ' The caption fills the second field, so a caption "Abrir" produces "open~Abrir~"
                ' followed by the PDF path and a closing tilde.
                Shell(m_strWinSysDir & "\pdfosend.exe open~" & strOpenWindowCaption & "~" & strPDFFile & "~", vbHide, False)
                Shell(m_strWinSysDir & "\pdfosend.exe password~" & strPasswordWindowCaption & "~" & strOpenPassword & "~", vbHide, False)
            ElseIf File.Exists(m_strAppPath & "\pdfosend.exe") = True Then
                Shell(m_strAppPath & "\pdfosend.exe open~" & strOpenWindowCaption & "~" & strPDFFile & "~", vbHide, False)
                Shell(m_strAppPath & "\pdfosend.exe password~" & strPasswordWindowCaption & "~" & strOpenPassword & "~", vbHide, False)
            Else
                Err.Raise(APP_ERROR, , PDFSEND_MSG)
            End If


            ' Must come after both helpers are started, because the command opens the dialogs they
            ' are meant to fill in.
            acroApp.MenuItemExecute("Open")

            acroAVDoc = CreateObject("AcroExch.AVDoc")
            acroAVDoc.Open(strPDFFile, "")
            acroAVDoc = acroApp.GetActiveDoc
            acroPDDoc = acroAVDoc.GetPDDoc
            blnOpenSuccess = True

        Else
            pageCount = acroPDDoc.Open(strPDFFile)
            blnOpenSuccess = (pageCount <> 0)

        End If

        'If open successful...
        If blnOpenSuccess Then
            For pIndex = 0 To acroPDDoc.GetNumPages - 1 'LOOP FOR EACH PAGE!!!

                pPageNum = acroPDDoc.AcquirePage(pIndex)
                jsObj = pPageNum.GetSize()
                acroRect.Left = 0
                ' Ten times the page size, as in the other overload, so the selection covers the
                ' whole page.
                acroRect.Right = jsObj.x * 10
                acroRect.bottom = 0
                acroRect.Top = jsObj.y * 10

                'here we get the text data from the PDF file
                'and write each line into the inital text file
                GetText = acroPDDoc.CreateTextSelect(pIndex, acroRect)
                strOneLine = ""
                For Index = 0 To GetText.GetNumText - 1
                    System.Windows.Forms.Application.DoEvents()
                    obj = GetText.GetText(Index)
                    strOneLine = strOneLine & obj
                    ' A chunk containing CR LF completes the line; the CR LF is kept only when
                    ' double spacing.
                    If InStr(1, obj, vbCrLf) Then
                        If Not blnDoubleSpace Then
                            strOneLine = Replace(strOneLine, vbCrLf, "")
                        End If

                        PrintLine(intFileNo, strOneLine)
                        strOneLine = ""
                    End If
                Next Index
                ' Flushes the page's trailing partial line, possibly empty.
                PrintLine(intFileNo, strOneLine)
                If blnDoubleSpace Then PrintLine(intFileNo, "")

            Next pIndex
        End If

        ' Same release order as the other overload: document, output file, then the application.
        acroPDDoc.Close()
        FileClose(intFileNo)
        acroApp.Exit()


        acroPDDoc = Nothing
        pPageNum = Nothing
        jsObj = Nothing
        acroRect = Nothing
        GetText = Nothing

        Marshal.ReleaseComObject(acroApp)
        acroApp = Nothing
        Exit Sub

ErrorLabel:
        FileClose(intFileNo)
        If acroPDDoc IsNot Nothing Then
            acroPDDoc.Close(True)
            acroPDDoc = Nothing
        End If


        If pPageNum IsNot Nothing Then pPageNum = Nothing
        If jsObj IsNot Nothing Then jsObj = Nothing
        If acroRect IsNot Nothing Then acroRect = Nothing
        If GetText IsNot Nothing Then GetText = Nothing

        If acroApp IsNot Nothing Then
            acroApp.Exit()

            Marshal.ReleaseComObject(acroApp)
            acroApp = Nothing
        End If

        ' Re-raised with this assembly's name as source, so the caller receives the original error
        ' number.
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, Err.Description)
    End Sub

#End Region

End Class
