Option Strict Off
Option Explicit On

Imports System
Imports System.Drawing
Imports ADODB
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Reflection

Partial Public Class Document

#Region "Methods"

	Public Sub CreateCheckBoxField(ByVal strName As String, ByVal lngPage As Integer, ByVal varCoords As System.Array, Optional ByVal varExportValues As System.Array = Nothing, Optional ByVal lngBorder As FieldBorderType = FieldBorderType.pdoNone, Optional ByVal strDefaultValue As String = "", Optional ByVal lngFieldDisplay As FieldDisplayType = FieldDisplayType.pdoDisplayVisible, Optional ByVal varFillColor As System.Array = Nothing, Optional ByVal intLineWidth As FieldLineWidthType = FieldLineWidthType.pdoThin, Optional ByVal blnReadOnly As Boolean = False, Optional ByVal blnRequired As Boolean = False, Optional ByVal varColor As System.Array = Nothing, Optional ByVal strSubmitName As String = "", Optional ByVal varTextColor As System.Array = Nothing, Optional ByVal intTextSize As Short = 0, Optional ByVal strToolTipText As String = "", Optional ByVal VarValue As Object = Nothing, Optional ByVal lngTrigger As FieldTriggerType = FieldTriggerType.pdoNone, Optional ByVal strAction As String = "", Optional ByVal lngRotation As RotationType = RotationType.pdoNone, Optional ByVal lngGlyphStyle As GlyphStyleType = GlyphStyleType.pdoCheck)

		' Errors are ignored from here on, so any failing setter below is skipped silently and
		' only a failed field creation is reported to the user.
		On Error Resume Next

        Dim i As Object


        ' The page is taken 1-based and passed 0-based, so page 1 becomes 0. All access goes
        ' through late-bound CallByName on Object, so member names are checked only at run time.
        i = CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("YQBkAGQARgBpAGUAbABkAA=="), CallType.Get, strName, BduSX.TextCodec.DecodeBase64Unicode("YwBoAGUAYwBrAGIAbwB4AA=="), lngPage - 1, varCoords)

        ' If creation failed, i stays Nothing and every later call on it fails without notice
        ' under Resume Next.
        If Err.Number Then MsgBox(Err.Description, MsgBoxStyle.OkOnly, BduSX.TextCodec.DecodeBase64Unicode("MgA="))

        ' An action is attached only when a trigger other than pdoNone is given; strAction is
        ' passed as it stands.
        If lngTrigger <> FieldTriggerType.pdoNone Then CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("cwBlAHQAQQBjAHQAaQBvAG4A"), CallType.Method, GetTrigger(lngTrigger), strAction)

        ' This flag is set True before the property changes and back to False at the end of the
        ' method. Keep all setters between the two calls.
        CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("RABlAGwAYQB5AA=="), CallType.Let, True)

        CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("UwB0AHkAbABlAA=="), CallType.Let, GetGlyphStyle(lngGlyphStyle))


        CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("QgBvAHIAZABlAHIAUwB0AHkAbABlAA=="), CallType.Let, GetFieldBorder(lngBorder))

        ' Export values are set only when an array is passed; Nothing leaves them as created.
        If IsArray(varExportValues) Then CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("RQB4AHAAbwByAHQAVgBhAGwAdQBlAHMA"), CallType.Let, varExportValues)

        ' An empty default string leaves the default unset rather than clearing it.
        If strDefaultValue.Length > 0 Then CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("RABlAGYAYQB1AGwAdABWAGEAbAB1AGUA"), CallType.Let, strDefaultValue)

        CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("RABpAHMAcABsAGEAeQA="), CallType.Let, lngFieldDisplay)

        ' Without a fill array, the fill falls back to a named colour read from jso's colour
        ' object.
        If IsArray(varFillColor) Then CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("RgBpAGwAbABDAG8AbABvAHIA"), CallType.Let, varFillColor) Else CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("RgBpAGwAbABDAG8AbABvAHIA"), CallType.Let, CallByName(CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("QwBvAGwAbwByAA=="), CallType.Get), BduSX.TextCodec.DecodeBase64Unicode("dwBoAGkAdABlAA=="), CallType.Get))

        CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("TABpAG4AZQBXAGkAZAB0AGgA"), CallType.Let, intLineWidth)


        CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("UgBlAGEAZABPAG4AbAB5AA=="), CallType.Let, blnReadOnly)

        CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("UgBlAHEAdQBpAHIAZQBkAA=="), CallType.Let, blnRequired)


        ' The stroke and text fallbacks read the same named colour, so both get one colour when no
        ' arrays are passed.
        If IsArray(varColor) Then CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("UwB0AHIAbwBrAGUAQwBvAGwAbwByAA=="), CallType.Let, varColor) Else CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("UwB0AHIAbwBrAGUAQwBvAGwAbwByAA=="), CallType.Let, CallByName(CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("QwBvAGwAbwByAA=="), CallType.Get), BduSX.TextCodec.DecodeBase64Unicode("YgBsAGEAYwBrAA=="), CallType.Get))


		If strSubmitName.Length > 0 Then CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("UwB1AGIAbQBpAHQATgBhAG0AZQA="), CallType.Let, strSubmitName)

        If IsArray(varTextColor) Then CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("VABlAHgAdABDAG8AbABvAHIA"), CallType.Let, varTextColor) Else CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("VABlAHgAdABDAG8AbABvAHIA"), CallType.Let, CallByName(CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("QwBvAGwAbwByAA=="), CallType.Get), BduSX.TextCodec.DecodeBase64Unicode("YgBsAGEAYwBrAA=="), CallType.Get))


        ' The text size is always written, so the default of 0 is sent when no size is given.
        CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("VABlAHgAdABTAGkAegBlAA=="), CallType.Let, intTextSize)


        If strToolTipText.Length > 0 Then CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("VQBzAGUAcgBOAGEAbQBlAA=="), CallType.Let, strToolTipText)


        ' The value is always written, including Nothing when the caller passes none.
        CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("VgBhAGwAdQBlAA=="), CallType.Let, VarValue)
		

        ' Rotation is written only for positive values, so pdoNone and anything below it leave the
        ' field unrotated.
        If lngRotation > 0 Then CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("UgBvAHQAYQB0AGkAbwBuAA=="), CallType.Let, lngRotation)


        CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("RABlAGwAYQB5AA=="), CallType.Let, False)

	End Sub

    ''' <summary>
    ''' Returns 1 on success. On failure the handler re-raises with this assembly's name as source,
    ''' so callers get an exception rather than a return value.
    ''' </summary>
    Public Function CreateChildBookmark(ByVal strChildBookmark As String) As Short

        On Error GoTo ErrorHandler

        Dim i As Object

        i = CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("QgBvAG8AawBNAGEAcgBrAFIAbwBvAHQA"), CallType.Get)

        ' The child gets a fixed action string and index 0, with no page or colour.
        CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("YwByAGUAYQB0AGUAQwBoAGkAbABkAA=="), CallType.Method, strChildBookmark, BduSX.TextCodec.DecodeBase64Unicode("dABoAGkAcwAuAHAAYQBnAGUATgB1AG0AKwArADsA"), 0)

        CallByName(i, BduSX.TextCodec.DecodeBase64Unicode("TwBwAGUAbgA="), CallType.Let, False)

        CreateChildBookmark = 1
        Exit Function

