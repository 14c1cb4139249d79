' Declares the value types and integer enumerations used to describe documents, form fields,
' annotations and viewer options; no procedures run here. The structures only hold public fields.
' Most numeric settings are Short. Colours, rectangles and points are late-bound Object fields
' whose element counts are fixed by convention only, and nothing validates them. Each enum
' declares a member with value 0, which is what an unassigned variable of that enum holds. Several
' settings are typed Short rather than as the matching enum, so an enum value needs an explicit
' conversion such as CShort when Option Strict is on.
Imports System
Imports System.Windows.Forms
Imports System.Environment

''' <summary>
''' Push-button field settings. Being a Structure, it is copied on assignment and when passed
''' ByVal, so changing a copy leaves the caller's value untouched. Object fields are copied as
''' references, so an array stored in Rect or a colour field is shared by both copies. Unlike
''' the other field structures, it has no Value or Required member.
''' </summary>
Public Structure ButtonFieldType
	Public Name As String 'string containing the name
	''' <summary>
	''' Declared As Object, so any value compiles here and calls on it are late-bound; a wrong
	''' element count or element type only shows up at run time in whatever code reads it. It is
	''' Nothing until assigned.
	''' </summary>
	Public Rect As Object 'object that specifies the rectangle within the document
	Public BorderStyle As Short 'integer that specifies the border style
	''' <summary>
	''' ButtonAlignX and ButtonAlignY are plain Shorts that no enum in this file constrains, so
	''' any value from -32768 to 32767 is accepted.
	''' </summary>
	Public ButtonAlignX As Short 'integer that specifies the alignment
	Public ButtonAlignY As Short 'integer that specifies the alignment
	''' <summary>
	''' False by default, like every Boolean field in these structures, so a freshly declared
	''' value has each flag switched off.
	''' </summary>
	Public ButtonFitBounds As Boolean 'boolean value
	''' <summary>
	''' DisplayType and FieldDisplayType map 0 to 3 onto the same four states in the same order,
	''' so either enum converted with CShort fits here; the default 0 means visible.
	''' </summary>
	Public Display As Short 'integer that specifies the display state
	''' <summary>
	''' Three colour elements are expected, but the Object type enforces no count; an unassigned
	''' colour is Nothing rather than any ColorType value.
	''' </summary>
	Public FillColor As Object 'object with three elements
	Public LineWidth As Short 'integer that specifies the line width
	Public Read_Only As Boolean 'boolean value
	Public StrokeColor As Object 'object with three elements
	Public SubmitName As String 'string value
	Public TextColor As Object 'object with three elements
	Public TextFont As String 'string value
	Public TextSize As Short 'numerical value
	Public UserName As String 'string value
	''' <summary>
	''' Stored as a Short with no link to RotationType, whose members are already degree values,
	''' so for example CShort(RotationType.pdo180) gives 180.
	''' </summary>
	Public Rotation As Short 'rotation value
End Structure

''' <summary>
''' Members 2 to 5 cover both orders of icon and text in each stacking direction, and pdoOverlay
''' places one over the other; the zero default is text only.
''' </summary>
Public Enum ButtonPositionType
	pdoTextOnly = 0 'numerical value representing text only
	pdoIconOnly = 1 'numerical value representing icon only
	pdoIconTextV = 2 'numerical value representing icon with text stacked vertically
	pdoTextIconV = 3 'numerical value representing text with icon stacked vertically
	pdoIconTextH = 4 'numerical value representing icon with text stacked horizontally
	pdoTextIconH = 5 'numerical value representing text with icon stacked horizontally
	pdoOverlay = 6 'numerical value representing icon overlapping text
End Enum

''' <summary>
''' Only two members, so a stored value other than 0 or 1 has no named meaning; an unassigned
''' variable scales proportionally.
''' </summary>
Public Enum ButtonScaleHowType
	pdoProportionally = 0 'numerical value representing scale the push button appearance proportionally to fit the dimensions of the push button
	pdoNonProportionally = 1 'numerical value representing scale the push button appearance non-proportionally to fit the dimensions of the push button
End Enum

''' <summary>
''' Decides when scaling happens, while ButtonScaleHowType decides how; with the zero default
''' the appearance is always scaled.
''' </summary>
Public Enum ButtonScaleWhenType
	pdoAlways = 0 'numerical value representing always scale the button appearance to fit the dimensions of the push button
	pdoNever = 1 'numerical value representing never scale the button appearance to fit the dimensions of the push button
	pdoIfIconIsTooBig = 2 'numerical value representing scale the button appearance only if the button appearance is too big for the push button
	pdoIfIconIsToSmall = 3 'numerical value representing scale the button appearance only if the button appearance is too small for the push button
End Enum

''' <summary>
''' Check-box settings. ExportValues and Value are Object so they can carry a collection or a
''' single state, while DefaultValue is a String.
''' </summary>
Public Structure CheckBoxFieldType
	Public Name As String 'string containing the name
	Public Rect As Object 'object that specifies the rectangle within the document
	Public BorderStyle As Short 'integer that specifies the border style
	Public ExportValues As Object 'object containing a collection of export values
	Public DefaultValue As String
	Public Display As Short 'integer that specifies the display state
	Public FillColor As Object 'object with three elements
	Public LineWidth As Short 'integer that specifies the line width
	Public Read_Only As Boolean 'boolean value
	Public Required As Boolean 'boolean value
	Public StrokeColor As Object 'object with three elements
	Public SubmitName As String 'string value
	Public TextColor As Object 'object with three elements
	Public TextSize As Short 'numerical value
	Public UserName As String 'string value
	Public Value As Object 'set the value, or the state of the checkbox
	Public Rotation As Short 'rotation value
	''' <summary>
	''' A free String rather than GlyphStyleType, so it is not limited to that enum's six
	''' members, and an unassigned style is Nothing.
	''' </summary>
	Public Style As String 'The visual style of the checkbox when selected (check, cross, y-shaped, square, diamond, circle, or star.)
End Structure

''' <summary>
''' Twelve named colours numbered 0 to 11; because pdoTransparent is 0, a ColorType variable
''' that was never set reads as transparent rather than black.
''' </summary>
Public Enum ColorType
	pdoTransparent = 0 'represents the first element of the color array
	pdoBlack = 1 'represents the first element of the color array for black
	pdoWhite = 2 'represents the first element of the color array for white
	pdoRed = 3 'represents the first element of the color array for red
	pdoGreen = 4 'represents the first element of the color array for green
	pdoBlue = 5 'represents the first element of the color array for blue
	pdoCyan = 6 'represents the first element of the color array for cyan
	pdoMagenta = 7 'represents the first element of the color array for magenta
	pdoYellow = 8 'represents first element of the color array for yellow
	pdoDarkGray = 9 'represents the first element of the color array for dark gray
	pdoGray = 10 'represents the first element of the color array for gray
	pdoLightGray = 11 'represents the first element of the color array for light gray
End Enum

''' <summary>
''' Combo-box settings: the list-box fields plus CalcOrderIndex, Editable and DoNotSpellCheck.
''' CommitOnSelChange and MultipleSelection default to False like its other flags.
''' </summary>
Public Structure ComboBoxFieldType
	Public Name As String 'string containing the name
	Public Rect As Object 'object that specifies the rectangle within the document
	Public BorderStyle As Short 'integer that specifies the border style
	Public CommitOnSelChange As Boolean 'boolean value
	''' <summary>
	''' A Short whose default 0 is itself a valid index, so an unset value cannot be told apart
	''' from the first slot in the calculation order.
	''' </summary>
	Public CalcOrderIndex As Short 'integer that specifies the index in the calculation order array
	Public Editable As Boolean 'boolean value
	Public DoNotSpellCheck As Boolean 'boolean value
	Public DefaultValue As String
	Public Display As Short 'integer that specifies the display state
	Public FillColor As Object 'object with three elements
	''' <summary>
	''' MultipleSelection and Value are independent fields; setting the flag does not reshape
	''' Value, so the caller has to keep the two consistent.
	''' </summary>
	Public MultipleSelection As Boolean 'boolean value
	Public LineWidth As Short 'integer that specifies the line width
	Public Read_Only As Boolean 'boolean value
	Public Required As Boolean 'boolean value
	Public StrokeColor As Object 'object with three elements
	Public SubmitName As String 'string value
	Public TextColor As Object 'object with three elements
	Public TextFont As String 'string value
	Public TextSize As Short 'numerical value
	Public UserName As String 'string value
	Public Value As Object 'set the value, or the state of the combo box
	Public Rotation As Short 'rotation value
End Structure

''' <summary>
''' Four screen and print visibility states with the same numbering as FieldDisplayType, so the
''' two convert into each other by value.
''' </summary>
Public Enum DisplayType
	pdoVisible = 0 'always visible
	pdoHidden = 1 'always invisible
	pdoNoPrint = 2 'not visible when printed
	pdoNoView = 3 'not visible on screen
End Enum

''' <summary>
''' Document-level events numbered 0 to 4; the zero default is the before-close trigger, so an
''' unset variable of this type still names a real trigger.
''' </summary>
Public Enum DocumentTriggerType
	pdoWillClose = 0 'trigger action evaulated immediately before the document close action is run
	pdoWillSave = 1 'trigger action evaulated immediately before the document save action is run
	pdoDidSave = 2 'trigger action evaulated immediately after the document save action is run
	pdoWillPrint = 3 'trigger action evaulated immediately before the document print action is run
	pdoDidPrint = 4 'trigger action evaulated immediately after the document print action is run
End Enum

''' <summary>
''' Snapshot of document properties. The counts, page number and file size are Integer, while
''' Zoom is Short. The rectangle fields are Objects whose four-element shape is not checked.
''' </summary>
Public Structure DocumentType
	Public author As String 'string value defining the author
	Public Subject As String 'string value defining the subject name
	Public BaseURL As String 'specifies the base URL
	Public Calculate As Boolean 'boolean value for field calculation
	''' <summary>
	''' CreationDate and ModDate are value-type Dates, so they cannot be Nothing; an unset one
	''' holds Date.MinValue, which is the only sign that it was never filled.
	''' </summary>
	Public CreationDate As Date 'date value defining the creation date
	Public Creator As String 'string containing the name of the application
	Public Delay As Boolean 'boolean value
	Public Dirty As Boolean 'boolean value 
	Public Disclosed As Boolean 'boolean value
	''' <summary>
	''' The comment describes two Base64 strings, but the Object type accepts any value, so
	''' element count and encoding are unchecked here.
	''' </summary>
	Public DocID As Object 'object of size 2 that contains Base64 representation strings
	Public DocumentFileName As String 'string containing value for the document file name
	Public DynamicXFAForm As Boolean 'boolean value
	Public External As Boolean 'boolean value
	''' <summary>
	''' Integer, so the largest size this field can hold is 2147483647, and the default 0 also
	''' stands for an unset size.
	''' </summary>
	Public FileSize As Integer 'integer value for a filesize
	Public Icons As Object 'object value which contains the icons
	Public InnerAppWindowRect As Object 'object containing four elements
	Public InnerDocWindowRect As Object 'object containing four elements
	Public Keywords As String 'string value representing the keywords pertaining to the document
	Public Layout As String 'string value defining the layout
	Public MetaData As String 'string value to the data
	Public ModDate As Date 'date value defining the modified date
	Public NoAutoComplete As Boolean 'boolean value
	Public NoCache As Boolean 'boolean value
	''' <summary>
	''' NumFields, NumPages and NumTemplates default to 0, which looks the same as an empty
	''' document until they are filled in.
	''' </summary>
	Public NumFields As Integer 'integer value for the number of fields in the document
	Public NumPages As Integer 'integer value for the number of pages in the document
	Public NumTemplates As Integer 'integer value for the number of templates in the document
	Public Path As String 'string value defining the path
	Public OuterAppWindowRect As Object 'object containing four elements
	Public OuterDocWindowRect As Object 'object containing four elements 
	''' <summary>
	''' Nothing here enforces whether page numbering starts at 0 or 1; that is fixed by the code
	''' that fills the structure.
	''' </summary>
	Public PageNum As Integer 'integer representing the current page number
	Public PageWindowRect As Object 'object containing four elements 
	Public PermStatusReady As Boolean 'boolean value
	Public Producer As String 'string value
	Public RequiresFullSave As Boolean 'boolean value
	Public SecurityHandler As String 'string value that contains the name for the security handler
	Public Title As String 'string value defining the title
	Public URL As String 'string value defining the url
	''' <summary>
	''' A Short, so zoom factors are whole numbers between -32768 and 32767, and fractional
	''' factors cannot be stored.
	''' </summary>
	Public Zoom As Short 'integer containing the zoom factor
	''' <summary>
	''' Kept as a String rather than as ZoomType, so it can hold names outside that enum's six
	''' members, and it starts as Nothing.
	''' </summary>
	Public Zoom_Type As String 'string containing the zoom type
End Structure

''' <summary>
''' Five border styles numbered 0 to 4 that fit the Short BorderStyle fields after an explicit
''' conversion; zero is solid.
''' </summary>
Public Enum FieldBorderType
	pdoFieldBorderSolid = 0 'numerical representation of the solid border
	pdoFieldBorderBeveled = 1 'numerical representation of the beveled border
	pdoFieldBorderDashed = 2 'numerical representation of the dashed border
	pdoFieldBorderInset = 3 'numerical representation of the inset border
	pdoFieldBorderUnderline = 4 'numerical representation of the underline border
End Enum

''' <summary>
''' Field-scoped twin of DisplayType with identical numbering; the Field prefix keeps its member
''' names distinct from DisplayType's.
''' </summary>
Public Enum FieldDisplayType
	pdoFieldDisplayVisible = 0 'numerical representation for field is visible
	pdoFieldDisplayHidden = 1 'numerical representation for field is hidden
	pdoFieldDisplayNoPrint = 2 'numerical representation for field is visible, but does not print
	pdoFieldDisplayNoView = 3 'numerical representation for field is invisible and doesn't print
End Enum

''' <summary>
''' Same four widths with the same values as LineWidthType, so the zero default of the Short
''' LineWidth fields corresponds to pdoFieldLineWidthNone.
''' </summary>
Public Enum FieldLineWidthType
	pdoFieldLineWidthNone = 0 'numerical representation of no line
	pdoFieldLineWidthThin = 1 'numerical representation of a thin line
	pdoFieldLineWidthMedium = 2 'numerical representation of a medium line
	pdoFieldLineWidthThick = 3 'numerical representation of a thick line
End Enum

''' <summary>
''' Field events numbered 0 to 10, with pdoNone placed last at 10 rather than at 0, so an
''' unassigned FieldTriggerType variable reads as pdoMouseUp, not as no trigger.
''' </summary>
Public Enum FieldTriggerType
	pdoMouseUp = 0 'this trigger event evaluates when the mouse button is pressed and then released.
	pdoMouseDown = 1 'this trigger event evaluates when the mouse button is pressed.
	pdoMouseEnter = 2 'this trigger event evaluates when the mouse cursor moves from outside to inside the field area.
	pdoMouseExit = 3 'this trigger event evaluates when the mouse cursor moves from inside to outside the field area.
	pdoOnFocus = 4 'this trigger event evaluates when the field gains input focus
	pdoOnBlur = 5 'this trigger event evaluates when the field loses input focus
	pdoKeystroke = 6 'this trigger event evaluates when a keystroke event is used with the field.
	pdoValidate = 7 'this trigger event occurs when the field value is commited.
	pdoCalculate = 8 'this trigger even evaluates when the value of a field that is part of a calculation changes
	pdoFormat = 9 'this trigger event applies to text fields, and evaluates when the user commits the fields value
	''' <summary>
	''' References are qualified with the enum name, which tells this 10 apart from
	''' LineWidthType.pdoNone, whose value is 0.
	''' </summary>
	pdoNone = 10 'no trigger event
End Enum

''' <summary>
''' Fourteen base fonts numbered 0 to 13. Times, Helvetica and Courier come in groups of four,
''' so within them the value Mod 4 gives regular 0, bold 1, italic or oblique 2 and bold italic
''' or bold oblique 3; for example pdoCourierBold is 9, and 9 Mod 4 is 1. Symbol and
''' ZapfDingbats at 12 and 13 are outside that pattern. The TextFont fields are Strings and do
''' not take this enum directly.
''' </summary>
Public Enum FontType
	pdoTimesRoman = 0 'numeric value representation of a Times Roman
	pdoTimesBold = 1 'numeric value representation of a Times Bold 
	pdoTimesItalic = 2 'numeric value representation of a Times Italic 
	pdoTimesBoldItalic = 3 'numeric value representation of a Times Bold Italic 
	pdoHelvetica = 4 'numeric value representation of a Helvetica
	pdoHelveticaBold = 5 'numeric value representation of a Helvetica Bold
	pdoHelveticaOblique = 6 'numeric value representation of a Helvetica Oblique
	pdoHelveticaBoldOblique = 7 'numeric value representation of a Helvetica Bold Oblique
	pdoCourier = 8 'numeric value representation of a Courier
	pdoCourierBold = 9 'numeric value representation of a Courier Bold
	pdoCourierOblique = 10 'numeric value representation of a Courier Oblique
	pdoCourierBoldOblique = 11 'numeric value representation of a Courier Bold Oblique
	pdoSymbol = 12 'numeric value representation of a Symbol
	pdoZapfDingbats = 13 'numeric value representation of a Zapf Dingbats
