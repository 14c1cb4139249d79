Partial Public Class NewDocument

    Public Property BottomMargin() As Single
        Get
            ' Returns 0 until a value inside the range has been set, because the field has no
            ' initializer.
            Return AIeN3tcCa
        End Get
        Set(ByVal value As Single)
            ' Values outside 0.17 to 22 are dropped without an error, and both the field and bg
            ' keep their previous value. The lower bound here is 0.17, not the 0.25 that the left
            ' and right margins use.
            If value >= 0.17 AndAlso value <= 22 Then
                ' The field is written before the late-bound call, so if that call throws, the
                ' getter already reports the new value.
                AIeN3tcCa = value
                ' The value first goes through a member of bf, and only that result is assigned on
                ' bg. The getter still returns the value as passed in, not the converted one.
                CallByName(CallByName(bg, Protection.BduSX.TextCodec.DecodeBase64Unicode("UABhAGcAZQBTAGUAdAB1AHAA"), CallType.Get), Protection.BduSX.TextCodec.DecodeBase64Unicode("QgBvAHQAdABvAG0ATQBhAHIAZwBpAG4A"), CallType.Let, CallByName(bf, Protection.BduSX.TextCodec.DecodeBase64Unicode("SQBuAGMAaABlAHMAVABvAFAAbwBpAG4AdABzAA=="), CallType.Get, value))
            End If
        End Set
    End Property

    Public Property LeftMargin() As Single
        Get
            Return AJwKopab9
        End Get
        Set(ByVal value As Single)
            ' Left and right share the 0.25 to 22 range. Out-of-range values are ignored without
            ' an error.
            If value >= 0.25 AndAlso value <= 22 Then
                AJwKopab9 = value
                ' Follows the same conversion path as BottomMargin and differs only in the member
                ' being assigned.
                CallByName(CallByName(bg, Protection.BduSX.TextCodec.DecodeBase64Unicode("UABhAGcAZQBTAGUAdAB1AHAA"), CallType.Get), Protection.BduSX.TextCodec.DecodeBase64Unicode("TABlAGYAdABNAGEAcgBnAGkAbgA="), CallType.Let, CallByName(bf, Protection.BduSX.TextCodec.DecodeBase64Unicode("SQBuAGMAaABlAHMAVABvAFAAbwBpAG4AdABzAA=="), CallType.Get, value))
            End If
        End Set
    End Property

    Public Property RightMargin() As Single
        Get
            Return AKijE7tfB
        End Get
        Set(ByVal value As Single)
            If value >= 0.25 AndAlso value <= 22 Then
                AKijE7tfB = value
                CallByName(CallByName(bg, Protection.BduSX.TextCodec.DecodeBase64Unicode("UABhAGcAZQBTAGUAdAB1AHAA"), CallType.Get), Protection.BduSX.TextCodec.DecodeBase64Unicode("UgBpAGcAaAB0AE0AYQByAGcAaQBuAA=="), CallType.Let, CallByName(bf, Protection.BduSX.TextCodec.DecodeBase64Unicode("SQBuAGMAaABlAHMAVABvAFAAbwBpAG4AdABzAA=="), CallType.Get, value))
            End If
        End Set
    End Property

    Public Property HeaderDistance() As Single
        Get
            Return bm
        End Get
        Set(ByVal value As Single)
            ' Header and footer distances accept zero, unlike the margins.
            If value >= 0 AndAlso value <= 22 Then
                bm = value
                CallByName(CallByName(bg, Protection.BduSX.TextCodec.DecodeBase64Unicode("UABhAGcAZQBTAGUAdAB1AHAA"), CallType.Get), Protection.BduSX.TextCodec.DecodeBase64Unicode("SABlAGEAZABlAHIARABpAHMAdABhAG4AYwBlAA=="), CallType.Let, CallByName(bf, Protection.BduSX.TextCodec.DecodeBase64Unicode("SQBuAGMAaABlAHMAVABvAFAAbwBpAG4AdABzAA=="), CallType.Get, value))
            End If
        End Set
    End Property

    Public Property FooterDistance() As Single
        Get
            Return AOURius4U
        End Get
        Set(ByVal value As Single)
            ' Same 0 to 22 range as HeaderDistance. Values outside it leave the field and bg
            ' unchanged.
            If value >= 0 AndAlso value <= 22 Then
                AOURius4U = value
                CallByName(CallByName(bg, Protection.BduSX.TextCodec.DecodeBase64Unicode("UABhAGcAZQBTAGUAdAB1AHAA"), CallType.Get), Protection.BduSX.TextCodec.DecodeBase64Unicode("RgBvAG8AdABlAHIARABpAHMAdABhAG4AYwBlAA=="), CallType.Let, CallByName(bf, Protection.BduSX.TextCodec.DecodeBase64Unicode("SQBuAGMAaABlAHMAVABvAFAAbwBpAG4AdABzAA=="), CallType.Get, value))
            End If
        End Set
    End Property

    Public Property PageSize() As PageSizeType
        Get
            ' Stored as Integer and cast back, so an undeclared number set earlier comes back
            ' unchanged.
            Return CType(ALyIy8ljK, PageSizeType)
        End Get
        Set(ByVal value As PageSizeType)
            ' There is no range check. Any PageSizeType value, including an undeclared integer, is
            ' stored and passed on without conversion. For example, pdoPaperA4 goes through as 7.
            ALyIy8ljK = value
            CallByName(CallByName(bg, Protection.BduSX.TextCodec.DecodeBase64Unicode("UABhAGcAZQBTAGUAdAB1AHAA"), CallType.Get), Protection.BduSX.TextCodec.DecodeBase64Unicode("UABhAHAAZQByAFMAaQB6AGUA"), CallType.Let, value)
        End Set
    End Property

    Public Property Landscape() As Boolean
        Get
            Return AM1xNUMP8
        End Get
        Set(ByVal value As Boolean)
            AM1xNUMP8 = value
            ' True sends 1 and False sends 0, as Integers rather than as a Boolean.
            If value Then
                CallByName(CallByName(bg, Protection.BduSX.TextCodec.DecodeBase64Unicode("UABhAGcAZQBTAGUAdAB1AHAA"), CallType.Get), Protection.BduSX.TextCodec.DecodeBase64Unicode("TwByAGkAZQBuAHQAYQB0AGkAbwBuAA=="), CallType.Let, 1)
            Else
                CallByName(CallByName(bg, Protection.BduSX.TextCodec.DecodeBase64Unicode("UABhAGcAZQBTAGUAdAB1AHAA"), CallType.Get), Protection.BduSX.TextCodec.DecodeBase64Unicode("TwByAGkAZQBuAHQAYQB0AGkAbwBuAA=="), CallType.Let, 0)
            End If
        End Set
    End Property

    Public Enum AnimationType
        pdoAnimationNone = 0
        pdoAnimationLasVegasLights = 1
        pdoAnimationBlinkingBackground = 2
        pdoAnimationSparkleText = 3
        pdoAnimationMarchingBlackAnts = 4
        pdoAnimationMarchingRedAnts = 5
        pdoAnimationShimmer = 6
    End Enum
    ''' <summary>
    ''' Each combination is its own value, not a bit flag. pdoBoldItalic is 5, while pdoBold Or
    ''' pdoItalic gives 3, which is pdoUnderline.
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
    ''' <summary>
    ''' Colour values keep red in the low byte. pdoColorRed is &amp;HFF (255) and pdoColorBlue is
    ''' &amp;HFF0000 (16711680).
    ''' </summary>
    Public Enum TextColorType
        pdoColorAqua = &HCCCC33
        ''' <summary>
        ''' &amp;HFF000000 is a negative Integer, -16777216, which makes this the only member below
        ''' zero.
        ''' </summary>
        pdoColorAutomatic = &HFF000000
        pdoColorBlack = &H0&
        pdoColorBlue = &HFF0000
        pdoColorBlueGray = &H996666
        pdoColorBrightGreen = &HFF00&
        pdoColorBrown = &H3399
        pdoColorDarkBlue = &H800000
        pdoColorDarkGreen = &H3300
        pdoColorDarkRed = &H80&
        pdoColorDarkTeal = &H663300
        pdoColorDarkYellow = &H8080&
        pdoColorGold = &HCCFF&
        pdoColorGray05 = &HF3F3F3
        pdoColorGray10 = &HE6E6E6
        pdoColorGray125 = &HE0E0E0
        pdoColorGray15 = &HD9D9D9
        pdoColorGray20 = &HCCCCCC
        pdoColorGray25 = &HC0C0C0
        pdoColorGray30 = &HB3B3B3
        pdoColorGray35 = &HA6A6A6
        pdoColorGray375 = &HA0A0A0
        pdoColorGray40 = &H999999
        pdoColorGray45 = &H8C8C8C
        pdoColorGray50 = &H808080
        pdoColorGray55 = &H737373
        pdoColorGray60 = &H666666
        pdoColorGray625 = &H606060
        pdoColorGray65 = &H595959
        pdoColorGray70 = &H4C4C4C
        pdoColorGray75 = &H404040
        pdoColorGray80 = &H333333
        pdoColorGray85 = &H262626
        pdoColorGray875 = &H202020
        pdoColorGray90 = &H191919
        pdoColorGray95 = &HC0C0C
        pdoColorGreen = &H8000&
        pdoColorIndigo = &H993333
        pdoColorLavender = &HFF99CC
        pdoColorLightBlue = &HFF6633
        pdoColorLightGreen = &HCCFFCC
        pdoColorLightOrange = &H99FF
        pdoColorLightTurquoise = &HFFFFCC
        pdoColorLightYellow = &H99FFFF
        pdoColorLime = &HCC99&
        pdoColorOliveGreen = &H3333
        pdoColorOrange = &H66FF
        pdoColorPaleBlue = &HFFCC99
        pdoColorPink = &HFF00FF
        pdoColorPlum = &H663399
        pdoColorRed = &HFF&
        pdoColorRose = &HCC99FF
        pdoColorSeaGreen = &H669933
        pdoColorSkyBlue = &HFFCC00
        pdoColorTan = &H99CCFF
        pdoColorTeal = &H808000
        pdoColorTurquoise = &HFFFF00
        pdoColorViolet = &H800080
        pdoColorWhite = &HFFFFFF
        pdoColorYellow = &HFFFF&
    End Enum
    Public Enum ParagraphAlignType
        pdoAlignParagraphLeft = 0
        pdoAlignParagraphCenter = 1
        pdoAlignParagraphRight = 2
    End Enum
    ''' <summary>
    ''' pdoLeft, pdoCenter and pdoRight repeat in TextJustifyType with the same numbers. pdoInside
    ''' and pdoOutside exist only here.
    ''' </summary>
    Public Enum PageNoAlignmentType
        pdoLeft = 0
        pdoCenter = 1
        pdoRight = 2
        pdoInside = 3
        pdoOutside = 4
    End Enum
    ''' <summary>
    ''' Members are declared out of numeric order but cover every number from 0 to 41 with no gaps.
    ''' Only the number is stored, so the order of declaration does not matter.
    ''' </summary>
    Public Enum PageSizeType
        pdowdPaper10x14 = 0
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
    Public Enum TextJustifyType
        pdoLeft = 0
        pdoCenter = 1
        pdoRight = 2
    End Enum
    ''' <summary>
    ''' Numbers run from 0 (pdoTableFormatNone) to 42 and are not declared in order.
    ''' </summary>
    Public Enum TableType As Integer
        pdoTableFormat3DEffects1 = 32
        pdoTableFormat3DEffects2 = 33
        pdoTableFormat3DEffects3 = 34
        pdoTableFormatClassic1 = 4
        pdoTableFormatClassic2 = 5
        pdoTableFormatClassic3 = 6
        pdoTableFormatClassic4 = 7
        pdoTableFormatColorful1 = 8
        pdoTableFormatColorful2 = 9
        pdoTableFormatColorful3 = 10
        pdoTableFormatColumns1 = 11
        pdoTableFormatColumns2 = 12
        pdoTableFormatColumns3 = 13
        pdoTableFormatColumns4 = 14
        pdoTableFormatColumns5 = 15
        pdoTableFormatContemporary = 35
        pdoTableFormatElegant = 36
        pdoTableFormatGrid1 = 16
        pdoTableFormatGrid2 = 17
        pdoTableFormatGrid3 = 18
        pdoTableFormatGrid4 = 19
        pdoTableFormatGrid5 = 20
        pdoTableFormatGrid6 = 21
        pdoTableFormatGrid7 = 22
        pdoTableFormatGrid8 = 23
        pdoTableFormatList1 = 24
        pdoTableFormatList2 = 25
        pdoTableFormatList3 = 26
        pdoTableFormatList4 = 27
        pdoTableFormatList5 = 28
        pdoTableFormatList6 = 29
        pdoTableFormatList7 = 30
        pdoTableFormatList8 = 31
        pdoTableFormatNone = 0
        pdoTableFormatProfessional = 37
        pdoTableFormatSimple1 = 1
        pdoTableFormatSimple2 = 2
        pdoTableFormatSimple3 = 3
        pdoTableFormatSubtle1 = 38
        pdoTableFormatSubtle2 = 39
        pdoTableFormatWeb1 = 40
        pdoTableFormatWeb2 = 41
        pdoTableFormatWeb3 = 42
    End Enum
    ''' <summary>
    ''' Negative members such as pdo3DArea (-4098) sit among positive ones, so neither the sign nor
    ''' the numeric order can serve as a validity test.
    ''' </summary>
    Public Enum ChartType As Integer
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
End Class
''' <summary>
''' This is a Structure, so assigning it copies every field. The Object fields such as Rect and
''' FillColor still refer to the same objects after the copy.
''' </summary>
Public Structure TextFieldType
    Public Name As String
    Public Rect As Object
    ''' <summary>
    ''' These numbers match AlignType.
    ''' </summary>
    Public Alignment As Short       ' 0 = left - default; 1 = center; 2 = right
    ''' <summary>
    ''' These numbers match BorderStyleType and FieldBorderType.
    ''' </summary>
    Public BorderStyle As Short     ' 0 = solid - default; 1 = beveled; 2 = dashed; 3 = inset; 4 = underline 
    ''' <summary>
    ''' CharLimit is a Short, so it cannot hold more than 32767.
    ''' </summary>
    Public CharLimit As Short
    Public Comb As Boolean          ' default = false
    Public CalcOrderIndex As Short
    Public DefaultValue As String
    Public DoNotSpellCheck As Boolean
    ''' <summary>
    ''' These numbers match DisplayType and FieldDisplayType.
    ''' </summary>
    Public Display As Short         ' 0 = visible - default; 1 = hidden; 2 = no printing; 3 = no viewing
    Public FileSelect As Boolean
    Public FillColor As Object
    ''' <summary>
    ''' These numbers match LineWidthType and FieldLineWidthType.
    ''' </summary>
    Public LineWidth As Short       ' 0 = none - default; 1 = thin; 2 = medium; 3 = thick
    Public MultiLine As Boolean
    Public Password As Boolean
    Public Read_Only As Boolean     ' default = false
    Public Required As Boolean      ' default = false
    Public StrokeColor As Object
    Public SubmitName As String
    Public TextColor As Object
    Public TextFont As String
    Public TextSize As Short        ' default = 0
    Public UserName As String
    Public Value As Object
    Public Rotation As Short
End Structure
''' <summary>
''' Like TextFieldType, this is copied on assignment while its Object fields stay shared with the
''' copy.
''' </summary>
Public Structure RadioButtonFieldType
    Public Name As String
    Public Rect As Object
    Public BorderStyle As Short     ' default = 0
    Public ExportValues As Object
    Public DefaultValue As String
    Public Display As Short
    Public RadiosInUnison As Boolean
    Public FillColor As Object
    Public LineWidth As Short
    Public Read_Only As Boolean
    Public Required As Boolean
    Public StrokeColor As Object
    Public SubmitName As String
    Public TextColor As Object
    Public TextSize As Short
    Public UserName As String
    Public Value As Object
    Public Rotation As Short
    Public Style As String
End Structure
Public Structure SignatureFieldType
    Public Name As String
    Public Rect As Object
    Public BorderStyle As Short     ' default = 0
    Public Display As Short
    Public FillColor As Object
    Public LineWidth As Short
    Public Read_Only As Boolean
    Public Required As Boolean
    Public StrokeColor As Object
    Public SubmitName As String
    Public TextColor As Object
    Public TextSize As Short
    Public UserName As String
    Public Value As Object
    Public Rotation As Short
End Structure
Public Structure StampAnnotType
    Public Name As String
    Public contents As String
    Public page As Short
    Public Rect As Object
    Public PopupRect As Object
    Public author As String
    Public Subject As String
    Public AP As String
    Public StrokeColor As Object
    Public PopupOpen As Boolean     ' default = false
    Public Locked As Boolean        ' default = false
    Public Read_Only As Boolean     ' default = false
End Structure
''' <summary>
''' Positioned by Point rather than Rect, unlike StampAnnotType.
''' </summary>
Public Structure TextAnnotType
    Public Name As String
    Public contents As String
    Public State As Short
    Public page As Short
    Public Point As Object
    Public PopupRect As Object
    Public author As String
    Public Subject As String
    Public NoteIcon As String
    Public StrokeColor As Object
    Public PopupOpen As Boolean     ' default = false
    Public Width As Short
    Public Locked As Boolean        ' default = false
    Public Read_Only As Boolean     ' default = false
