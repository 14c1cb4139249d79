' Creates a Word document through late-bound automation, sets up its page, saves it straight away,
' and then lets callers replace text in it. Both constructors first build the file path. They
' start a hidden Word application only when the shared instance count is zero, and then add a
' document to that application. Next they apply paper size, orientation, margins and header and
' footer distances, converting each from inches to points. Last, they delete any file already at
' the path, save, and increase the count. Because the Word application is a shared field, every
' instance adds its document to the same application.
Imports System.IO
Partial Public Class NewDocument
#Region "Declarations"

    '//*** Variables ****//
#End Region
#Region "Constructors"
    Public Sub New(ByVal blnLandscape As Boolean)
        ' Built outside the Try block, so a failure while building the path is not wrapped by the
        ' handler below.
        Me.m_strName = m_strPath & UniqueFileName() & ".doc"
        Try
            If m_objWord Is Nothing Then
                ' Started only for the first instance; later instances reuse this shared
                ' application.
                m_objWord = CreateObject("Word.Application")
                m_objWord.visible = False
            End If
            m_objDoc = m_objWord.Documents.Add()
            ' Removes any file at the target path before the document is saved there.
            If File.Exists(Me.m_strName) Then File.Delete(Me.m_strName)
            m_objDoc.PageSetup.PaperSize = Me.m_intPageSize
            If blnLandscape Then
                ' Word orientation 1 is landscape and 0 is portrait.
                m_objDoc.PageSetup.Orientation = 1
                Me.m_blnLandscape = True
            Else
                m_objDoc.PageSetup.Orientation = 0
            End If
            ' InchesToPoints gives 72 points per inch, so the 1-inch default becomes 72 points.
            m_objDoc.PageSetup.TopMargin = m_objWord.InchesToPoints(Me.m_sngTopMargin)
            m_objDoc.PageSetup.BottomMargin = m_objWord.InchesToPoints(Me.m_sngBottomMargin)
            m_objDoc.PageSetup.LeftMargin = m_objWord.InchesToPoints(Me.m_sngLeftMargin)
            m_objDoc.PageSetup.RightMargin = m_objWord.InchesToPoints(Me.m_sngRightMargin)
            m_objDoc.PageSetup.HeaderDistance = m_objWord.InchesToPoints(Me.m_sngHeaderDistance)
            m_objDoc.PageSetup.FooterDistance = m_objWord.InchesToPoints(Me.m_sngFooterDistance)
            m_objDoc.SaveAs(Me.m_strName)
            Me.m_isOpen = True
            InstanceCount += 1
        Catch ex As Exception
            CloseFailedDocument()
            ' The new exception's message is the full text of the original, which is kept as the
            ' inner exception.
            Throw New Exception(ex.ToString, ex)
        End Try
    End Sub

    Public Sub New(ByVal blnLandscape As Boolean, ByVal sngTopMargin As Single, ByVal sngLeftMargin As Single, ByVal sngRightMargin As Single, ByVal sngBottomMargin As Single)
        Me.m_strName = m_strPath & UniqueFileName() & ".doc"
        Try
            If m_objWord Is Nothing Then
                m_objWord = CreateObject("Word.Application")
                m_objWord.visible = False
            End If
            m_objDoc = m_objWord.Documents.Add()
            m_objDoc.PageSetup.PaperSize = Me.m_intPageSize
            If blnLandscape Then
                m_objDoc.PageSetup.Orientation = 1
                Me.m_blnLandscape = True
            Else
                m_objDoc.PageSetup.Orientation = 0
            End If
            m_objDoc.PageSetup.HeaderDistance = m_objWord.InchesToPoints(Me.m_sngHeaderDistance)
            m_objDoc.PageSetup.FooterDistance = m_objWord.InchesToPoints(Me.m_sngFooterDistance)
            ' A value outside the range keeps the 1-inch default; for example, 0.2 is rejected for
            ' the left and right margins but accepted for top and bottom, whose lower bound is
            ' 0.17.
            If sngLeftMargin >= 0.25 AndAlso sngLeftMargin <= 22 Then
                m_objDoc.PageSetup.LeftMargin = m_objWord.InchesToPoints(sngLeftMargin)
                Me.m_sngLeftMargin = sngLeftMargin
            Else
                m_objDoc.PageSetup.LeftMargin = m_objWord.InchesToPoints(Me.m_sngLeftMargin)
            End If
            If sngTopMargin >= 0.17 AndAlso sngTopMargin <= 22 Then
                m_objDoc.PageSetup.TopMargin = m_objWord.InchesToPoints(sngTopMargin)
                Me.m_sngTopMargin = sngTopMargin
            Else
                m_objDoc.PageSetup.TopMargin = m_objWord.InchesToPoints(Me.m_sngTopMargin)
            End If
            If sngRightMargin >= 0.25 AndAlso sngRightMargin <= 22 Then
                m_objDoc.PageSetup.RightMargin = m_objWord.InchesToPoints(sngRightMargin)
                Me.m_sngRightMargin = sngRightMargin
            Else
                m_objDoc.PageSetup.RightMargin = m_objWord.InchesToPoints(Me.m_sngRightMargin)
            End If
            If sngBottomMargin >= 0.17 AndAlso sngBottomMargin <= 22 Then
                m_objDoc.PageSetup.BottomMargin = m_objWord.InchesToPoints(sngBottomMargin)
                Me.m_sngBottomMargin = sngBottomMargin
            Else
                m_objDoc.PageSetup.BottomMargin = m_objWord.InchesToPoints(Me.m_sngBottomMargin)
            End If
            If File.Exists(Me.m_strName) Then File.Delete(Me.m_strName)
            m_objDoc.SaveAs(Me.m_strName)
            Me.m_isOpen = True
            InstanceCount += 1
        Catch ex As Exception
            CloseFailedDocument()
            Throw New Exception(ex.ToString, ex)
        End Try
    End Sub

    Private Sub CloseFailedDocument()
        If m_objDoc IsNot Nothing Then
            Try
                m_objDoc.Close(False)
            Catch
            End Try
            m_objDoc = Nothing
        End If
        If InstanceCount = 0 AndAlso m_objWord IsNot Nothing Then
            Try
                m_objWord.Quit(False)
            Catch
            End Try
            m_objWord = Nothing
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Sets the search text and the replacement with formatting cleared, then makes one Execute
    ''' call with Replace:=2, which replaces every match in the document content; the result is not
    ''' saved.
    ''' </summary>
    Public Sub FindAndReplace(ByVal strTextToFind As String, ByVal strReplaceWithText As String, ByVal blnMatchCase As Boolean, ByVal blnMatchWholeWord As Boolean)
        ' Errors are not handled here, so if any step fails, the error is raised to the caller.
        On Error GoTo 0
        '-- Find Object --
        Dim objFind As Object = Me.m_objDoc.Content.Find
        objFind.ClearFormatting()
        objFind.Text = strTextToFind
        '-- Find Replacement Object --
        Dim objReplace As Object = objFind.Replacement
        objReplace.ClearFormatting()
        objReplace.Text = strReplaceWithText
        '-- Cleanup
        Erase objReplace
        '-- Do Replace --
        objFind.Execute(Replace:=2, MatchCase:=blnMatchCase, MatchWholeWord:=blnMatchWholeWord)
        '-- Cleanup
        Erase objFind
    End Sub
End Class