End Enum

''' <summary>
''' Free-text annotation settings. page and Rotate are Shorts and Rect is an Object, so the page
''' index and rectangle are not checked against the document here.
''' </summary>
Public Structure FreeTextAnnotType
	Public Name As String 'string containing the name
	Public contents As String 'string value containing the text contents
	''' <summary>
	''' A bare Short with no alignment enum in this file, so the accepted values are fixed only
	''' by whatever code consumes it.
	''' </summary>
	Public Alignment As Short 'integer value representing the text alignment
	Public StrokeColor As Object 'object with three elements
	Public FillColor As Object 'object with three elements
	Public TextFont As String 'string value
	Public TextSize As Short 'numerical value
	Public page As Short 'numerical value
	Public Rect As Object 'object that specifies the rectangle within the document
	Public author As String 'string containing the author
	Public Subject As String 'string value containing the subject of the annotation
	''' <summary>
	''' A Short, so only whole-number line widths can be stored.
	''' </summary>
	Public Width As Short 'integer value representing the width of the line
	Public Locked As Boolean 'boolean value
	Public Read_Only As Boolean 'boolean value
	''' <summary>
	''' Only the Short is stored; this structure does not apply the quarter-turn rounding in the
	''' comment. Under that rule 100 gives round(1.11) = 1, so 90 degrees, and 260 gives
	''' round(2.89) = 3, so 270.
	''' </summary>
	Public Rotate As Short 'rotates the annotation by round(theta/90)*90 degrees clockwise
