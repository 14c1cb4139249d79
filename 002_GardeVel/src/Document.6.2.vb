Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Partial Public Class Document
  Dim iDoc As Object
  ' ADD WATERMARK - FROM TEXT
  Public Sub AddWatermarkFromText( _
    ByVal strText As String, _
      ByVal blnIncludePageNo As Boolean, _
      ByVal lngPageNoSeed As Integer, _
      ByVal lngAlignment As AlignType, _
      ByVal lngFont As FontType, _
      ByVal intTextSize As Short, _
      ByVal varColor As System.Array, _
      ByVal lngStartPage As Integer, _
      ByVal lngEndPage As Integer)

    Dim i As Integer
    Dim intSeed As Integer

    If blnIncludePageNo = True Then

      ' A seed of 0 means no seed. Because the loop checks intSeed against 0, a negative seed
      ' counts up to -1 and then switches to page positions.
      If lngPageNoSeed <> 0 Then intSeed = lngPageNoSeed

      ' Page arguments are 1-based and converted to 0-based indexes, with 0 or less meaning the
      ' first or last page. For example, start 3 and end 5 give indexes 2 to 4. IIf evaluates both
      ' branches, so iDoc.NumPages is read even when an end page is given.
      For i = IIf(lngStartPage > 0, lngStartPage - 1, 0) _
          To IIf(lngEndPage > 0, lngEndPage - 1, iDoc.NumPages - 1)

        If intSeed <> 0 Then

          ' Each page gets its own call with the same start and end page, so the appended number
          ' can differ per page. No separator is added after strText.
          iDoc.AddWatermarkFromText( _
            strText & CStr(intSeed), _
              lngAlignment, _
              GetFont(lngFont), _
              intTextSize, _
              IIf(IsArray(varColor), _
                varColor, iDoc.Color.black), _
              i, _
              i)

          intSeed = intSeed + 1

        Else

          ' Without a seed the number is the page's position in the document, not in the range.
          ' Starting at page 3 appends "3".
          iDoc.AddWatermarkFromText( _
            strText & CStr(i + 1), _
              lngAlignment, _
              GetFont(lngFont), _
              intTextSize, _
              IIf(IsArray(varColor), _
                varColor, iDoc.Color.black), _
              i, _
              i)

        End If

      Next

    Else

      ' Without page numbers, one call covers the whole range.
      iDoc.AddWatermarkFromText( _
        strText, _
          lngAlignment, _
          GetFont(lngFont), _
          intTextSize, _
          IIf(IsArray(varColor), _
            varColor, iDoc.Color.black), _
          IIf(lngStartPage > 0, lngStartPage - 1, 0), _
          IIf(lngEndPage > 0, lngEndPage - 1, iDoc.NumPages - 1))

    End If

  End Sub
  Public Sub AddWatermarkFromText( _
    ByVal strText As String, _
      ByVal blnIncludePageNo As Boolean, _
      ByVal lngPageNoSeed As Integer, _
      ByVal lngAlignment As AlignType, _
      ByVal lngFont As FontType, _
      ByVal intTextSize As Short, _
      ByVal varColor As System.Array, _
      ByVal lngStartPage As Integer, _
      ByVal lngEndPage As Integer, _
      ByVal blnOnTop As Boolean)

    Dim i As Integer
    Dim intSeed As Integer

    If blnIncludePageNo = True Then

      If lngPageNoSeed <> 0 Then intSeed = lngPageNoSeed

      For i = IIf(lngStartPage > 0, lngStartPage - 1, 0) _
          To IIf(lngEndPage > 0, lngEndPage - 1, iDoc.NumPages - 1)

        If intSeed <> 0 Then

          iDoc.AddWatermarkFromText( _
            strText & CStr(intSeed), _
              lngAlignment, _
              GetFont(lngFont), _
              intTextSize, _
              IIf(IsArray(varColor), _
                varColor, iDoc.Color.black), _
              i, _
              i, _
              blnOnTop)

          intSeed = intSeed + 1

        Else

          iDoc.AddWatermarkFromText( _
            strText & CStr(i + 1), _
              lngAlignment, _
              GetFont(lngFont), _
              intTextSize, _
              IIf(IsArray(varColor), _
                varColor, iDoc.Color.black), _
              i, _
              i, _
              blnOnTop)

        End If

      Next

    Else

      iDoc.AddWatermarkFromText( _
        strText, _
          lngAlignment, _
          GetFont(lngFont), _
          intTextSize, _
          IIf(IsArray(varColor), _
            varColor, iDoc.Color.black), _
          IIf(lngStartPage > 0, lngStartPage - 1, 0), _
          IIf(lngEndPage > 0, lngEndPage - 1, iDoc.NumPages - 1), _
          blnOnTop)

    End If

  End Sub
End Class
