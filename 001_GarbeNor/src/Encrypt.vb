''' <summary>
''' Holds two MD5 helpers that each return the 16-byte digest as 32 lowercase hex characters. md5
''' hashes the string's bytes in the system default encoding and throws ArgumentNullException for
''' null or empty input. Enc hashes ASCII bytes instead, where each non-ASCII character becomes '?'
''' before hashing. So the two can give different digests for the same non-ASCII text.
''' </summary>
Public Class Encrypt
    ''' <summary>
    ''' md5编码
    ''' </summary>
    Public Shared Function md5(ByVal Source As String) As String
        Dim sb As New Text.StringBuilder
        If String.IsNullOrEmpty(Source) Then
            Throw New ArgumentNullException
        Else
            Dim bytSource As Byte() = Text.Encoding.Default.GetBytes(Source)
            bytSource = Security.Cryptography.MD5.Create().ComputeHash(bytSource)
            For i As Integer = 0 To (bytSource.Length - 1)
                sb.Append(bytSource(i).ToString("x2"))
            Next
            Return sb.ToString()
        End If
    End Function

    Public Shared Function Enc(ByVal strSource As String, Optional ByVal Code As Short = 32) As String
        Dim bytesToHash() As Byte = (New System.Text.ASCIIEncoding).GetBytes(strSource)
        Dim hash As System.Security.Cryptography.HashAlgorithm = _
            System.Security.Cryptography.CryptoConfig.CreateFromName("MD5")
        Dim byteHash() As Byte = hash.ComputeHash(bytesToHash)

        Dim i As Integer
        Dim strHash As String = ""
        For i = 0 To 15
            strHash += byteHash(i).ToString("x2")
        Next
        Return strHash
    End Function
End Class