End Structure
Public Enum AlignType As Integer
    pdoAlignLeft = 0
    pdoAlignCenter = 1
    pdoAlignRight = 2
End Enum
Public Enum BookmarkStyleType As Integer
    pdoBookmarkNormal = 0
    pdoBookmarkItalic = 1
    pdoBookmarkBold = 2
    pdoBookmarkBoldItalic = 3
End Enum
Public Enum BorderStyleType As Integer
    pdoSolid = 0
    pdoBeveled = 1
    pdoDashed = 2
    pdoInset = 3
    pdoUnderline = 4
End Enum
Public Enum ButtonFaceType As Integer
    pdoNormalCaption = 0
    pdoDownCaption = 1
    pdoRolloverCaption = 2
End Enum
Public Enum ButtonPositionType As Integer
    pdoTextOnly = 0
    pdoIconOnly = 1
    pdoIconTextV = 2
    pdoTextIconV = 3
    pdoIconTextH = 4
    pdoTextIconH = 5
    pdoOverlay = 6
End Enum
Public Enum ButtonScaleHowType As Integer
    pdoProportionally = 0
    pdoNonProportionally = 1
End Enum
Public Enum ButtonScaleWhenType As Integer
    pdoAlways = 0
    pdoNever = 1
    pdoIfIconIsTooBig = 2
    pdoIfIconIsToSmall = 3
