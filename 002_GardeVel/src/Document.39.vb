' Wraps a late-bound scripting object held in jso so callers can search page text for a phrase and
' get the position of its first word. It also imports FDF, XFDF, text and XFA data, inserts pages
' from another PDF and opens a URL. The three GetTextCoordinates overloads share one search: they
' walk the pages in order, join each word with the words that follow it, compare the result with
' the search text and stop at the first match. Page numbers from callers are 1-based and are
' turned into the 0-based indexes the object uses, with zero meaning a default. Option Strict Off
' is what lets every member call jso without a declared type.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Imports System.Security.Permissions
Imports System.Windows.Forms

Partial Public Class Document

#Region "Declarations"

#End Region 'Declarations

#Region "Methods"

#Region "GetTextCoordinates Methods"

    ''' <summary>
    ''' Searches from lngStartPage to the last page and returns the first element of the quads of
    ''' the first word in the first match, or Nothing when nothing matches; this overload always
    ''' compares ignoring case.
    ''' </summary>
    Public Function GetTextCoordinates(ByVal strFindText As String, ByVal lngStartPage As Integer) As Array

        ' The handler below catches every failure in the search, including errors raised inside
        ' jso calls.
        On Error GoTo ErrorHandler

        ' Summary: gets coordinates of specified text

        Dim lngCurrentPage, lngEndPage As Integer
        Dim resCoordinates As Object

        Dim intNumWordsOnPage, intNthWord, SubWordLocal_NthWord As Short
        Dim strPageWord, strFullText As String
        Dim bytMaxNumWords As Short
        Dim blnFound As Boolean

        ' determine how many words on why
        bytMaxNumWords = CountSpaces(RTrim(strFindText))

        ' The word count is taken from the right-trimmed text, so trailing spaces in the search
        ' text are not counted by CountSpaces.
        strFindText = RTrim(strFindText)

        ' handle page start
        lngCurrentPage = IIf(lngStartPage > 0, lngStartPage - 1, 0)

        ' handle page end
        lngEndPage = jso.NumPages - 1

        ' Page index example: lngStartPage 3 starts at index 2, and lngStartPage 0 or less starts
        ' at index 0; the loop ends at NumPages - 1, the last 0-based page.
        For lngCurrentPage = lngCurrentPage To lngEndPage

            ' The count is stored in a Short, as are the word indexes, so a page count above 32767
            ' overflows and ends in the error handler.
            intNumWordsOnPage = jso.getPageNumWords(lngCurrentPage)

            ' compile words based on bytMaxNumWords
            For intNthWord = 0 To intNumWordsOnPage - 1
                ' starting point is first word on page

                strFullText = ""

                ' Window of bytMaxNumWords + 1 words starting at intNthWord, e.g. a value of 1
                ' joins the start word and the one after it; near the end of a page the index can
                ' run past the last word.
                For SubWordLocal_NthWord = 0 To bytMaxNumWords ' compile text to circumference
                    strPageWord = jso.getPageNthWord(lngCurrentPage, intNthWord + SubWordLocal_NthWord, False)

                    ' if not string, look for another word
                    If VarType(strPageWord) = VariantType.String Then

                        ' Line breaks are stripped so a word at the end of a line can still match;
                        ' words are then joined directly with nothing added between them.
                        strPageWord = Replace(strPageWord, vbCr, "")
                        strPageWord = Replace(strPageWord, vbLf, "")

                        ' get co-ordinates
                        If SubWordLocal_NthWord = 0 Then

                            Dim objTmp As Object
                            ' Only the start word's quads are read and only element 0 is kept, so
                            ' the result describes the first word of the phrase, not the whole
                            ' phrase.
                            objTmp = jso.getPageNthWordQuads(lngCurrentPage, intNthWord + SubWordLocal_NthWord)

                            If IsArray(objTmp) Then
                                resCoordinates = objTmp(0)
                            End If

                        End If

                        ' total each word
                        strFullText = strFullText & strPageWord

                    End If
                Next



                ' remove white space
                strFullText = Trim(strFullText)

                ' do sting comparison
                If StrComp(strFullText, strFindText, CompareMethod.Text) = 0 Then
                    ' Leaving the word loop with blnFound set keeps resCoordinates from the
                    ' matching window; the check after the word loop then stops the page loop too,
                    ' so the first match wins.
                    blnFound = True
                    Exit For
                End If

            Next

            If blnFound = True Then
                Exit For
            End If

        Next

        ' what haaped?
        If blnFound = True Then
            ' Returning here keeps normal flow from falling into the error handler below.
            Return resCoordinates
        Else
            Return Nothing
        End If

' Any error sets the result to Nothing and is raised again with this assembly's name as the
' source, keeping the original number and description.
ErrorHandler:
        GetTextCoordinates = Nothing

        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)

    End Function

    ''' <summary>
    ''' Same search as the two-argument overload, but it stops at lngEndPage (1-based); zero or less
    ''' searches to the last page. Example: pages 2 to 4 scan indexes 1 to 3.
    ''' </summary>
    Public Function GetTextCoordinates(ByVal strFindText As String, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer) As Array
        On Error GoTo ErrorHandler

        ' Summary: gets coordinates of specified text

        Dim lngCurrentPage As Integer
        Dim resCoordinates As Object

        Dim intNumWordsOnPage, intNthWord, SubWordLocal_NthWord As Short
        Dim strPageWord, strFullText As String
        Dim bytMaxNumWords As Short
        Dim blnFound As Boolean

        ' determine how many words on why
        bytMaxNumWords = CountSpaces(RTrim(strFindText))

        strFindText = RTrim(strFindText)

        ' handle page start
        lngCurrentPage = IIf(lngStartPage > 0, lngStartPage - 1, 0)

        ' handle page end
        lngEndPage = IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1)

        ' If the start index is greater than the end index, the loop body never runs and Nothing
        ' is returned.
        For lngCurrentPage = lngCurrentPage To lngEndPage

            intNumWordsOnPage = jso.getPageNumWords(lngCurrentPage)

            ' compile words based on bytMaxNumWords
            For intNthWord = 0 To intNumWordsOnPage - 1
                ' starting point is first word on page

                strFullText = ""

                For SubWordLocal_NthWord = 0 To bytMaxNumWords ' compile text to circumference
                    strPageWord = jso.getPageNthWord(lngCurrentPage, intNthWord + SubWordLocal_NthWord, False)

                    ' if not string, look for another word
                    If VarType(strPageWord) = VariantType.String Then

                        strPageWord = Replace(strPageWord, vbCr, "")
                        strPageWord = Replace(strPageWord, vbLf, "")

                        ' get co-ordinates
                        If SubWordLocal_NthWord = 0 Then

                            Dim objTmp As Object
                            ' As in the other overloads, only the start word's first quad is kept
                            ' as the result.
                            objTmp = jso.getPageNthWordQuads(lngCurrentPage, intNthWord + SubWordLocal_NthWord)

                            If IsArray(objTmp) Then
                                resCoordinates = objTmp(0)
                            End If

                        End If

                        ' total each word
                        strFullText = strFullText & strPageWord

                    End If
                Next



                ' remove white space
                strFullText = Trim(strFullText)

                ' do sting comparison
                If StrComp(strFullText, strFindText, CompareMethod.Text) = 0 Then
                    blnFound = True
                    Exit For
                End If

            Next

            If blnFound = True Then
                Exit For
            End If

        Next

        ' what haaped?
        If blnFound = True Then
            Return resCoordinates
        Else
            Return Nothing
        End If

' Errors are re-raised with the assembly name as source, as in the first overload.
ErrorHandler:
        GetTextCoordinates = Nothing

        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)

    End Function

    ''' <summary>
    ''' Adds blnCaseSensitive: True compares with CompareMethod.Binary, an exact match, and False
    ''' with CompareMethod.Text, which ignores case as the other overloads do.
    ''' </summary>
    Public Function GetTextCoordinates(ByVal strFindText As String, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnCaseSensitive As Boolean) As Array
        On Error GoTo ErrorHandler

        ' Summary: gets coordinates of specified text

        Dim lngCurrentPage As Integer
        Dim resCoordinates As Object

        Dim intNumWordsOnPage, intNthWord, SubWordLocal_NthWord As Short
        Dim strPageWord, strFullText As String
        Dim bytMaxNumWords As Short
        Dim blnFound As Boolean

        ' determine how many words on why
        bytMaxNumWords = CountSpaces(strFindText)

        strFindText = RTrim(strFindText)

        ' handle page start
        lngCurrentPage = IIf(lngStartPage > 0, lngStartPage - 1, 0)

        ' handle page end
        lngEndPage = IIf(lngEndPage > 0, lngEndPage - 1, jso.NumPages - 1)

        ' Page range handling is the same as in the three-argument overload: 1-based inputs, zero
        ' meaning first or last page.
        For lngCurrentPage = lngCurrentPage To lngEndPage


            intNumWordsOnPage = jso.getPageNumWords(lngCurrentPage)

            ' compile words based on bytMaxNumWords
            For intNthWord = 0 To intNumWordsOnPage - 1
                ' starting point is first word on page

                strFullText = ""

                For SubWordLocal_NthWord = 0 To bytMaxNumWords ' compile text to circumference
                    strPageWord = jso.getPageNthWord(lngCurrentPage, intNthWord + SubWordLocal_NthWord, False)

                    ' if not string, look for another word
                    If VarType(strPageWord) = VariantType.String Then

                        strPageWord = Replace(strPageWord, vbCr, "")
                        strPageWord = Replace(strPageWord, vbLf, "")

                        ' get co-ordinates
                        If SubWordLocal_NthWord = 0 Then

                            Dim objTmp As Object
                            objTmp = jso.getPageNthWordQuads(lngCurrentPage, intNthWord + SubWordLocal_NthWord)

                            If IsArray(objTmp) Then
                                resCoordinates = objTmp(0)
                            End If

                        End If

                        ' total each word
                        strFullText = strFullText & strPageWord

                    End If
                Next



                ' remove white space
                strFullText = Trim(strFullText)

                ' do sting comparison
                If StrComp(strFullText, strFindText, CType(IIf(blnCaseSensitive = True, CompareMethod.Binary, CompareMethod.Text), Microsoft.VisualBasic.CompareMethod)) = 0 Then
                    ' The match flag is checked again after the word loop to stop the page loop.
                    blnFound = True
                    Exit For
                End If

            Next

            If blnFound = True Then
                Exit For
            End If

        Next

        ' what haaped?
        If blnFound = True Then
            Return resCoordinates
        Else
            Return Nothing
        End If

' Errors are re-raised with the assembly name as source, as in the other overloads.
ErrorHandler:
        GetTextCoordinates = Nothing

        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)

    End Function

#End Region 'GetTextCoordinates Methods

#Region "InsertPage Methods"

#End Region 'InsertPage Methods

#End Region 'Methods

End Class 'Document
