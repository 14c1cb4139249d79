Imports System.Security.Cryptography
Imports ADODB
Imports System.Convert
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Xml.Serialization
Imports System.Data.OleDb
Imports System.Data.SqlClient




Partial Public Class Document

#Region "Membres"

#End Region

#Region "Comp頲ence pour VBA, VB, et autres .Net (boLateBinding Forc頍IA32 et AnyCPU)"

    ''' <summary>
    ''' Ajoute un filigrane de page avec alignement
    ''' </summary>
    ''' <param name="strSourcePDF">Le fichier de filigrane 脿 ajouter</param>
    ''' <param name="lngSourcePage">Num閞o de la page du fichier 脿 utiliser, de 1 脿 n.</param>
    ''' <param name="lngStartPage">Premi鑢e page du document 脿 mettre le filigrane, de 1 脿 n.</param>
    ''' <param name="lngEndPage">Derni鑢e page du document 脿 mettre le filigrane, de 1 脿 n.</param>
    ''' <param name="blnOnTop">Si vrai, le filigrane sera plac頎 au-dessus de la page, sinon dessous</param>
    ''' <param name="blnOnScreen">Si vrai, le filigrane sera visible 脿 l'臋ran dans Acrobat Reader</param>
    ''' <param name="blnOnPrint">Si vrai, le filigrane sera visible 脿 l'imprimant de la page</param>
    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As String, ByVal lngSourcePage As Int32, ByVal lngStartPage As Int32, ByVal lngEndPage As Int32, ByVal blnOnTop As Boolean, ByVal blnOnScreen As Boolean, ByVal blnOnPrint As Boolean, ByVal intHorizAlign As Int16, ByVal intVertAlign As Int16, ByVal intHorizValue As Int16)
        ' Only an exact zero for both bounds takes this whole-document branch. Negative bounds go
        ' through the clamping in the other branch.
        If lngStartPage = 0 And lngEndPage = 0 Then
            ' Callers count pages from 1, but the call takes indexes from 0, so the source page is
            ' shifted down by one. Zero or a negative value selects the first page. On a 10-page
            ' document this covers indexes 0 to 9. This overload has no vertical offset and passes
            ' 0.
            jso.AddWatermarkFromFile(strSourcePDF, IIf(lngSourcePage > 0, lngSourcePage - 1, 0), 0, jso.NumPages - 1, blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, 0, False, 1.0, False, 0, 1.0)
        Else
            ' A start of zero or less becomes the first page, and an end of zero or less becomes
            ' the last page. IIf evaluates both branches, so NumPages is read even when an end
            ' page is given. Example: start 3 and end 0 on a 10-page document give indexes 2 to 9.
            jso.AddWatermarkFromFile(strSourcePDF, IIf(lngSourcePage > 0, lngSourcePage - 1, 0), IIf(lngStartPage > 0, lngStartPage - 1, 0), IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, blnOnPrint, intHorizAlign, intVertAlign, intHorizValue, 0, False, 1.0, False, 0, 1.0)
        End If
    End Sub

#End Region

End Class
