' Sets the read-only or required flag on the fields of a form reached through the late-bound jso
' object. A call can target every field, only named fields, or every field whose name is not
' named. In the all and exclude modes, names are read by index from jso and each field is fetched
' by name before its flag is written. Each method starts with On Error Resume Next, so a failing
' call, such as fetching an unknown name, skips just that statement.
Partial Public Class Document

    ''' <summary>
    ''' blnReadOnly is the value written; objFields is Nothing, one name string, or an array of
    ''' names; lngLock picks the mode.
    ''' </summary>
    Public Sub SetReadOnly(ByVal blnReadOnly As Boolean, ByVal objFields As Object, ByVal lngLock As LockType)
        On Error Resume Next

        Dim i As Short
        Dim Match As Boolean
        Dim j As Short
        Dim strFld As String

        'if objFields is undefined or pdoAll then set readonly for all form fields
        If objFields Is Nothing Or lngLock = LockType.pdoAll Then
            ' Taken when no names are given or the mode is pdoAll, whatever objFields holds.
            For i = 0 To jso.NumFields - 1
                strFld = jso.getNthFieldName(i)
                jso.GetField(strFld).ReadOnly = blnReadOnly
            Next
            Exit Sub
        End If
        ' If objFields is neither an array nor a string, or the mode is neither pdoInclude nor
        ' pdoExclude, no field is changed.
        If IsArray(objFields) Then
            If lngLock = LockType.pdoInclude Then
                ' Include mode passes each given name to GetField as written and does not compare
                ' it against the form's names.
                For i = LBound(objFields) To UBound(objFields)
                    jso.GetField(objFields(i)).ReadOnly = blnReadOnly
                Next i
                Exit Sub
            Else
                If lngLock = LockType.pdoExclude Then
                    For i = 0 To jso.NumFields - 1
                        strFld = jso.getNthFieldName(i)
                        Match = False
                        ' Text comparison ignores case: for fields A, B and C with the exclusion
                        ' array {"b"}, B matches and is skipped, while A and C are changed.
                        For j = LBound(objFields) To UBound(objFields)
                            If StrComp(objFields(j), strFld, CompareMethod.Text) = 0 Then
                                Match = True
                                Exit For
                            End If
                        Next
                        If Not Match Then
                            jso.GetField(strFld).ReadOnly = blnReadOnly
                        End If
                    Next
                End If
            End If
        Else
            ' A single name behaves like a one-element array in both modes.
            If VarType(objFields) = VariantType.String Then
                If lngLock = LockType.pdoInclude Then
                    jso.GetField(objFields).ReadOnly = blnReadOnly
                Else
                    If lngLock = LockType.pdoExclude Then
                        For i = 0 To jso.NumFields - 1
                            strFld = jso.getNthFieldName(i)
                            ' Changes every field whose name differs from objFields, ignoring
                            ' case.
                            If StrComp(objFields, strFld, CompareMethod.Text) <> 0 Then
                                jso.GetField(strFld).ReadOnly = blnReadOnly
                            End If
                        Next
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Marks every field as required, with no way to clear the flag; the overloads below take the
    ''' value as an argument.
    ''' </summary>
    Public Sub SetRequired()
        On Error Resume Next

        Dim i As Short
        Dim strFld As String

        'set required for all fields.
        For i = 0 To jso.NumFields - 1
            strFld = jso.getNthFieldName(i)
            jso.GetField(strFld).Required = True
        Next

    End Sub

    ''' <summary>
    ''' Writes blnRequired to every field, so passing False clears the flag on all fields.
    ''' </summary>
    Public Sub SetRequired(ByVal blnRequired As Boolean)
        On Error Resume Next

        Dim i As Short
        Dim strFld As String

        'set required for all fields.
        For i = 0 To jso.NumFields - 1
            strFld = jso.getNthFieldName(i)
            jso.GetField(strFld).Required = blnRequired

        Next

    End Sub

End Class