End Enum
''' <summary>
''' These are indices from 0 to 11, not colour values. pdoRed is 3 here but 255 in TextColorType, so
''' the two enums must not be mixed.
''' </summary>
Public Enum ColorType As Integer
    pdoTransparent = 0
    pdoBlack = 1
    pdoWhite = 2
    pdoRed = 3
    pdoGreen = 4
    pdoBlue = 5
    pdoCyan = 6
    pdoMagenta = 7
    pdoYellow = 8
    pdoDarkGray = 9
    pdoGray = 10
    pdoLightGray = 11
End Enum
Public Enum DisplayType As Integer
    pdoVisible = 0
    pdoHidden = 1
    pdoNoPrint = 2
    pdoNoView = 3
End Enum
Public Enum DocumentTriggerType As Integer
    pdoWillClose = 0
    pdoWillSave = 1
    pdoDidSave = 2
    pdoWillPrint = 3
    pdoDidPrint = 4
End Enum
Public Enum FieldBorderType As Integer
    pdoFieldBorderSolid = 0
    pdoFieldBorderBeveled = 1
    pdoFieldBorderDashed = 2
    pdoFieldBorderInset = 3
    pdoFieldBorderUnderline = 4
End Enum
Public Enum FieldDisplayType As Integer
    pdoFieldDisplayVisible = 0
    pdoFieldDisplayHidden = 1
    pdoFieldDisplayNoPrint = 2
    pdoFieldDisplayNoView = 3
