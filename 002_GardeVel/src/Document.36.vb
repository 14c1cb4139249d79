' Finds a word or phrase on a range of PDF pages through the late-bound Acrobat JavaScript object
' and strikes out each match. FindAndStrikeoutText slides a window of consecutive words over each
' page and compares the joined text with the search text. For every match it adds one StrikeOut
' annotation per word and returns how many matches it found.
Imports System.Drawing
Imports System.Drawing.Imaging

Partial Public Class Document

   Public Function FindAndStrikeoutText(ByVal strFindText As String, ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnCaseSensitive As Boolean, ByVal varColor As Array, ByVal strAuthor As String, ByVal strSubject As String, ByVal blnLock As Boolean, ByVal blnReadOnly As Boolean, ByVal blnTransparent As Boolean, ByVal strContents As String, ByVal blnHidden As Boolean, ByVal strName As String, ByVal blnPopupOpen As Boolean, ByVal blnNoView As Boolean, ByVal blnToggleNoView As Boolean) As Integer

      ' Errors from late-bound calls are skipped and execution continues with the next statement.
      On Error Resume Next

      Dim obj As Object, lngPageCount As Integer, lngPageWordCount As Short
      Dim strText As String
      Dim intSpaces As Short
      Dim lngStart As Integer
      Dim varQuads As Object
      Dim varReturn As Object
      Dim lngFoundCount As Integer
      Dim Y As Short
      Dim lngEnd As Integer, Z As Short
      Dim strCurrentText As String

      ' The phrase is read as intSpaces + 1 consecutive words, and varQuads keeps one quad set per
      ' word.
      intSpaces = CountSpaces(strFindText)
      ReDim varQuads(intSpaces)

      ' Page arguments are 1-based and converted to 0-based. For example, start 2 and end 3 give
      ' indexes 1 to 2. A start or end of zero or less means the first or last page.
      If lngEndPage > 0 Then
         lngEnd = lngEndPage - 1
      Else
         lngEnd = jso.NumPages - 1
      End If
      lngStart = IIf(lngStartPage > 0, lngStartPage - 1, 0)

      For lngPageCount = lngStart To lngEnd
         lngPageWordCount = jso.getPageNumWords(lngPageCount)
         For Y = 0 To lngPageWordCount - 1
            strCurrentText = ""
            For Z = 0 To intSpaces
               ' Only string results are appended. Words are joined with no separator and line
               ' breaks removed, then the result is trimmed before comparing.
               strText = jso.getPageNthWord(lngPageCount, Y + Z, False)
               If VarType(strText) = vbString Then
                  'Strip out carriage returns and line feeds.
                  strText = Replace(strText, vbCr, "")
                  strText = Replace(strText, vbLf, "")

                  varQuads(Z) = jso.getPageNthWordQuads(lngPageCount, Y + Z)
                  strCurrentText = strCurrentText & strText
               End If
            Next
            strCurrentText = Trim(strCurrentText)

            'Set the compare method to be used.
            If StrComp(strCurrentText, strFindText, IIf(blnCaseSensitive, CompareMethod.Binary, CompareMethod.Text)) = 0 Then

               For Z = 0 To intSpaces
                  ' Each matched word gets its own annotation. Page, colour and type are applied
                  ' first in one batched setProps call.
                  obj = jso.addAnnot
                  varReturn = obj.getProps
                  varReturn.Delay = True
                  varReturn.page = lngPageCount
                  If IsArray(varColor) Then
                        varReturn.StrokeColor = varColor
                     Else
                        ' Red is used when no colour array is given.
                        varReturn.StrokeColor = jso.Color.red
                  End If
                  varReturn.[Type] = "StrikeOut"

                  If Err.Number Then Err.Clear()
                  varReturn.Delay = False

                  obj.setProps(varReturn)

                  ' Quads and the optional settings are applied in a second batched pass. Blank
                  ' strings and False flags leave the defaults.
                  varReturn = obj.getProps
                  varReturn.Delay = True

                  varReturn.quads = varQuads(Z)
                  If Err.Number Then Err.Clear()

                  If Len(Trim(strAuthor)) Then varReturn.author = strAuthor
                  If Len(Trim(strSubject)) Then varReturn.Subject = strSubject
                  If blnLock Then varReturn.Lock = True
                  If blnReadOnly Then varReturn.[ReadOnly] = True
                  If blnTransparent Then varReturn.opacity = 0.5
                  If Len(Trim(strContents)) Then varReturn.contents = strContents
                  If blnHidden Then varReturn.Hidden = True
                  If Len(Trim(strName)) Then varReturn.name = strName
                  If blnNoView Then varReturn.noView = True
                  If blnPopupOpen Then varReturn.PopupOpen = True
                  If blnToggleNoView Then varReturn.toggleNoView = True

                  varReturn.Delay = False

                  obj.setProps(varReturn)
               Next Z
               ' Skips the matched words. For a three-word match at Y = 10, Y becomes 12, and Next
               ' moves it to 13.
               Y += intSpaces
               ' Counts matches, not annotations.
               lngFoundCount += 1
            End If
         Next
      Next
      FindAndStrikeoutText = lngFoundCount

      Exit Function

ErrTrap:
      FindAndStrikeoutText = -1
      MsgBox(Err.Description, vbSystemModal)
      Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
   End Function

End Class
