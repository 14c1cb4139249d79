' Uses late-bound COM calls to Word and the PDF converter to turn the open document into a PDF and
' to set its page layout. CreatePDFfromWord switches Word's active printer, prints the document to
' a randomly named PostScript file, waits for that file, restores the printer and then hands the
' file to BuildPDF. BuildPDF converts the file, waits for the PDF and deletes the PostScript file.
' The layout properties check values given in inches, cache them in fields and push them to the
' document's PageSetup, so m_objDoc must refer to an open document before any setter runs. The
' Word application and the instance counter are Shared, so every instance uses the same ones.
' Option Strict Off is what lets members be called on the Object-typed COM references.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Partial Public Class NewDocument

#Region "Local Variables"
    'Word application variables

    'Page settings

#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Takes a finished PostScript file, converts it to strPDFFile, waits for the output and
    ''' deletes the input. A conversion that raises an error or leaves no PDF is raised to the
    ''' caller's error handler; other failures under On Error Resume Next are swallowed and cleared.
    ''' </summary>
    Private Sub BuildPDF(ByVal strTempFile As String, _
                            ByVal strPDFFile As String, _
                            ByVal strJobOptionsFile As String, _
                             ByVal blnApplySecurity As Boolean, _
                             ByVal blnShowWindow As Boolean, _
                             ByVal blnSpoolJobs As Boolean)

        'This sub launches the Acrobat Distiller program
        'to convert the temp file, then waits for the PDF
        'file and deletes the temp file

        On Error Resume Next

        ' Receives the PDF's creation time as text on each pass of the wait loop.
        Dim strCheckFile As String

        ' Removes any earlier PDF at the target path before conversion starts.
        If System.IO.File.Exists(strPDFFile) Then Kill(strPDFFile)

        Dim objPDFMaker As Object 'PDFLib reference
        Dim intReturn As Short 'Return error codes here
        ' Val reads the leading number of the version text, so "6.0" gives 6 and takes this
        ' branch, while "5.0" gives 5 and falls to the older interface. CreatePDFfromWord always
        ' passes False for security, so from that caller the Else branch always runs.
        If blnApplySecurity And Val(m_strVersion) > 5 Then
            'Use the PDFLib's 6th version features
            objPDFMaker = CreateObject("PdfDistiller.PdfDistiller6")
            objPDFMaker.bShowWindow = blnShowWindow
            objPDFMaker.bSpoolJobs = blnSpoolJobs
            ' The newer interface takes a fourth argument that the older FileToPDF call below does
            ' not.
            intReturn = objPDFMaker.FileToPDF2(strTempFile, strPDFFile, _
            strJobOptionsFile, True)
            ' Drops the reference so the GC.Collect below can finalize the COM wrapper.
            objPDFMaker = Nothing
        Else
            'Use the PDFLibs 5th version features
            objPDFMaker = CreateObject("PdfDistiller.PdfDistiller")
            objPDFMaker.bShowWindow = blnShowWindow
            objPDFMaker.bSpoolJobs = blnSpoolJobs
            intReturn = objPDFMaker.FileToPDF(strTempFile, strPDFFile, _
            strJobOptionsFile)
            objPDFMaker = Nothing
        End If

        If Err.Number <> 0 OrElse (Not blnSpoolJobs AndAlso Not System.IO.File.Exists(strPDFFile)) Then
            Dim strErrDesc As String = Err.Description
            Kill(strTempFile)
            On Error GoTo 0
            Throw New System.InvalidOperationException("The PDF file was not created. " & strErrDesc)
        End If

        'Acrobat's vendor fixed big bug but added a small one.
        'Does not seem to delete temp file when distilling nugget text file
        'might be others.  Bad.  Here is a patch.

        'Check to see if the PDF file was created
        Do
            ' DoEvents keeps the Windows Forms message loop running while this thread polls.
            System.Windows.Forms.Application.DoEvents()
            ' Errors from this call are skipped by Resume Next, which leaves the previous text in
            ' strCheckFile.
            strCheckFile = CStr(System.IO.File.GetCreationTime(strPDFFile))
            'If the file is created then break
            If System.IO.File.Exists(strPDFFile) Then Exit Do
            ' Polls once per second until the check above exits the loop.
            System.Threading.Thread.Sleep(1000) 'wait 1 second
        Loop

        ' The temporary PostScript file is always removed here, which is why CreatePDFfromWord
        ' does not delete it itself.
        Kill(strTempFile)

        '09-15-06 Perhaps fixing a memory leak?
        System.GC.Collect()
        ' Collect and then wait for finalizers so that COM wrappers released above are finalized
        ' now rather than at some later collection.
        System.GC.WaitForPendingFinalizers()
        ' Clears errors swallowed by Resume Next so the caller sees a clean Err object.
        Err.Clear()

    End Sub
#End Region

#Region "Friend Functions"
    ''' <summary>
    ''' Converts the open document in four ordered steps: select the printer, print to a .ps file,
    ''' restore the printer, then convert. The printer must be restored before BuildPDF runs,
    ''' because Word's ActivePrinter is an application-wide setting. The job-options, window, spool
    ''' and security arguments are accepted but are not forwarded to BuildPDF.
    ''' </summary>
    Friend Sub CreatePDFfromWord(ByVal strPDFFile As String, _
                                    Optional ByVal strDistiller As String = "", _
                                    Optional ByVal blnShowWindow As Boolean = False, _
                                    Optional ByVal blnSpoolJobs As Boolean = False, _
                                    Optional ByVal strJobOptionsFile As String = "", _
                                    Optional ByVal blnApplySecurity As Boolean = False)
        'Takes the current open Word document and saves it as a PDF file
        On Error GoTo Err_CreatePDFfromWord

        'Assign default printer
        Dim strSavePrinter As String
        ' Saves Word's current printer so it can be put back once the print file exists.
        strSavePrinter = m_objWord.ActivePrinter
        ' Trim makes a name made only of spaces count as empty, so m_strPrinter is used instead.
        If Len(Trim(strDistiller)) <> 0 Then
            m_objWord.ActivePrinter = strDistiller
        Else
            m_objWord.ActivePrinter = m_strPrinter
        End If

        Dim strPrintFile As String
        ' m_strPath is joined directly to the number with no separator added, so it must already
        ' end in one. For example, the number 48213077 adds "48213077.ps" to it.
        strPrintFile = m_strPath
        strPrintFile = strPrintFile & UniqueFileName() & ".ps"

        'Make sure the file does not exist
        If System.IO.File.Exists(strPrintFile) Then Kill(strPrintFile)

        'save document as temporary file (Kill statement in BuildPDF procedure)
        m_objDoc.PrintOut(Outputfilename:=strPrintFile, Background:=False)

        'Check to see if the temp file exists, if not then wait for it
        WaitForFileCreation(strPrintFile)

        'Reset printer
        m_objWord.ActivePrinter = strSavePrinter

        'Call PDF converter
        BuildPDF(strPrintFile, strPDFFile, "", False, False, False)

        ' Exits before the handler label so that a normal run does not raise an error.
        Exit Sub

' Every error in this method lands here, including errors raised by the Word calls.
Err_CreatePDFfromWord:

        Dim intErrNumber As Integer = Err.Number
        Dim strErrDescription As String = Err.Description
        If Len(strSavePrinter) <> 0 Then m_objWord.ActivePrinter = strSavePrinter
        ' Raises the error again with the same number and description, but names "PDF Maker .NET"
        ' as the source so callers can tell where it came from.
        Err.Raise(intErrNumber, "PDF Maker .NET", strErrDescription)

    End Sub

    ''' <summary>
    ''' Saves the open document as the PDF file strPDFFile, through CreatePDFfromWord with its
    ''' defaults.
    ''' </summary>
    Public Sub Save(ByVal strPDFFile As String)
        CreatePDFfromWord(strPDFFile)
    End Sub

    ''' <summary>
    ''' Blocks the caller until strTempFile exists. It polls once per
    ''' second and pumps window messages between tries, and it returns only once that check
    ''' succeeds.
    ''' </summary>
    Private Sub WaitForFileCreation(ByVal strTempFile As String)

        'When you print a Word document to disk (PS file format)
        'you have to wait until Word finishes the file so you
        'can convert the PS to a PDF file.
        'This function returns when the temp file is created

        On Error Resume Next

        Dim strCheckFile As String
        Do
            System.Windows.Forms.Application.DoEvents()
            ' If the file is still missing, any error here is skipped by Resume Next and the loop
            ' tries again.
            strCheckFile = CStr(System.IO.File.GetCreationTime(strTempFile))
            'If we got here then it exists
            If System.IO.File.Exists(strTempFile) Then
                ' Clears any error swallowed during earlier failed polls before returning.
                Err.Clear()
                Exit Do
            End If
            'Wait for file to be written (1 second)
            System.Threading.Thread.Sleep(1000)
        Loop

    End Sub

    ''' <summary>
    ''' Produces the numeric base name for the temporary print file, and keeps drawing new numbers
    ''' until the existence check lets the loop exit.
    ''' </summary>
    Private Function UniqueFileName() As String

        'Selects a unique file name based on a
        'random number.
        'Used to create a temp print file

        On Error Resume Next

        Dim intRndNum As Integer
        Do
            'Get Random Number
            Randomize()
            ' Rnd returns a value in [0, 1), so the result runs from 1 to 100000000. For example,
            ' 0.25 gives Int(25000000 + 1) = 25000001.
            intRndNum = Int((100000000 * Rnd()) + 1)
            'Check to see if its been used
            If Dir(m_strPath & CStr(intRndNum) & ".ps") <> "" Then
                ' Under Resume Next, an error raised while evaluating the check also ends the
                ' search.
                If Err.Number Then
                    'Not found, so the number is free
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop
        ' Returns the number as digits only; the caller adds the path and the ".ps" extension.
        UniqueFileName = CStr(intRndNum)

    End Function
