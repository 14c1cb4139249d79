Imports GardeVel
Namespace Global.BduSX
Module TextCodec
    Private mEnabled As Boolean
    Friend Sub SetEnabled(ByVal Value As Boolean)
    End Sub
    ''' <summary>
    ''' Keeps only the low byte, so the result is always in 0..255. Example: "A" (65) becomes
    ''' ChrW(190). Applying it twice gives back only characters up to 255.
    ''' </summary>
    Friend Function InvertChars(ByVal Text As String) As String
        Dim tmp As String = ""
        Dim i As Integer
        For i = 0 To Text.Length - 1
            tmp &= ChrW(255 - (AscW(Text.Chars(i)) And &HFF))
        Next
        InvertChars = tmp
    End Function

    Friend Function DecodeBase64Unicode(ByVal Text As String) As String
        ' Throws FormatException on malformed Base64. Unicode here is UTF-16 little-endian, two
        ' bytes per character.
        Dim buffer() As Byte = Convert.FromBase64String(Text)
        DecodeBase64Unicode = System.Text.Encoding.Unicode.GetString(buffer, 0, buffer.Length)
    End Function
    Private mFirstFlag As Boolean = False
    Private mSecondFlag As Boolean = False
    Private mThirdFlag As Boolean = False

    Friend Function GetZero() As Integer
    End Function
    Friend Function GetNothing() As Object
    End Function
    Friend Sub Reset()
    End Sub
End Module
End Namespace
