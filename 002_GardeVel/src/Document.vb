' Opens a PDF through Acrobat's AcroExch.PDDoc COM object, either straight from a path or after
' copying a stream into a temporary file, and keeps the document and its JavaScript object in
' fields. Every public member works through that JavaScript object, which is set only when Open
' succeeds, so a constructor must have opened the document first. Callers give 1-based page
' numbers, which are turned into Acrobat's 0-based ones. Zero or negative values fall back to the
' first page, or to the last page for an end bound. Option Strict Off lets the code call COM
' members late-bound on Object.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class Document

    ''' <summary>
    ''' Path handed in by the caller, stored unchanged and only when the document opens.
    ''' </summary>
    Private m_strPath As String

    'Indicadores de progreso
    Private avance As Int32
    ''' <summary>
    ''' The opened PDDoc; stays Nothing if Open fails or raises an error.
    ''' </summary>
    Private m_objDoc As Object
    ''' <summary>
    ''' Result of GetJSObject; every Acrobat and document call below goes through it.
    ''' </summary>
    Private m_strPDF As String
    ''' <summary>
    ''' Set only by the stream constructor; names the temporary copy that Acrobat opens.
    ''' </summary>
    Private m_strTPath As String

    Friend Sub New(ByVal strPDF As String, ByVal strPath As String)

        Dim objPDF As Object

        ' Any failing statement is skipped; a missing COM class or a failed Open leaves all fields
        ' unset, and an error is then raised so that OpenDocument returns Nothing.
        On Error Resume Next

        objPDF = CreateObject("AcroExch.PDDoc")

        If objPDF.Open(strPDF) Then

            m_objDoc = objPDF
            jso = m_objDoc.GetJSObject


            m_strPath = strPath
            m_strPDF = strPDF

        End If
        On Error GoTo 0
        If m_objDoc Is Nothing Then Err.Raise(&H80004100, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Unable to open " & strPDF & ".")

    End Sub
    Friend Sub New(ByVal SourceStream As System.IO.Stream, ByVal strPath As String)

        Dim objPDF As Object
        Dim objsrc As System.IO.BinaryReader
        Dim objdst As System.IO.BinaryWriter
        Dim streamDst As System.IO.Stream

        On Error Resume Next
        ' Temp name is the temp folder, then "_tmp_", then a random number, then ".pdf".
        m_strTPath = IO.Path.GetTempPath & "_tmp_" & UniqueFileName() & ".pdf"
        ' A stale file of that name is removed before the copy is created; removed after, the
        ' open copy itself would be unlinked where the system allows deleting an open file.
        If IO.File.Exists(m_strTPath) Then IO.File.Delete(m_strTPath)
        streamDst = IO.File.Create(m_strTPath)

        objsrc = New System.IO.BinaryReader(SourceStream)

        objdst = New System.IO.BinaryWriter(streamDst)


        ' Reads Length bytes from the stream's current position; CInt raises an overflow above
        ' Int32.MaxValue, and Resume Next then skips the write.
        objdst.Write(objsrc.ReadBytes(CInt(SourceStream.Length)))

        objdst.Flush()
        objdst.Close()
        objsrc.Close()

        objPDF = CreateObject("AcroExch.PDDoc")

        If objPDF.Open(m_strTPath) Then

            m_objDoc = objPDF
            jso = m_objDoc.GetJSObject

            m_strPath = strPath
            ' From here on the document refers to the temporary copy, not the source stream.
            m_strPDF = m_strTPath

        End If
        On Error GoTo 0
        If m_objDoc Is Nothing Then Err.Raise(&H80004100, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, "Unable to open the PDF stream.")

    End Sub

    ''' <summary>
    ''' Int(100000000 * Rnd() + 1) gives 1 to 100000000, since Rnd is in [0, 1); Randomize reseeds
    ''' from the timer on each pass through Start_.
    ''' </summary>
    Private Function UniqueFileName() As String

        On Error Resume Next
Start_:

        Dim rand As Integer

        Randomize()
        rand = Int((100000000 * Rnd()) + 1)

        If Dir(CStr(rand), FileAttribute.Normal) Then

            If Err.Number <> 0 Then
                UniqueFileName = rand
                Exit Function
            Else
                GoTo Start_
            End If

        Else

            UniqueFileName = rand
            Exit Function

        End If

    End Function
#Region "JAVASCRIPT"

    ''' <summary>
    ''' Each of these reads one property of Acrobat's app object and returns it converted to String.
    ''' </summary>
    Public Function AcrobatFormsVersion() As String

        Return jso.App.formsVersion
    End Function
    Public Function AcrobatLanguage() As String

        Return jso.App.language
    End Function
    Public Function AcrobatPlatform() As String

        Return jso.App.platform
    End Function
    Public Function AcrobatViewerType() As String

        Return jso.App.viewerType
    End Function
    Public Function AcrobatViewerVariation() As String

        Return jso.App.viewerVariation

    End Function
    Public Function AcrobatViewerVersion() As String

        Return jso.App.viewerVersion
    End Function
    ''' <summary>
    ''' Adds a document-level script under the given name.
    ''' </summary>
    Public Sub AddScript(ByVal strName As String, ByVal strScript As String)

        jso.AddScript(strName, strScript)
    End Sub

    Public Sub AddThumbnails()

        jso.AddThumbnails()
    End Sub
    Public Sub AddThumbnails(ByVal lngStartPage As Long)

        ' Example: start 3 on a 10-page document calls AddThumbnails(2, 9); a start of 0 or less
        ' begins at page index 0.
        jso.AddThumbnails(IIf((lngStartPage > 0), lngStartPage - 1, 0), jso.NumPages - 1)
    End Sub
    Public Sub AddThumbnails(ByVal lngStartPage As Long, ByVal lngEndPage As Long)

        ' Both bounds at zero means the whole document. Otherwise each bound is converted on its
        ' own, and an end of 0 means the last page.
        If lngStartPage = 0 And lngEndPage = 0 Then

            jso.AddThumbnails()

        Else

            jso.AddThumbnails(IIf((lngStartPage > 0), lngStartPage - 1, 0), IIf((lngEndPage > 0), lngEndPage - 1, jso.NumPages - 1))

        End If

    End Sub
    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As String)

        ' Passes source page 0 and pages 0 to NumPages-1; the flags and the numeric settings after
        ' them are the same fixed values in every overload.
        jso.AddWatermarkFromFile(strSourcePDF, 0, 0, jso.NumPages - 1, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
    End Sub
    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As String, ByVal lngSourcePage As Integer)

        ' A source page of 3 becomes index 2; zero or negative uses the first page of the source
        ' PDF.
        jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), lngSourcePage - 1, 0), 0, jso.NumPages - 1, True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)
    End Sub
    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As String, ByVal lngSourcePage As Integer,
                                    ByVal lngStartPage As Integer)

        jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), lngSourcePage - 1, 0),
                                 IIf((lngStartPage > 0), lngStartPage - 1, 0), jso.NumPages - 1, True, True, True, 1,
                                 1, 0, 0, False, 1.0, False, 0, 1.0)
    End Sub
    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As String, ByVal lngSourcePage As Integer,
                                    ByVal lngStartPage As Integer, ByVal lngEndPage As Integer)

        If lngStartPage = 0 And lngEndPage = 0 Then

            jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), lngSourcePage - 1, 0), 0, jso.NumPages - 1,
                                     True, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)

        Else

            ' Example: source 2, start 4, end 0 on a 12-page document passes indexes 1, 3 and 11.
            jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), lngSourcePage - 1, 0),
                                     IIf((lngStartPage > 0), lngStartPage - 1, 0),
                                     IIf((lngEndPage > 0), lngEndPage - 1, jso.NumPages - 1), True, True, True, 1, 1, 0,
                                     0, False, 1.0, False, 0, 1.0)

        End If

    End Sub
    ''' <summary>
    ''' Same range handling as above, with blnOnTop in place of the first fixed True flag.
    ''' </summary>
    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As String, ByVal lngSourcePage As Integer,
                                    ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean)

        If lngStartPage = 0 And lngEndPage = 0 Then

            jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), lngSourcePage - 1, 0), 0, jso.NumPages - 1,
                                     blnOnTop, True, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)

        Else

            jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), lngSourcePage - 1, 0),
                                     IIf((lngStartPage > 0), lngStartPage - 1, 0),
                                     IIf((lngEndPage > 0), lngEndPage - 1, jso.NumPages - 1), blnOnTop, True, True, 1, 1,
                                     0, 0, False, 1.0, False, 0, 1.0)

        End If

    End Sub
    ''' <summary>
    ''' blnOnScreen replaces the second flag; the third flag stays True.
    ''' </summary>
    Public Sub AddWatermarkFromFile(ByVal strSourcePDF As String, ByVal lngSourcePage As Integer,
                                    ByVal lngStartPage As Integer, ByVal lngEndPage As Integer, ByVal blnOnTop As Boolean,
                                    ByVal blnOnScreen As Boolean)

        If lngStartPage = 0 And lngEndPage = 0 Then

            jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), lngSourcePage - 1, 0), 0, jso.NumPages - 1,
                                     blnOnTop, blnOnScreen, True, 1, 1, 0, 0, False, 1.0, False, 0, 1.0)

        Else

            jso.AddWatermarkFromFile(strSourcePDF, IIf((lngSourcePage > 0), lngSourcePage - 1, 0),
                                     IIf((lngStartPage > 0), lngStartPage - 1, 0),
                                     IIf((lngEndPage > 0), lngEndPage - 1, jso.NumPages - 1), blnOnTop, blnOnScreen, True,
                                     1, 1, 0, 0, False, 1.0, False, 0, 1.0)

        End If

    End Sub

#End Region

End Class
