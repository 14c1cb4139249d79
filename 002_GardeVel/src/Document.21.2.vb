Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class Document
    Public Function FindAndStrikeoutText(ByVal strFindText As String, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnCaseSensitive As Boolean, ByVal varColor As System.Array, ByVal strAuthor As String, ByVal strSubject As String, ByVal blnLock As Boolean, ByVal blnReadOnly As Boolean, ByVal blnTransparent As Boolean, ByVal strContents As String, ByVal blnHidden As Boolean, ByVal strName As String, ByVal blnPopupOpen As Boolean, ByVal blnNoView As Boolean, ByVal blnToggleNoView As Boolean) As Integer
        ' Any failing call is skipped and execution carries on, so one unreadable word or page
        ' does not stop the search or the annotation loop.
        On Error Resume Next
        'post:—  搜索被删除线删除的文本.
        'pre:	strFindText:	要搜索的字符串

        Dim AnnotObj As Object
        Dim FoundArr As Object
        Dim StrikeOutAnnotObj As Object
        Dim intTotalMatches As Integer
        Dim varCurPage As Short
        Dim intCurPageNum As Integer
        '如果最后一页是0，设置最后一页等于文档的最后一页
        Dim intEndPage As Integer
        Dim intWordsOnPage As Short
        Dim varWordsPerPage As Short
        Dim strWord As String
        Dim strWordTmp As String
        Dim varncWordsTmp As Short

        '-------------------------
        varncWordsTmp = Me.ADwvMqP1jQMyf(strFindText)

        ' One slot per word in the compared window (0 to varncWordsTmp), reused for each start
        ' position.
        ReDim FoundArr(varncWordsTmp)
        ' Caller pages are 1-based and converted to 0-based; lngStartPage = 3 and lngEndPage = 5
        ' scan indexes 2 to 4.
        If lngEndPage > 0 Then
            intEndPage = lngEndPage - 1
        Else
            intEndPage = CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("TgB1AG0AUABhAGcAZQBzAA=="), CallType.Get) - 1
        End If

        ' A start page of 0 or less begins at the first page.
        For intCurPageNum = IIf(lngStartPage > 0, lngStartPage - 1, 0) To intEndPage
            intWordsOnPage = CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("ZwBlAHQAUABhAGcAZQBOAHUAbQBXAG8AcgBkAHMA"), CallType.Get, intCurPageNum)
            For varWordsPerPage = 0 To intWordsOnPage - 1
                ' Cleared so each start position compares only its own window.
                strWordTmp = ""
                ' The window is varncWordsTmp + 1 consecutive words; a value of 2 reads words n,
                ' n+1 and n+2.
                For varCurPage = 0 To varncWordsTmp
                    strWord = CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("ZwBlAHQAUABhAGcAZQBOAHQAaABXAG8AcgBkAA=="), CallType.Get, intCurPageNum, varWordsPerPage + varCurPage, False)
                    If VarType(strWord) = VariantType.String Then
                        strWord = Replace(strWord, BduSX.TextCodec.DecodeBase64Unicode("DQA="), "")
                        strWord = Replace(strWord, BduSX.TextCodec.DecodeBase64Unicode("CgA="), "")
                        ' The stored value for each word feeds its own annotation if the window
                        ' matches.
                        FoundArr(varCurPage) = CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("ZwBlAHQAUABhAGcAZQBOAHQAaABXAG8AcgBkAFEAdQBhAGQAcwA="), CallType.Get, intCurPageNum, varWordsPerPage + varCurPage)
                        ' Words are joined with no separator between them.
                        strWordTmp = strWordTmp & strWord
                    End If
                Next varCurPage
                strWordTmp = Trim(strWordTmp)
                ' Binary compares case-sensitively; Text ignores case.
                If StrComp(strWordTmp, strFindText, CType(IIf(blnCaseSensitive, VB.CompareMethod.Binary, VB.CompareMethod.Text), VB.CompareMethod)) = 0 Then
                    'Text found on this line
                    For varCurPage = 0 To varncWordsTmp
                        'Add the new annotation
                        AnnotObj = CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("YQBkAGQAQQBuAG4AbwB0AA=="), CallType.Get)
                        StrikeOutAnnotObj = CallByName(AnnotObj, BduSX.TextCodec.DecodeBase64Unicode("ZwBlAHQAUAByAG8AcABzAA=="), CallType.Get)
                        CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("RABlAGwAYQB5AA=="), CallType.Let, True)
                        CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("cABhAGcAZQA="), CallType.Let, intCurPageNum)
                        ' A non-array colour falls back to a value read from jso.
                        If IsArray(varColor) Then
                            CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("UwB0AHIAbwBrAGUAQwBvAGwAbwByAA=="), CallType.Let, varColor)
                        Else
                            CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("UwB0AHIAbwBrAGUAQwBvAGwAbwByAA=="), CallType.Let, CallByName(CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("QwBvAGwAbwByAA=="), CallType.Get), BduSX.TextCodec.DecodeBase64Unicode("cgBlAGQA"), CallType.Get))
                        End If
                        CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("VAB5AHAAZQA="), CallType.Let, BduSX.TextCodec.DecodeBase64Unicode("UwB0AHIAaQBrAGUATwB1AHQA"))

                        ' Clears errors from the calls above so they do not carry into later
                        ' Err.Number checks.
                        If Err.Number Then Err.Clear()

                        CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("RABlAGwAYQB5AA=="), CallType.Let, False) 'Init will be forced

                        CallByName(AnnotObj, BduSX.TextCodec.DecodeBase64Unicode("cwBlAHQAUAByAG8AcABzAA=="), CallType.Method, StrikeOutAnnotObj)

                        'Set current values
                        StrikeOutAnnotObj = CallByName(AnnotObj, BduSX.TextCodec.DecodeBase64Unicode("ZwBlAHQAUAByAG8AcABzAA=="), CallType.Get)
                        CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("RABlAGwAYQB5AA=="), CallType.Let, True)
                        CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("cQB1AGEAZABzAA=="), CallType.Let, FoundArr(varCurPage))

                        If Err.Number Then Err.Clear()

                        'Set annotation properties
                        If VB.Len(VB.Trim(strAuthor)) <> 0 Then CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("YQB1AHQAaABvAHIA"), CallType.Let, strAuthor)
                        If VB.Len(VB.Trim(strSubject)) <> 0 Then CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("UwB1AGIAagBlAGMAdAA="), CallType.Let, strSubject)
                        If blnLock Then CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("TABvAGMAawA="), CallType.Let, True)
                        If blnReadOnly Then CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("UgBlAGEAZABPAG4AbAB5AA=="), CallType.Let, True)
                        If blnTransparent Then CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("bwBwAGEAYwBpAHQAeQA="), CallType.Let, 0.5)
                        If VB.Len(VB.Trim(strContents)) <> 0 Then
                            CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("YwBvAG4AdABlAG4AdABzAA=="), CallType.Let, strContents)
                        End If
                        If blnHidden Then CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("SABpAGQAZABlAG4A"), CallType.Let, True)
                        If VB.Len(VB.Trim(strName)) <> 0 Then CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("bgBhAG0AZQA="), CallType.Let, strName)
                        If blnNoView Then CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("bgBvAFYAaQBlAHcA"), CallType.Let, True)
                        If blnPopupOpen Then CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("UABvAHAAdQBwAE8AcABlAG4A"), CallType.Let, True)
                        If blnToggleNoView Then CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("dABvAGcAZwBsAGUATgBvAFYAaQBlAHcA"), CallType.Let, True)

                        CallByName(StrikeOutAnnotObj, BduSX.TextCodec.DecodeBase64Unicode("RABlAGwAYQB5AA=="), CallType.Let, False)

                        CallByName(AnnotObj, BduSX.TextCodec.DecodeBase64Unicode("cwBlAHQAUAByAG8AcABzAA=="), CallType.Method, StrikeOutAnnotObj)
                    Next
                    ' Moves past the matched words so they are not matched again from a later
                    ' start position.
                    varWordsPerPage = varWordsPerPage + varncWordsTmp
                    ' Counts phrase matches, not annotations; each match adds varncWordsTmp + 1
                    ' annotations.
                    intTotalMatches = intTotalMatches + 1
                End If
            Next varWordsPerPage
        Next
        ' Returns 0 when nothing matches.
        FindAndStrikeoutText = intTotalMatches
Done:
        Exit Function

Err_Handler:
        FindAndStrikeoutText = -1
        MsgBox(Err.Description, MsgBoxStyle.SystemModal)
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
        GoTo Done
    End Function
End Class
