Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class Document


    Dim objActiveX As Object


    Private mblnFound As Boolean

    ''' <summary>
    ''' Searches the fields of obj, then each field's own fields, by name. The first match is
    ''' exported and the search returns True.
    ''' </summary>
    Private Function FindField(ByRef obj As Object, ByRef strName As String, ByRef blnCase As Boolean, ByRef blnExact As Boolean) As Boolean
        On Error Resume Next

        Dim varFields As Object, i As Short

        ' An object without FormFields raises an error here, which ends the recursion at that
        ' object.
        varFields = obj.FormFields

        If Err.Number Then
            Err.Clear()
        Else

            For i = 0 To UBound(varFields)
                If blnExact Then
                    ' Binary compare when case matters, Text otherwise. StrComp returns 0 only on
                    ' equal names.
                    If StrComp(varFields(i).Name, strName, IIf(blnCase, CompareMethod.Binary, CompareMethod.Text)) = 0 Then
                        varFields(i).Export()
                        mblnFound = True
                        Exit For
                    End If
                Else
                    ' InStr returns the match position, so any nonzero value counts as found. An
                    ' empty strName matches the first field.
                    If InStr(1, varFields(i).Name, strName, IIf(blnCase, CompareMethod.Binary, CompareMethod.Text)) Then
                        varFields(i).Export()
                        mblnFound = True
                        Exit For
                    End If
                End If
                mblnFound = FindField(varFields(i), strName, blnCase, blnExact)
                If mblnFound Then Exit For

            Next i

        End If

        ' mblnFound is shared by every level of the recursion, so it is cleared after being read.
        ' The next top-level call then starts from False.
        FindField = mblnFound
        mblnFound = False

    End Function

    Public Sub ExportAsFDF()
        jso.ExportAsFDF()
    End Sub

    Public Sub ExportAsFDF(ByVal blnAllFields As Boolean)
        jso.ExportAsFDF(blnAllFields)
    End Sub

    Public Sub ExportAsFDF(ByVal blnAllFields As Boolean, ByVal blnNoPassword As Boolean)
        jso.ExportAsFDF(blnAllFields, blnNoPassword)
    End Sub

    Public Sub ExportAsFDF(ByVal blnAllFields As Boolean, ByVal blnNoPassword As Boolean, ByVal varFields As System.Array)
        ' IsArray is False for Nothing, so a missing list falls back to the shorter call.
        If Not IsArray(varFields) Then
            jso.ExportAsFDF(blnAllFields, blnNoPassword)
        Else
            jso.ExportAsFDF(blnAllFields, blnNoPassword, varFields)
        End If
    End Sub

    Public Sub ExportAsFDF(ByVal blnAllFields As Boolean, ByVal blnNoPassword As Boolean, ByVal varFields As System.Array, ByVal blnFlags As Boolean)
        If Not IsArray(varFields) Then
            ' The empty slot leaves the field list out while still passing the later arguments.
            jso.ExportAsFDF(blnAllFields, blnNoPassword, , blnFlags)
        Else
            jso.ExportAsFDF(blnAllFields, blnNoPassword, varFields, blnFlags)
        End If
    End Sub

    Public Sub ExportAsFDF(ByVal blnAllFields As Boolean, ByVal blnNoPassword As Boolean, ByVal varFields As System.Array, ByVal blnFlags As Boolean, ByVal strPath As String)
        If Not IsArray(varFields) Then
            jso.ExportAsFDF(blnAllFields, blnNoPassword, , blnFlags, strPath)
        Else
            jso.ExportAsFDF(blnAllFields, blnNoPassword, varFields, blnFlags, strPath)
        End If
    End Sub

    Public Sub ExportAsFDF(ByVal blnAllFields As Boolean, ByVal blnNoPassword As Boolean, ByVal varFields As System.Array, ByVal blnFlags As Boolean, ByVal strPath As String, ByVal blnAnnotations As Boolean)
        If Not IsArray(varFields) Then
            jso.ExportAsFDF(blnAllFields, blnNoPassword, , blnFlags, strPath, blnAnnotations)
        Else
            jso.ExportAsFDF(blnAllFields, blnNoPassword, varFields, blnFlags, strPath, blnAnnotations)
        End If
    End Sub

    Public Sub ExportAsXFDF()
        jso.ExportAsXFDF()
    End Sub

    Public Sub ExportAsXFDF(ByVal blnAllFields As Boolean)
        jso.ExportAsXFDF(blnAllFields)
    End Sub

    Public Sub ExportAsXFDF(ByVal blnAllFields As Boolean, ByVal blnNoPassword As Boolean)
        jso.ExportAsXFDF(blnAllFields, blnNoPassword)
    End Sub

End Class