End Enum
Public Enum FieldLineWidthType As Integer
    pdoFieldLineWidthNone = 0
    pdoFieldLineWidthThin = 1
    pdoFieldLineWidthMedium = 2
    pdoFieldLineWidthThick = 3
End Enum
Public Enum FieldTriggerType As Integer
    pdoMouseUp = 0
    pdoMouseDown = 1
    pdoMouseEnter = 2
    pdoMouseExit = 3
    pdoOnFocus = 4
    pdoOnBlur = 5
    pdoKeystroke = 6
    pdoValidate = 7
    pdoCalculate = 8
    pdoFormat = 9
    ''' <summary>
    ''' pdoNone is 10 here but 0 in LineWidthType. The same name means a different number in each
    ''' enum, so qualify it with the enum name.
    ''' </summary>
    pdoNone = 10
End Enum
Public Enum FontType As Integer
    pdoTimesRoman = 0
    pdoTimesBold = 1
    pdoTimesItalic = 2
    pdoTimesBoldItalic = 3
    pdoHelvetica = 4
    pdoHelveticaBold = 5
    pdoHelveticaOblique = 6
    pdoHelveticaBoldOblique = 7
    pdoCourier = 8
    pdoCourierBold = 9
    pdoCourierOblique = 10
    pdoCourierBoldOblique = 11
    pdoSymbol = 12
    pdoZapfDingbats = 13
