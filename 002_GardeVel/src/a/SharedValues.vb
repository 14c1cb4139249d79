Option Strict On
Option Explicit On 

Imports GardeVel
Imports System.Windows.Forms
Imports System.Management


Namespace Global.a
''' <summary>
''' Module fields are shared, so all callers see one copy.
''' </summary>
Module SharedValues
    ''' <summary>
    ''' Each value stays Nothing until first assigned.
    ''' </summary>
    Public FirstValue As String
    Public SecondValue As String
    Public ThirdValue As String


End Module
End Namespace
