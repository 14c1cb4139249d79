' Stamps pages of the open document with content from another PDF by forwarding each request to
' the late-bound scripting object held in jso. Three overloads share the same logic. The shortest
' fixes rotation at 0 and opacity at 1.0, the middle one fixes opacity at 1.0, and the longest
' passes both through from the caller. Each overload turns the caller's 1-based page numbers into
' the 0-based indexes the scripting call takes, fills a zero start or end with the document's
' first or last page, and reads the page count from jso itself. Nothing here writes to a field,
' and jso must already refer to the scripting object before any overload is called.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Partial Public Class Document
#Region "JavaScript Methods"
#Region "Project"
#Region "Content"
#Region "Origami"
    ''' <summary>
    ''' Adds a watermark to the active document with the content of another PDF file.
    ''' </summary>
    ''' <param name="strSourcePDF">The name of a valid PDF document. If the file name does not contain a path, it must be the same path as the active document. If the file name contains a path, it will be relative to the path of the active document. If the file cannot be identified, it will prompt the user for it.</param>
    ''' <param name="lngSourcePage">The page number of the source document to use to watermark the active document's pages. If 0, the entire source document will be used.</param>
    ''' <param name="lngStartPage">The first page in the active document to watermark. If 0, the first page will be used.</param>
    ''' <param name="lngEndPage">The last page in the active document to watermark. If 0, the last page will be used.</param>
    ''' <param name="blnOnTop">If true, the watermark is drawn on top of the existing content (like foreground). If false, the watermark is drawn behind the page contents (like a background).</param>
    ''' <param name="blnOnScreen">Flag indicating whether or not to watermark the active document when it is displayed on screen.</param>
    ''' <param name="blnOnPrint">Flag indicating whether or not to watermark the active document when it is printed.</param>
    ''' <param name="intHorizAlign">Horizontal alignment of the watermark with regard to the page. Use 0 for left, 1 for center, and 2 for right.</param>
    ''' <param name="intVertAlign">Vertical alignment of the watermark with regard to the page. Use 0 for top, 1 for center, and 2 for bottom.</param>
    ''' <param name="intHorizValue">Horizontal location of the watermark with regard to the page. intHorizAlign defines the relative point. Units are determined by the <paramref name="blnPercentage">blnPercentage</paramref> parameter.</param>
    ''' <param name="intVertValue">Vertical location of the watermark with regard to the page. intVertAlign defines the relative point.</param>
    ''' <param name="blnPercentage">If true, the values for h and v are treated as percentages instead of points.</param>
    ''' <param name="sngScale">Scale multiplier of the watermark relative to the document.</param>
    ''' <param name="blnFixedPrint">Flag to specify watermark behavior when printing with page scaling. If true, the watermark will be scaled like the document. If false, the watermark will scale with the document.</param>
    ''' <remarks>For more information, see the <see cref="Preflight.jsPreflight.ApplyWatermarksToFiles">jsPreflight.ApplyWatermarksToFiles</see> function.</remarks>
    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As [String], _
    ByVal lngSourcePage As Integer, _
    ByVal lngStartPage As Integer, _
    ByVal lngEndPage As Integer, _
    ByVal blnOnTop As [Boolean], _
    ByVal blnOnScreen As Boolean, _
    ByVal blnOnPrint As [Boolean], _
    ByVal intHorizAlign As Short, _
    ByVal intVertAlign As Short, _
    ByVal intHorizValue As Short, _
    ByVal intVertValue As Short, _
    ByVal blnPercentage As [Boolean], _
    ByVal sngScale As [Single], _
    ByVal blnFixedPrint As [Boolean])
        ' Both zero means stamp every page of the active document. And does not short-circuit,
        ' so both comparisons run. A negative start or end skips this branch but still
        ' receives the Else branch's defaults. For two zeros this branch gives the same range
        ' the Else branch would compute, 0 through NumPages - 1.
        If lngStartPage = 0 And lngEndPage = 0 Then
            ' Source page 1 becomes index 0 and source page 3 becomes index 2, while zero or a
            ' negative source page passes index 0. With NumPages = 10 the target range is
            ' indexes 0 to 9. The two trailing arguments supply rotation 0 and opacity 1.0
            ' because this overload accepts neither.
            jso.AddWatermarkFromFile(strSourcePDF, IIf(lngSourcePage > 0, lngSourcePage - 1, 0), 0, jso.NumPages - 1, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, 0, 1.0)
        Else
            ' Each bound is converted on its own: a positive value is decremented to a 0-based
            ' index, and anything else falls back to the first index or to NumPages - 1. With
            ' NumPages = 10, start 3 and end 0 give indexes 2 to 9, while start 0 and end 5
            ' give 0 to 4. IIf is an ordinary function, so both of its arguments are evaluated
            ' and NumPages is read even when an end page is given. Its Object result reaches
            ' the call through late binding. An end past the page count or below the start is
            ' passed on as given.
            jso.AddWatermarkFromFile(strSourcePDF, IIf(lngSourcePage > 0, lngSourcePage - 1, 0), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, 0, 1.0)
        End If

    End Sub
    ''' <summary>
    ''' Adds a watermark to the active document with the content of another PDF file.
    ''' </summary>
    ''' <param name="strSourcePDF">The name of a valid PDF document. If the file name does not contain a path, it must be the same path as the active document. If the file name contains a path, it will be relative to the path of the active document. If the file cannot be identified, it will prompt the user for it.</param>
    ''' <param name="lngSourcePage">The page number of the source document to use to watermark the active document's pages. If 0, the entire source document will be used.</param>
    ''' <param name="lngStartPage">The first page in the active document to watermark. If 0, the first page will be used.</param>
    ''' <param name="lngEndPage">The last page in the active document to watermark. If 0, the last page will be used.</param>
    ''' <param name="blnOnTop">If true, the watermark is drawn on top of the existing content (like foreground). If false, the watermark is drawn behind the page contents (like a background).</param>
    ''' <param name="blnOnScreen">Flag indicating whether or not to watermark the active document when it is displayed on screen.</param>
    ''' <param name="blnOnPrint">Flag indicating whether or not to watermark the active document when it is printed.</param>
    ''' <param name="intHorizAlign">Horizontal alignment of the watermark with regard to the page. Use 0 for left, 1 for center, and 2 for right.</param>
    ''' <param name="intVertAlign">Vertical alignment of the watermark with regard to the page. Use 0 for top, 1 for center, and 2 for bottom.</param>
    ''' <param name="intHorizValue">Horizontal location of the watermark with regard to the page. intHorizAlign defines the relative point. Units are determined by the <paramref name="blnPercentage">blnPercentage</paramref> parameter.</param>
    ''' <param name="intVertValue">Vertical location of the watermark with regard to the page. intVertAlign defines the relative point.</param>
    ''' <param name="blnPercentage">If true, the values for h and v are treated as percentages instead of points.</param>
    ''' <param name="sngScale">Scale multiplier of the watermark relative to the document.</param>
    ''' <param name="blnFixedPrint">Flag to specify watermark behavior when printing with page scaling. If true, the watermark will be scaled like the document. If false, the watermark will scale with the document.</param>
    ''' <param name="intRotation">The rotation of the watermark measured clockwise from 0. Values will be accepted outside of the range 0 to 360, but will be normalized to that range.</param>
    ''' <remarks>For more information, see the <see cref="Preflight.jsPreflight.ApplyWatermarksToFiles">jsPreflight.ApplyWatermarksToFiles</see> function.</remarks>
    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As [String], _
    ByVal lngSourcePage As Integer, _
    ByVal lngStartPage As Integer, _
    ByVal lngEndPage As Integer, _
    ByVal blnOnTop As [Boolean], _
    ByVal blnOnScreen As Boolean, _
    ByVal blnOnPrint As [Boolean], _
    ByVal intHorizAlign As Short, _
    ByVal intVertAlign As Short, _
    ByVal intHorizValue As Short, _
    ByVal intVertValue As Short, _
    ByVal blnPercentage As [Boolean], _
    ByVal sngScale As [Single], _
    ByVal blnFixedPrint As [Boolean], _
    ByVal intRotation As Short)
        ' Page range selection is the same as in the first overload, and only the rotation now
        ' comes from the caller.
        If lngStartPage = 0 And lngEndPage = 0 Then
            ' intRotation is forwarded unchanged with no range check here, so any normalizing
            ' into 0 to 360 happens in the scripting call. Opacity stays fixed at 1.0.
            jso.AddWatermarkFromFile(strSourcePDF, IIf(lngSourcePage > 0, lngSourcePage - 1, 0), 0, jso.NumPages - 1, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, intRotation, 1.0)
        Else
            ' Page bounds are derived exactly as in the first overload. For example, start 0
            ' and end 4 on a 10-page document give indexes 0 to 3.
            jso.AddWatermarkFromFile(strSourcePDF, IIf(lngSourcePage > 0, lngSourcePage - 1, 0), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, intRotation, 1.0)
        End If


    End Sub
    ''' <summary>
    ''' Adds a watermark to the active document with the content of another PDF file.
    ''' </summary>
    ''' <param name="strSourcePDF">The name of a valid PDF document. If the file name does not contain a path, it must be the same path as the active document. If the file name contains a path, it will be relative to the path of the active document. If the file cannot be identified, it will prompt the user for it.</param>
    ''' <param name="lngSourcePage">The page number of the source document to use to watermark the active document's pages. If 0, the entire source document will be used.</param>
    ''' <param name="lngStartPage">The first page in the active document to watermark. If 0, the first page will be used.</param>
    ''' <param name="lngEndPage">The last page in the active document to watermark. If 0, the last page will be used.</param>
    ''' <param name="blnOnTop">If true, the watermark is drawn on top of the existing content (like foreground). If false, the watermark is drawn behind the page contents (like a background).</param>
    ''' <param name="blnOnScreen">Flag indicating whether or not to watermark the active document when it is displayed on screen.</param>
    ''' <param name="blnOnPrint">Flag indicating whether or not to watermark the active document when it is printed.</param>
    ''' <param name="intHorizAlign">Horizontal alignment of the watermark with regard to the page. Use 0 for left, 1 for center, and 2 for right.</param>
    ''' <param name="intVertAlign">Vertical alignment of the watermark with regard to the page. Use 0 for top, 1 for center, and 2 for bottom.</param>
    ''' <param name="intHorizValue">Horizontal location of the watermark with regard to the page. intHorizAlign defines the relative point. Units are determined by the <paramref name="blnPercentage">blnPercentage</paramref> parameter.</param>
    ''' <param name="intVertValue">Vertical location of the watermark with regard to the page. intVertAlign defines the relative point.</param>
    ''' <param name="blnPercentage">If true, the values for h and v are treated as percentages instead of points.</param>
    ''' <param name="sngScale">Scale multiplier of the watermark relative to the document.</param>
    ''' <param name="blnFixedPrint">Flag to specify watermark behavior when printing with page scaling. If true, the watermark will be scaled like the document. If false, the watermark will scale with the document.</param>
    ''' <param name="intRotation">The rotation of the watermark measured clockwise from 0. Values will be accepted outside of the range 0 to 360, but will be normalized to that range.</param>
    ''' <param name="sngOpacity">The opacity of the watermark.</param>
    ''' <remarks>For more information, see the <see cref="Preflight.jsPreflight.ApplyWatermarksToFiles">jsPreflight.ApplyWatermarksToFiles</see> function.</remarks>
    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As [String], _
    ByVal lngSourcePage As Integer, _
    ByVal lngStartPage As Integer, _
    ByVal lngEndPage As Integer, _
    ByVal blnOnTop As [Boolean], _
    ByVal blnOnScreen As Boolean, _
    ByVal blnOnPrint As [Boolean], _
    ByVal intHorizAlign As Short, _
    ByVal intVertAlign As Short, _
    ByVal intHorizValue As Short, _
    ByVal intVertValue As Short, _
    ByVal blnPercentage As [Boolean], _
    ByVal sngScale As [Single], _
    ByVal blnFixedPrint As [Boolean], _
    ByVal intRotation As Short, _
    ByVal sngOpacity As Single)
        ' This overload forwards every option. The other two act like calls to it with
        ' rotation 0 and opacity 1.0, but each calls the scripting object directly rather than
        ' going through this method, so a change here is not picked up by them.
        If lngStartPage = 0 And lngEndPage = 0 Then
            ' sngOpacity is forwarded as given and is not clamped here, so a value such as 1.5
            ' or -0.2 reaches the scripting call unchanged.
            jso.AddWatermarkFromFile(strSourcePDF, IIf(lngSourcePage > 0, lngSourcePage - 1, 0), 0, jso.NumPages - 1, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, intRotation, sngOpacity)
        Else
            ' Mixed bounds, for example start 2 and end 0 on a 6-page document, give indexes 1
            ' to 5. Rotation and opacity are forwarded with the same values in either branch.
            jso.AddWatermarkFromFile(strSourcePDF, IIf(lngSourcePage > 0, lngSourcePage - 1, 0), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, intRotation, sngOpacity)
        End If


    End Sub
#End Region 'Origami
#End Region 'Content
#End Region 'Project
#End Region 'JavaScript Methods

End Class
