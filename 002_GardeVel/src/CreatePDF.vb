' Reads the installed Access version from the registry and turns one page of a PDF into an image
' file through the AcroExch COM objects and the Windows clipboard. Each CreateThumbnailImage
' overload opens the PDF as a PDDoc and acquires a page. It asks that page to copy a zoomed
' rectangle onto the clipboard, reads the bitmap back through Windows Forms, and saves it beside
' the PDF or under a name the caller gives. The overloads use only local variables and differ only
' in which page, zoom, output name and image format they use. Every overload returns 1 after
' saving and -1 when the PDF does not open or any step raises an error.
Imports System.IO
Imports System.Reflection.Assembly

Partial Public NotInheritable Class CreatePDF

    Private Const PDFSEND_MSG As String = "Error! Can't find file PDFOSEND.EXE. Please copy this file into the same path as PDFMCLS.DLL or into your Window's System32 Directory."
    Private Const EXPIRE_MSG As String = "The trial version of PDF Maker Class .NET has expired. Order now from web page http://www.pdf-vendor.example" & vbNewLine & "Send emails to sales@pdf-vendor.example"
    Private Const INCOMPATIBLE_MSG As String = "This function compatible with Acrobat 6.0 and greater."
    Private Const VERSION7_MSG As String = "This function compatible with Acrobat 7.0 and greater."
    Private Const MAX_USES As Short = 100
    Private Const PRINT_DRIVER As String = "Generic PostScript Printer"
    Private Const EXPIRE_MSG2 As String = "Your trial version of PDF Maker Class .NET has expired. Click 'Yes' to purchase the Visual Basic .NET source code for only $199.95 or click 'No' to purchase the DLL for only $99.95."

    Private m_strDefPrinter As String
    Private m_strAppPath As String
    Private m_strWinSysDir As String
    Private m_AccVer As Integer
    Private avance As Short
    Private bytUses As Byte
    Private blnRan As Boolean
    Private blnExpired As Boolean

    ''' <summary>
    ''' Reads the CurVer value under Access.Application and returns the number after its last dot,
    ''' so a value of Access.Application.11 gives 11. On Error Resume Next lets each line run on
    ''' past a failure, so a missing key or a non-numeric tail raises no exception to the caller.
    ''' </summary>
    Public Function AccessVersion() As Integer
        Dim objRegKey As Microsoft.Win32.RegistryKey
        Dim strVersion As String = String.Empty
        On Error Resume Next
        ' The key is opened read-only (False), so no write access to HKLM is needed.
        objRegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\Classes\\Access.Application\\CurVer", False)
        strVersion = objRegKey.GetValue(strVersion, "DEFAULT-VALUE")
        objRegKey.Close()
        objRegKey = Nothing
        ' LastIndexOf returns -1 when there is no dot, and adding 1 then keeps the whole string.
        strVersion = strVersion.Substring(strVersion.LastIndexOf(".") + 1)
        Return CInt(strVersion)
    End Function

    ''' <summary>
    ''' Renders the first page at a fixed zoom of 10 percent and saves it as a JPEG next to the PDF,
    ''' with the PDF's extension replaced by jpg.
    ''' </summary>
    <System.ComponentModel.Description("Create Thumbnails")> _
    Public Function CreateThumbnailImage(ByVal strPDF As String) As Short
        Dim dbo, objImgPage, obj1, objImgRect As Object
        Dim i As System.Windows.Forms.IDataObject
        Dim img As System.Drawing.Image
        Dim intPageCount, blnSuccess, intWidth, intHeight As Integer
        Dim bmp1 As System.Drawing.Bitmap
        Dim shtZoom As Short
        Dim strImageFile As String

        On Error GoTo ERROR_HANDLER
        ' This is late-bound creation, so it fails and jumps to ERROR_HANDLER if the AcroExch
        ' classes are not registered.
        dbo = CreateObject("AcroExch.PDDoc")
        ' Open returns a COM Boolean that is kept in an Integer; a false result skips the If block
        ' and falls through into ERROR_HANDLER, which returns -1.
        blnSuccess = dbo.Open(strPDF)
        If blnSuccess Then

            intPageCount = dbo.GetNumPages()

            ' AcquirePage takes a zero-based index, so 0 is the first page.
            objImgPage = dbo.AcquirePage(0)
            obj1 = objImgPage.GetSize()

            objImgRect = CreateObject("AcroExch.Rect")
            objImgRect.Left = 0
            shtZoom = 10
            ' GetSize gives the page size in points, and the rectangle is scaled by the same zoom
            ' passed to CopyToClipboard, so a 612 by 792 page at zoom 10 yields a rectangle of
            ' about 61 by 79.
            objImgRect.Right = obj1.x * shtZoom / 100
            objImgRect.Top = 0
            objImgRect.bottom = obj1.y * shtZoom / 100

            ' copy the bits to the clipboard
            Call objImgPage.CopyToClipboard(objImgRect, 0, 0, shtZoom)

            ' Paste into VB.NET bitmap.
            i = System.Windows.Forms.Clipboard.GetDataObject()
            ' The clipboard is shared by all processes, so this reads whatever bitmap the page
            ' copy left on it; Windows Forms clipboard calls also need an STA thread.
            bmp1 = CType(i.GetData(System.Windows.Forms.DataFormats.Bitmap), System.Drawing.Bitmap)

            intWidth = 4 / 4 * 38
            intHeight = 52
            img = bmp1.GetThumbnailImage(intWidth, intHeight, Nothing, IntPtr.Zero)
            Dim imgBorderless As New System.Drawing.Bitmap(intWidth + 7, intHeight + 7, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

            ' InStrRev finds the last dot and Left$ keeps it, so C:\docs\report.pdf becomes
            ' C:\docs\report. and then C:\docs\report.jpg.
            strImageFile = Left$(strPDF, InStrRev(strPDF, "."))
            strImageFile = strImageFile & "jpg"
            bmp1.Save(strImageFile, System.Drawing.Imaging.ImageFormat.Jpeg)
            img.Dispose()
            imgBorderless.Dispose()
            bmp1.Dispose()

            'Close and Release memory and references
            dbo.Close()
            ' ReleaseComObject drops the runtime wrapper's reference so the document object is
            ' freed now rather than at garbage collection, and it runs after Close so the file is
            ' closed first.
            Marshal.ReleaseComObject(dbo)
            dbo = Nothing
            objImgPage = Nothing
            objImgRect = Nothing

            Return 1
        End If
' Control reaches this label both from a raised error and by falling out of the If when Open
' fails; dbo is Nothing only when CreateObject itself failed.
ERROR_HANDLER:
        If dbo IsNot Nothing Then
            'Close and Release memory and references
            dbo.Close()
            Marshal.ReleaseComObject(dbo)
            dbo = Nothing
        End If
        objImgPage = Nothing
        objImgRect = Nothing

        Return -1
    End Function

    ''' <summary>
    ''' Renders the page the same way as the one-argument overload, but strFile chooses the output
    ''' name, and a blank value falls back to the PDF's own path.
    ''' </summary>
    Public Function CreateThumbnailImage(ByVal strPDF As String, ByVal strFile As String) As Short
        Dim dbo, objImgPage, obj1, objImgRect As Object
        Dim i As System.Windows.Forms.IDataObject
        Dim img As System.Drawing.Image
        Dim intPageCount, blnSuccess, intWidth, intHeight As Integer
        Dim bmp1 As System.Drawing.Bitmap
        Dim shtZoom As Short

        On Error GoTo ERROR_HANDLER
        dbo = CreateObject("AcroExch.PDDoc")
        blnSuccess = dbo.Open(strPDF)
        If blnSuccess Then

            intPageCount = dbo.GetNumPages()

            objImgPage = dbo.AcquirePage(0)
            obj1 = objImgPage.GetSize()

            objImgRect = CreateObject("AcroExch.Rect")
            objImgRect.Left = 0
            shtZoom = 10
            objImgRect.Right = obj1.x * shtZoom / 100
            objImgRect.Top = 0
            objImgRect.bottom = obj1.y * shtZoom / 100

            ' copy the bits to the clipboard
            Call objImgPage.CopyToClipboard(objImgRect, 0, 0, shtZoom)

            ' Paste into VB.NET bitmap.
            i = System.Windows.Forms.Clipboard.GetDataObject()
            bmp1 = CType(i.GetData(System.Windows.Forms.DataFormats.Bitmap), System.Drawing.Bitmap)

            intWidth = 4 / 4 * 38
            intHeight = 52

            img = bmp1.GetThumbnailImage(intWidth, intHeight, Nothing, IntPtr.Zero)
            Dim imgBorderless As New System.Drawing.Bitmap(intWidth + 7, intHeight + 7, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

            ' Trim$ makes a name made only of spaces count as blank.
            If Trim$(strFile) = "" Then
                strFile = Left$(strPDF, InStrRev(strPDF, "."))
            Else
                strFile = Path.ChangeExtension(strFile, "")
            End If
            strFile = strFile & "jpg"
            bmp1.Save(strFile, System.Drawing.Imaging.ImageFormat.Jpeg)

            'Close and Release memory and references
            dbo.Close()
            Marshal.ReleaseComObject(dbo)
            dbo = Nothing
            objImgPage = Nothing
            objImgRect = Nothing

            Return 1
        End If
ERROR_HANDLER:
        If dbo IsNot Nothing Then
            'Close and Release memory and references
            dbo.Close()
            Marshal.ReleaseComObject(dbo)
            dbo = Nothing
        End If
        objImgPage = Nothing
        objImgRect = Nothing

        Return -1
    End Function

    ''' <summary>
    ''' Adds a choice of page, zoom and format: intPage is one-based, any value below 1 means the
    ''' last page, and shtZoom is a percentage of the page size.
    ''' </summary>
    Public Function CreateThumbnailImage(ByVal strPDF As String, ByVal strFile As String, ByVal shtZoom As Short, ByVal intPage As Integer, ByVal intImageType As ImageType) As Short
        Dim dbo, objImgPage, obj1, objImgRect As Object
        Dim i As System.Windows.Forms.IDataObject
        Dim img As System.Drawing.Image
        Dim intPageCount, blnSuccess, intWidth, intHeight As Integer
        Dim bmp1 As System.Drawing.Bitmap

        On Error GoTo ERROR_HANDLER
        dbo = CreateObject("AcroExch.PDDoc")
        blnSuccess = dbo.Open(strPDF)
        If blnSuccess Then

            intPageCount = dbo.GetNumPages()

            ' For example, intPage 0 on a five-page PDF picks page 5, which AcquirePage then
            ' receives as index 4.
            If intPage < 1 Then intPage = intPageCount
            objImgPage = dbo.AcquirePage(intPage - 1)
            obj1 = objImgPage.GetSize()

            objImgRect = CreateObject("AcroExch.Rect")
            objImgRect.Left = 0
            ' Values outside 0 to 100 fall back to 10, so 150 becomes 10 while 100 keeps the page
            ' at full size.
            If shtZoom < 0 Or shtZoom > 100 Then
                shtZoom = 10
            End If
            objImgRect.Right = obj1.x * shtZoom / 100
            objImgRect.Top = 0
            objImgRect.bottom = obj1.y * shtZoom / 100

            ' copy the bits to the clipboard
            Call objImgPage.CopyToClipboard(objImgRect, 0, 0, shtZoom)

            ' Paste into VB.NET bitmap.
            i = System.Windows.Forms.Clipboard.GetDataObject()
            bmp1 = CType(i.GetData(System.Windows.Forms.DataFormats.Bitmap), System.Drawing.Bitmap)

            intWidth = 4 / 4 * 38
            intHeight = 52
            img = bmp1.GetThumbnailImage(intWidth, intHeight, Nothing, IntPtr.Zero)
            Dim imgBorderless As New System.Drawing.Bitmap(intWidth + 7, intHeight + 7, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

            If Trim$(strFile) = "" Then
                strFile = Left$(strPDF, InStrRev(strPDF, "."))
            Else
                strFile = Path.ChangeExtension(strFile, "")
            End If

            ' Each case appends its extension and passes the matching ImageFormat to Save, so the
            ' file name and the encoding agree; any value not listed is saved as JPEG. A format with
            ' no encoder (EMF, icon, WMF) ends in ERROR_HANDLER.
            Select Case intImageType
                Case ImageType.pdoBMP
                    strFile = strFile & "bmp"
                    bmp1.Save(strFile, System.Drawing.Imaging.ImageFormat.Bmp)
                Case ImageType.pdoEMF
                    strFile = strFile & "emf"
                    bmp1.Save(strFile, ImageEncoder(System.Drawing.Imaging.ImageFormat.Emf), Nothing)
                Case ImageType.pdoGIF
                    strFile = strFile & "gif"
                    bmp1.Save(strFile, System.Drawing.Imaging.ImageFormat.Gif)
                Case ImageType.pdoICO
                    strFile = strFile & "ico"
                    bmp1.Save(strFile, ImageEncoder(System.Drawing.Imaging.ImageFormat.Icon), Nothing)
                Case ImageType.pdoJPG
                    strFile = strFile & "jpg"
                    bmp1.Save(strFile, System.Drawing.Imaging.ImageFormat.Jpeg)
                Case ImageType.pdoPNG
                    strFile = strFile & "png"
                    bmp1.Save(strFile, System.Drawing.Imaging.ImageFormat.Png)
                Case ImageType.pdoTIF
                    strFile = strFile & "tif"
                    bmp1.Save(strFile, System.Drawing.Imaging.ImageFormat.Tiff)
                Case ImageType.pdoWMF
                    strFile = strFile & "wmf"
                    bmp1.Save(strFile, ImageEncoder(System.Drawing.Imaging.ImageFormat.Wmf), Nothing)
                Case Else
                    strFile = strFile & "jpg"
                    bmp1.Save(strFile, System.Drawing.Imaging.ImageFormat.Jpeg)
            End Select

            'Close and Release memory and references
            dbo.Close()
            Marshal.ReleaseComObject(dbo)
            dbo = Nothing
            objImgPage = Nothing
            objImgRect = Nothing

            Return 1
        End If
ERROR_HANDLER:
        If dbo IsNot Nothing Then
            'Close and Release memory and references
            dbo.Close()
            Marshal.ReleaseComObject(dbo)
            dbo = Nothing
        End If
        objImgPage = Nothing
        objImgRect = Nothing

        Return -1
    End Function

    ''' <summary>
    ''' The encoder for objFormat, or Nothing, which makes Save raise an error. Given only a format
    ''' that has no encoder, Save would write PNG data instead.
    ''' </summary>
    Private Function ImageEncoder(ByVal objFormat As System.Drawing.Imaging.ImageFormat) As System.Drawing.Imaging.ImageCodecInfo
        Return Array.Find(System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders(), Function(objCodec) objCodec.FormatID = objFormat.Guid)
    End Function

    ' Event signature:
    Public Event StartCreatingPS As StartCreatingPSEventHandler
    Public Event DoneCreatingPS As DoneCreatingPSEventHandler
    Public Event StartCreatingPDF As StartCreatingPDFEventHandler
    Public Event DoneCreatingPDF As DoneCreatingPDFEventHandler

#Region " IDisposable Support "

    ''' <summary>
    ''' These are the standard Win32 message numbers, WM_CLOSE being 0x10 and WM_DESTROY 0x2, and
    ''' the S suffix makes them Short literals.
    ''' </summary>
    Private Const WM_CLOSE As Short = &H10S
    Private Const WM_DESTROY As Short = &H2S

    'IDisposable

#End Region

End Class
