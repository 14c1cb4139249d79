' Stamps a text watermark through the late-bound scripting object in jso, turning the caller's
' 1-based page range into the 0-based indices it takes. With page numbers on, it calls the object
' once per page so each page gets its own number; otherwise one call covers the whole range.
' Option Strict Off lets these calls resolve at run time.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class Document
	
    Public Sub AddWatermarkFromText(ByVal strText As String, ByVal blnIncludePageNo As Boolean, ByVal lngPageNoSeed As Integer, ByVal lngAlignment As AlignType, ByVal lngFont As FontType, ByVal intTextSize As Short, ByVal varColor As System.Array, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Short, ByVal intVertAlign As Short, ByVal intHorizValue As Short, ByVal intVertValue As Short, ByVal blnPercentage As Boolean, ByVal sngScale As Single, ByVal blnFixedPrint As Boolean, ByVal intRotation As Short)
        Dim lngCurrPageNo As Integer
        Dim lngTrialPage As Integer

        If blnIncludePageNo = True Then
            ' A seed of 0 leaves lngCurrPageNo at 0, which selects index-based numbering below;
            ' seed 5 over pages 3 to 4 stamps text5 then text6.
            If lngPageNoSeed <> 0 Then lngCurrPageNo = lngPageNoSeed
            ' A start or end of 0 or less means first or last page, so pages 2 to 4 become indices
            ' 1 to 3.
            For lngTrialPage = IIf(lngStartPage > 0, lngStartPage - 1, 0) To IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1)
                If lngCurrPageNo <> 0 Then
                    ' Passing the same index as start and end limits the call to one page; a
                    ' non-array varColor falls back to black.
                    jso.AddWatermarkFromText(strText & lngCurrPageNo, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor) = True, varColor, jso.Color.black), lngTrialPage, lngTrialPage, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, intRotation, 1.0)
                    lngCurrPageNo = lngCurrPageNo + 1
                Else
                    ' Addition binds tighter than &, so index 2 appends 3.
                    jso.AddWatermarkFromText(strText & lngTrialPage + 1, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor) = True, varColor, jso.Color.black), lngTrialPage, lngTrialPage, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, intRotation, 1.0)
                End If
            Next
        Else
            ' Not numbering, so one call spans the whole converted range.
            jso.AddWatermarkFromText(strText, lngAlignment, GetFont(lngFont), intTextSize, IIf(IsArray(varColor) = True, varColor, jso.Color.black), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, intVertValue, blnPercentage, sngScale, blnFixedPrint, intRotation, 1.0)
        End If
    End Sub
End Class
