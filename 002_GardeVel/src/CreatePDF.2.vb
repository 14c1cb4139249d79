' Three overloads of CreateThumbnailImages open a PDF through Acrobat's late-bound COM objects and
' walk its pages in order. For each page they render a zoomed area to the system clipboard, read
' it back as a Bitmap and save it as an image named after the PDF's base name plus a 1-based page
' number. Each page overwrites the clipboard, so the copy must come right before the read. The
' thumbnail methods return 1 on success and -1 when the open fails or any runtime error occurs.
' SetDefPrinter selects a printer by name through WMI, and OneDArrayToTextFile writes array
' elements one per line, returning 1, -1 or -2.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Math

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Saves page images in the PDF's own folder at a fixed zoom of 10 percent, always as JPEG.
    ''' </summary>
    Public Function CreateThumbnailImages(ByVal strPDF As String) As Int16

        'PURPOSE: Create thumbnail images for each PDF page
        'IMPORTANT! CAN ONLY BE USED IN 32-BIT ENVIRONMENT

        'Variables
        Dim objPDDoc As Object
        Dim objPDPage As Object
        Dim arrBounds As Object
        Dim objRect As Object
        Dim intPageCount As Integer
        Dim intResult As Integer
        Dim intCounter As Integer
        Dim sZoom As Int16
        Dim ClipboardData As System.Windows.Forms.IDataObject
        Dim bmp As System.Drawing.Bitmap
        Dim thumb As System.Drawing.Image
        Dim strPath As String, strFileName As String
        Dim bmpTemp As System.Drawing.Bitmap
        Dim x As Integer, y As Integer

        ' Any runtime error after this point, including one raised by a late-bound COM call, jumps
        ' to ErrHandler, so the caller gets -1 instead of an exception.
        On Error GoTo ErrHandler

        'Create the application object
        objPDDoc = CreateObject("AcroExch.PDDoc")

        'Open the file
        intResult = objPDDoc.Open(strPDF)
        ' Acrobat's Open returns nonzero on success; zero takes the Else branch, which holds the
        ' same cleanup code that errors jump to.
        If intResult <> 0 Then


            'Get the page count from the file
            intPageCount = objPDDoc.GetNumPages()

            'Set the zoom 
            sZoom = 10

            'Get the file directory

            strPath = Microsoft.VisualBasic.Left(strPDF, InStrRev(strPDF, "\"))

            'And the file name
            strFileName = Microsoft.VisualBasic.Mid(strPDF, InStrRev(strPDF, "\") + 1)
            ' For C:\Docs\report.final.pdf the path is C:\Docs\ and the name is cut at the last
            ' dot, giving report.final. A name without a dot asks Left for length -1, which raises an
            ' error and returns -1.
            strFileName = Microsoft.VisualBasic.Left(strFileName, InStrRev(strFileName, ".") - 1)

            'Create a rectangle object
            objRect = CreateObject("AcroExch.Rect")

            

            ' 38 by 52 pixels is the size passed to GetThumbnailImage; bmpTemp adds 7 to each
            ' side, giving 45 by 59.
            x = 38
            y = 52

            'Loop through all the pages
            For intCounter = 1 To intPageCount

                'Get the page object
                objPDPage = objPDDoc.AcquirePage(intCounter - 1)

                'Find out how big this page is
                arrBounds = objPDPage.GetSize()

                'Set the rectangle size
                'Note: This should be the same ratio as the source page.
                'A LETTER is 612 H 792 W. Our TIF image size is 3086 H 2629 W.
                'Ratio is 4.17 : 3.32
                objRect.Left = 0
                ' The rectangle is the page size scaled by the zoom percentage. For a 612 by 792
                ' point page at zoom 10, Right is 61.2 and bottom is 79.2.
                objRect.Right = arrBounds.x * sZoom / 100
                objRect.Top = 0
                objRect.bottom = arrBounds.y * sZoom / 100

                'Copy the page to the clipboard with the specified rect

                objPDPage.CopyToClipboard(objRect, 0, 0, sZoom)


                'Paste the image from the clipboard to the bitmap
                'This is found under the System.Windows.Forms.IDataObject class
                ClipboardData = System.Windows.Forms.Clipboard.GetDataObject()
                ' Reads back what CopyToClipboard just placed there. If the clipboard holds no
                ' bitmap, bmp is Nothing and the next call raises an error, sending control to
                ' ErrHandler. The .NET Clipboard class also needs an STA thread.
                bmp = CType(ClipboardData.GetData(System.Windows.Forms.DataFormats.Bitmap), System.Drawing.Bitmap)

                'Create the thumbnail
                thumb = bmp.GetThumbnailImage(x, y, Nothing, IntPtr.Zero)

                bmpTemp = New System.Drawing.Bitmap(x + 7, y + 7, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

                'Save the file
                'We also have to save it to different names so the numbers differ.
                'Save the file as a jpg
                bmp.Save(strPath & strFileName & "_" & CStr(intCounter) & ".jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
            Next intCounter

            'Close the file
            objPDDoc.Close()

            'Take the object out of memory
            Call Marshal.ReleaseComObject(objPDDoc)

            'Reset all the variables, remove them from memory (clean up)
            objPDDoc = Nothing
            objPDPage = Nothing
            objRect = Nothing

            'Return success
            CreateThumbnailImages = 1

        Else
' Reached when Open returns zero or when any error occurs. The Nothing test covers errors raised
' before CreateObject returned a document.
ErrHandler:

            ' Closes and releases the document only if it was created, so a failed CreateObject
            ' does not cause a second error here.
            If objPDDoc Is Nothing = False Then
                objPDDoc.Close()
                Call Marshal.ReleaseComObject(objPDDoc)
                objPDDoc = Nothing
            End If

            'Reset all the variables, remove them from memory ("clean up" )
            objPDPage = Nothing
            objRect = Nothing
            'Return failure
            CreateThumbnailImages = -1
        End If

    End Function

    ''' <summary>
    ''' Same steps as the one-argument overload, but saves into strDir, which falls back to the
    ''' PDF's folder when it is blank or whitespace.
    ''' </summary>
    Public Function CreateThumbnailImages(ByVal strPDF As String, ByVal strDir As String) As Int16

        'PURPOSE: Create thumbnail images for each PDF page
        'IMPORTANT! CAN ONLY BE USED IN 32-BIT ENVIRONMENT

        'Variables
        Dim objPDDoc As Object
        Dim objPDPage As Object
        Dim arrBounds As Object
        Dim objRect As Object
        Dim intPageCount As Integer
        Dim intResult As Integer
        Dim intCounter As Integer
        Dim sZoom As Int16
        Dim ClipboardData As System.Windows.Forms.IDataObject
        Dim bmp As System.Drawing.Bitmap
        Dim thumb As System.Drawing.Image
        Dim strFileName As String
        Dim bmpTemp As System.Drawing.Bitmap
        Dim x As Integer, y As Integer

        ' Errors from COM, clipboard or file calls all route to ErrHandler, giving -1.
        On Error GoTo ErrHandler

        'Create the application object
        objPDDoc = CreateObject("AcroExch.PDDoc")

        'Open the file
        intResult = objPDDoc.Open(strPDF)
        ' Nonzero means Acrobat opened the file; zero falls to the failure branch.
        If intResult <> 0 Then


            'Get the page count from the file
            intPageCount = objPDDoc.GetNumPages()

            'Set the zoom 
            sZoom = 10

            'Determine the save directory
            If Trim(strDir) = "" Then
                'Same directory as the .pdf file
                strDir = Microsoft.VisualBasic.Left(strPDF, InStrRev(strPDF, "\"))
            ElseIf Microsoft.VisualBasic.Right(strDir, 1) <> "\" Then
                ' Adds the separator so the concatenated path works. C:\Out becomes C:\Out\, and
                ' page 3 of report.pdf is saved as C:\Out\report_3.jpg.
                strDir = strDir & "\"
            End If

            'And the file name
            strFileName = Microsoft.VisualBasic.Mid(strPDF, InStrRev(strPDF, "\") + 1)
            ' Keeps the text before the last dot of the file name. A dotless name raises an error
            ' here, and the method returns -1.
            strFileName = Microsoft.VisualBasic.Left(strFileName, InStrRev(strFileName, ".") - 1)

            'Create a rectangle object
            objRect = CreateObject("AcroExch.Rect")
            

            x = 38
            y = 52

            'Loop through all the pages
            For intCounter = 1 To intPageCount

                'Get the page object
                objPDPage = objPDDoc.AcquirePage(intCounter - 1)

                'Find out how big this page is
                arrBounds = objPDPage.GetSize()

                'Set the rectangle size
                'Note: This should be the same ratio as the source page.
                'A LETTER is 612 H 792 W. Our TIF image size is 3086 H 2629 W.
                'Ratio is 4.17 : 3.32
                objRect.Left = 0
                ' At zoom 10, a 612 by 792 point page gives a 61.2 by 79.2 rectangle.
                objRect.Right = arrBounds.x * sZoom / 100
                objRect.Top = 0
                objRect.bottom = arrBounds.y * sZoom / 100

                'Copy the page to the clipboard with the specified rect

                objPDPage.CopyToClipboard(objRect, 0, 0, sZoom)


                'Paste the image from the clipboard to the bitmap
                'This is found under the System.Windows.Forms.IDataObject class
                ClipboardData = System.Windows.Forms.Clipboard.GetDataObject()
                ' The bitmap comes from the shared system clipboard, so anything else writing to
                ' it between these two calls would change what gets saved.
                bmp = CType(ClipboardData.GetData(System.Windows.Forms.DataFormats.Bitmap), System.Drawing.Bitmap)

                'Create the thumbnail
                thumb = bmp.GetThumbnailImage(x, y, Nothing, IntPtr.Zero)

                ' Allocates a 45 by 59 ARGB bitmap from the 38 by 52 size plus 7.
                bmpTemp = New System.Drawing.Bitmap(x + 7, y + 7, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

                'Save the file
                'We also have to save it to different names so the numbers differ.
                'Save the file as a jpg
                bmp.Save(strDir & strFileName & "_" & CStr(intCounter) & ".jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
            Next intCounter

            'Close the file
            objPDDoc.Close()

            'Take the object out of memory
            Call Marshal.ReleaseComObject(objPDDoc)

            'Reset all the variables, remove them from memory (clean up)
            objPDDoc = Nothing
            objPDPage = Nothing
            objRect = Nothing

            'Return success
            CreateThumbnailImages = 1

        Else
' Shared exit for a failed Open and for any trapped error; it returns -1.
ErrHandler:

            ' Skips Close and release when the document object was never created.
            If objPDDoc Is Nothing = False Then
                objPDDoc.Close()
                Call Marshal.ReleaseComObject(objPDDoc)
                objPDDoc = Nothing
            End If

            'Reset all the variables, remove them from memory ("clean up" )
            objPDPage = Nothing
            objRect = Nothing
            'Return failure
            CreateThumbnailImages = -1
        End If

    End Function

    ''' <summary>
    ''' Adds a caller-chosen zoom percentage and output format to the directory overload; the save
    ''' directory rules match it.
    ''' </summary>
    Public Function CreateThumbnailImages(ByVal strPDF As String, ByVal strDir As String, ByVal shtZoom As Int16, ByVal intImageType As ImageType) As Int16

        'PURPOSE: Create thumbnail images for each PDF page
        'IMPORTANT! CAN ONLY BE USED IN 32-BIT ENVIRONMENT

        'Variables
        Dim objPDDoc As Object
        Dim objPDPage As Object
        Dim arrBounds As Object
        Dim objRect As Object
        Dim intPageCount As Integer
        Dim intResult As Integer
        Dim intCounter As Integer
        Dim ClipboardData As System.Windows.Forms.IDataObject
        Dim bmp As System.Drawing.Bitmap
        Dim thumb As System.Drawing.Image
        Dim strFileName As String
        Dim bmpTemp As System.Drawing.Bitmap
        Dim x As Integer, y As Integer

        ' Any error, including an unsupported save format, ends in ErrHandler with -1.
        On Error GoTo ErrHandler

        'Create the application object
        objPDDoc = CreateObject("AcroExch.PDDoc")

        'Open the file
        intResult = objPDDoc.Open(strPDF)
        ' Zero from Open means the file could not be opened, so the method returns -1 without
        ' touching pages.
        If intResult <> 0 Then


            'Get the page count from the file
            intPageCount = objPDDoc.GetNumPages()

            'Set the zoom 
            If shtZoom < 0 Or shtZoom > 100 Then shtZoom = 10

            'Determine the save directory
            If Trim(strDir) = "" Then
                'Same directory as the .pdf file
                strDir = Microsoft.VisualBasic.Left(strPDF, InStrRev(strPDF, "\"))
            ElseIf Microsoft.VisualBasic.Right(strDir, 1) <> "\" Then
                ' Makes sure strDir ends with a backslash before file names are appended.
                strDir = strDir & "\"
            End If

            'And the file name
            strFileName = Microsoft.VisualBasic.Mid(strPDF, InStrRev(strPDF, "\") + 1)
            ' The base name stops at the last dot, so a.b.pdf yields a.b. A name with no dot raises
            ' an error and returns -1.
            strFileName = Microsoft.VisualBasic.Left(strFileName, InStrRev(strFileName, ".") - 1)

            'Create a rectangle object
            objRect = CreateObject("AcroExch.Rect")

            ' Fixed 38 by 52 size handed to GetThumbnailImage, independent of shtZoom.
            x = 38
            y = 52

            'Loop through all the pages
            For intCounter = 1 To intPageCount

                'Get the page object
                objPDPage = objPDDoc.AcquirePage(intCounter - 1)

                'Find out how big this page is
                arrBounds = objPDPage.GetSize()

                'Set the rectangle size
                'Note: This should be the same ratio as the source page.
                'A LETTER is 612 H 792 W. Our TIF image size is 3086 H 2629 W.
                'Ratio is 4.17 : 3.32
                objRect.Left = 0
                ' Uses the checked shtZoom. A value outside 0 to 100, such as 150, was replaced by
                ' 10 above; 0 passes the check and gives a zero-size rectangle.
                objRect.Right = arrBounds.x * shtZoom / 100
                objRect.Top = 0
                objRect.bottom = arrBounds.y * shtZoom / 100

                'Copy the page to the clipboard with the specified rect

                objPDPage.CopyToClipboard(objRect, 0, 0, shtZoom)


                'Paste the image from the clipboard to the bitmap
                'This is found under the System.Windows.Forms.IDataObject class
                ClipboardData = System.Windows.Forms.Clipboard.GetDataObject()
                ' The bitmap read here is what the save step writes, whatever format is chosen.
                bmp = CType(ClipboardData.GetData(System.Windows.Forms.DataFormats.Bitmap), System.Drawing.Bitmap)

                'Create the thumbnail
                thumb = bmp.GetThumbnailImage(x, y, Nothing, IntPtr.Zero)

                ' 38+7 by 52+7 gives a 45 by 59 pixel ARGB bitmap.
                bmpTemp = New System.Drawing.Bitmap(x + 7, y + 7, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

                'Save the file
                'We also have to save it to different names so the numbers differ.
                'Which image type?  Default to jpeg
                Select Case intImageType
                    ' Each case picks both the file extension and the matching GDI+ ImageFormat,
                    ' so the two stay in step.
                    Case ImageType.pdoBMP
                        'Save the file as a bmp (windows independent files)
                        bmp.Save(strDir & strFileName & "_" & CStr(intCounter) & ".bmp", System.Drawing.Imaging.ImageFormat.Bmp)
                    ' EMF output needs an encoder for ImageFormat.Emf; without one the result is -1.
                    Case ImageType.pdoEMF
                        'Save the file as a emf (enhanced metafiles)
                        bmp.Save(strDir & strFileName & "_" & CStr(intCounter) & ".emf", ImageEncoder(System.Drawing.Imaging.ImageFormat.Emf), Nothing)
                    ' GIF output is limited to a 256-colour palette.
                    Case ImageType.pdoGIF
                        'Save the file as a gif (graphical interchange format, color palette of 256)
                        bmp.Save(strDir & strFileName & "_" & CStr(intCounter) & ".gif", System.Drawing.Imaging.ImageFormat.Gif)
                    ' ICO output needs an encoder for ImageFormat.Icon; without one the result is -1.
                    Case ImageType.pdoICO
                        'NOTE: Windows Only
                        'Save the file as an icon
                        bmp.Save(strDir & strFileName & "_" & CStr(intCounter) & ".ico", ImageEncoder(System.Drawing.Imaging.ImageFormat.Icon), Nothing)
                    ' An explicit JPEG choice produces the same file as the Case Else default.
                    Case ImageType.pdoJPG
                        'Save the file as a jpg (jpeg, compression)
                        bmp.Save(strDir & strFileName & "_" & CStr(intCounter) & ".jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
                    ' PNG output is lossless.
                    Case ImageType.pdoPNG
                        'Save the file as a png
                        bmp.Save(strDir & strFileName & "_" & CStr(intCounter) & ".png", System.Drawing.Imaging.ImageFormat.Png)
                    ' TIFF output goes through GDI+ Save with ImageFormat.Tiff.
                    Case ImageType.pdoTIF
                        'Save the file as a tiff
                        bmp.Save(strDir & strFileName & "_" & CStr(intCounter) & ".tif", System.Drawing.Imaging.ImageFormat.Tiff)
                    ' WMF output needs an encoder for ImageFormat.Wmf; without one the result is -1.
                    Case ImageType.pdoWMF
                        'NOTE: Windows Only
                        'Save the file as a wmf (windows metafile)
                        bmp.Save(strDir & strFileName & "_" & CStr(intCounter) & ".wmf", ImageEncoder(System.Drawing.Imaging.ImageFormat.Wmf), Nothing)
                    ' Any ImageType value not listed above is written as .jpg.
                    Case Else
                        'Default, save the file as a jpg
                        bmp.Save(strDir & strFileName & "_" & CStr(intCounter) & ".jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
                End Select

            Next intCounter

            'Close the file
            objPDDoc.Close()

            'Take the object out of memory
            Call Marshal.ReleaseComObject(objPDDoc)

            'Reset all the variables, remove them from memory (clean up)
            objPDDoc = Nothing
            objPDPage = Nothing
            objRect = Nothing

            'Return success
            CreateThumbnailImages = 1

        Else
' Entered on a failed Open or on any trapped error; it releases the document if one exists and
' returns -1.
ErrHandler:

            ' True only when the document object exists, so cleanup never calls Close on Nothing.
            If objPDDoc Is Nothing = False Then
                objPDDoc.Close()
                Call Marshal.ReleaseComObject(objPDDoc)
                objPDDoc = Nothing
            End If

            'Reset all the variables, remove them from memory ("clean up" )
            objPDPage = Nothing
            objRect = Nothing
            'Return failure
            CreateThumbnailImages = -1
        End If

    End Function

    ''' <summary>
    ''' Makes the first installed printer whose name matches strPrinter the Windows default. The
    ''' name match ignores case.
    ''' </summary>
    Public Sub SetDefPrinter(ByVal strPrinter As String)
        'Purpose: Change the default printer

        'Variables
        Dim objList As System.Management.ManagementObjectSearcher
        Dim objItem As System.Management.ManagementObject
        Dim objReturn As Object
        Dim objItems As System.Management.ManagementObjectCollection

        ' Every error is skipped, so the caller gets no sign of a failed query or of no matching
        ' printer.
        On Error Resume Next

        'Get a list of all the printers on the system
        objList = New System.Management.ManagementObjectSearcher("Select * from Win32_Printer")

        'Loop through each printer in the collection
        objItems = objList.Get
        ' The query returns one ManagementObject per installed printer, checked in the order WMI
        ' gives them.
        For Each objItem In objItems

            'If this is the printer we want, make it the default!
            If StrComp(objItem("Name"), strPrinter, CompareMethod.Text) = 0 Then
                ' Calls the WMI SetDefaultPrinter method on the matching printer object.
                Call objItem.InvokeMethod("SetDefaultPrinter", objReturn)
                ' Stops at the first match, so a later printer with the same name is never
                ' reached.
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes each element of dimension 1 to strTextFile, one per line. Returns 1 on success, -1
    ''' when varArray is not an array (for example Nothing), and -2 on any runtime error.
    ''' </summary>
    Public Function OneDArrayToTextFile(ByVal varArray As Array, ByVal strTextFile As String, Optional ByVal blnQuotes As Boolean = False) As Int16

        'PURPOSE: Take the values of a one-dimensional array and put into a text file
        Dim shtFile As Int16
        Dim lngCounter As Integer

        ' Errors from opening, writing or indexing the array jump to ErrHandler and give -2.
        On Error GoTo ErrHandler

        'Ensure that this is an array
        If IsArray(varArray) = False Then
            ' Nothing fails IsArray, so a missing array returns -1 before any file is opened.
            OneDArrayToTextFile = -1
            Exit Function
        End If

        'Get a free file handle
        shtFile = FreeFile()

        'Open up the file
        FileOpen(shtFile, strTextFile, OpenMode.Output)

        'Loop through the array, dumping out the values
        For lngCounter = LBound(varArray, 1) To UBound(varArray, 1)
            ' With blnQuotes True, each value is wrapped in double quotes, so abc is written as
            ' "abc".
            If blnQuotes = True Then
                ' The quote characters are concatenated around the value, which is converted to
                ' text before PrintLine writes it.
                PrintLine(shtFile, """"c & varArray(lngCounter) & """"c)
            Else
                ' PrintLine ends each value with a line break, giving one element per line.
                PrintLine(shtFile, varArray(lngCounter))
            End If
        Next

        'Close the file
        FileClose(shtFile)
        ' Reached only after every element has been written and the file closed.
        OneDArrayToTextFile = 1
        Exit Function

' Reached on any runtime error after On Error GoTo, such as a bad path or a multi-dimensional
' array indexed with one subscript.
ErrHandler:
        OneDArrayToTextFile = -2
    End Function

End Class