End Structure

''' <summary>
''' Six glyph shapes numbered 0 to 5, with check as the zero default; the check-box and radio
''' Style fields are Strings and are not typed with this enum.
''' </summary>
Public Enum GlyphStyleType
	pdoCheck = 0 'numerical representation of a check
	pdoCross = 1 'numerical representation of a cross 
	pdoDiamond = 2 'numerical representation of a diamond
	pdoCircle = 3 'numerical representation of a circle
	pdoStar = 4 'numerical representation of a star 
	pdoSquare = 5 'numerical representation of a square
End Enum

''' <summary>
''' Four highlight modes; the zero default means no highlighting.
''' </summary>
Public Enum HighlightType
	pdoNoHighlight = 0 'this value represents no highlighting of the button
	pdoInvert = 1 'this value represents highlighting by inverting colors in the form field
	pdoPush = 2 'this value represents highlighting by making the form field appear depressed under the cursor
	pdoOutline = 3 'this value represents highlighting by inverting the border color of the form field
End Enum

''' <summary>
''' Eight image formats numbered 0 to 7, separate from PDFFileType: pdoPNG is 5 here but 7
''' there, so values of the two must not be mixed by number.
''' </summary>
Public Enum ImageType
	pdoBMP = 0 'bitmap format
	pdoEMF = 1 'enhanced Windows metafile format
	pdoGIF = 2 'graphic interchange format
	pdoICO = 3 'Microsoft Windows icon image format
	pdoJPG = 4 'JPEG file format
	pdoPNG = 5 'portable network graphic
	pdoTIF = 6 'tagged image file format
	pdoWMF = 7 'Windows metafile format
End Enum

''' <summary>
''' General line widths 0 to 3, matching FieldLineWidthType value for value.
''' </summary>
Public Enum LineWidthType
	pdoNone = 0 'numerical representation of no line
	pdoThin = 1 'numerical representation of a thin line
	pdoMedium = 2 'numerical representation of a medium line
	pdoThick = 3 'numerical representation of a thick line
