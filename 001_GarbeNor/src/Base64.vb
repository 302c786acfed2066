' Converts text to and from Base64 via UTF-8 bytes. Surrounding whitespace is trimmed from the
' input first.
Imports GarbeNor.Encrypt
Public Class Base64

    Public Shared Function Encoder(ByVal content As String) As String
        content = content.Trim()
        Return Trim(Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(content)))
    End Function

    Public Shared Function Decoder(ByVal content As String) As String
        content = content.Trim()
        ' Throws FormatException when the trimmed input is not valid Base64.
        Dim outputb() As Byte = Convert.FromBase64String(content)
        Return System.Text.Encoding.UTF8.GetString(outputb)
    End Function
End Class
