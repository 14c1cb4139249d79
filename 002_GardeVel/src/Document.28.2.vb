Imports System.Reflection
Imports System.Runtime.InteropServices

' PDF document object
Partial Public Class Document

    '---------------------------END---------PDFmax-FUNCTIONS---------------------------------

    ' Get/set required property of form fields
    ' objFields is array with filed names or string with field name.
    Public Sub SetRequired(ByVal blnRequired As Boolean, ByVal objFields As Object, ByVal lngLock As LockType)
        On Error Resume Next

        Dim i As Boolean
        Dim strField As String
        Dim idx As Short

        ' No list, or pdoAll, applies the value to every field whatever objFields holds. A
        ' value that is neither an array nor a string changes nothing.
        If objFields Is Nothing Or lngLock = LockType.pdoAll Then
            For idx = 0 To jso.NumFields - 1
                strField = jso.GetNthFieldName(idx)
                jso.GetField(strField).Required = blnRequired
            Next

        ElseIf IsArray(objFields) Then

            Dim j As Short

            If lngLock = LockType.pdoInclude Then

                For j = LBound(objFields) To UBound(objFields)
                    jso.GetField(objFields(j)).Required = blnRequired
                Next
            ElseIf lngLock = LockType.pdoExclude Then
                'getting exclosive collection


                For idx = 0 To jso.NumFields - 1
                    strField = jso.GetNthFieldName(idx)
                    ' Reset for every field. True means the field is named in objFields and is
                    ' left unchanged.
                    i = False

                    For j = LBound(objFields) To UBound(objFields)
                        ' Excluded names match case-insensitively, so "Total" also excludes
                        ' "TOTAL". Included names are passed to GetField as given.
                        If StrComp(objFields(j), strField, CompareMethod.Text) = 0 Then
                            i = True
                            Exit For
                        End If
                    Next

                    If i = False Then
                        jso.GetField(strField).Required = blnRequired
                    End If
                Next

            End If
        ElseIf VarType(objFields) = VariantType.String Then

            If lngLock = LockType.pdoInclude Then

                jso.GetField(objFields).Required = blnRequired

            ElseIf lngLock = LockType.pdoExclude Then
                'getting exclosive collection
                For idx = 0 To jso.NumFields - 1
                    strField = jso.GetNthFieldName(idx)

                    If StrComp(objFields, strField, CompareMethod.Text) <> 0 Then
                        jso.GetField(strField).Required = blnRequired
                    End If
                Next

            End If
        End If

    End Sub

    'Add Page From Template collection
    Public Sub SpawnPageFromTemplate(ByVal strTemplate As String)
        ' Uses page index 0, with field renaming and page overlay both on.
        jso.SpawnPageFromTemplate(strTemplate, 0, True, True)
    End Sub

    Public Sub SpawnPageFromTemplate(ByVal strTemplate As String, ByVal lngPage As Integer)
        ' lngPage is 1-based and becomes a 0-based index, so page 3 becomes 2. Zero and
        ' negative values pass through unchanged.
        jso.SpawnPageFromTemplate(strTemplate, IIf(lngPage > 0, lngPage - 1, lngPage), True, True)
    End Sub


    Public Sub SpawnPageFromTemplate(ByVal strTemplate As String, ByVal lngPage As Integer, ByVal blnRenameFields As Boolean)
        jso.SpawnPageFromTemplate(strTemplate, IIf(lngPage > 0, lngPage - 1, lngPage), blnRenameFields, True)
    End Sub

End Class

'End of pdfMax functions