End Enum

''' <summary>
''' List-box settings: the combo-box fields without CalcOrderIndex, Editable and
''' DoNotSpellCheck.
''' </summary>
Public Structure ListBoxFieldType
	Public Name As String 'string containing the name
	Public Rect As Object 'object that specifies the rectangle within the document
	Public BorderStyle As Short 'integer that specifies the border style
	Public CommitOnSelChange As Boolean 'boolean value
	Public DefaultValue As String
	Public Display As Short 'integer that specifies the display state
	Public FillColor As Object 'object with three elements
	Public MultipleSelection As Boolean 'boolean value
	Public LineWidth As Short 'integer that specifies the line width
	Public Read_Only As Boolean 'boolean value
	Public Required As Boolean 'boolean value
	Public StrokeColor As Object 'object with three elements
	Public SubmitName As String 'string value
	Public TextColor As Object 'object with three elements
	Public TextFont As String 'string value
	Public TextSize As Short 'numerical value
	Public UserName As String 'string value
	Public Value As Object 'set the value, or the state of the list box
	Public Rotation As Short 'rotation value
End Structure

''' <summary>
''' pdoInclude and pdoExclude only have meaning together with the fieldItems array named in
''' their comments, while the zero default pdoAll needs no list.
''' </summary>
Public Enum LockType
	pdoAll = 0 'numerical value representation that locks all the fields
	pdoInclude = 1 'numerical value representation that locks all the field items specified in the fieldItems array
	pdoExclude = 2 'numerical value representation that locks all the field items except those in the fieldItems array
