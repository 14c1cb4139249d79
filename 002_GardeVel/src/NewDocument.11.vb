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

End Class
