Imports ADODB
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32

Partial Public Class Document
    Public Function GetTextAnnotProperties(ByVal strName As String, ByVal lngPage As Integer) As TextAnnotType
        On Error Resume Next

        ' lngPage is 1-based for callers and is converted to the 0-based index GetAnnot expects.
        Dim objTextAnnot As Object = al.GetAnnot(lngPage - 1, strName)


        Dim objTextAnnotProp As Object
        Dim ta As TextAnnotType

        objTextAnnotProp = objTextAnnot.getProps

        ' Err still holds any failure from GetAnnot as well as from getProps, so one check covers
        ' both calls.
        If Err.Number Then
            ' After a failed lookup this instance no longer holds a document, so later calls that
            ' use al fail until it is set again.
            al = Nothing
            ' On failure the caller gets an empty TextAnnotType, never a partly filled one.
            GetTextAnnotProperties = ta
            Err.Raise(Err.Number, , Err.Description)
            Exit Function
        End If

        ta.Name = objTextAnnotProp.Name
        ta.contents = objTextAnnotProp.contents
        ta.State = objTextAnnotProp.State
        ta.page = objTextAnnotProp.page
        ta.Point = objTextAnnotProp.Point
        ta.PopupRect = objTextAnnotProp.PopupRect
        ta.author = objTextAnnotProp.author
        ta.Subject = objTextAnnotProp.Subject
        ta.NoteIcon = objTextAnnotProp.NoteIcon
        ta.StrokeColor = objTextAnnotProp.StrokeColor
        ta.PopupOpen = objTextAnnotProp.PopupOpen
        ta.Width = objTextAnnotProp.Width
        ' The source members are Lock and ReadOnly; only the target names differ.
        ta.Locked = objTextAnnotProp.Lock
        ta.Read_Only = objTextAnnotProp.ReadOnly
        GetTextAnnotProperties = ta

    End Function

    ''' <summary>
    ''' Scans every page and returns the quads of the first word of the first match only. Returns
    ''' Nothing when the phrase is not found.
    ''' </summary>
    Public Function GetTextCoordinates(ByVal strFindText As String) As System.Array
        On Error GoTo pErr

        ' Short counters raise an overflow past 32767 words on a page, which goes to pErr and is
        ' raised again to the caller.
        Dim lngPageWords As Short
        Dim lngSearchWords As Short
        Dim blnFound As Boolean
        Dim rectArray As Object
        Dim lngPageCtr As Integer
        Dim lngWordCtr As Short
        Dim lngLineCtr As Short
        Dim TextStr As String
        Dim varWordValue As String
        Dim varWordRect As Object

        lngSearchWords = CountWords(strFindText)


        For lngPageCtr = 0 To al.NumPages - 1
            lngPageWords = al.getPageNumWords(lngPageCtr)
            ' This counter steps through word indices on the page, one start position at a time.
            For lngLineCtr = 0 To lngPageWords - 1
                TextStr = ""
                For lngWordCtr = 0 To lngSearchWords

                    ' Words are read from the start position onward and joined with no separator.
                    varWordValue = al.getPageNthWord(lngPageCtr, lngLineCtr + lngWordCtr, False)

                    If (VarType(varWordValue) = 8) Then
                        '8 = string
                        varWordValue = Replace(varWordValue, Chr(&HD), "")
                        varWordValue = Replace(varWordValue, Chr(&HA), "")
                        If lngWordCtr = 0 Then
                            varWordRect = al.getPageNthWordQuads(lngPageCtr, lngLineCtr + lngWordCtr)
                            If IsArray(varWordRect) Then
                                ' Only the first word's quad is kept, so a match is reported at
                                ' the start of the phrase.
                                rectArray = varWordRect(0)
                            End If
                        End If
                        TextStr = TextStr & varWordValue
                    End If
                Next lngWordCtr

                TextStr = Trim(TextStr)
                ' The match ignores case and surrounding spaces.
                If StrComp(TextStr, strFindText, vbTextCompare) = 0 Then
                    blnFound = True
                    Exit For
                End If
            Next lngLineCtr
            ' Stops at the first match, so earlier pages take priority.
            If blnFound Then Exit For
        Next lngPageCtr

        If blnFound Then
            GetTextCoordinates = rectArray
        Else
            GetTextCoordinates = Nothing
        End If

Exit Function
pErr:
        GetTextCoordinates = Nothing
        Err.Raise(Err.Number, , Err.Description)