End Enum

''' <summary>
''' Fifteen note icons numbered 0 to 14 in alphabetical order of their names;
''' TextAnnotType.NoteIcon is a String, so this enum is not its declared type.
''' </summary>
Public Enum NoteIconType
	pdoNoteIconCheck = 0 'numeric value representation of a check mark icon
	pdoNoteIconCircle = 1 'numeric value representation of a circle shape icon
	pdoNoteIconComment = 2 'numeric value representation of a comment icon
	pdoNoteIconCross = 3 'numeric value representation of a cross shape icon
	pdoNoteIconHelp = 4 'numeric value representation of a help icon
	pdoNoteIconInsert = 5 'numeric value representation of a insert item
	pdoNoteIconKey = 6 'numeric value representation of a key icon
	pdoNoteIconNewParagraph = 7 'numeric value representation of a new paragraph symbol icon
	pdoNoteIconNote = 8 'numeric value representation of a note icon
	pdoNoteIconParagraph = 9 'numeric value representation of a paragraph symbol icon
	pdoNoteIconRightArrow = 10 'numeric value representation of a right arrow icon
	pdoNoteIconRightPointer = 11 'numeric value representation of a right pointing hand icon
	pdoNoteIconStar = 12 'numeric value representation of a star shaped icon
	pdoNoteIconUpArrow = 13 'numeric value representation of a up arrow icon
	pdoNoteIconUpLeftArrow = 14 'numeric value representation of a up left arrow icon
