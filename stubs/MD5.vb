' Stand-in for IXRORA.DataHash, the maker's hashing library, which no package registry serves.
' It computes a real MD5 digest of the text (UTF-8), written as lowercase hexadecimal.
Namespace IXRORA.DataHash

    Public Class MD5

        Public Function Encrypt(ByVal text As String) As String
            Dim digest As Byte() = System.Security.Cryptography.MD5.Create().ComputeHash(System.Text.Encoding.UTF8.GetBytes(text))
            Return BitConverter.ToString(digest).Replace("-", "").ToLowerInvariant()
        End Function

        Public Function Verify(ByVal text As String, ByVal hash As String) As Boolean
            Return String.Equals(Encrypt(text), hash, StringComparison.OrdinalIgnoreCase)
        End Function

    End Class

End Namespace
