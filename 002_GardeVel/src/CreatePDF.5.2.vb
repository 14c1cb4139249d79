Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms

Partial Public NotInheritable Class CreatePDF

#Region "CreatePDF from File interfaces and implementation."

  ''' <summary>
  ''' Converts by having Acrobat open the source, waiting for its window, then saving the active
  ''' document to strPDFFile. The missing-file error is raised outside the Try, so no cleanup or
  ''' CloseAcrobat runs for it.
  ''' </summary>
  Public Sub CreatePDFFromFile(ByVal strSourceFile As String, ByVal strPDFFile As String)
    Dim acroApp As Object = Nothing, avDoc As Object = Nothing, pdfMaker As Object = Nothing, pdDoc As Object = Nothing
    If Not File.Exists(strSourceFile) Then
      Err.Raise(-2147467008, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, BduSX.TextCodec.DecodeBase64Unicode("RgBpAGwAZQAgAA==") & strSourceFile & BduSX.TextCodec.DecodeBase64Unicode("IABkAG8AZQBzACAAbgBvAHQAIABlAHgAaQBzAHQALgA="))
      Exit Sub
    End If
    Dim result As Integer
    Dim docTitle As String
    Dim sngTimeout As Single
    Try
      pdfMaker = CreateObject(BduSX.TextCodec.DecodeBase64Unicode("QQBkAG8AYgBlAFAARABGAE0AYQBrAGUAcgBYAC4AVwBvAHIAZAA="), "")
      ' Lowercased file name after the last separator, kept up to and including its last dot. For
      ' example, "Report.v2.doc" gives "report.v2." before the suffix is added. A name with no dot
      ' is kept whole.
      docTitle = LCase(Mid(strSourceFile, InStrRev(strSourceFile, BduSX.TextCodec.DecodeBase64Unicode("XAA=")) + 1))
      If InStr(docTitle, ".") = 0 Then docTitle &= "."
      ' Below major version 8 the title is wrapped differently, and the window caption puts the
      ' product name before the title, not after it.
      If Val(AcrobatVersion()) < 8 Then
        docTitle = BduSX.TextCodec.DecodeBase64Unicode("WwA=") & Left(docTitle, InStrRev(docTitle, BduSX.TextCodec.DecodeBase64Unicode("LgA="))) & BduSX.TextCodec.DecodeBase64Unicode("cABkAGYAXQA=")
      Else
        docTitle = Left(docTitle, InStrRev(docTitle, BduSX.TextCodec.DecodeBase64Unicode("LgA="))) & BduSX.TextCodec.DecodeBase64Unicode("cABkAGYA")
      End If
      ' The old output is removed first so an earlier file at this path cannot pass for the new
      ' result.
      If File.Exists(strPDFFile) Then
        Kill(strPDFFile)
      End If
      result = CInt(CallByName(pdfMaker, BduSX.TextCodec.DecodeBase64Unicode("TABhAHUAbgBjAGgARABvAGMAdQBtAGUAbgB0AA=="), CallType.Method, strSourceFile, 0))
      pdfMaker = Nothing
      sngTimeout = DateAndTime.Timer + 120
      Do
        ' Keeps the host's message queue pumped during the poll. The loop exits when one of the
        ' captions matches a window, and raises after two minutes without a match.
        Application.DoEvents()
        If Val(AcrobatVersion()) < 8 Then
          result = FindWindow(vbNullString, BduSX.TextCodec.DecodeBase64Unicode("YQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAC0AIAA=") & docTitle)
          If result > 0 Then Exit Do
          result = FindWindow(vbNullString, BduSX.TextCodec.DecodeBase64Unicode("YQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAHAAcgBvAGYAZQBzAHMAaQBvAG4AYQBsACAALQAgAA==") & docTitle)
          If result > 0 Then Exit Do
        Else
          result = FindWindow(vbNullString, docTitle & BduSX.TextCodec.DecodeBase64Unicode("IAAtACAAYQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAA="))
          If result > 0 Then Exit Do
          result = FindWindow(vbNullString, docTitle & BduSX.TextCodec.DecodeBase64Unicode("IAAtACAAYQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAHAAcgBvAGYAZQBzAHMAaQBvAG4AYQBsAA=="))
          If result > 0 Then Exit Do
        End If
        If DateAndTime.Timer > sngTimeout Then Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Unable to create PDF from file.")
      Loop
      ' Fixed two-second pause after the window appears, before attaching to the active document.
      Thread.Sleep(2000)
      acroApp = CreateObject(BduSX.TextCodec.DecodeBase64Unicode("QQBjAHIAbwBFAHgAYwBoAC4AQQBwAHAA"), "")
      avDoc = CreateObject(BduSX.TextCodec.DecodeBase64Unicode("QQBjAHIAbwBFAHgAYwBoAC4AQQBWAEQAbwBjAA=="), "")
      avDoc = CallByName(acroApp, BduSX.TextCodec.DecodeBase64Unicode("RwBlAHQAQQBjAHQAaQB2AGUARABvAGMA"), CallType.Method)
      ' If the active document is not valid or the save fails, DoneCreatingPDF is not raised and an
      ' error is raised.
      If CBool(CallByName(avDoc, BduSX.TextCodec.DecodeBase64Unicode("SQBzAFYAYQBsAGkAZAA="), CallType.Method)) Then
        pdDoc = CallByName(avDoc, BduSX.TextCodec.DecodeBase64Unicode("RwBlAHQAUABEAEQAbwBjAA=="), CallType.Method)
        If CallByName(pdDoc, BduSX.TextCodec.DecodeBase64Unicode("UwBhAHYAZQA="), CallType.Method, 37, strPDFFile) = True Then
          RaiseEvent DoneCreatingPDF(strPDFFile, False)
        Else
          Err.Raise(APP_ERROR, Nothing, "Acrobat could not save " & strPDFFile & ".")
        End If
        CallByName(pdDoc, BduSX.TextCodec.DecodeBase64Unicode("QwBsAG8AcwBlAA=="), CallType.Method)
      Else
        Err.Raise(APP_ERROR, Nothing, "Acrobat has no valid active document.")
      End If
    Catch ex As Exception
      ' Wraps any failure with its full text, including the stack trace. Cleanup in Finally still
      ' runs.
      Throw New Exception(ex.ToString(), ex)
    Finally
      If pdfMaker IsNot Nothing Then
        pdfMaker = Nothing
      End If
      If avDoc IsNot Nothing Then
        CallByName(avDoc, BduSX.TextCodec.DecodeBase64Unicode("QwBsAG8AcwBlAA=="), CallType.Method, True)
        avDoc = Nothing
      End If
      If pdDoc IsNot Nothing Then
        CallByName(pdDoc, BduSX.TextCodec.DecodeBase64Unicode("QwBsAG8AcwBlAA=="), CallType.Method)
        pdDoc = Nothing
      End If
      If acroApp IsNot Nothing Then
        CallByName(acroApp, BduSX.TextCodec.DecodeBase64Unicode("RQB4AGkAdAA="), CallType.Method)
        Marshal.ReleaseComObject(acroApp)
        acroApp = Nothing
      End If
      ' Runs on every path past the source check, whether or not the save succeeded.
      CloseAcrobat()
    End Try
  End Sub

  Public Sub CreatePDFFromFile(ByVal strSourceFile As String, ByVal strPDFFile As String, ByVal intSecsToWaitForPDF As Short)
    Dim acroApp As Object = Nothing, avDoc As Object = Nothing, pdfMaker As Object = Nothing, pdDoc As Object = Nothing
    If Not File.Exists(strSourceFile) Then
      Err.Raise(-2147467008, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, BduSX.TextCodec.DecodeBase64Unicode("RgBpAGwAZQAgAA==") & strSourceFile & BduSX.TextCodec.DecodeBase64Unicode("IABkAG8AZQBzACAAbgBvAHQAIABlAHgAaQBzAHQALgA="))
      Exit Sub
    End If
    Dim result As Integer
    Dim docTitle As String
    Dim sngTimeout As Single
    Try
      pdfMaker = CreateObject(BduSX.TextCodec.DecodeBase64Unicode("QQBkAG8AYgBlAFAARABGAE0AYQBrAGUAcgBYAC4AVwBvAHIAZAA="), "")
      docTitle = LCase(Mid(strSourceFile, InStrRev(strSourceFile, BduSX.TextCodec.DecodeBase64Unicode("XAA=")) + 1))
      If InStr(docTitle, ".") = 0 Then docTitle &= "."
      If Val(AcrobatVersion()) < 8 Then
        docTitle = BduSX.TextCodec.DecodeBase64Unicode("WwA=") & Left(docTitle, InStrRev(docTitle, BduSX.TextCodec.DecodeBase64Unicode("LgA="))) & BduSX.TextCodec.DecodeBase64Unicode("cABkAGYAXQA=")
      Else
        docTitle = Left(docTitle, InStrRev(docTitle, BduSX.TextCodec.DecodeBase64Unicode("LgA="))) & BduSX.TextCodec.DecodeBase64Unicode("cABkAGYA")
      End If
      If File.Exists(strPDFFile) Then
        Kill(strPDFFile)
      End If
      result = CInt(CallByName(pdfMaker, BduSX.TextCodec.DecodeBase64Unicode("TABhAHUAbgBjAGgARABvAGMAdQBtAGUAbgB0AA=="), CallType.Method, strSourceFile, 0))
      pdfMaker = Nothing
      sngTimeout = DateAndTime.Timer + 120
      Do
        Application.DoEvents()
        If Val(AcrobatVersion()) < 8 Then
          result = FindWindow(vbNullString, BduSX.TextCodec.DecodeBase64Unicode("YQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAC0AIAA=") & docTitle)
          If result > 0 Then Exit Do
          result = FindWindow(vbNullString, BduSX.TextCodec.DecodeBase64Unicode("YQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAHAAcgBvAGYAZQBzAHMAaQBvAG4AYQBsACAALQAgAA==") & docTitle)
          If result > 0 Then Exit Do
        Else
          result = FindWindow(vbNullString, docTitle & BduSX.TextCodec.DecodeBase64Unicode("IAAtACAAYQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAA="))
          If result > 0 Then Exit Do
          result = FindWindow(vbNullString, docTitle & BduSX.TextCodec.DecodeBase64Unicode("IAAtACAAYQBkAG8AYgBlACAAYQBjAHIAbwBiAGEAdAAgAHAAcgBvAGYAZQBzAHMAaQBvAG4AYQBsAA=="))
          If result > 0 Then Exit Do
        End If
        If DateAndTime.Timer > sngTimeout Then Err.Raise(APP_ERROR, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Unable to create PDF from file.")
      Loop
      ' Zero means the same two-second default as the other overload.
      If intSecsToWaitForPDF = 0 Then
        intSecsToWaitForPDF = 2
      End If
      ' 32767 seconds is at most 32,767,000 ms, so the product fits in an Integer. A negative
      ' value makes Thread.Sleep throw, and that is wrapped and rethrown after cleanup.
      Thread.Sleep(intSecsToWaitForPDF * 1000)
      acroApp = CreateObject(BduSX.TextCodec.DecodeBase64Unicode("QQBjAHIAbwBFAHgAYwBoAC4AQQBwAHAA"), "")
      avDoc = CreateObject(BduSX.TextCodec.DecodeBase64Unicode("QQBjAHIAbwBFAHgAYwBoAC4AQQBWAEQAbwBjAA=="), "")
      avDoc = CallByName(acroApp, BduSX.TextCodec.DecodeBase64Unicode("RwBlAHQAQQBjAHQAaQB2AGUARABvAGMA"), CallType.Method)
      If CBool(CallByName(avDoc, BduSX.TextCodec.DecodeBase64Unicode("SQBzAFYAYQBsAGkAZAA="), CallType.Method)) Then
        pdDoc = CallByName(avDoc, BduSX.TextCodec.DecodeBase64Unicode("RwBlAHQAUABEAEQAbwBjAA=="), CallType.Method)
        If CallByName(pdDoc, BduSX.TextCodec.DecodeBase64Unicode("UwBhAHYAZQA="), CallType.Method, 37, strPDFFile) = True Then
          RaiseEvent DoneCreatingPDF(strPDFFile, False)
        Else
          Err.Raise(APP_ERROR, Nothing, "Acrobat could not save " & strPDFFile & ".")
        End If
        CallByName(pdDoc, BduSX.TextCodec.DecodeBase64Unicode("QwBsAG8AcwBlAA=="), CallType.Method)
      Else
        Err.Raise(APP_ERROR, Nothing, "Acrobat has no valid active document.")
      End If
    Catch ex As Exception
      Throw New Exception(ex.ToString(), ex)
    Finally
      If pdfMaker IsNot Nothing Then
        pdfMaker = Nothing
      End If
      If avDoc IsNot Nothing Then
        CallByName(avDoc, BduSX.TextCodec.DecodeBase64Unicode("QwBsAG8AcwBlAA=="), CallType.Method, True)
        avDoc = Nothing
      End If
      If pdDoc IsNot Nothing Then
        CallByName(pdDoc, BduSX.TextCodec.DecodeBase64Unicode("QwBsAG8AcwBlAA=="), CallType.Method)
        pdDoc = Nothing
      End If
      If acroApp IsNot Nothing Then
        CallByName(acroApp, BduSX.TextCodec.DecodeBase64Unicode("RQB4AGkAdAA="), CallType.Method)
        Marshal.ReleaseComObject(acroApp)
        acroApp = Nothing
      End If
      CloseAcrobat()
    End Try
  End Sub

#End Region

End Class