End Function
Public Function GetTextCoordinates(ByVal strFindText As String, ByVal lngStartPage As Integer) As System.Array
        On Error GoTo pErr

        Dim lngPageWords As Short
        Dim lngSearchWords As Short
        Dim blnFound As Boolean
        Dim rectArray As Object
        Dim lngPageCtr As Integer
        Dim lngWordCtr As Short
        Dim lngLineCtr As Short
        Dim TextStr As String
        Dim varWordValue As String
        Dim varWordRect As Object

        lngSearchWords = CountWords(strFindText)


        ' lngStartPage is 1-based; zero or a negative value starts at the first page.
        For lngPageCtr = IIf(lngStartPage > 0, lngStartPage - 1, 0) To al.NumPages - 1
            lngPageWords = al.getPageNumWords(lngPageCtr)
            For lngLineCtr = 0 To lngPageWords - 1
                TextStr = ""
                For lngWordCtr = 0 To lngSearchWords

                    varWordValue = al.getPageNthWord(lngPageCtr, lngLineCtr + lngWordCtr, False)

                    If (VarType(varWordValue) = 8) Then
                        '8 = string
                        varWordValue = Replace(varWordValue, Chr(&HD), "")
                        varWordValue = Replace(varWordValue, Chr(&HA), "")
                        If lngWordCtr = 0 Then
                            varWordRect = al.getPageNthWordQuads(lngPageCtr, lngLineCtr + lngWordCtr)
                            If IsArray(varWordRect) Then
                                rectArray = varWordRect(0)
                            End If
                        End If
                        TextStr = TextStr & varWordValue
                    End If
                Next lngWordCtr

                TextStr = Trim(TextStr)
                If StrComp(TextStr, strFindText, vbTextCompare) = 0 Then
                    blnFound = True
                    Exit For
                End If
            Next lngLineCtr
            If blnFound Then Exit For
        Next lngPageCtr

        If blnFound Then
            GetTextCoordinates = rectArray
        Else
            GetTextCoordinates = Nothing
        End If

        Exit Function
pErr:
        GetTextCoordinates = Nothing
        Err.Raise(Err.Number, , Err.Description)
    End Function
    Public Function GetTextCoordinates(ByVal strFindText As String, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer) As System.Array
        On Error GoTo pErr

        Dim lngPageWords As Short
        Dim lngSearchWords As Short
        Dim blnFound As Boolean
        Dim rectArray As Object
        Dim lngPageCtr As Integer
        Dim lngWordCtr As Short
        Dim lngLineCtr As Short
        Dim TextStr As String
        Dim varWordValue As String
        Dim varWordRect As Object

        lngSearchWords = CountWords(strFindText)


        ' lngEndPage is 1-based and inclusive; zero or a negative value searches to the last page.
        ' For example, 2 and 4 scan 0-based pages 1 to 3.
        For lngPageCtr = IIf(lngStartPage > 0, lngStartPage - 1, 0) To IIf(lngEndPage > 0, lngEndPage - 1, al.NumPages - 1)
            lngPageWords = al.getPageNumWords(lngPageCtr)
            For lngLineCtr = 0 To lngPageWords - 1
                TextStr = ""
                For lngWordCtr = 0 To lngSearchWords

                    varWordValue = al.getPageNthWord(lngPageCtr, lngLineCtr + lngWordCtr, False)

                    If (VarType(varWordValue) = 8) Then
                        '8 = string
                        varWordValue = Replace(varWordValue, Chr(&HD), "")
                        varWordValue = Replace(varWordValue, Chr(&HA), "")
                        If lngWordCtr = 0 Then
                            varWordRect = al.getPageNthWordQuads(lngPageCtr, lngLineCtr + lngWordCtr)
                            If IsArray(varWordRect) Then
                                rectArray = varWordRect(0)
                            End If
                        End If
                        TextStr = TextStr & varWordValue
                    End If
                Next lngWordCtr

                TextStr = Trim(TextStr)
                If StrComp(TextStr, strFindText, vbTextCompare) = 0 Then
                    blnFound = True
                    Exit For
                End If
            Next lngLineCtr
            If blnFound Then Exit For
        Next lngPageCtr

        If blnFound Then
            GetTextCoordinates = rectArray
        Else
            GetTextCoordinates = Nothing
        End If

        Exit Function
pErr:
        GetTextCoordinates = Nothing
        Err.Raise(Err.Number, , Err.Description)
    End Function
End Class
