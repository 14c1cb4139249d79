Imports GardeVel.ModuleCreatePDF
Imports GardeVel.CreatePDFReg
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Drawing.Printing
Imports System.Security.AccessControl
Imports CrystalDecisions.Crystalreports.Engine
Imports CrystalDecisions.Shared
Imports Protection

Partial Public NotInheritable Class CreatePDF

    ''' <summary>
    ''' Compares one row from data1 with one from data2. sortKeys is a flat list of pairs: a column
    ''' index, then its direction. The first column whose values differ decides, giving -1, 0 or 1.
    ''' With keys (2, d, 5, d), column 5 is read only when column 2 is equal.
    ''' </summary>
    Private Function CompareRows(ByRef row1 As Short, ByRef data1 As Object, ByRef row2 As Short, _
                                 ByRef data2 As Object, ByRef sortKeys As Object) As Short
        Dim keyIndex As Short
        Dim result As Short
        Dim lastIndex As Short
        Dim firstIndex As Short

        result = 0
        firstIndex = LBound(sortKeys)
        lastIndex = UBound(sortKeys)
        ' Step 2 skips the direction entries, so every column entry must be followed by its
        ' direction.
        For keyIndex = firstIndex To lastIndex Step 2
            If data1(row1, sortKeys(keyIndex)) < data2(row2, sortKeys(keyIndex)) Then
                result = -1
                Exit For
            ElseIf data1(row1, sortKeys(keyIndex)) > data2(row2, sortKeys(keyIndex)) Then
                result = 1
                Exit For
            End If
        Next

        ' Exit For leaves keyIndex on the deciding key, so keyIndex + 1 is that key's direction.
        ' When all keys are equal, the direction is never read.
        If Not result = 0 Then
            ' Matching this direction value flips the sign for the deciding key only.
            If CStr(sortKeys(keyIndex + 1)) = StringDecoder.Decode("ZABlAGMA") Then
                result = -result
            End If
        End If

        CompareRows = result

    End Function

    ''' <summary>
    ''' Returns 0 when every pair passes, 1 when reading the array fails, 2 for a column outside
    ''' lowColumn to highColumn, and 3 for a missing or unrecognised direction.
    ''' </summary>
    Private Function ValidateSortKeys(ByRef lowColumn As Short, ByRef highColumn As Short, _
                                      ByRef sortKeys As Object) As Short

        ' Failing reads set Err instead of throwing, and the checks below turn that into a return
        ' code.
        On Error Resume Next

        Dim keyIndex As Short
        Dim column As Short
        Dim direction As String

        For keyIndex = LBound(sortKeys) To UBound(sortKeys) Step 2
            column = 1
            If Err.Number Then ValidateSortKeys = 1 : Err.Clear() : Exit Function

            If (column > highColumn) Or (column < lowColumn) Then ValidateSortKeys = 2 : Err.Clear() : Exit Function

            direction = CStr(sortKeys(keyIndex + 1))
            ' And binds tighter than Or, so this reads as: an error, or neither accepted direction
            ' value.
            If Not Err.Number = 0 Or Not direction = StringDecoder.Decode("YQBzAGMA") And _
              Not direction = StringDecoder.Decode("ZABlAGMA") Then ValidateSortKeys = 3 : Err.Clear() : Exit Function
        Next

        ValidateSortKeys = 0

    End Function

    ''' <summary>
    ''' Tries two window classes, then two window titles, and stops at the first match. Only that
    ''' one window is closed on each call.
    ''' </summary>
    Public Function CloseAcrobat() As Boolean
        ' Close all instances of Acrobat viewer, reader, etc..
        ' Useful when file is accessed but system can't find the other calling process

        On Error Resume Next
        Dim hWnd, result As Integer
        hWnd = FindWindow(StringDecoder.Decode("QQBkAG8AYgBlAEEAYwByAG8AYgBhAHQA"), Nothing)
        If hWnd = 0 Then
            hWnd = FindWindow(StringDecoder.Decode("QQBjAHIAbwBiAGEAdABTAEQASQBXAGkAbgBkAG8AdwA="), Nothing)
            If hWnd = 0 Then
                hWnd = FindWindow(Nothing, StringDecoder.Decode("YQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAHAAcgBvAGYAZQBzAHMAaQBvAG4AYQBsAA=="))
                If hWnd = 0 Then
                    hWnd = FindWindow(Nothing, StringDecoder.Decode("YQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAHMAdABhAG4AZABhAHIAZAA="))
                End If
            End If
        End If

        If hWnd = 0 Then
            CloseAcrobat = False 'no acrobat process running
            Exit Function
        End If

        ' Message 16 is WM_CLOSE and 2 is WM_DESTROY. A zero result from WM_DESTROY is reported as
        ' True.
        If Val(AcrobatVersion()) > 7 Then result = SendMessage(hWnd, 16, 0, 0)

        result = SendMessage(hWnd, 2, 0, 0&)
        If result = 0 Then
            CloseAcrobat = True
        Else
            CloseAcrobat = False
        End If
    End Function

    ''' <summary>
    ''' Same search as above, but blnClose replaces the version check for sending WM_CLOSE first.
    ''' </summary>
    Public Function CloseAcrobat(ByVal blnClose As Boolean) As Boolean
        ' Close all instances of Acrobat viewer, reader, etc..
        ' Useful when file is accessed but system can't find the other calling process
        On Error Resume Next
        Dim hWnd, result As Integer
        hWnd = FindWindow(StringDecoder.Decode("QQBkAG8AYgBlAEEAYwByAG8AYgBhAHQA"), Nothing)
        If hWnd = 0 Then
            hWnd = FindWindow(StringDecoder.Decode("QQBjAHIAbwBiAGEAdABTAEQASQBXAGkAbgBkAG8AdwA="), Nothing)
            If hWnd = 0 Then
                hWnd = FindWindow(Nothing, StringDecoder.Decode("YQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAHAAcgBvAGYAZQBzAHMAaQBvAG4AYQBsAA=="))
                If hWnd = 0 Then
                    hWnd = FindWindow(Nothing, StringDecoder.Decode("YQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAHMAdABhAG4AZABhAHIAZAA="))
                End If
            End If
        End If

        If hWnd = 0 Then
            CloseAcrobat = False 'no acrobat process running
            Exit Function
        End If

        If blnClose Then result = SendMessage(hWnd, 16, 0, 0)

        result = SendMessage(hWnd, 2, 0, 0)
        If result = 0 Then
            CloseAcrobat = True
            Exit Function
        Else
            CloseAcrobat = False
        End If
    End Function


    ''' <summary>
    ''' The result depends only on whether one of the four lookups finds a window.
    ''' </summary>
    Public Function IsAcrobatHidden() As Boolean
        ' Check if acrobat window is hidden
        Dim hWnd As Integer
        Dim blnHidden As Boolean
        On Error Resume Next

        hWnd = FindWindow(StringDecoder.Decode("QQBkAG8AYgBlAEEAYwByAG8AYgBhAHQA"), vbNullString)
        If hWnd = 0 Then
            hWnd = FindWindow(StringDecoder.Decode("QQBjAHIAbwBiAGEAdABTAEQASQBXAGkAbgBkAG8AdwA="), vbNullString)
            If hWnd = 0 Then
                hWnd = FindWindow(vbNullString, StringDecoder.Decode("YQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAHAAcgBvAGYAZQBzAHMAaQBvAG4AYQBsAA=="))
                If hWnd = 0 Then
                    hWnd = FindWindow(vbNullString, StringDecoder.Decode("YQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAHMAdABhAG4AZABhAHIAZAA="))
                End If
            End If
        End If

        If Not hWnd = 0 Then
            blnHidden = True
            Return blnHidden
        Else
            blnHidden = False
            Return blnHidden
        End If

    End Function


    ''' <summary>
    ''' Returns whatever ZoomTo returns, or False when any automation call fails.
    ''' </summary>
    Public Function SetPageZoom(ByVal strPDF As String, Optional ByVal lngType As ZoomType = ZoomType.pdoNoVary, _
      Optional ByVal sngScale As Single = 100) As Boolean
        ' strPDF = string containing path to open PDF
        ' lngType = one of the ZoomType constants: pdoFitBoth, pdoFitHeight, pdoFitActualSize,
        '                        pdoFitWidth, pdoNoVary
        ' sngScale = if lngType = pdoNoVary, then this is zoom in percent.
        '            default = 100.
        Dim appAcrobat As Object
        Dim appView As Object
        Dim avDoc As Object
        Dim strFile As String

        ' This check runs before On Error GoTo, so the raised error reaches the caller instead of
        ' badexit.
        If Not System.IO.File.Exists(strPDF) Then
            SetPageZoom = False
            Err.Raise(-2147467008, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name,
                             StringDecoder.Decode("RgBpAGwAZQAgAA==") & strPDF & StringDecoder.Decode("IABkAG8AZQBzACAAbgBvAHQAIABlAHgAaQBzAHQALgA="))
            Exit Function
        End If

        On Error GoTo badexit
        avDoc = CreateObject(StringDecoder.Decode("QQBjAHIAbwBFAHgAYwBoAC4AUABEAEQAbwBjAA=="))  ' PDDoc object
        appView = CreateObject(StringDecoder.Decode("QQBjAHIAbwBFAHgAYwBoAC4AQQBWAEQAbwBjAA=="))
        avDoc.Open(strPDF)  ' open the PDF file.

        ' Keeps only the text after the last separator. With no separator, InStrRev gives 0 and
        ' the whole path is kept.
        strFile = Mid(strPDF, InStrRev(strPDF, StringDecoder.Decode("XAA=")) + 1)

        ' create an AV doc object.
        appView = avDoc.OpenAVDoc(strFile)
        appAcrobat = appView.GetAVPageView()

        ' set the zoom.
        SetPageZoom = appAcrobat.ZoomTo(lngType, sngScale)

        ' Saving back to strPDF stores the new zoom in the file itself.
        avDoc.Save(0, strPDF)   ' changes are saved as a part of zoom operation.
        appView.Close(True)
        avDoc.Close()
        Exit Function
badexit:
        ' Closes only the objects that were created before the failure.
        If appView IsNot Nothing Then appView.Close(True)
        If avDoc IsNot Nothing Then avDoc.Close()
        SetPageZoom = False
        Exit Function
    End Function

End Class
