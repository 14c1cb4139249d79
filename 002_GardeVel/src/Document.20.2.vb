Partial Public Class Document

#Region "Methods"
    Public Sub ExportAsText()
        jso.ExportAsText()
    End Sub

    Public Sub ExportAsText(ByVal blnNoPassword As Boolean)
        jso.ExportAsText(blnNoPassword)
    End Sub

    Public Sub ExportDataObject(ByVal strName As String, ByVal strPath As String, ByVal blnAllowAuthorization As Boolean)
        jso.ExportDataObject(strName, strPath, blnAllowAuthorization, 0)
    End Sub

    Public Sub ExportXFAData(ByVal strPath As String, ByVal blnXDP As Boolean)
        jso.ExportXFAData(strPath, blnXDP)
    End Sub

    ''' <summary>
    ''' Page numbers are 1-based and 0 means "not given": a 0 start means the first page and a 0 end
    ''' means the last. Example: 2 and 5 pass indices 1 and 4.
    ''' </summary>
    Public Sub ExtractPages(ByVal strPath As String, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer)
        If lngStartPage = 0 And lngEndPage = 0 Then
            jso.ExtractPages(0, jso.NumPages - 1, strPath)
        ElseIf lngStartPage = 0 Then
            jso.ExtractPages(0, lngEndPage - 1, strPath)
        ElseIf lngEndPage = 0 Then
            jso.ExtractPages(lngStartPage - 1, jso.NumPages - 1, strPath)
        Else
            jso.ExtractPages(lngStartPage - 1, lngEndPage - 1, strPath)
        End If


    End Sub

#End Region

#Region "Properties"
    Public ReadOnly Property FileSize() As Integer
        Get
            ' CInt throws OverflowException if the reported size exceeds Integer.MaxValue.
            Return CInt(jso.FileSize)
        End Get

    End Property
#End Region
End Class