End Enum

''' <summary>
''' Five review states numbered 0 to 4, with none as the zero default.
''' </summary>
Public Enum NoteStateType
	pdoNoteStateNone = 0 'no state
	pdoNoteStateAccepted = 1 'accepted note state
	pdoNoteStateRejected = 2 'rejected note state
	pdoNoteStateCancelled = 3 'cancelled note state
	pdoNoteStateCompleted = 4 'completed note state
End Enum

''' <summary>
''' Numbering styles 0 to 5; pdoNoNumber comes last, so the zero default gives decimal numbers
''' rather than no number.
''' </summary>
Public Enum PageNumberStyleType
	pdoDecimalNumber = 0 'numerical value representing decimal numbers
	pdoRomanNumeralUpperCase = 1 'numerical value representing upper-case roman numerals
	pdoRomanNumeralLowerCase = 2 'numerical value representing lower-case roman numerals
	pdoAlphaNumericUpperCase = 3 'numerical value representing upper-case alphabetic numerals
	pdoAlphaNumericLowerCase = 4 'numerical value representing lower-case alphabetic numerals
	pdoNoNumber = 5 'numerical value representing page without a number
End Enum

''' <summary>
''' Three tab orders; the zero default orders by rows.
''' </summary>
Public Enum PageTabOrderType
	pdoRows = 0 'numerical value representing the order the rows are read
	pdoColumns = 1 'numerical value representing the order the columns are read
	pdoStructure = 2 'numerical value representing the order the structure is read
End Enum

''' <summary>
''' Two page events; an unassigned value means page open.
''' </summary>
Public Enum PageTriggerType
	pdoPageOpen = 0 'numerical value representing the page open event when the trigger action is evaluated. 
	pdoPageClose = 1 'numerical value representing the page close event when the trigger action is evaluated.  
End Enum

''' <summary>
''' Fifteen file formats numbered 0 to 14, with pdoPDF as the zero default; pdoTXT and
''' pdoTXTplain are distinct values, 10 and 11.
''' </summary>
Public Enum PDFFileType
	pdoPDF = 0
	pdoEPS = 1
	pdoHTML3 = 2
	pdoHTML4 = 3
	pdoJPEG = 4
	pdoJPEG2000 = 5
	pdoDOC = 6
	pdoPNG = 7
	pdoPS = 8
	pdoRTF = 9
	pdoTXT = 10
	pdoTXTplain = 11
	pdoTIFF = 12
	pdoXML = 13
	pdoXDP = 14
End Enum

''' <summary>
''' Page-view options 0 to 4; the zero default leaves the view as it is.
''' </summary>
Public Enum PageViewStyle
	pdoPageViewNoChange = 0 'numerical representation that specifies to not change the page view style
	pdoPageViewNoBookmarksOrThumbnails = 1 'numerical representation that specifies to not to show the bookmarks tab or the thumbnails tab 
	pdoPageViewThumbnails = 2 'numerical representation that specifies to show the thumbnails tab
	pdoPageViewBookmarks = 3 'numerical representation that specifies to show the bookmarks tab
	pdoPageViewFullScreen = 4 'numerical representation that specifies to show the document in full screen mode
