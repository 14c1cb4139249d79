Imports System.IO

Partial Public Class NewDocument

    Private Shared bf As Object
    Private bg As Object
    Private bi As Boolean
    Private Shared bl As Integer

    Private AHFHDqLbOlymw As Single = 1
    Private AIeN3tcCa As Single = 1
    Private AJwKopab9 As Single = 1
    Private AKijE7tfB As Single = 1
    Private ALyIy8ljK As Integer = 2
    Private AM1xNUMP8 As Boolean = False
    Private bm As Single = 0.5!
    Private AOURius4U As Single = 0.5!
    Private bh As String = BKaPh.ACQKe1I.ABj05OP2OPL & AGg0shJTo() & BduSX.AAkp6AcYK.ACQKe1I("LgBkAG8AYwA=")

    Private Const MinSideMargin As Double = 0.25
    Private Const MaxMargin As Single = 22
    Private Const MinTopMargin As Double = 0.17

    Public Sub New(ByVal sngTopMargin As Single, ByVal sngLeftMargin As Single, ByVal sngRightMargin As Single, ByVal sngBottomMargin As Single)
        Try
            ' The application object is shared. It is created only while bl is 0, so later
            ' instances add their documents to the same hidden instance.
            If bl = 0 Then bf = CreateObject(BduSX.AAkp6AcYK.ACQKe1I("VwBvAHIAZAAuAEEAcABwAGwAaQBjAGEAdABpAG8AbgA=")) : bf.Visible = False
            bg = bf.Documents.Add
            bg.PageSetup.PaperSize = ALyIy8ljK
            bg.PageSetup.Orientation = 0

            ' 0.5 inch becomes 36 points.
            bg.PageSetup.HeaderDistance = bf.InchesToPoints(bm)
            bg.PageSetup.FooterDistance = bf.InchesToPoints(AOURius4U)

            ' An out-of-range value keeps the field's current value, which is 1 inch (72 points)
            ' on a new instance. Side margins need at least 0.25 inch, top and bottom at least
            ' 0.17, and all at most 22.
            If sngLeftMargin >= MinSideMargin AndAlso sngLeftMargin <= MaxMargin Then
                bg.PageSetup.LeftMargin = bf.InchesToPoints(sngLeftMargin)
                AJwKopab9 = sngLeftMargin
            Else
                bg.PageSetup.LeftMargin = bf.InchesToPoints(AJwKopab9)
            End If


            If sngTopMargin >= MinTopMargin AndAlso sngTopMargin <= MaxMargin Then
                bg.PageSetup.TopMargin = bf.InchesToPoints(sngTopMargin)
                AHFHDqLbOlymw = sngTopMargin
            Else
                bg.PageSetup.TopMargin = bf.InchesToPoints(AHFHDqLbOlymw)
            End If


            If sngRightMargin >= MinSideMargin AndAlso sngRightMargin <= MaxMargin Then
                bg.PageSetup.RightMargin = bf.InchesToPoints(sngRightMargin)
                AKijE7tfB = sngRightMargin
            Else
                bg.PageSetup.RightMargin = bf.InchesToPoints(AKijE7tfB)
            End If
            If sngBottomMargin >= MinTopMargin AndAlso sngBottomMargin <= MaxMargin Then
                bg.PageSetup.BottomMargin = bf.InchesToPoints(sngBottomMargin)
                AIeN3tcCa = sngBottomMargin
            Else
                bg.PageSetup.BottomMargin = bf.InchesToPoints(AIeN3tcCa)
            End If
            ' Any earlier file at this path is removed before saving.
            If File.Exists(bh) = True Then
                File.Delete(bh)
            End If
            bg.SaveAs(bh)
            bi = True

            ' The count rises only after a successful save, so a failure leaves bl unchanged.
            bl = bl + 1
        Catch ex As Exception
            Throw New Exception(ex.ToString, ex)
        End Try

    End Sub

End Class