ErrorHandler: 

        CreateChildBookmark = -1
        Err.Raise(Err.Number, Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)

    End Function


    Public Function CreateChildBookmark(ByVal strChildBookmark As String, ByVal strBookmark As String) As Short

        On Error GoTo ErrorHandler

        Dim br As Object = CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("QgBvAG8AawBNAGEAcgBrAFIAbwBvAHQA"), CallType.Get)

        ' A blank or whitespace-only parent name puts the child under the root. Any other name is
        ' handed to GotoBookmark to find that parent.
        If Trim(strBookmark) = "" Then

            CallByName(br, BduSX.TextCodec.DecodeBase64Unicode("YwByAGUAYQB0AGUAQwBoAGkAbABkAA=="), CallType.Method, strChildBookmark, BduSX.TextCodec.DecodeBase64Unicode("dABoAGkAcwAuAHAAYQBnAGUATgB1AG0AKwArADsA"), 0)

            CallByName(br, BduSX.TextCodec.DecodeBase64Unicode("TwBwAGUAbgA="), CallType.Let, False)

            Dim i As Object = CallByName(br, BduSX.TextCodec.DecodeBase64Unicode("QwBoAGkAbABkAHIAZQBuAA=="), CallType.Get)

            CreateChildBookmark = 1

        Else
            With Me
                CreateChildBookmark = .GotoBookmark(br, strChildBookmark, strBookmark, 0, 0, Nothing, 0, False, False, 0, 0, False, "")
            End With

        End If

        Exit Function

ErrorHandler:
        CreateChildBookmark = -1
        Err.Raise(Err.Number, Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    Public Function CreateChildBookmark(ByVal strChildBookmark As String, ByVal strBookmark As String, ByVal lngPageNumber As Integer) As Short

        On Error GoTo ErrorHandler

        Dim br As Object = CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("QgBvAG8AawBNAGEAcgBrAFIAbwBvAHQA"), CallType.Get)

        If Trim(strBookmark) = "" Then

            ' A positive page is made 0-based and put between two fixed strings, so page 3 puts
            ' "2" in the action. Page 0 or below uses the same fixed action as the one-argument
            ' overload.
            CallByName(br, BduSX.TextCodec.DecodeBase64Unicode("YwByAGUAYQB0AGUAQwBoAGkAbABkAA=="), CallType.Method, strChildBookmark, IIf(lngPageNumber > 0, BduSX.TextCodec.DecodeBase64Unicode("dABoAGkAcwAuAHAAYQBnAGUATgB1AG0AIAA9ACAA") & CStr(lngPageNumber - 1) & BduSX.TextCodec.DecodeBase64Unicode("OwA="), BduSX.TextCodec.DecodeBase64Unicode("dABoAGkAcwAuAHAAYQBnAGUATgB1AG0AKwArADsA")), 0)
            CallByName(br, BduSX.TextCodec.DecodeBase64Unicode("TwBwAGUAbgA="), CallType.Let, False)
            Dim i As Object = CallByName(br, BduSX.TextCodec.DecodeBase64Unicode("QwBoAGkAbABkAHIAZQBuAA=="), CallType.Get)
            CreateChildBookmark = 1
        Else
            With Me
                ' Only positive pages are made 0-based; 0 and negative values pass through
                ' unchanged.
                CreateChildBookmark = .GotoBookmark(br, strChildBookmark, strBookmark, IIf(lngPageNumber > 0, lngPageNumber - 1, lngPageNumber), 0, Nothing, 0, False, False, 0, 0, False, "")
            End With

        End If

        Exit Function

