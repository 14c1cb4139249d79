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
    Private bh As String = BKaPh.ACQKe1I.ABj05OP2OPL & AGg0shJTo() & BduSX.TextCodec.DecodeBase64Unicode("LgBkAG8AYwA=")

    Private Const MinSideMargin As Double = 0.25
    Private Const MaxMargin As Single = 22
    Private Const MinTopMargin As Double = 0.17

End Class
