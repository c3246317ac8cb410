Imports System.IO
Imports System.Security.Cryptography

''' <summary>
''' Installers already downloaded into Config.RutaUpdates, named SOLROLIA_a_b_c_d.exe.
''' </summary>
Public Class clsUpdates
    Private mApplication As Application

    Friend Sub New(ByVal oApplication As Application)
        mApplication = oApplication
    End Sub

    ''' <summary>
    ''' File name (no folder) of the newest downloaded installer whose version is above cVersion, or "".
    ''' </summary>
    Public Function ComprobateDownloadedUpdate(ByVal cVersion As String) As String
        Dim cFichero As String = ""
        Dim oVersion As New Version(cVersion)
        For Each cRuta In Directory.GetFiles(mApplication.Config.RutaUpdates, "*.exe")
            Dim cNombre = Path.GetFileName(cRuta)
            Dim oNueva As Version = Nothing
            If cNombre.ToUpper.StartsWith("SOLROLIA_") AndAlso Version.TryParse(cNombre.ToUpper.Replace("SOLROLIA_", "").Replace("_", ".").Replace(".EXE", ""), oNueva) AndAlso oNueva > oVersion Then
                oVersion = oNueva
                cFichero = cNombre
            End If
        Next
        Return cFichero
    End Function

    ''' <summary>
    ''' Hashes the downloaded file and compares with the server's hash, as hex in any case.
    ''' </summary>
    Public Function VerifyHash(ByVal oHash As HashAlgorithm, ByVal cFileName As String, ByVal cHash As String) As Boolean
        Dim aHash As Byte()
        Using oFichero = File.OpenRead(mApplication.Config.RutaUpdates & cFileName)
            aHash = oHash.ComputeHash(oFichero)
        End Using
        Return String.Equals(BitConverter.ToString(aHash).Replace("-", ""), cHash, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function FileExistVersion(ByVal cFileName As String) As Boolean
        Return File.Exists(mApplication.Config.RutaUpdates & cFileName)
    End Function
End Class
