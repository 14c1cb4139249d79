Partial Public Class Document


#Region "Functions"

    Public Sub GetURL(ByVal strURL As String)
        ' Same as the two-argument overload with blnAppend set to False.
        CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("RwBlAHQAVQBSAEwA"), CallType.Method, strURL, False)
    End Sub

    Public Sub GetURL(ByVal strURL As String, ByVal blnAppend As Boolean)
        CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("RwBlAHQAVQBSAEwA"), CallType.Method, strURL, blnAppend)
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property Icons() As System.Array
        Get
            Icons = CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("SQBjAG8AbgBzAA=="), CallType.Get)
        End Get
    End Property

#End Region

#Region "Methods"

    'New formdata import/export functions
    Public Sub ImportAnFDF(ByVal strPath As String)
        CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("SQBtAHAAbwByAHQAQQBuAEYARABGAA=="), CallType.Method, strPath)
    End Sub

    Public Sub ImportAnXFDF(ByVal strPath As String)
        CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("SQBtAHAAbwByAHQAQQBuAFgARgBEAEYA"), CallType.Method, strPath)
    End Sub

    Public Sub ImportTextData(ByVal strPath As String)
        CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("SQBtAHAAbwByAHQAVABlAHgAdABEAGEAdABhAA=="), CallType.Method, strPath, 0)
    End Sub

    Public Sub ImportTextData(ByVal strPath As String, ByVal lngRow As Integer)
        CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("SQBtAHAAbwByAHQAVABlAHgAdABEAGEAdABhAA=="), CallType.Method, strPath, lngRow)
    End Sub

    Public Sub ImportXFAData(ByVal strPath As String)
        CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("SQBtAHAAbwByAHQAWABGAEEARABhAHQAYQA="), CallType.Method, strPath)
    End Sub

    Public Sub InsertPages(ByVal strSourcePDF As String)
        ' Passes -1 as the insert position.
        CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("SQBuAHMAZQByAHQAUABhAGcAZQBzAA=="), CallType.Method, -1, strSourcePDF)
    End Sub

    Public Sub InsertPages(ByVal strSourcePDF As String, ByVal lngInsertAfterPage As Integer)
        ' 0 means after the last page. A positive page is turned into a 0-based one (3 becomes 2),
        ' and a negative one is passed unchanged.
        If lngInsertAfterPage = 0 Then
            CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("SQBuAHMAZQByAHQAUABhAGcAZQBzAA=="), CallType.Method, CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("TgB1AG0AUABhAGcAZQBzAA=="), CallType.Get) - 1, strSourcePDF)
        Else
            CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("SQBuAHMAZQByAHQAUABhAGcAZQBzAA=="), CallType.Method, IIf(lngInsertAfterPage > 0, lngInsertAfterPage - 1, lngInsertAfterPage), strSourcePDF)
        End If
    End Sub

    Public Sub InsertPages(ByVal strSourcePDF As String, ByVal lngInsertAfterPage As Integer, ByVal lngStartPage As Integer)
        If lngInsertAfterPage = 0 Then
            If lngStartPage = 0 Then
                CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("SQBuAHMAZQByAHQAUABhAGcAZQBzAA=="), CallType.Method, CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("TgB1AG0AUABhAGcAZQBzAA=="), CallType.Get) - 1, strSourcePDF)
            Else
                ' lngStartPage is 1-based. No end page is passed, so the range runs to the source's
                ' last page.
                CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("SQBuAHMAZQByAHQAUABhAGcAZQBzAA=="), CallType.Method, CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("TgB1AG0AUABhAGcAZQBzAA=="), CallType.Get) - 1, strSourcePDF, lngStartPage - 1)
            End If
        Else
            If lngStartPage = 0 Then
                CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("SQBuAHMAZQByAHQAUABhAGcAZQBzAA=="), CallType.Method, IIf(lngInsertAfterPage > 0, lngInsertAfterPage - 1, lngInsertAfterPage), strSourcePDF)
            Else
                CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("SQBuAHMAZQByAHQAUABhAGcAZQBzAA=="), CallType.Method, IIf(lngInsertAfterPage > 0, lngInsertAfterPage - 1, lngInsertAfterPage), strSourcePDF, lngStartPage - 1)
            End If
        End If
    End Sub

#End Region

End Class