End Enum

''' <summary>
''' Radio-button settings: exactly the check-box fields plus RadiosInUnison, which defaults to
''' False like the other Booleans.
''' </summary>
Public Structure RadioButtonFieldType
	Public Name As String 'string containing the name
	Public Rect As Object 'object that specifies the rectangle within the document
	Public BorderStyle As Short 'integer that specifies the border style
	Public ExportValues As Object 'object containing a collection of export values
	Public DefaultValue As String
	Public Display As Short 'integer that specifies the display state
	Public RadiosInUnison As Boolean
	Public FillColor As Object 'object with three elements
	Public LineWidth As Short 'integer that specifies the line width
	Public Read_Only As Boolean 'boolean value
	Public Required As Boolean 'boolean value
	Public StrokeColor As Object 'object with three elements
	Public SubmitName As String 'string value
	Public TextColor As Object 'object with three elements
	Public TextSize As Short 'numerical value
	Public UserName As String 'string value
	Public Value As Object 'set the value, or the state of the radio button
	Public Rotation As Short 'rotation value
	Public Style As String 'The visual style of the radio button when selected (check, cross, y-shaped, square, diamond, circle, or star.)
End Structure

''' <summary>
''' Text-selection scope 0 to 2; the zero default selects nothing.
''' </summary>
Public Enum ReadType
	pdoReadNone = 0 'numerical value representing select no text
	pdoReadCurrentPage = 1 'numerical value representing select the current page text
	pdoReadDocument = 2 'numerical value representing to select the text of the entire document
End Enum

''' <summary>
''' Unlike the other enums, the values are the rotation angles themselves, so a member converts
''' straight to degrees; any other angle, such as 45, has no member.
''' </summary>
Public Enum RotationType
	pdo__0 = 0 'numerical value representing no rotation
	pdo_90 = 90 'numerical value representing a 90 degree clockwise rotation
	pdo180 = 180 'numerical value representing a 180 degree clockwise rotation
	pdo270 = 270 'numerical value representing a 270 degree clockwise rotation
End Enum

''' <summary>
''' Two save modes; the zero default saves changes only, so a full save has to be chosen
''' explicitly.
''' </summary>
Public Enum SaveType
	pdoSaveChangesOnly = 0 'numerical value representing to save the changes only
	pdoSaveEntireFile = 1 'numerical value representing to save the entire file
End Enum

''' <summary>
''' Signature-field settings. Like the button type it has no DefaultValue, but it does carry
''' Value and Required.
''' </summary>
Public Structure SignatureFieldType
	Public Name As String 'string containing the name
	Public Rect As Object 'object that specifies the rectangle within the document
	Public BorderStyle As Short 'integer that specifies the border style
	Public Display As Short 'integer that specifies the display state
	Public FillColor As Object 'object with three elements
	Public LineWidth As Short 'integer that specifies the line width
	Public Read_Only As Boolean 'boolean value
	Public Required As Boolean 'boolean value
	Public StrokeColor As Object 'object with three elements
	Public SubmitName As String 'string value
	Public TextColor As Object 'object with three elements
	Public TextSize As Short 'numerical value
	Public UserName As String 'string value
	Public Value As Object 'set the value, or the state of the signature
	Public Rotation As Short 'rotation value
End Structure

''' <summary>
''' Two sort directions; ascending is the zero default.
''' </summary>
Public Enum SortOrderType
	pdoSortOrderAscending = 0 'numerical value representing the ascending order for which to sort the files
	pdoSortOrderDescending = 1 'numerical value representing the descending order for which to sort the files
End Enum

