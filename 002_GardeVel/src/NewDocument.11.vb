Imports System.IO

Partial Public Class NewDocument

    Private Shared objapp As Object
    Private objdoc As Object
    Private PDFFName As String
    Private fitWord As Boolean
    Private HeadWord As Object
    Private Sel As Object
    Private Shared instcount As Integer

    Private TopMarginInPoints As Single = 1
    Private BottomMarginInPoints As Single = 1
    Private LeftMarginInPoints As Single = 1
    Private RightMarginInPoints As Single = 1
    Private PAPERSIZE As Integer = 2
    Private HORIZONTAL As Boolean = False
    Private HeadInchesFromEdge As Single = 0.5
    Private FootInchesFromEdge As Single = 0.5

    Public Sub New()
        PDFFName = m_SaveDir & funcGetDateTimeString() & StringDecoder.Decoder.Decode("LgBkAG8AYwA=")
        Try
            ' The application object is shared by all instances. It is created only while
            ' instcount is zero, and instcount rises only after a full success, so a failed first
            ' construction leads the next one to create it again.
            If instcount = 0 Then
                objapp = CreateObject(StringDecoder.Decoder.Decode("VwBvAHIAZAAuAEEAcABwAGwAaQBjAGEAdABpAG8AbgA="), "")
                objapp.visible = False
            End If
            objdoc = objapp.Documents.Add()
            If File.Exists(PDFFName) Then
                File.Delete(PDFFName)
            End If
            objdoc.PageSetup.PaperSize = PAPERSIZE
            objdoc.PageSetup.Orientation = 0
            ' InchesToPoints treats these values as inches despite their names: 1 becomes 72
            ' points, and 0.5 becomes 36.
            objdoc.PageSetup.TopMargin = objapp.InchesToPoints(TopMarginInPoints)
            objdoc.PageSetup.BottomMargin = objapp.InchesToPoints(BottomMarginInPoints)
            objdoc.PageSetup.LeftMargin = objapp.InchesToPoints(LeftMarginInPoints)
            objdoc.PageSetup.RightMargin = objapp.InchesToPoints(RightMarginInPoints)
            objdoc.PageSetup.HeaderDistance = objapp.InchesToPoints(HeadInchesFromEdge)
            objdoc.PageSetup.FooterDistance = objapp.InchesToPoints(FootInchesFromEdge)
            objdoc.saveAs(PDFFName)
            fitWord = True
            instcount += 1
        Catch ex As Exception
            ' The message carries the original's full text and stack, and the original stays as
            ' the inner exception.
            Throw New Exception(ex.ToString, ex)
        End Try
    End Sub
End Class