#End Region

    ''' <summary>
    ''' Returns the Boolean boxed as Object.
    ''' </summary>
    Public ReadOnly Property IsOpen() As Object
        Get
            'This methods tells us if the Word document is open
            IsOpen = m_isOpen
        End Get
    End Property

    ''' <summary>
    ''' Reports the Shared counter, so every instance returns the same value.
    ''' </summary>
    Public ReadOnly Property Count() As Object
        Get
            Count = InstanceCount
        End Get
    End Property

    ''' <summary>
    ''' Accepts 0.17 to 22 inches. Any value outside that range is ignored without an error, and
    ''' both the cache and the document keep their old setting.
    ''' </summary>
    Public Property TopMargin() As Single
        Get
            TopMargin = m_sngTopMargin
        End Get
        Set(ByVal Value As Single)
            If Value >= 0.17 Then
                If Value <= 22 Then
                    m_sngTopMargin = Value
                    'convert inches to points
                    With m_objDoc.PageSetup
                        ' InchesToPoints turns inches into Word's point units, so 1 inch becomes
                        ' 72 points.
                        .TopMargin = m_objWord.InchesToPoints(Value)
                    End With
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Uses the same 0.17 to 22 inch range as TopMargin; values outside it are ignored.
    ''' </summary>
    Public Property BottomMargin() As Single
        Get
            BottomMargin = m_sngBottomMargin
        End Get
        Set(ByVal Value As Single)
            If Value >= 0.17 Then
                If Value <= 22 Then
                    m_sngBottomMargin = Value
                    'convert inches to points
                    With m_objDoc.PageSetup
                        .BottomMargin = m_objWord.InchesToPoints(Value)
                    End With
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Side margins have a higher lower limit than top and bottom: 0.25 to 22 inches. For example,
    ''' 0.2 is ignored and 0.25 is applied.
    ''' </summary>
    Public Property LeftMargin() As Single
        Get
            LeftMargin = m_sngLeftMargin
        End Get
        Set(ByVal Value As Single)
            If Value >= 0.25 Then
                If Value <= 22 Then
                    m_sngLeftMargin = Value
                    'convert inches to points
                    With m_objDoc.PageSetup
                        .LeftMargin = m_objWord.InchesToPoints(Value)
                    End With
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepts 0.25 to 22 inches; values outside that range change nothing.
    ''' </summary>
    Public Property RightMargin() As Single
        Get
            RightMargin = m_sngRightMargin
        End Get
        Set(ByVal Value As Single)
            If Value >= 0.25 Then
                If Value <= 22 Then
                    m_sngRightMargin = Value
                    'convert inches to points
                    With m_objDoc.PageSetup
                        .RightMargin = m_objWord.InchesToPoints(Value)
                    End With
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' A distance of zero is allowed, so the range is 0 to 22 inches, and negative values are
    ''' ignored.
    ''' </summary>
    Public Property HeaderDistance() As Single
        Get
            HeaderDistance = m_sngHeaderDistance
        End Get
        Set(ByVal Value As Single)
            If Value >= 0 Then
                If Value <= 22 Then
                    m_sngHeaderDistance = Value
                    'convert inches to points
                    With m_objDoc.PageSetup
                        .HeaderDistance = m_objWord.InchesToPoints(Value)
                    End With
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepts 0 to 22 inches, the same as HeaderDistance.
    ''' </summary>
    Public Property FooterDistance() As Single
        Get
            FooterDistance = m_sngFooterDistance
        End Get
        Set(ByVal Value As Single)
            If Value >= 0 Then
                If Value <= 22 Then
                    m_sngFooterDistance = Value
                    'convert inches to points
                    With m_objDoc.PageSetup
                        .FooterDistance = m_objWord.InchesToPoints(Value)
                    End With
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not range-checked: the enum value goes to Word's PaperSize unchanged, so the member values
    ''' must match the paper codes the document expects.
    ''' </summary>
    Public Property PageSize() As PageSizeType
        Get
            PageSize = m_intPageSize
        End Get
        Set(ByVal Value As PageSizeType)
            ' Stored as an Integer; under Option Strict Off the getter turns it back into the enum
            ' implicitly.
            m_intPageSize = CInt(Value)
            m_objDoc.PageSetup.PaperSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the document's orientation code: 1 for landscape and 0 for portrait.
    ''' </summary>
    Public Property Landscape() As Boolean
        Get
            Landscape = m_blnLandscape
        End Get
        Set(ByVal Value As Boolean)
            m_blnLandscape = Value
            If Value = True Then
                m_objDoc.PageSetup.Orientation = 1
            Else
                m_objDoc.PageSetup.Orientation = 0
            End If
        End Set
    End Property