''' <summary>
''' Sort keys 0 to 3; the zero default means no sorting.
''' </summary>
Public Enum SortType
	pdoSortNone = 0 'numerical value representing to not sort the file
	pdoSortByName = 1 'numerical value representing to sort the file by name
	pdoSortBySize = 2 'numerical value representing to sort the file by size
	pdoSortByDate = 3 'numerical value representing to sort the file by date
End Enum

''' <summary>
''' Stamp annotation settings. AP is a String that names the appearance, and Rect and PopupRect
''' are Objects whose shape is not checked here.
''' </summary>
Public Structure StampAnnotType
	Public Name As String 'string containing the name
	Public contents As String 'string value containing the text contents
	Public page As Short 'numerical value
	Public Rect As Object 'object that specifies the rectangle within the document
	Public PopupRect As Object 'object that specifies the pop-up rectangle within the document
	Public author As String 'string value
	Public Subject As String 'string value
	Public AP As String 'appearance name that specifies the variable icon image
	Public StrokeColor As Object 'object with three elements
	Public PopupOpen As Boolean 'boolean value
	Public Locked As Boolean 'boolean value
	Public Read_Only As Boolean 'boolean value
End Structure

''' <summary>
''' Note annotation settings. It is anchored by Point rather than by Rect, and the Object type
''' does not enforce Point's two coordinates.
''' </summary>
Public Structure TextAnnotType
	Public Name As String 'string containing the name
	Public contents As String 'string value containing the text contents
	''' <summary>
	''' A Short rather than NoteStateType; the enum's values 0 to 4 fit after conversion, and
	''' the default 0 corresponds to pdoNoteStateNone.
	''' </summary>
	Public State As Short 'integer value containing the text state
	Public page As Short 'numerical value
	Public Point As Object 'object with two elements that represent the x and y coordinates of the anchor point
	Public PopupRect As Object 'object that specifies the pop-up rectangle within the document
	Public author As String 'string value
	Public Subject As String 'string value
	''' <summary>
	''' A String name, not a NoteIconType value, so an enum value would have to be turned into a
	''' name; for example NoteIconType.pdoNoteIconStar.ToString() gives pdoNoteIconStar, prefix
	''' included.
	''' </summary>
	Public NoteIcon As String 'string containing the note icon appearance name
	Public StrokeColor As Object 'object with three elements
	Public PopupOpen As Boolean 'boolean value
	Public Width As Short 'Set the thickness of a note icon 
	Public Locked As Boolean 'boolean value
	Public Read_Only As Boolean 'boolean value
End Structure

''' <summary>
''' Text-field settings, the largest field structure. It adds alignment, character limit, comb,
''' multiline, password and file-select settings to the common members.
''' </summary>
Public Structure TextFieldType
	Public Name As String 'string containing the name
	Public Rect As Object 'object that specifies the rectangle within the document
	Public Alignment As Short 'text alignment
	Public BorderStyle As Short 'integer that specifies the border style
	''' <summary>
	''' A Short, so the highest limit it can express is 32767, and an unset limit holds 0.
	''' </summary>
	Public CharLimit As Short 'maximum number of characters
	Public Comb As Boolean 'boolean true if multiple-spaced borders are required, else false (default)
	Public CalcOrderIndex As Short 'integer that specifies the index in the calculation order array
	Public DefaultValue As String 'string default value
	Public DoNotSpellCheck As Boolean 'boolean value
	Public Display As Short 'integer that specifies the display state
	Public FileSelect As Boolean 'boolean value
	Public FillColor As Object 'object with three elements 
	Public LineWidth As Short 'integer that specifies the line width
	Public MultiLine As Boolean 'boolean value
	Public Password As Boolean 'boolean value
	Public Read_Only As Boolean 'boolean value
	Public Required As Boolean 'boolean value
	Public StrokeColor As Object 'object with three elements
	Public SubmitName As String 'string value
	Public TextColor As Object 'object with three elements
	Public TextFont As String 'string value
	Public TextSize As Short 'numerical value
	Public UserName As String 'string value
	Public Value As Object 'set the value, or the state of the text field
	Public Rotation As Short 'rotation value
End Structure

''' <summary>
''' The values are positions, not version numbers: pdoVersion4 is 0 and pdoVersion8 is 4, so the
''' value is the version minus 4, and pdoVersion7, for example, gives 3.
''' </summary>
Public Enum VersionType
	pdoVersion4 = 0 'numerical value representation for version 4
	pdoVersion5 = 1 'numerical value representation for version 5
	pdoVersion6 = 2 'numerical value representation for version 6
	pdoVersion7 = 3 'numerical value representation for version 7
	pdoVersion8 = 4 'numerical value representation for version 8
End Enum

''' <summary>
''' Six zoom modes numbered 0 to 5, with pdoNoVary as the zero default; DocumentType keeps its
''' zoom type as a String and its factor as a Short rather than using this enum.
''' </summary>
Public Enum ZoomType
	pdoNoVary = 0 'numerical value representing that varying is not allowed.
	pdoFitPage = 1 'numerical value representing to scale the page until it fits the current window exactly.
	pdoFitWidth = 2 'numerical value representing to scale the page until it fits the width of the window.
	pdoFitHeight = 3 'numerical value representing to scale the page until it fits the height of the window.
	pdoFitVisibleWidth = 4 'numerical value representing to scale the page until it fits the visible width region of the window such as the bounding box.
	pdoPreferred = 5 'numerical value representing to scale the page according to a preference option 
End Enum
