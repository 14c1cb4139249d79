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
        Dim objTextAnnot As Object = jso.GetAnnot(lngPage - 1, strName)


        Dim objTextAnnotProp As Object
        Dim ta As TextAnnotType

        objTextAnnotProp = objTextAnnot.getProps

        ' Err still holds any failure from GetAnnot as well as from getProps, so one check covers
        ' both calls.
        If Err.Number Then
            ' On failure the caller gets an empty TextAnnotType, never a partly filled one.
            GetTextAnnotProperties = ta
            Dim lngErrNumber As Integer = Err.Number
            Dim strErrDescription As String = Err.Description
            On Error GoTo 0
            Err.Raise(lngErrNumber, , strErrDescription)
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

End Class
