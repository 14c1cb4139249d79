' Appends text at the end of the document held in m_objDoc through late-bound Word automation,
' then formats only that new text. Every Print overload follows the same sequence: take the
' end-of-document range into the shared oRange, insert the text, set colour, size and font name
' from the arguments or the defaults, pass the range to SetTextStyle, then clear oRange. Option
' Strict Off is what lets calls on these Object-typed fields compile and be resolved at run time.
Option Strict Off
Option Explicit On

Partial Public Class NewDocument

    Public Sub Print(ByVal strText As String)

        ' Errors are not trapped, so a failure on any line, such as an unset m_objDoc, stops
        ' the call and each Print overload raises that error to its caller.
        On Error GoTo 0
        ' The predefined \EndOfDoc bookmark gives a collapsed range at the very end of the
        ' document, so each call appends after everything printed before it.
        oRange = m_objDoc.Bookmarks("\EndOfDoc").Range
        ' InsertAfter widens the range to cover the inserted text, which is why the font settings
        ' below apply only to the new text.
        oRange.InsertAfter(strText)

        'Sets the default font color to black
        oRange.Font.Color = 0


        'Sets the default font size to 12
        oRange.Font.Size = 12

        'Sets the default font to Times New Roman
        oRange.Font.Name = "Times New Roman"

        ' Overloads without a style parameter pass 0 as the style.
        SetTextStyle(oRange, 0)
        oRange = Nothing


    End Sub

    Public Sub Print(ByVal strText As String, ByVal intSize As Integer)

        On Error GoTo 0
        oRange = m_objDoc.Bookmarks("\EndOfDoc").Range
        oRange.InsertAfter(strText)

        'Sets the default font color to black
        oRange.Font.Color = 0

        'Sets the default font to Times New Roman
        oRange.Font.Name = "Times New Roman"

        ' Zero or negative sizes fall back to 12, so a size of 0 gives 12 points and a size of 14
        ' gives 14.
        If intSize > 0 Then
            oRange.Font.Size = intSize
        Else
            oRange.Font.Size = 12
        End If

        SetTextStyle(oRange, 0)
        oRange = Nothing


    End Sub


    Public Sub Print(ByVal strText As String, ByVal intSize As Integer, ByVal strFont As String)

        On Error GoTo 0
        oRange = m_objDoc.Bookmarks("\EndOfDoc").Range
        oRange.InsertAfter(strText)

        'Sets the default font color to black
        oRange.Font.Color = 0

        If intSize > 0 Then
            oRange.Font.Size = intSize
        Else
            oRange.Font.Size = 12
        End If

        ' Trim makes a name of only spaces count as empty, so "   " falls back to Times New Roman.
        If Trim(strFont) = "" Then
            oRange.Font.Name = "Times New Roman"
        Else
            oRange.Font.Name = strFont
        End If

        SetTextStyle(oRange, 0)
        oRange = Nothing


    End Sub

    Public Sub Print(ByVal strText As String, ByVal strFont As String)

        On Error GoTo 0
        oRange = m_objDoc.Bookmarks("\EndOfDoc").Range
        oRange.InsertAfter(strText)

        'Sets the default font color to black
        oRange.Font.Color = 0

        'set default font size to 12
        oRange.Font.Size = 12

        If Trim(strFont) = "" Then
            oRange.Font.Name = "Times New Roman"
        Else
            oRange.Font.Name = strFont
        End If

        SetTextStyle(oRange, 0)
        oRange = Nothing


    End Sub


    Public Sub Print(ByVal strText As String, ByVal intTextStyle As TextStyleType)
        On Error GoTo 0
        oRange = m_objDoc.Bookmarks("\EndOfDoc").Range
        oRange.InsertAfter(strText)

        'Sets the default font color to black
        oRange.Font.Color = 0

        'Sets the default font size to 12
        oRange.Font.Size = 12

        'Sets the default font to Times New Roman
        oRange.Font.Name = "Times New Roman"

        SetTextStyle(oRange, intTextStyle)
        oRange = Nothing


    End Sub

    Public Sub Print(ByVal strText As String, ByVal intTextStyle As TextStyleType, ByVal strFont As String)

        On Error GoTo 0
        oRange = m_objDoc.Bookmarks("\EndOfDoc").Range
        oRange.InsertAfter(strText)

        'Sets the default font color to black
        oRange.Font.Color = 0


        'Sets the default font size to 12
        oRange.Font.Size = 12

        If Trim(strFont) = "" Then
            oRange.Font.Name = "Times New Roman"
        Else
            oRange.Font.Name = strFont
        End If

        SetTextStyle(oRange, intTextStyle)
        oRange = Nothing


    End Sub

    ''' <summary>
    ''' Has the same parameter types as the overload that takes colour before style, in a different
    ''' order, so the order of the arguments at the call site decides which one runs.
    ''' </summary>
    Public Sub Print(ByVal strText As String, ByVal intTextStyle As TextStyleType, ByVal intColor As Integer)

        On Error GoTo 0
        oRange = m_objDoc.Bookmarks("\EndOfDoc").Range
        oRange.InsertAfter(strText)

        oRange.Font.Size = 12
        oRange.Font.Name = "Times New Roman"

        ' Only values from 0 to 16777215, the 24-bit colour range, are applied; -1 or 16777216 is
        ' skipped and no colour is set by this call.
        If intColor > -1 And intColor < 16777216 Then
            oRange.Font.Color = intColor
        End If
        SetTextStyle(oRange, intTextStyle)
        oRange = Nothing

    End Sub

    Public Sub Print(ByVal strText As String, ByVal intTextStyle As TextStyleType, ByVal intColor As Integer, ByVal intSize As Integer)

        On Error GoTo 0
        oRange = m_objDoc.Bookmarks("\EndOfDoc").Range
        oRange.InsertAfter(strText)

        oRange.Font.Name = "Times New Roman"
        If intColor > -1 And intColor < 16777216 Then
            oRange.Font.Color = intColor
        End If

        If intSize > 0 Then
            oRange.Font.Size = intSize
        Else
            oRange.Font.Size = 12
        End If

        SetTextStyle(oRange, intTextStyle)
        oRange = Nothing


    End Sub

    Public Sub Print(ByVal strText As String, ByVal intColor As Integer, ByVal intTextStyle As TextStyleType)

        On Error GoTo 0
        oRange = m_objDoc.Bookmarks("\EndOfDoc").Range
        oRange.InsertAfter(strText)

        oRange.Font.Size = 12
        oRange.Font.Name = "Times New Roman"

        If intColor > -1 And intColor < 16777216 Then
            oRange.Font.Color = intColor
        End If

        SetTextStyle(oRange, intTextStyle)
        oRange = Nothing

    End Sub

    ''' <summary>
    ''' Matches the style-first overload that takes a size: Times New Roman is fixed, and colour and
    ''' size are checked the same way.
    ''' </summary>
    Public Sub Print(ByVal strText As String, ByVal intColor As Integer, ByVal intTextStyle As TextStyleType, ByVal intSize As Integer)

        On Error GoTo 0
        oRange = m_objDoc.Bookmarks("\EndOfDoc").Range
        oRange.InsertAfter(strText)

        oRange.Font.Name = "Times New Roman"


        If intColor > -1 And intColor < 16777216 Then
            oRange.Font.Color = intColor
        End If

        If intSize > 0 Then
            oRange.Font.Size = intSize
        Else
            oRange.Font.Size = 12
        End If

        SetTextStyle(oRange, intTextStyle)
        oRange = Nothing


    End Sub

    Public Sub Print(ByVal strText As String, ByVal intTextStyle As TextStyleType, ByVal intColor As Integer, ByVal intSize As Integer, ByVal strFont As String)

        On Error Resume Next
        oRange = m_objDoc.Bookmarks("\EndOfDoc").Range
        oRange.InsertAfter(strText)

        oRange.Font.Name = strFont
        If intColor > -1 And intColor < 16777216 Then
            oRange.Font.Color = intColor
        End If

        If intSize > 0 Then
            oRange.Font.Size = intSize
        Else
            oRange.Font.Size = 12
        End If

        SetTextStyle(oRange, intTextStyle)
        oRange = Nothing

    End Sub

    ''' <summary>
    ''' Ends the line that Print is adding to: one paragraph mark per line at the end of the
    ''' document, so NewLine(3) also leaves two empty lines.
    ''' </summary>
    Public Sub NewLine(Optional ByVal intLines As Integer = 1)
        On Error Resume Next
        Dim i As Integer
        For i = 1 To intLines
            m_objDoc.Bookmarks("\EndOfDoc").Range.InsertParagraphAfter()
        Next
    End Sub

    ''' <summary>
    ''' Starts a new page at the end of the document (Word's wdPageBreak, 7).
    ''' </summary>
    Public Sub AddPageBreak()
        On Error Resume Next
        m_objDoc.Bookmarks("\EndOfDoc").Range.InsertBreak(7)
    End Sub

End Class