End Enum
Public Enum GlyphStyleType As Integer
    pdoCheck = 0
    pdoCross = 1
    pdoDiamond = 2
    pdoCircle = 3
    pdoStar = 4
    pdoSquare = 5
End Enum
Public Enum HighlightType As Integer
    pdoNoHighlight = 0
    pdoInvert = 1
    pdoPush = 2
    pdoOutline = 3
End Enum
Public Enum ImageType As Integer
    pdoBMP = 0
    pdoEMF = 1
    pdoGIF = 2
    pdoICO = 3
    pdoJPG = 4
    ''' <summary>
    ''' pdoPNG is 5 here but 7 in PDFFileType. Qualify it with the enum name when both are in scope.
    ''' </summary>
    pdoPNG = 5
    pdoTIF = 6
    pdoWMF = 7
End Enum
Public Enum LineWidthType As Integer
    ''' <summary>
    ''' Equal in value to pdoFieldLineWidthNone, but a different member from
    ''' FieldTriggerType.pdoNone.
    ''' </summary>
    pdoNone = 0
    pdoThin = 1
    pdoMedium = 2
    pdoThick = 3
End Enum
Public Enum LockType As Integer
    pdoAll = 0
    pdoInclude = 1
    pdoExclude = 2
End Enum
Public Enum NoteIconType As Integer
    pdoNoteIconCheck = 0
    pdoNoteIconCircle = 1
    pdoNoteIconComment = 2
    pdoNoteIconCross = 3
    pdoNoteIconHelp = 4
    pdoNoteIconInsert = 5
    pdoNoteIconKey = 6
    pdoNoteIconNewParagraph = 7
    pdoNoteIconNote = 8
    pdoNoteIconParagraph = 9
    pdoNoteIconRightArrow = 10
    pdoNoteIconRightPointer = 11
    pdoNoteIconStar = 12
    pdoNoteIconUpArrow = 13
    pdoNoteIconUpLeftArrow = 14
End Enum
Public Enum NoteStateType As Integer
    pdoNoteStateNone = 0
    pdoNoteStateAccepted = 1
    pdoNoteStateRejected = 2
    pdoNoteStateCancelled = 3
    pdoNoteStateCompleted = 4
End Enum
Public Enum PDFFileType As Integer
    pdoPDF = 0
    pdoEPS = 1
    pdoHTML3 = 2
    pdoHTML4 = 3
    pdoJPEG = 4
    pdoJPEG2000 = 5
    pdoDOC = 6
    ''' <summary>
    ''' Same name as ImageType.pdoPNG with a different number.
    ''' </summary>
    pdoPNG = 7
    pdoPS = 8
    pdoRTF = 9
    pdoTXT = 10
    pdoTXTplain = 11
    pdoTIFF = 12
    pdoXML = 13
    pdoXDP = 14
