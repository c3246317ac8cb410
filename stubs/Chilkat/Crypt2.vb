' Stand-in for Chilkat's Global (unlock) and Crypt2 (AES via System.Security.Cryptography, BCrypt via BCrypt.Net-Next).
Imports System.Security.Cryptography
Imports System.Text

Public Class [Global]
    ''' <summary>TEST HOOK ONLY: no unlock code unlocks this replacement; only a test sets this flag.</summary>
    Public Shared UnlockedByTest As Boolean = False
    Public Property LastErrorText As String = ""

    ''' <summary>
    ''' Real Chilkat enters a 30-day trial and returns True for any unrecognised code; this stub
    ''' returns False with "not unlocked" unless UnlockedByTest is set.
    ''' </summary>
    Public Function UnlockBundle(code As String) As Boolean
        If Not UnlockedByTest Then LastErrorText = "not unlocked"
        Return UnlockedByTest
    End Function
End Class

Public Class Crypt2
    Public Property CryptAlgorithm As String = "aes"
    Public Property CipherMode As String = "cbc"
    Public Property EncodingMode As String = "base64"
    Public Property KeyLength As Integer = 128
    Public Property BCryptWorkFactor As Integer = 10
    Public Property LastErrorText As String = ""
    Private mKey As Byte() = {}

    Public Function UnlockComponent(code As String) As Boolean
        If Not [Global].UnlockedByTest Then LastErrorText = "not unlocked"
        Return [Global].UnlockedByTest
    End Function

    Public Sub SetEncodedKey(key As String, encoding As String)
        mKey = Decode(key, encoding)
    End Sub

    Private Shared Function Decode(s As String, encoding As String) As Byte()
        If encoding.ToLower = "hex" Then
            Dim h As String = New String(s.Where(Function(c) Uri.IsHexDigit(c)).ToArray())
            Return Enumerable.Range(0, h.Length \ 2).Select(Function(i) Convert.ToByte(h.Substring(i * 2, 2), 16)).ToArray()
        End If
        Return Convert.FromBase64String(s)
    End Function

    Private Function Encode(b As Byte()) As String
        If EncodingMode.ToLower = "hex" Then Return BitConverter.ToString(b).Replace("-", "")
        Return Convert.ToBase64String(b)
    End Function

    Private Function NewAes() As Aes
        Dim a As Aes = Aes.Create()
        a.Mode = If(CipherMode.ToLower = "ecb", System.Security.Cryptography.CipherMode.ECB, System.Security.Cryptography.CipherMode.CBC)
        a.KeySize = KeyLength
        Dim k(KeyLength \ 8 - 1) As Byte
        Array.Copy(mKey, k, Math.Min(mKey.Length, k.Length))
        a.Key = k
        a.IV = New Byte(15) {}
        Return a
    End Function

    Public Function EncryptStringENC(s As String) As String
        Dim b As Byte() = Encoding.UTF8.GetBytes(s)
        Using a = NewAes(), t = a.CreateEncryptor()
            Return Encode(t.TransformFinalBlock(b, 0, b.Length))
        End Using
    End Function

    Public Function DecryptStringENC(s As String) As String
        Dim b As Byte() = Decode(s, EncodingMode)
        Using a = NewAes(), t = a.CreateDecryptor()
            Return Encoding.UTF8.GetString(t.TransformFinalBlock(b, 0, b.Length))
        End Using
    End Function

    Public Function BCryptHash(pwd As String) As String
        Return BCrypt.Net.BCrypt.HashPassword(pwd, BCryptWorkFactor)
    End Function

    Public Function BCryptVerify(pwd As String, hash As String) As Boolean
        Return BCrypt.Net.BCrypt.Verify(pwd, hash)
    End Function
End Class
