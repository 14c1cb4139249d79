' Inserts a picture file into the open word-processor document through late-bound calls, which is
' why Option Strict is off. Each AddImage overload first checks that the file exists. It then
' anchors a new picture shape at the document's end bookmark, appends a paragraph whose
' space-after is set to zero, and inserts another paragraph after it. The overloads share the
' document object and the range and paragraph fields, and each call overwrites those fields.
' Errors from the automation calls are rethrown wrapped, with the full original text as the
' message.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO

Partial Public Class NewDocument
#Region " AddImage"
    ''' <summary>
    ''' Adds an image to active document.. read the notes in the Readme file
    ''' </summary>
    ''' <param name="strImageFile">the full path of the file</param>
    Public Sub AddImage(ByVal strImageFile As String)
        ' The check runs outside the Try, so a missing file raises this plain message rather than
        ' the wrapped one.
        If System.IO.File.Exists(strImageFile) = False Then
            Throw New Exception("File " & strImageFile & " does not exist.")
        End If
        Try
            ' "\EndOfDoc" is the word processor's predefined bookmark at the document end; its
            ' range becomes the picture's anchor.
            oRange = m_objDoc.Bookmarks("\EndOfDoc").Range
            ' Called with no range, Add appends a new paragraph at the end of the content.
            oPara = m_objDoc.Content.Paragraphs.Add
            m_objDoc.Shapes.AddPicture(FileName:=strImageFile, _
            LinkToFile:=False, SaveWithDocument:=True, Anchor:=oRange)
            ' Zero space-after keeps the appended paragraph from adding a gap below it.
            With oPara.Format
                .SpaceAfter = 0
            End With
            oPara.Range.InsertParagraphAfter()
        Catch ex As Exception
            ' ToString carries the type, message and stack trace, and the original is kept as the
            ' inner exception.
            Throw New Exception(ex.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds an image to active document.. read the notes in the Readme file
    ''' </summary>
    ''' <param name="strImageFile">the full path of the file</param>
    ''' <param name="sngLeft">the x position of the new image</param>
    ''' <param name="sngTop">the y position of the new image</param>
    Public Sub AddImage(ByVal strImageFile As String, ByVal sngLeft As Single, ByVal sngTop As Single)
        If System.IO.File.Exists(strImageFile) = False Then
            Throw New Exception("File " & strImageFile & " does not exist.")
        End If
        Try
            oRange = m_objDoc.Bookmarks("\EndOfDoc").Range
            oPara = m_objDoc.Content.Paragraphs.Add
            ' A zero sum means no position was given, so placement is left to the default. A pair
            ' such as (-5, 5) also sums to zero and takes this branch.
            If sngLeft + sngTop = 0 Then
                m_objDoc.Shapes.AddPicture(FileName:=strImageFile, _
                LinkToFile:=False, SaveWithDocument:=True, Anchor:=oRange)
            Else
                m_objDoc.Shapes.AddPicture(FileName:=strImageFile, _
                LinkToFile:=False, SaveWithDocument:=True, Left:=sngLeft, Top:=sngTop, _
                Anchor:=oRange)
            End If
            With oPara.Format
                .SpaceAfter = 0
            End With
            oPara.Range.InsertParagraphAfter()
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds an image to active document.. read the notes in the Readme file
    ''' </summary>
    ''' <param name="strImageFile">the full path of the file</param>
    ''' <param name="sngLeft">the x position of the new image</param>
    ''' <param name="sngTop">the y position of the new image</param>
    ''' <param name="sngWidth">the width image</param>
    ''' <param name="sngHeight">the image height</param>
    Public Sub AddImage(ByVal strImageFile As String, ByVal sngLeft As Single, _
                            ByVal sngTop As Single, ByVal sngWidth As Single, ByVal sngHeight As Single)
        If System.IO.File.Exists(strImageFile) = False Then
            Throw New Exception("File " & strImageFile & " does not exist.")
        End If
        Try
            oRange = m_objDoc.Bookmarks("\EndOfDoc").Range
            oPara = m_objDoc.Content.Paragraphs.Add
            ' The sums select the arguments. For example, (10, 20, 0, 0) passes position only, (0,
            ' 0, 100, 50) passes size only, and (10, 20, 100, 50) falls through to passing all
            ' four.
            If sngLeft + sngTop + sngWidth + sngHeight = 0 Then
                m_objDoc.Shapes.AddPicture(FileName:=strImageFile, _
                 LinkToFile:=False, SaveWithDocument:=True, Anchor:=oRange)
            ElseIf sngLeft + sngTop > 0 And sngWidth + sngHeight = 0 Then
                m_objDoc.Shapes.AddPicture(FileName:=strImageFile, _
                 LinkToFile:=False, SaveWithDocument:=True, Left:=sngLeft, Top:=sngTop, _
                 Anchor:=oRange)
            ElseIf sngLeft + sngTop = 0 And sngWidth + sngHeight > 0 Then
                m_objDoc.Shapes.AddPicture(FileName:=strImageFile, _
                 LinkToFile:=False, SaveWithDocument:=True, Width:=sngWidth, Height:=sngHeight, _
                 Anchor:=oRange)
            Else
                ' Positional order is FileName, LinkToFile, SaveWithDocument, Left, Top, Width,
                ' Height, Anchor.
                m_objDoc.Shapes.AddPicture(strImageFile, False, True, sngLeft, sngTop, sngWidth, _
                    sngHeight, oRange)
            End If
            With oPara.Format
                .SpaceAfter = 0
            End With
            oPara.Range.InsertParagraphAfter()
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        End Try
    End Sub
#End Region

End Class