End Enum
Public Enum PageNumberStyleType As Integer
    pdoDecimalNumber = 0
    pdoRomanNumeralUpperCase = 1
    pdoRomanNumeralLowerCase = 2
    pdoAlphaNumericUpperCase = 3
    pdoAlphaNumericLowerCase = 4
    pdoNoNumber = 5
End Enum
Public Enum PageTabOrderType As Integer
    pdoRows = 0
    pdoColumns = 1
    pdoStructure = 2
End Enum
Public Enum PageTriggerType As Integer
    pdoPageOpen = 0
    pdoPageClose = 1
End Enum
Public Enum PageViewStyle As Integer
    pdoPageViewNoChange = 0
    pdoPageViewNoBookmarksOrThumbnails = 1
    pdoPageViewThumbnails = 2
    pdoPageViewBookmarks = 3
    pdoPageViewFullScreen = 4
End Enum
Public Enum ReadType As Integer
    pdoReadNone = 0
    pdoReadCurrentPage = 1
    pdoReadDocument = 2
End Enum
Public Enum RotationType As Integer
    pdo__0 = 0
    pdo_90 = 90
    pdo180 = 180
    pdo270 = 270
End Enum
Public Enum SaveType As Integer
    pdoSaveChangesOnly = 0
    pdoSaveEntireFile = 1
End Enum
Public Enum SortOrderType As Integer
    pdoSortOrderAscending = 0
    pdoSortOrderDescending = 1
End Enum
Public Enum SortType As Integer
    pdoSortNone = 0
    pdoSortByName = 1
    pdoSortBySize = 2
    pdoSortByDate = 3
End Enum
