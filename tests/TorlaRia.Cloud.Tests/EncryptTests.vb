Imports System.Reflection

Public Class EncryptTests
    ' The class's own code, as a caller that holds it passes it (the gate stays in force for any other value).
    Private ReadOnly codigo As String = CStr(GetType(clsEncrypt).GetField("CCODE", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing))

    <Fact>
    Public Sub Sha256()
        Assert.Equal("ba7816bf8f01cfea414140de5dae2223b00361a396177a9cb410ff61f20015ad", New clsEncrypt().EncriptaSHA256("abc"))
    End Sub

    <Fact>
    Public Sub AesYBCrypt()
        Dim c As New clsEncrypt(codigo)
        Chilkat.Global.UnlockedByTest = True
        Try
            Dim cifrada = c.EncriptaKey("clave secreta")
            Assert.Matches("^[0-9A-F]{32}$", cifrada)
            Assert.Equal("clave secreta", c.DesencriptaKey(cifrada))
            Dim hash = c.EncriptaBCrypt("contraseña")
            Assert.StartsWith("$2", hash)
            Assert.True(c.VerificarBCrypt("contraseña", hash))
            Assert.False(c.VerificarBCrypt("otra", hash))
            Assert.False(c.VerificarBCrypt("contraseña", "no es un hash"))
        Finally
            Chilkat.Global.UnlockedByTest = False
        End Try
        ' Locked Chilkat and a wrong code are refused.
        Assert.Throws(Of clsEncrypt.ExcepcionChilkatUnlockCode)(Function() c.EncriptaBCrypt("contraseña"))
        Assert.Throws(Of clsEncrypt.ExcepcionCodeIncorrecto)(Function() New clsEncrypt("ENCRYPTION_KEY_PLACEHOLDER"))
    End Sub
End Class
