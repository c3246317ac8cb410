Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Points the cloud hosts the code names at stubs/CloudStandIn on 127.0.0.2 (hosts file lines), with a
' certificate made by openssl that this process trusts, and starts the stand-in once.
Friend Module Nube
    ''' <summary>
    ''' Both bucket names also appear inside host names below, because each bucket is reached
    ''' through its own host name.
    ''' </summary>
    Public Const Bucket As String = "torlaria-pruebas", OtroBucket As String = "torlaria-otro"
    Public ReadOnly Hosts As String() = {"s3.amazonaws.com", "s3-eu-west-1.amazonaws.com", Bucket & ".s3.amazonaws.com", "s3." & Bucket & ".s3.amazonaws.com",
        OtroBucket & ".s3.amazonaws.com", "s3." & OtroBucket & ".s3.amazonaws.com",
        "www.googleapis.com", "accounts.google.com", "graph.microsoft.com", "login.microsoftonline.com"}
    ''' <summary>
    ''' This stays Nothing until the first Datos call. After that it both caches the folder and
    ''' marks the one-time setup as done.
    ''' </summary>
    Private mDatos As String

    ''' <summary>
    ''' The first call does all the setup and later calls return the same folder. Running it only
    ''' once relies on the assembly-level attribute above that turns off parallel tests.
    ''' </summary>
    Public Function Datos() As String
        If mDatos IsNot Nothing Then Return mDatos
        mDatos = Path.Combine(Path.GetTempPath(), "CloudTests_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(mDatos)
        Dim san = String.Join(",", Hosts.Select(Function(h) "DNS:" & h))
        ' This makes a self-signed key and certificate valid for two days, listing every host as a
        ' DNS name so the host name checks match.
        Openssl("req -x509 -newkey rsa:2048 -nodes -keyout k.pem -out c.pem -days 2 -subj /CN=CloudStandIn -addext subjectAltName=" & san)
        ' This packs c.pem and k.pem into c.pfx with an empty export password, using SHA1/3DES
        ' protection and a SHA1 MAC instead of openssl's defaults.
        Openssl("pkcs12 -export -in c.pem -inkey k.pem -out c.pfx -passout pass: -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1")
        Dim cHash = New X509Certificate2(Path.Combine(mDatos, "c.pem")).GetCertHashString()
        ' This replaces any earlier callback for the whole process. A certificate passes if normal
        ' validation has no errors, or if its thumbprint equals the one generated above.
        ServicePointManager.ServerCertificateValidationCallback = Function(s, c, ch, e) e = SslPolicyErrors.None OrElse c.GetCertHashString() = cHash
        Dim actuales = File.ReadAllText("/etc/hosts")
        Dim faltan = Hosts.Where(Function(h) Not Text.RegularExpressions.Regex.IsMatch(actuales, "^127\.0\.0\.2\s+" & Text.RegularExpressions.Regex.Escape(h) & "\s*$", Text.RegularExpressions.RegexOptions.Multiline))
        ' Only missing lines are appended, so repeated runs do not pile up duplicates. The process
        ' needs write access to /etc/hosts.
        If faltan.Any() Then File.AppendAllText("/etc/hosts", String.Concat(faltan.Select(Function(h) "127.0.0.2 " & h & vbLf)))
        CloudStandIn.Program.Start(Path.Combine(mDatos, "c.pfx"), mDatos, "127.0.0.2", 443, 2121)
        Return mDatos
    End Function

    Private Sub Openssl(args As String)
        Using p = Process.Start(New ProcessStartInfo("openssl", args) With {.WorkingDirectory = mDatos, .UseShellExecute = False, .RedirectStandardError = True})
            ' Standard error is drained before WaitForExit so a full pipe cannot stall openssl.
            ' The output is discarded, so a failed command shows up only later as a missing file.
            p.StandardError.ReadToEnd()
            p.WaitForExit()
        End Using
    End Sub
End Module
