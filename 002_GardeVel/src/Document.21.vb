' Walks the words of each page from the start page through late-bound calls on jso, and keeps
' words that look like heading numbers and sit at the start of a line. Each kept word is joined
' with the rest of its line and written as a tab-separated record to a temporary file, together
' with a level, a one-based page number and two position values. The file is then read into an
' array, deleted and passed to CreateBookmarksFromArray. Both m_strPath and jso must be set before
' the call.
Imports System
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Reflection
Imports Microsoft.Win32


Partial Public Class Document

  Public Function CreateBookmarksFromOutline(ByVal lngStartPage As Integer) As Integer
    ' Try to create bookmars from eye detectable outlines in document.
    ' This is not a precise action. We are searching for maybe a text followed by a sequence of digits and/or points
    ' The aim is to set in the bookmarks eventually incorrect values, but to provide an easy way to
    ' move inside the document. The lack of exactitude is mitigated by the possibility of changing the bookmarks
    ' manually inside the viewer.
    On Error GoTo ErrHan
    Dim valOutline As Object
    Dim aryOutline As Object
    Dim lngFileOPen As Short
    Dim lngCount As Integer
    Dim i As Short
    Dim z As Integer
    Dim objRet As Object
    Dim objList As Object
    Dim lngcol As Short
    Dim strText As String
    Dim bmRoot As Object
    Dim bmBM As Object
    Dim bmEnd As Object
    Dim aryPage As Object
    Dim strTempFile As String
    Dim bolOK As Boolean
    Dim lmin As Short
    Dim lMax As Integer
    Dim s As String
    Dim lngErrNum As Integer
    Dim strErrDesc As String

    bmRoot = jso.BookMarkRoot

    ' The temporary name is built from the document path, so "doc.pdf" gives
    ' "doc.pdf_tmp_file.txt" beside it.
    strTempFile = m_strPath & "_tmp_file" & ".txt"
    lngFileOPen = FreeFile()
    FileOpen(lngFileOPen, strTempFile, OpenMode.Output)


    lMax = jso.NumPages - 1
    ' Page indexes are zero-based while lngStartPage is one-based, so a start of 3 begins at index
    ' 2, and zero or a negative value begins at the first page.
    For z = IIf(lngStartPage > 0, lngStartPage - 1, 0) To lMax

      lmin = jso.getPageNumWords(z)


      For i = 0 To lmin - 1
        valOutline = jso.getPageNthWord(z, i, False)

        ' Only words returned as strings are examined. Tabs and line breaks are removed so they
        ' can neither spoil the numeric test nor split the tab-separated record.
        If VarType(valOutline) = VariantType.String Then
          valOutline = Replace(valOutline, Chr(9), "")
          valOutline = Replace(valOutline, Chr(13), "")
          valOutline = Replace(valOutline, Chr(10), "")
          valOutline = Trim(valOutline)

          bolOK = False

          ' This is the first case: a numeric word ending in a dot, such as "1." or "12.". It
          ' always gets level 1.
          If Right(valOutline, 1) = "." And IsNumeric(valOutline) Then
            ' A word counts as starting a line when the second value of its first quad differs
            ' from that of the previous word. The first word on a page is accepted without this
            ' test.
            If i > 0 Then
              objRet = jso.getPageNthWordQuads(z, i - 1)
              If IsArray(objRet) Then
                '                Initial Mark
                bmBM = objRet(0)
                objList = jso.getPageNthWordQuads(z, i)
                If IsArray(objList) Then
                  '                            Final Mark
                  bmEnd = objList(0)
                  If bmBM(1) <> bmEnd(1) Then
                    bolOK = True
                  End If
                End If
              End If
            Else
              bolOK = True
            End If
          End If


          '  Title.  dot(s)  digit(s)

          If bolOK = True Then
            objList = jso.getPageNthWordQuads(z, i)
            If IsArray(objList) Then
              'Initial Mark
              bmBM = objList(0)
              strText = ""
              lngcol = i + 1
              ' Following words are appended, with no spaces, while their first quad has the same
              ' second value as the heading word. The loop stops at the first differing value, or
              ' when no quad array comes back.
              Do
                objList = jso.getPageNthWordQuads(z, lngcol)

                If IsArray(objList) Then
                  '                Final Mark
                  bmEnd = objList(0)
                  If bmEnd(1) <> bmBM(1) Then
                    Exit Do
                  End If
                Else
                  Exit Do
                End If
                strText = strText & jso.getPageNthWord(z, lngcol, False)
                lngcol = lngcol + 1
              Loop
              If Len(strText) Then
                strText = Replace(strText, Chr(9), "")
                strText = Replace(strText, Chr(13), "")
                strText = Replace(strText, Chr(10), "")
              End If


              lngCount = lngCount + 1

              ' For example, "2." followed by "Scope" on page index 3 writes "2. Scope", then
              ' level 1, then page 4, then the first two values of the heading word's first quad.
              PrintLine(lngFileOPen, valOutline & " " & strText & Chr(9) & "1" & Chr(9) & (z + 1) & Chr(9) & CStr(bmBM(0)) & Chr(9) & CStr(bmBM(1)))

            End If
          ElseIf InStr(1, valOutline, ".") And Right(valOutline, 1) <> "." Then

            If i > 0 Then
              objRet = jso.getPageNthWordQuads(z, i - 1)
              If IsArray(objRet) Then
                '                Initial Mark
                bmBM = objRet(0)
                objList = jso.getPageNthWordQuads(z, i)
                If IsArray(objList) Then
                  '                            Final Mark
                  bmEnd = objList(0)
                  If bmBM(1) <> bmEnd(1) Then
                    bolOK = True
                  End If
                End If
              End If
            Else
              bolOK = True
            End If

            If bolOK = True Then
              ' Every dot-separated part must pass IsAlphaNumeric, otherwise the word is dropped
              ' even though it starts a line.
              aryOutline = Split(valOutline, ".")
              For lngcol = 0 To UBound(aryOutline)
                s = aryOutline(lngcol)
                If IsAlphaNumeric(s) = False Then
                  bolOK = False
                  Exit For
                End If
              Next
            End If

            If bolOK = True Then
              objList = jso.getPageNthWordQuads(z, i)
              If IsArray(objList) Then
                'Initial Mark
                bmBM = objList(0)
                strText = ""
                lngcol = i + 1
                Do
                  objList = jso.getPageNthWordQuads(z, lngcol)

                  If IsArray(objList) Then
                    '                Final Mark
                    bmEnd = objList(0)
                    If bmEnd(1) <> bmBM(1) Then
                      Exit Do
                    End If
                  Else
                    Exit Do
                  End If
                  strText = strText & jso.getPageNthWord(z, lngcol, False)
                  lngcol = lngcol + 1
                Loop
                If Len(strText) Then
                  strText = Replace(strText, Chr(9), "")
                  strText = Replace(strText, Chr(13), "")
                  strText = Replace(strText, Chr(10), "")
                End If


                lngCount = lngCount + 1


                ' The level here is one more than the result of CountDots for the heading number.
                PrintLine(lngFileOPen, valOutline & " " & strText & Chr(9) & (CountDots(valOutline) + 1) & Chr(9) & (z + 1) & Chr(9) & CStr(bmBM(0)) & Chr(9) & CStr(bmBM(1)))

              End If
            End If
          End If
        End If
      Next

    Next
    ' The file is closed first so that TextFileToArray can read back everything written.
    FileClose(lngFileOPen)

    z = TextFileToArray(strTempFile, aryPage, Chr(9), False)
    ' The temporary file is removed right after it has been read, so a successful run leaves
    ' nothing on disk.
    Kill(strTempFile)

    z = CreateBookmarksFromArray(aryPage)

    ' The return value counts the records written, not the result of CreateBookmarksFromArray.
    CreateBookmarksFromOutline = lngCount
    bmRoot = Nothing
    Exit Function
ErrHan:
    CreateBookmarksFromOutline = -1
    lngErrNum = Err.Number
    strErrDesc = Err.Description
    CloseAndDeleteTempFile(lngFileOPen, strTempFile)
    ' The error is raised again with the assembly name as its source, so callers receive an
    ' exception.
    Err.Raise(lngErrNum, Assembly.GetExecutingAssembly.GetName.Name, strErrDesc)

  End Function

  Private Sub CloseAndDeleteTempFile(ByVal lngFile As Short, ByVal strFile As String)
    Try
      If lngFile <> 0 Then FileClose(lngFile)
    Catch
    End Try
    Try
      If Len(strFile) > 0 AndAlso System.IO.File.Exists(strFile) Then Kill(strFile)
    Catch
    End Try
  End Sub

End Class
