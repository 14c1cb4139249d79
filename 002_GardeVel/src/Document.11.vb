' Stamps watermark text onto a page range by passing the arguments on to the late-bound object in
' jso, turning the caller's 1-based page bounds into the 0-based indexes that object receives.
' When page numbers are requested, it makes one call per page so that each page gets its own text.
' Otherwise a single call covers the whole range. Option Strict Off is what allows the untyped jso
' members to be resolved at run time.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
#If LICENSE_TYPE <> "DEMO" Then
Imports System.Drawing.Printing
#End If
Imports Microsoft.Win32
Imports System.Windows.Forms

Partial Public Class Document
    ''' <summary>
    ''' Every call below reads NumPages, Color.black and AddWatermarkFromText from this object
    ''' without a check, so it must be set before the method runs.
    ''' </summary>
    Dim jso As Object
    Private d As Boolean
#Region "addWatermark"
    ''' <summary>
    ''' Adds watermark text to the pages of the document
    ''' </summary>
    ''' <param name="strText">Text string to add.</param>
    ''' <param name="blnIncludePageNo">For each page, adds a 1-based page number at the end of the strText.</param>
    ''' <param name="lngPageNoSeed">The starting page reference.  Default is 1.</param>
    ''' <param name="lngAlignment">The alignment of the watermark text.</param>
    ''' <param name="lngFont">A font id for the type of font the marks will be.</param>
    ''' <param name="intTextSize">The font size, in points, the items will be.</param>
    ''' <param name="varColor">Allows for an rgb or windows pallette color to be specified in the watermark text.</param>
    ''' <param name="lngStartPage">The Acrobat 1-based page to begin adding the watermark text.</param>
    ''' <param name="lngEndPage">The Acrobat 1-based page to stop inserting the the watermark text.</param>
    ''' <param name="blnOnTop">Indicates if the text is to be added above the original document's page contents or under them.</param>
    ''' <param name="blnOnScreen">Indicates if the text is to be seen when the document is being read by the user.</param>
    ''' <param name="blnOnPrint">Indicates if the text is to appear on printed output of the document.</param>
    ''' <param name="intHorizAlign">Acrobat coordinate for horizontal point of watermark. </param>
    ''' <param name="intVertAlign">Acrobat coordinate for vertical point of watermark. </param>
    ''' <param name="blnPercentage">Indicates if the positioning values are a percentage (TRUE) or actual Acrobat coordinates (FALSE).</param>
    ''' <exclude/>
    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal varColor As System.Array, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short, ByVal intVertAlign As Short, ByVal intHorizValue As Short, ByVal intVertValue As Short, ByVal blnPercentage As Boolean)
        Dim intPageCtr As Integer
        ' Starts at zero and stays zero unless a nonzero seed is given, and that choice selects
        ' the numbering branch inside the loop.
        Dim intCurrPageNo As Integer
        ' Bounds of zero or below fall back to the first or last page. For example, start 3 and
        ' end 5 give indexes 2 to 4, while start 0 and end 0 give 0 to NumPages-1.
        If blnIncludePageNo Then
            ' An Integer used as a condition is True when nonzero, so a seed of zero means the
            ' numbers come from page position instead.
            If lngPageNoSeed Then intCurrPageNo = lngPageNoSeed
            'Cycle thru the pages
            For intPageCtr = CInt(VB.IIf(lngStartPage > 0, lngStartPage - 1, 0)) To CInt(VB.IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1))
                ' With seed 10 over indexes 2 to 4, the stamped texts end in 10, 11 and 12.
                If intCurrPageNo Then
                    'Assign page number
                    Call jso.AddWatermarkFromText(strText & intCurrPageNo, lngAlignment, GetFont(lngFont), intTextSize, VB.IIf(IsArray(varColor), varColor, jso.Color.black), intPageCtr, intPageCtr, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, 1.0, False, 0, 1.0)
                    ' Advances once per stamped page, so the numbers run consecutively across the
                    ' range.
                    intCurrPageNo = intCurrPageNo + 1
                Else
                    ' The index plus one gives the page's 1-based position, so index 4 appends 5.
                    ' Passing intPageCtr as both bounds limits the call to that one page.
                    Call jso.AddWatermarkFromText(strText & (intPageCtr + 1), lngAlignment, GetFont(lngFont), intTextSize, VB.IIf(IsArray(varColor), varColor, jso.Color.black), intPageCtr, intPageCtr, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, 1.0, False, 0, 1.0)
                End If
            Next
        Else
            ' IIf evaluates both of its arguments, so jso.Color.black is read even when a color
            ' array is supplied.
            Call jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), intTextSize, VB.IIf(IsArray(varColor), varColor, jso.Color.black), VB.IIf(lngStartPage > 0, lngStartPage - 1, 0), VB.IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, 1.0, False, 0, 1.0)
        End If
    End Sub
#End Region


End Class
