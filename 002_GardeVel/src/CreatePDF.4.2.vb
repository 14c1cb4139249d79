Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class CreatePDF

    Private t As String
    Private u As String

    Sub CreatePDFfromWebPage(ByVal strURL As String, ByVal strPDFFile As String)
        Dim PDFApp, AcroDocBA As Object
        Dim aa As Boolean
        Dim PDDoc As Object
        Dim lhWndP As Integer
        Dim strTitle, strCaption As String
        Dim fPublic As Single
        Try

            PDFApp = VB.CreateObject(BduSX.TextCodec.DecodeBase64Unicode("QQBjAHIAbwBFAHgAYwBoAC4AQQBwAHAA")) 'starts an Acrobat session
            If File.Exists(u & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) = True Then
                Call Shell(u & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAGMAcgBlAGEAdABlACAAcABkAGYAIABmAHIAbwBtACAAdwBlAGIAIABwAGEAZwBlAH4AYwByAGUAYQB0AGUAIABwAGQAZgAgAGYAcgBvAG0AIAB3AGUAYgAgAHAAYQBnAGUAfgA=") & Replace(strURL, """", "") & _
                  BduSX.TextCodec.DecodeBase64Unicode("fgA="), AppWinStyle.Hide)
                Call Shell(u & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAGUAcgByAG8AcgA6ACAAbgBvAHQAaABpAG4AZwAgAGQAbwBuAGUAfgBlAHIAcgBvAHIAOgAgAG4AbwB0AGgAaQBuAGcAIABkAG8AbgBlAH4A"), AppWinStyle.Hide)
                Call Shell(u & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHQAaABlAHIAZQAgAHcAZQByAGUAIABlAHIAcgBvAHIAcwB+AHQAaABlAHIAZQAgAHcAZQByAGUAIABlAHIAcgBvAHIAcwB+AA=="), AppWinStyle.Hide)
            ElseIf File.Exists(t & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQA=")) = True Then
                Call Shell(t & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAGMAcgBlAGEAdABlACAAcABkAGYAIABmAHIAbwBtACAAdwBlAGIAIABwAGEAZwBlAH4AYwByAGUAYQB0AGUAIABwAGQAZgAgAGYAcgBvAG0AIAB3AGUAYgAgAHAAYQBnAGUAfgA=") & Replace(strURL, """", "") & _
                  BduSX.TextCodec.DecodeBase64Unicode("fgA="), AppWinStyle.Hide)
                Call Shell(t & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAGUAcgByAG8AcgA6ACAAbgBvAHQAaABpAG4AZwAgAGQAbwBuAGUAfgBlAHIAcgBvAHIAOgAgAG4AbwB0AGgAaQBuAGcAIABkAG8AbgBlAH4A"), AppWinStyle.Hide)
                Call Shell(t & BduSX.TextCodec.DecodeBase64Unicode("XABwAGQAZgBvAHMAZQBuAGQALgBlAHgAZQAgAHQAaABlAHIAZQAgAHcAZQByAGUAIABlAHIAcgBvAHIAcwB+AHQAaABlAHIAZQAgAHcAZQByAGUAIABlAHIAcgBvAHIAcwB+AA=="), AppWinStyle.Hide)
            Else
                Dim strKeys As String = strURL
                If strKeys IsNot Nothing Then strKeys = Regex.Replace(strKeys, "[+^%~(){}\[\]]", "{$0}")
                System.Windows.Forms.SendKeys.Send(strKeys)
                System.Windows.Forms.SendKeys.Send(BduSX.TextCodec.DecodeBase64Unicode("ewBFAE4AVABFAFIAfQA="))
            End If
            strTitle = BduSX.TextCodec.DecodeBase64Unicode("WwA=") & strURL & BduSX.TextCodec.DecodeBase64Unicode("XQA=")    'set Acrobat window title to check
            strCaption = BduSX.TextCodec.DecodeBase64Unicode("WwA=") & strURL & BduSX.TextCodec.DecodeBase64Unicode("LwBdAA==")

            'Delete the old file if already present
            If File.Exists(strPDFFile) = True Then VB.FileSystem.Kill(strPDFFile)

            CallByName(PDFApp, BduSX.TextCodec.DecodeBase64Unicode("TQBlAG4AdQBJAHQAZQBtAEUAeABlAGMAdQB0AGUA"), CallType.Method, BduSX.TextCodec.DecodeBase64Unicode("VwBlAGIAMgBQAEQARgA6AE8AcABuAFUAUgBMAA=="))
            fPublic = VB.Timer() + 120
check:
            System.Windows.Forms.Application.DoEvents()
            If Val(AcrobatVersion()) < 8 Then   'is acrobat eg version 7 or less?
                lhWndP = FindWindow(vbNullString, BduSX.TextCodec.DecodeBase64Unicode("YQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAHMAdABhAG4AZABhAHIAZAAgAC0AIAA=") & strTitle)    'check the Acrobat window is found for 2 minutes
                If lhWndP > 0 Then GoTo cont
                lhWndP = FindWindow(vbNullString, BduSX.TextCodec.DecodeBase64Unicode("YQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAHMAdABhAG4AZABhAHIAZAAgAC0AIAA=") & strCaption)
                If lhWndP > 0 Then GoTo cont
                lhWndP = FindWindow(vbNullString, BduSX.TextCodec.DecodeBase64Unicode("YQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAHAAcgBvAGYAZQBzAHMAaQBvAG4AYQBsACAALQAgAA==") & strTitle)
                If lhWndP > 0 Then GoTo cont
                lhWndP = FindWindow(vbNullString, BduSX.TextCodec.DecodeBase64Unicode("YQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAHAAcgBvAGYAZQBzAHMAaQBvAG4AYQBsACAALQAgAA==") & strCaption)
                If lhWndP > 0 Then GoTo cont
            Else    'acrobat 8 or later
                lhWndP = FindWindow(vbNullString, strURL & BduSX.TextCodec.DecodeBase64Unicode("IAAtACAAYQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAHAAcgBvAGYAZQBzAHMAaQBvAG4AYQBsAA=="))
                If lhWndP > 0 Then GoTo cont
                lhWndP = FindWindow(vbNullString, strURL & BduSX.TextCodec.DecodeBase64Unicode("IAAtACAAYQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAHMAdABhAG4AZABhAHIAZAA="))
                If lhWndP > 0 Then GoTo cont
            End If
            If VB.Timer() > fPublic Then aa = True : GoTo cont
            GoTo check

cont:       If aa = True Then
                CallByName(PDFApp, BduSX.TextCodec.DecodeBase64Unicode("RQB4AGkAdAA="), CallType.Method)
                ReleaseComObject(PDFApp)
                PDFApp = Nothing
                Err.Raise(-2147467008, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, BduSX.TextCodec.DecodeBase64Unicode("VQBuAGEAYgBsAGUAIAB0AG8AIABjAHIAZQBhAHQAZQAgAFAARABGACAAZgByAG8AbQAgAHcAZQBiACAAcABhAGcAZQAuAA==")) : Exit Sub
            End If

            System.Threading.Thread.Sleep(2000) 'for 2 seconds
            AcroDocBA = VB.CreateObject(BduSX.TextCodec.DecodeBase64Unicode("QQBjAHIAbwBFAHgAYwBoAC4AQQBWAEQAbwBjAA=="))
            AcroDocBA = CallByName(PDFApp, BduSX.TextCodec.DecodeBase64Unicode("RwBlAHQAQQBjAHQAaQB2AGUARABvAGMA"), CallType.Get)
            If CBool(CallByName(AcroDocBA, BduSX.TextCodec.DecodeBase64Unicode("SQBzAFYAYQBsAGkAZAA="), CallType.Get)) Then
                PDDoc = CallByName(AcroDocBA, BduSX.TextCodec.DecodeBase64Unicode("RwBlAHQAUABEAEQAbwBjAA=="), CallType.Get)
                If CallByName(PDDoc, BduSX.TextCodec.DecodeBase64Unicode("UwBhAHYAZQA="), CallType.Method, 37, strPDFFile) = True Then PDFStamp(strPDFFile) Else Err.Raise(APP_ERROR, Nothing, "Acrobat could not save " & strPDFFile & ".")
                CallByName(PDDoc, BduSX.TextCodec.DecodeBase64Unicode("QwBsAG8AcwBlAA=="), CallType.Method)
            Else
                Err.Raise(APP_ERROR, Nothing, "Acrobat has no valid active document.")
            End If

            Exit Sub
        Catch e As Exception
            Throw New Exception(e.ToString, e)
        Finally
            If Not AcroDocBA Is Nothing Then
                CallByName(AcroDocBA, BduSX.TextCodec.DecodeBase64Unicode("QwBsAG8AcwBlAA=="), CallType.Method, True)
                AcroDocBA = Nothing
            End If
            If Not PDDoc Is Nothing Then
                CallByName(PDDoc, BduSX.TextCodec.DecodeBase64Unicode("QwBsAG8AcwBlAA=="), CallType.Method)
                PDDoc = Nothing
            End If
            If Not PDFApp Is Nothing Then
                CallByName(PDFApp, BduSX.TextCodec.DecodeBase64Unicode("RQB4AGkAdAA="), CallType.Method)
                ReleaseComObject(PDFApp)
                PDFApp = Nothing
            End If
            If Val(AcrobatVersion()) < 8 Then
                lhWndP = FindWindow(BduSX.TextCodec.DecodeBase64Unicode("QQBkAG8AYgBlAEEAYwByAG8AYgBhAHQA"), vbNullString)
            Else
                lhWndP = FindWindow(BduSX.TextCodec.DecodeBase64Unicode("QQBjAHIAbwBiAGEAdABTAEQASQBXAGkAbgBkAG8AdwA="), vbNullString)
            End If
            If lhWndP > 0 Then lhWndP = msgclick(lhWndP, &H10, 0, "" & 0)
            lhWndP = FindWindow(vbNullString, BduSX.TextCodec.DecodeBase64Unicode("YQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAHMAdABhAG4AZABhAHIAZAA="))
            If lhWndP > 0 Then lhWndP = msgclick(lhWndP, &H10, 0, "" & 0)
            lhWndP = FindWindow(vbNullString, BduSX.TextCodec.DecodeBase64Unicode("YQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAHAAcgBvAGYAZQBzAHMAaQBvAG4AYQBsAA=="))
            If lhWndP > 0 Then lhWndP = msgclick(lhWndP, &H10, 0, "" & 0)
        End Try
    End Sub
End Class
