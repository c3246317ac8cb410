Imports System.Runtime.Serialization

Public Class clsEncrypt

    Private Const CCODE As String = "123PelmeNixSysaTroKey456"
    Private mCode As String
    Private Const chilkatCriptCode As String = "YOUR-CHILKAT-UNLOCK-CODE"

    Public Sub New()
    End Sub

    Public Sub New(ByVal Code As String)
        If Code <> CCODE Then
            Throw New ExcepcionCodeIncorrecto()
        End If
        mCode = Code
    End Sub

    ''' <summary>
    ''' Crypt Code.
    ''' </summary>
    Public WriteOnly Property Code As String
        Set(ByVal value As String)
            If value <> CCODE Then
                Throw New ExcepcionCodeIncorrecto()
            End If
            mCode = value
        End Set
    End Property

    ''' <summary>
    ''' Encripta el código reversible del usuario.
    ''' Requiere tener la libreria Chilkat instalada en el sistema de todos los clientes.
    ''' </summary>
    ''' <param name="strKey">Clave a encriptar.</param>
    ''' <returns>Clave encriptada.</returns>
    Public Function EncriptaKey(ByVal strKey As String) As String
        Dim mc As New Chilkat.Crypt2
        If mCode <> CCODE Then
            Throw New ExcepcionCodeIncorrecto()
        End If

        EncriptaKey = ""

        If mc.UnlockComponent(chilkatCriptCode) = False Then
            MsgBox("Fallo en el código de desbloqueo de encriptación de Chilkat .")
        Else
            mc.CryptAlgorithm = "aes"
            mc.CipherMode = "cbc"
            mc.KeyLength = 256

            'A 256-bit key requires 32 bytes.
            'The key is given as a hex string: 64 hex characters represent 32 binary bytes.
            mc.SetEncodedKey("YOUR-256-BIT-KEY-AS-64-HEX-CHARACTERS", "hex")

            mc.EncodingMode = "hex"

            EncriptaKey = mc.EncryptStringENC(strKey)
        End If

    End Function

    ''' <summary>
    ''' Encripta la contraseña para almacenarla de forma irreversible.
    ''' Calcula hash SHA256 del string de entrada y retorna el resultado en hexadecimal.
    ''' Produce una cadena de 64 caracteres que no puede ser revertida.
    ''' </summary>
    ''' <param name="input">Contraseña o cadena a hashear.</param>
    ''' <returns>Hash SHA256 en formato hexadecimal (64 caracteres).</returns>
    Public Function EncriptaSHA256(ByVal input As String) As String
        Dim sha256 As New System.Security.Cryptography.SHA256CryptoServiceProvider()
        Dim attachedBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(input)
        Dim hashedBytes() As Byte = sha256.ComputeHash(attachedBytes)

        Dim hashedString As New System.Text.StringBuilder()
        For n As Integer = 0 To hashedBytes.Length - 1
            hashedString.Append(hashedBytes(n).ToString("x2").ToLower())
        Next

        Return hashedString.ToString()
    End Function

    ''' <summary>
    ''' Encripta la contraseña para almacenarla de forma irreversible usando BCrypt.
    ''' Produce hashes únicos con cada llamada (salt aleatorio incluido).
    ''' </summary>
    ''' <param name="input">Contraseña o cadena a hashear.</param>
    ''' <returns>Hash BCrypt en formato string (aprox 60 caracteres).</returns>
    ''' <exception cref="ExcepcionChilkatUnlockCode">Si falla el desbloqueo de Chilkat.</exception>
    ''' <exception cref="ExcepcionCodeIncorrecto">Si el código del componente es incorrecto.</exception>
    Public Function EncriptaBCrypt(ByVal input As String) As String
        Dim crypt As New Chilkat.Crypt2()
        If mCode <> CCODE Then Throw New ExcepcionCodeIncorrecto()
        If Not crypt.UnlockComponent(chilkatCriptCode) Then
            Throw New ExcepcionChilkatUnlockCode()
        End If

        crypt.BCryptWorkFactor = 13

        Return crypt.BCryptHash(input)
    End Function

    ''' <summary>
    ''' Verifica si una contraseña coincide con un hash BCrypt almacenado.
    ''' </summary>
    ''' <param name="password">Contraseña en texto plano a verificar.</param>
    ''' <param name="hashAlmacenado">Hash BCrypt almacenado en BD.</param>
    ''' <returns>True si la contraseña coincide, False si no.</returns>
    ''' <exception cref="ExcepcionChilkatUnlockCode">Si falla el desbloqueo de Chilkat.</exception>
    ''' <exception cref="ExcepcionCodeIncorrecto">Si el código del componente es incorrecto.</exception>
    Public Function VerificarBCrypt(ByVal password As String, ByVal hashAlmacenado As String) As Boolean
        Dim crypt As New Chilkat.Crypt2()
        If mCode <> CCODE Then Throw New ExcepcionCodeIncorrecto()
        If Not crypt.UnlockComponent(chilkatCriptCode) Then
            Throw New ExcepcionChilkatUnlockCode()
        End If

        Dim resultado As Boolean = False
        Try
            resultado = crypt.BCryptVerify(password, hashAlmacenado)
        Catch ex As Exception
            'No es un hash BCrypt válido
        End Try

        Return resultado
    End Function

    ''' <summary>
    ''' Desencripta el código reversible del usuario.
    ''' Requiere tener la libreria Chilkat instalada en el sistema del cliente.
    ''' </summary>
    ''' <param name="strKey">Clave a desencriptar.</param>
    ''' <returns>Clave desencriptada.</returns>
    Public Function DesencriptaKey(ByVal strKey As String) As String
        Dim mc As New Chilkat.Crypt2
        If mCode <> CCODE Then
            Throw New ExcepcionCodeIncorrecto()
        End If

        DesencriptaKey = ""

        If mc.UnlockComponent(chilkatCriptCode) = False Then
            MsgBox("Fallo en el código de desbloqueo de encriptación de Chilkat .")
        Else
            mc.CryptAlgorithm = "aes"
            mc.CipherMode = "cbc"
            mc.KeyLength = 256

            'A 256-bit key requires 32 bytes.
            'The key is given as a hex string: 64 hex characters represent 32 binary bytes.
            mc.SetEncodedKey("YOUR-256-BIT-KEY-AS-64-HEX-CHARACTERS", "hex")

            mc.EncodingMode = "hex"

            DesencriptaKey = mc.DecryptStringENC(strKey)
        End If

    End Function

    ''' <summary>
    ''' Excepcion de code incorrecto.
    ''' </summary>
    Public Class ExcepcionCodeIncorrecto
        Inherits System.Exception
        Public Sub New()
            MyBase.New(My.Resources.LTGeneralMensajes.resClsEncrypt_Incorrecto)
        End Sub
        Public Sub New(ByVal mensaje As String)
            MyBase.New(mensaje)
        End Sub
        Public Sub New(ByVal mensaje As String, ByVal inner As Exception)
            MyBase.New(mensaje, inner)
        End Sub
        Public Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Excepcion de Chilkat unlock code incorrecto.
    ''' </summary>
    Public Class ExcepcionChilkatUnlockCode
        Inherits System.Exception
        Public Sub New()
            MyBase.New("Fallo en el código de desbloqueo de encriptación de Chilkat .")
        End Sub
        Public Sub New(ByVal mensaje As String)
            MyBase.New(mensaje)
        End Sub
        Public Sub New(ByVal mensaje As String, ByVal inner As Exception)
            MyBase.New(mensaje, inner)
        End Sub
        Public Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

End Class
