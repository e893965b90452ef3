Imports System.Text
Imports System.Security.Cryptography

Public Module AdminToken_A_Fx

    ''' <summary>
    ''' The expected layout is four $-separated fields: v1s1, iteration count, Base64 salt and
    ''' Base64 hash, as BuildTokenOnce_Fx returns.
    ''' </summary>
    Private Const AdminTokenValue As String = "ADMIN_TOKEN_PLACEHOLDER"

    Private Const DefaultIter As Integer = 240000

    ''' <summary>
    ''' Re-derives 32 bytes with the stored salt and iteration count, then ORs together the XOR of
    ''' each byte pair, so every byte is compared whatever the first mismatch; a malformed count or
    ''' Base64 field throws.
    ''' </summary>
    Public Function VerifyAdminPassword(ByVal input As String) As Boolean
        Dim parts = AdminTokenValue.Split(New Char() {"$"c})
        If parts.Length <> 4 OrElse parts(0) <> "v1s1" Then Return False

        Dim iter As Integer = Integer.Parse(parts(1))
        Dim salt As Byte() = Convert.FromBase64String(parts(2))
        Dim expected As Byte() = Convert.FromBase64String(parts(3))

        Using kdf = New Rfc2898DeriveBytes(input, salt, iter)
            Dim actual As Byte() = kdf.GetBytes(32)
            If actual.Length <> expected.Length Then Return False
            Dim diff As Integer = 0
            For i As Integer = 0 To expected.Length - 1
                diff = diff Or (expected(i) Xor actual(i))
            Next
            Return diff = 0
        End Using
    End Function

    ''' <summary>
    ''' Each call draws a new 16-byte random salt, so the same password yields a different token
    ''' every time.
    ''' </summary>
    Public Function BuildTokenOnce_Fx(ByVal newPlain As String, Optional ByVal iter As Integer = DefaultIter) As String
        Dim salt(15) As Byte
        Using rng = New RNGCryptoServiceProvider()
            rng.GetBytes(salt)
        End Using

        Using kdf = New Rfc2898DeriveBytes(newPlain, salt, iter)
            Dim h As Byte() = kdf.GetBytes(32)
            Return $"v1s1${iter}${Convert.ToBase64String(salt)}${Convert.ToBase64String(h)}"
        End Using
    End Function
End Module
