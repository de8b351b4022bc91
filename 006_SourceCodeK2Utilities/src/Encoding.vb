''' <summary>
''' Converts byte arrays to Base64 text and back through Convert. The output buffer is sized as 4/3
''' of the input length, rounded up to a multiple of 4; for example, 5 bytes gives CLng(6.67) = 7,
''' which rounds up to 8 characters.
''' </summary>
Public Class Encoding
    Public Sub New()
    End Sub

    Function EncodeBase64(ByRef inArray() As Byte) As String
        Dim numlongs As Long
        numlongs = CLng(1.3333333333333333 * inArray.Length)
        If numlongs Mod 4 <> 0 Then
            numlongs = numlongs + 4 - (numlongs Mod 4)
        End If
        Dim newString(CInt(numlongs) - 1) As Char
        Convert.ToBase64CharArray(inArray, 0, inArray.Length, newString, 0)
        EncodeBase64 = New String(newString)
        Return EncodeBase64.ToString
    End Function

    Function DecodeBase64(ByVal StringToDecode As String) As Byte()
        Dim DecodedByteArray() As Byte

        DecodedByteArray = Convert.FromBase64String(StringToDecode)

        Return DecodedByteArray
    End Function

End Class