#Region "Enums"
    ''' <summary>
    ''' Animation codes, given in an order different from their numbers, 0 to 6.
    ''' </summary>
    Public Enum AnimationType
        pdoAnimationBlinkingBackground = 2
        pdoAnimationLasVegasLights = 1
        pdoAnimationMarchingBlackAnts = 4
        pdoAnimationMarchingRedAnts = 5
        pdoAnimationNone = 0
        pdoAnimationShimmer = 6
        pdoAnimationSparkleText = 3
    End Enum

    ''' <summary>
    ''' Chart codes; a few are large negative numbers while most are small positive ones, so do not
    ''' assume a contiguous range.
    ''' </summary>
    Public Enum ChartType
        pdo3DArea = -4098
        pdo3DAreaStacked = 78
        pdo3DAreaStacked100 = 79
        pdo3DBarClustered = 60
        pdo3DBarStacked = 61
        pdo3DBarStacked100 = 62
        pdo3DColumn = -4100
        pdo3DColumnClustered = 54
        pdo3DColumnStacked = 55
        pdo3DColumnStacked100 = 56
        pdo3DLine = -4101
        pdo3DPie = -4102
        pdo3DPieExploded = 70
        pdoArea = 1
        pdoAreaStacked = 76
        pdoAreaStacked100 = 77
        pdoBarClustered = 57
        pdoBarOfPie = 71
        pdoBarStacked = 58
        pdoBarStacked100 = 59
        pdoBubble = 15
        pdoBubble3DEffect = 87
        pdoColumnClustered = 51
        pdoColumnStacked = 52
        pdoColumnStacked100 = 53
        pdoConeBarClustered = 102
        pdoConeBarStacked = 103
        pdoConeBarStacked100 = 104
        pdoConeCol = 105
        pdoConeColClustered = 99
        pdoConeColStacked = 100
        pdoConeColStacked100 = 101
        pdoCylinderBarClustered = 95
        pdoCylinderBarStacked = 96
        pdoCylinderBarStacked100 = 97
        pdoCylinderCol = 98
        pdoCylinderColClustered = 92
        pdoCylinderColStacked = 93
        pdoCylinderColStacked100 = 94
        pdoDoughnut = -4120
        pdoDoughnutExploded = 80
        pdoLine = 4
        pdoLineMarkers = 65
        pdoLineMarkersStacked = 66
        pdoLineMarkersStacked100 = 67
        pdoLineStacked = 63
        pdoLineStacked100 = 64
        pdoPie = 5
        pdoPieExploded = 69
        pdoPieOfPie = 68
        pdoPyramidBarClustered = 109
        pdoPyramidBarStacked = 110
        pdoPyramidBarStacked100 = 111
        pdoPyramidCol = 112
        pdoPyramidColClustered = 106
        pdoPyramidColStacked = 107
        pdoPyramidColStacked100 = 108
        pdoRadar = -4151
        pdoRadarFilled = 82
        pdoRadarMarkers = 81
        pdoStockHLC = 88
        pdoStockOHLC = 89
        pdoStockVHLC = 90
        pdoStockVOHLC = 91
        pdoSurface = 83
        pdoSurfaceTopView = 85
        pdoSurfaceTopViewWireframe = 86
        pdoSurfaceWireframe = 84
        pdoXYScatter = -4169
        pdoXYScatterLines = 74
        pdoXYScatterLinesNoMarkers = 75
        pdoXYScatterSmooth = 72
        pdoXYScatterSmoothNoMarkers = 73
    End Enum

    Public Enum PageNoAlignmentType
        pdoLeft = 0
        pdoCenter = 1
        pdoRight = 2
        pdoInside = 3
        pdoOutside = 4
    End Enum

    ''' <summary>
    ''' The first member has no initializer and so takes 0, which sits just before pdoPaper11x17 =
    ''' 1. The members are grouped by name, not listed in numeric order.
    ''' </summary>
    Public Enum PageSizeType

        pdowdPaper10x14
        pdoPaper11x17 = 1

        pdoPaperA3 = 6
        pdoPaperA4 = 7
        pdoPaperA4Small = 8
        pdoPaperA5 = 9
        pdoPaperB4 = 10
        pdoPaperB5 = 11
        pdoPaperCSheet = 12
        pdoPaperCustom = 41

        pdoPaperDSheet = 13
        pdoPaperEnvelope10 = 25
        pdoPaperEnvelope11 = 26
        pdoPaperEnvelope12 = 27
        pdoPaperEnvelope14 = 28

        pdoPaperEnvelope9 = 24
        pdoPaperEnvelopeB4 = 29
        pdoPaperEnvelopeB5 = 30
        pdoPaperEnvelopeB6 = 31
        pdoPaperEnvelopeC3 = 32
        pdoPaperEnvelopeC4 = 33
        pdoPaperEnvelopeC5 = 34
        pdoPaperEnvelopeC6 = 35
        pdoPaperEnvelopeC65 = 36
        pdoPaperEnvelopeDL = 37
        pdoPaperEnvelopeItaly = 38
        pdoPaperEnvelopeMonarch = 39
        pdoPaperEnvelopePersonal = 40
        pdoPaperESheet = 14

        pdoPaperExecutive = 5
        pdoPaperFanfoldLegalGerman = 15
        pdoPaperFanfoldStdGerman = 16
        pdoPaperFanfoldUS = 17
        pdoPaperFolio = 18

        pdoPaperLedger = 19
        pdoPaperLegal = 4
        pdoPaperLetter = 2
        pdoPaperLetterSmall = 3

        pdoPaperNote = 20
        pdoPaperQuarto = 21

        pdoPaperStatement = 22
        pdoPaperTabloid = 23
    End Enum

    Public Enum ParagraphAlignType
        pdoAlignParagraphLeft = 0
        pdoAlignParagraphCenter = 1
        pdoAlignParagraphRight = 2
    End Enum

    ''' <summary>
    ''' Members without an initializer take the previous value plus one. For example,
    ''' pdoTableFormat3DEffects2 is 33 and pdoTableFormatClassic4 is 7.
    ''' </summary>
    Public Enum TableType
        pdoTableFormat3DEffects1 = 32
        pdoTableFormat3DEffects2
        pdoTableFormat3DEffects3
        pdoTableFormatClassic1 = 4
        pdoTableFormatClassic2
        pdoTableFormatClassic3
        pdoTableFormatClassic4
        pdoTableFormatColorful1 = 8
        pdoTableFormatColorful2
        pdoTableFormatColorful3
        pdoTableFormatColumns1 = 11
        pdoTableFormatColumns2
        pdoTableFormatColumns3
        pdoTableFormatColumns4
        pdoTableFormatColumns5
        pdoTableFormatContemporary = 35
        pdoTableFormatElegant
        pdoTableFormatGrid1 = 16
        pdoTableFormatGrid2
        pdoTableFormatGrid3
        pdoTableFormatGrid4
        pdoTableFormatGrid5
        pdoTableFormatGrid6
        pdoTableFormatGrid7
        pdoTableFormatGrid8
        pdoTableFormatList1 = 24
        pdoTableFormatList2
        pdoTableFormatList3
        pdoTableFormatList4
        pdoTableFormatList5
        pdoTableFormatList6
        pdoTableFormatList7
        pdoTableFormatList8
        pdoTableFormatNone = 0
        pdoTableFormatProfessional = 37
        pdoTableFormatSimple1 = 1
        pdoTableFormatSimple2
        pdoTableFormatSimple3
        pdoTableFormatSubtle1 = 38
        pdoTableFormatSubtle2
        pdoTableFormatWeb1 = 40
        pdoTableFormatWeb2
        pdoTableFormatWeb3
    End Enum

    ''' <summary>
    ''' Colours are packed with red in the low byte and blue in the high byte: pdoColorRed is 255
    ''' and pdoColorBlue is 16711680 (&amp;HFF0000). pdoColorAutomatic is the only negative value.
    ''' </summary>
    Public Enum TextColorType
        pdoColorAqua = 13421619
        pdoColorAutomatic = -16777216
        pdoColorBlack = 0
        pdoColorBlue = 16711680
        pdoColorBlueGray = 10053222
        pdoColorBrightGreen = 65280
        pdoColorBrown = 13209
        pdoColorDarkBlue = 8388608
        pdoColorDarkGreen = 13056
        pdoColorDarkRed = 128
        pdoColorDarkTeal = 6697728
        pdoColorDarkYellow = 32896
        pdoColorGold = 52479
        pdoColorGray05 = 15987699
        pdoColorGray10 = 15132390
        pdoColorGray125 = 14737632
        pdoColorGray15 = 14277081
        pdoColorGray20 = 13421772
        pdoColorGray25 = 12632256
        pdoColorGray30 = 11776947
        pdoColorGray35 = 10921638
        pdoColorGray375 = 10526880
        pdoColorGray40 = 10066329
        pdoColorGray45 = 9211020
        pdoColorGray50 = 8421504
        pdoColorGray55 = 7566195
        pdoColorGray60 = 6710886
        pdoColorGray625 = 6316128
        pdoColorGray65 = 5855577
        pdoColorGray70 = 5000268
        pdoColorGray75 = 4210752
        pdoColorGray80 = 3355443
        pdoColorGray85 = 2500134
        pdoColorGray875 = 2105376
        pdoColorGray90 = 1644825
        pdoColorGray95 = 789516
        pdoColorGreen = 32768
        pdoColorIndigo = 10040115
        pdoColorLavender = 16751052
        pdoColorLightBlue = 16737843
        pdoColorLightGreen = 13434828
        pdoColorLightOrange = 39423
        pdoColorLightTurquoise = 16777164
        pdoColorLightYellow = 10092543
        pdoColorLime = 52377
        pdoColorOliveGreen = 13107
        pdoColorOrange = 26367
        pdoColorPaleBlue = 16764057
        pdoColorPink = 16711935
        pdoColorPlum = 6697881
        pdoColorRed = 255
        pdoColorRose = 13408767
        pdoColorSeaGreen = 6723891
        pdoColorSkyBlue = 16763904
        pdoColorTan = 10079487
        pdoColorTeal = 8421376
        pdoColorTurquoise = 16776960
        pdoColorViolet = 8388736
        pdoColorWhite = 16777215
        pdoColorYellow = 65535
    End Enum

    ''' <summary>
    ''' With no initializers these are 0, 1 and 2, the same numbers PageNoAlignmentType uses for
    ''' left, center and right.
    ''' </summary>
    Public Enum TextJustifyType
        pdoLeft
        pdoCenter
        pdoRight
    End Enum

    ''' <summary>
    ''' Each combination of styles has its own code rather than a bit flag, so bold plus italic is
    ''' 5, not 1 Or 2.
    ''' </summary>
    Public Enum TextStyleType
        pdoNormal = 0
        pdoBold = 1
        pdoItalic = 2
        pdoUnderline = 3
        pdoBoldUnderline = 4
        pdoBoldItalic = 5
        pdoItalicUnderline = 6
        pdoBoldItalicUnderline = 7
        pdoStrikethrough = 8
        pdoStrikethroughBold = 9
        pdoStrikethroughBoldItalic = 10
    End Enum
#End Region

End Class

''' <summary>
''' Declared at namespace level, outside the class, so it is referenced without the class name.
''' </summary>
Public Enum AlignType
    pdoAlignLeft = 0
    pdoAlignCenter = 1
    pdoAlignRight = 2
End Enum

''' <summary>
''' Implicit values 0 to 3, in declaration order.
''' </summary>
Public Enum BookmarkStyleType
    pdoBookmarkNormal
    pdoBookmarkItalic
    pdoBookmarkBold
    pdoBookmarkBoldItalic
End Enum

''' <summary>
''' Implicit values 0 to 4; reordering these members would change the values they stand for.
''' </summary>
Public Enum BorderStyleType
    pdoSolid
    pdoBeveled
    pdoDashed
    pdoInset
    pdoUnderline
End Enum

''' <summary>
''' Implicit values 0 to 2, in declaration order.
''' </summary>
Public Enum ButtonFaceType
    pdoNormalCaption
    pdoDownCaption
    pdoRolloverCaption
End Enum
