Imports System.Math
Imports System.Array
Imports System.Drawing.Printing
Imports System.Drawing.Imaging

Partial Public Class Document

    Dim bookmarkLevel As Int32
    Dim doc As Object
    Dim openCount As Int32, styleCount As Int32


    ''' <summary>
    ''' Walks every descendant of objBookmark and sets Open on each. A bookmark whose Children read
    ''' raises an error is treated as a leaf. The shared openCount field is zeroed on every return,
    ''' including from each recursive call.
    ''' </summary>
    Private Function SetBookmarksOpen(ByRef objBookmark As Object, ByRef blnOpen As Boolean) As Int32

        'returns the total number of sub-bookmarks
        Dim x As Object
        Dim y As Int16

        ' Errors are cleared instead of raised, so a node without children ends the recursion
        ' quietly.
        On Error Resume Next
        x = objBookmark.Children
        If Err.Number <> 0 Then
            Err.Clear()
        Else
            For y = 0 To UBound(x)
                If blnOpen = True Then
                    x(y).Open = True
                Else
                    x(y).Open = False
                End If
                openCount = openCount + 1
                openCount = Me.SetBookmarksOpen(x(y), blnOpen)
            Next y
        End If

        'Total internal bookmarks
        SetBookmarksOpen = openCount

        openCount = 0

    End Function

    ''' <summary>
    ''' bookmarkLevel counts depth from the root. The root's direct children are level 1, so
    ''' intLevel 2 styles only the grandchildren.
    ''' </summary>
    Private Function ApplyBookmarkStyle(ByRef objBookmark As Object, _
                          ByRef varColor As System.Array, _
                          ByRef lngStyle As Int32, ByRef intLevel As Int16) As Int32

        'returns the total number of sub-bookmarks
        Dim x As Object, y As Int16
        Dim err_FlagNumber As Boolean

        On Error Resume Next
        x = objBookmark.Children
        If Err.Number <> 0 Then
            Err.Clear()
            err_FlagNumber = True
        Else
            ' Incremented on entry and decremented at the end, so the field returns to its
            ' previous depth after each subtree.
            If err_FlagNumber = False Then bookmarkLevel = bookmarkLevel + 1

            With Me
                For y = 0 To UBound(x)
                    If bookmarkLevel = intLevel Then    'flagSubLevel
                        x(y).Color = varColor    'Color -> varColor
                        x(y).Style = lngStyle     'style -> lngStyle
                        styleCount = styleCount + 1
                    End If
                    styleCount = Me.ApplyBookmarkStyle(x(y), varColor, lngStyle, intLevel)
                Next y
            End With

            bookmarkLevel = bookmarkLevel - 1
        End If

        'Total internal bookmarks
        ApplyBookmarkStyle = styleCount

        styleCount = 0

    End Function
    ''' <summary>
    ''' varColor must be one-dimensional with indexes 0 to 3. Slot 0 holds the colour space and
    ''' slots 1 to 3 hold the components.
    ''' </summary>
    Public Sub SetColor(ByVal lngColor As ColorType, ByRef varColor As Array)

        On Error GoTo Err_Handler

        'initialize
        varColor(1) = 0
        varColor(2) = 0
        varColor(3) = 0

        Select Case lngColor

            Case ColorType.pdoTransparent
                varColor(0) = "T"

            Case ColorType.pdoBlack
                varColor(0) = "G"

            Case ColorType.pdoWhite
                varColor(0) = "G"
                varColor(1) = 1

            Case ColorType.pdoRed
                varColor(0) = "RGB"
                varColor(1) = 1

            Case ColorType.pdoGreen
                varColor(0) = "RGB"
                varColor(2) = 1

            Case ColorType.pdoBlue
                varColor(0) = "RGB"
                varColor(3) = 1

            Case ColorType.pdoCyan
                varColor(0) = "CMYK"
                varColor(1) = 1

            Case ColorType.pdoMagenta
                varColor(0) = "CMYK"
                varColor(2) = 1

            Case ColorType.pdoYellow
                varColor(0) = "CMYK"
                varColor(3) = 1

            Case ColorType.pdoDarkGray
                varColor(0) = "G"
                varColor(1) = 0.25

            Case ColorType.pdoGray
                varColor(0) = "G"
                varColor(1) = 0.5

            Case ColorType.pdoLightGray
                varColor(0) = "G"
                varColor(1) = 0.75

            ' Any unknown colour becomes transparent.
            Case Else
                varColor(0) = "T"

        End Select


        Exit Sub

Err_Handler:
        Err.Raise(Err.Number, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, Err.Description)

    End Sub
    Public Sub SetDocumentAction(ByVal lngTrigger As DocumentTriggerType, ByVal strAction As String)

        doc.setAction(GetDocumentTrigger(lngTrigger), strAction)

    End Sub

    Public Sub SetPageRotations()

        ' Sets rotation 0 on every page, from index 0 to NumPages - 1.
        doc.SetPageRotations(0, doc.NumPages - 1, 0)

    End Sub

End Class
