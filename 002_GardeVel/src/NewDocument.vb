' Creates a blank Word document through COM automation, applies page size, portrait orientation,
' margins and header/footer distances, and saves it under a unique name. All instances share one
' hidden Word application held in a shared field. Only the first construction starts
' that application, and the shared instance counter records each successful construction. The
' parameterless constructor uses the default margin fields. The four-argument constructor uses
' each caller margin that passes its range check and the default for any that does not.
Imports Microsoft.VisualBasic.Compatibility
Partial Public Class NewDocument

#Region " Declarations "

    ' Declaration of the Variables..
    Private Shared m_objWord As Object                      ' Instance of Word 
    Private m_objDoc As Object                              ' Instance of Document 

    Private m_strName As String                             ' Name of the Document
    Private m_isOpen As Boolean                             ' Is the Document Open 

    Private oRange As Object
    Private oPara As Object
    ''' <summary>
    ''' Increased only after a document has been saved. If a constructor throws before that point,
    ''' the count is not increased.
    ''' </summary>
    Private Shared InstanceCount As Integer
#End Region
#Region " Constructors Declaration "

    ''' <summary>
    ''' Margin and distance values are in inches. Word's InchesToPoints turns them into points, so 1
    ''' inch becomes 72 points and 0.5 becomes 36 points.
    ''' </summary>
    Private m_sngTopMargin As Single = 1                    ' Top Margin to be set
    Private m_sngBottomMargin As Single = 1                 ' Bottom Margin to be set
    Private m_sngLeftMargin As Single = 1                   ' Left Margin to be set
    Private m_sngRightMargin As Single = 1                  ' RightMargin to be set
    Private m_intPageSize As Integer = 2                    ' Page Size...
    Private m_blnLandscape As Boolean = False               ' LandScape/Portrait...
    Private m_sngHeaderDistance As Single = 0.5
    Private m_sngFooterDistance As Single = 0.5

    ' Constructor with default Setting
    Public Sub New()
        ' The target path joins m_strPath, a unique name and the ".doc" extension.
        m_strName = (m_strPath & UniqueFileName() & ".doc")

        Try
            If m_objWord Is Nothing Then
                m_objWord = CreateObject("Word.Application", "")
                m_objWord.visible = False
            End If
            m_objDoc = m_objWord.Documents.Add

            ' An existing file at the target path is removed, so SaveAs writes a fresh document
            ' there.
            If System.IO.File.Exists(m_strName) = True Then
                System.IO.File.Delete(m_strName)
            End If

            m_objDoc.PageSetup.PaperSize = m_intPageSize                            ' Set Page Size
            ' Zero gives portrait orientation; m_blnLandscape is not read here.
            m_objDoc.PageSetup.Orientation = 0                                      ' Set Orientation...
            m_objDoc.PageSetup.TopMargin = m_objWord.InchesToPoints(m_sngTopMargin) ' Set Top Margin
            m_objDoc.PageSetup.BottomMargin = m_objWord.InchesToPoints(m_sngBottomMargin)
            m_objDoc.PageSetup.LeftMargin = m_objWord.InchesToPoints(m_sngLeftMargin)
            m_objDoc.PageSetup.RightMargin = m_objWord.InchesToPoints(m_sngRightMargin)
            m_objDoc.PageSetup.HeaderDistance = m_objWord.InchesToPoints(m_sngHeaderDistance)
            m_objDoc.PageSetup.FooterDistance = m_objWord.InchesToPoints(m_sngFooterDistance)

            m_objDoc.SaveAs(m_strName)                     ' Save the Document
            ' The document is marked open only after SaveAs has succeeded.
            m_isOpen = True                               ' Assign the Open Status
            InstanceCount = InstanceCount + 1
        Catch exp As Exception
            ' Any failure is rethrown with the full text of the original exception as the message,
            ' and that exception is kept as the inner exception.
            CloseFailedDocument()
            Throw New Exception(exp.ToString, exp)
        End Try
    End Sub

    ' Constructor with Variable Settings
    Public Sub New(ByVal sngTopMargin As Single, _
            ByVal sngLeftMargin As Single, _
             ByVal sngRightMargin As Single, _
             ByVal sngBottomMargin As Single)

        m_strName = (m_strPath & UniqueFileName() & ".doc")

        Try
            If m_objWord Is Nothing Then
                m_objWord = CreateObject("Word.Application", "")
                m_objWord.visible = False
            End If
            m_objDoc = m_objWord.Documents.Add
            m_objDoc.PageSetup.PaperSize = m_intPageSize                        ' Set Page Size
            m_objDoc.PageSetup.Orientation = 0                                  ' Set Orientation...
            m_objDoc.PageSetup.HeaderDistance = m_objWord.InchesToPoints(m_sngHeaderDistance)
            m_objDoc.PageSetup.FooterDistance = m_objWord.InchesToPoints(m_sngFooterDistance)

            ' Left and right margins are accepted from 0.25 to 22 inches. A value outside that
            ' range keeps the 1-inch default; for example, 0.1 gives a left margin of 72 points.
            ' An accepted value is also stored in its field.
            If sngLeftMargin >= 0.25 And sngLeftMargin <= 22 Then
                m_objDoc.PageSetup.LeftMargin = m_objWord.InchesToPoints(sngLeftMargin)
                m_sngLeftMargin = sngLeftMargin
            Else
                m_objDoc.PageSetup.LeftMargin = m_objWord.InchesToPoints(m_sngLeftMargin)
            End If

            ' Top and bottom margins allow a lower minimum of 0.17 inches, with the same 22-inch
            ' maximum and the same fallback.
            If sngTopMargin >= 0.17 And sngTopMargin <= 22 Then
                m_objDoc.PageSetup.TopMargin = m_objWord.InchesToPoints(sngTopMargin)
                m_sngTopMargin = sngTopMargin
            Else
                m_objDoc.PageSetup.TopMargin = m_objWord.InchesToPoints(m_sngTopMargin) ' Set Top Margin
            End If

            If sngRightMargin >= 0.25 And sngRightMargin <= 22 Then
                m_objDoc.PageSetup.RightMargin = m_objWord.InchesToPoints(sngRightMargin)
                m_sngRightMargin = sngRightMargin
            Else
                m_objDoc.PageSetup.RightMargin = m_objWord.InchesToPoints(m_sngRightMargin)
            End If

            If sngBottomMargin >= 0.17 And sngBottomMargin <= 22 Then
                m_objDoc.PageSetup.BottomMargin = m_objWord.InchesToPoints(sngBottomMargin)
                m_sngBottomMargin = sngBottomMargin
            Else
                m_objDoc.PageSetup.BottomMargin = m_objWord.InchesToPoints(m_sngBottomMargin)
            End If

            ' The existing file is deleted only after all page settings have been applied, just
            ' before saving.
            If System.IO.File.Exists(m_strName) = True Then
                System.IO.File.Delete(m_strName)
            End If

            m_objDoc.SaveAs(m_strName)                     ' Save the Document
            m_isOpen = True                               ' Assign the Open Status
            ' The counter is increased last, so only fully saved documents are counted.
            InstanceCount = InstanceCount + 1
        Catch exp As Exception
            CloseFailedDocument()
            Throw New Exception(exp.ToString, exp)
        End Try
    End Sub
#End Region

End Class