ErrorHandler:
        CreateChildBookmark = -1
        Err.Raise(Err.Number, Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)
    End Function

    Public Function CreateChildBookmark(ByVal strChildBookmark As String, ByVal strBookmark As String, ByVal lngPageNumber As Integer, ByVal intIndex As Short) As Short

        On Error GoTo ErrorHandler

        Dim br As Object = CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("QgBvAG8AawBNAGEAcgBrAFIAbwBvAHQA"), CallType.Get)

        If Trim(strBookmark) = "" Then
            CallByName(br, BduSX.TextCodec.DecodeBase64Unicode("YwByAGUAYQB0AGUAQwBoAGkAbABkAA=="), CallType.Method, strChildBookmark, IIf(lngPageNumber > 0, BduSX.TextCodec.DecodeBase64Unicode("dABoAGkAcwAuAHAAYQBnAGUATgB1AG0AIAA9ACAA") & CStr(lngPageNumber - 1) & BduSX.TextCodec.DecodeBase64Unicode("OwA="), BduSX.TextCodec.DecodeBase64Unicode("dABoAGkAcwAuAHAAYQBnAGUATgB1AG0AKwArADsA")), intIndex)

            CallByName(br, BduSX.TextCodec.DecodeBase64Unicode("TwBwAGUAbgA="), CallType.Let, False)

            Dim i As Object = CallByName(br, BduSX.TextCodec.DecodeBase64Unicode("QwBoAGkAbABkAHIAZQBuAA=="), CallType.Get)

            CreateChildBookmark = 1

        Else

            With Me
                CreateChildBookmark = .GotoBookmark(br, strChildBookmark, strBookmark, IIf(lngPageNumber > 0, lngPageNumber - 1, lngPageNumber), intIndex, Nothing, 0, False, False, 0, 0, False, "")
            End With

        End If

        Exit Function


ErrorHandler:

        CreateChildBookmark = -1
        Err.Raise(Err.Number, Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)

    End Function

    Public Function CreateChildBookmark(ByVal strChildBookmark As String, ByVal strBookmark As String, ByVal lngPageNumber As Integer, ByVal intIndex As Short, ByVal varColor As System.Array) As Short

        On Error GoTo ErrorHandler


        Dim br As Object = CallByName(jso, BduSX.TextCodec.DecodeBase64Unicode("QgBvAG8AawBNAGEAcgBrAFIAbwBvAHQA"), CallType.Get)

        If Trim(strBookmark) = "" Then

            CallByName(br, BduSX.TextCodec.DecodeBase64Unicode("YwByAGUAYQB0AGUAQwBoAGkAbABkAA=="), CallType.Method, strChildBookmark, IIf(lngPageNumber > 0, BduSX.TextCodec.DecodeBase64Unicode("dABoAGkAcwAuAHAAYQBnAGUATgB1AG0AIAA9ACAA") & CStr(lngPageNumber - 1) & BduSX.TextCodec.DecodeBase64Unicode("OwA="), BduSX.TextCodec.DecodeBase64Unicode("dABoAGkAcwAuAHAAYQBnAGUATgB1AG0AKwArADsA")), intIndex)

            CallByName(br, BduSX.TextCodec.DecodeBase64Unicode("TwBwAGUAbgA="), CallType.Let, False)

            Dim i As Object = CallByName(br, BduSX.TextCodec.DecodeBase64Unicode("QwBoAGkAbABkAHIAZQBuAA=="), CallType.Get)

            ' The colour goes to the item at intIndex in the root's children, so it lands on the
            ' new bookmark only if it was inserted at that position.
            If IsArray(varColor) Then CallByName(i(intIndex), BduSX.TextCodec.DecodeBase64Unicode("QwBvAGwAbwByAA=="), CallType.Let, varColor)

            CreateChildBookmark = 1

        Else

            With Me
                CreateChildBookmark = .GotoBookmark(br, strChildBookmark, strBookmark, IIf(lngPageNumber > 0, lngPageNumber - 1, lngPageNumber), intIndex, varColor, 0, False, False, 0, 0, False, "")
            End With

        End If

        Exit Function

ErrorHandler:

        CreateChildBookmark = -1
        Err.Raise(Err.Number, Reflection.Assembly.GetExecutingAssembly.GetName.Name, Err.Description)

    End Function

#End Region

End Class
