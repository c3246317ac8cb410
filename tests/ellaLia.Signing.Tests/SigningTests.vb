Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Security.Cryptography.X509Certificates
Imports Org.BouncyCastle.Crypto.Generators
Imports Org.BouncyCastle.Crypto.Operators
Imports Org.BouncyCastle.Pkcs
Imports Org.BouncyCastle.Security
Imports Xunit

' ellaLia's signer against the timestamp stand-in and the support mail against the SMTP stand-in.
' The names in the code point here through /etc/hosts (written by .ci/run; added here when missing).
Public Class SigningTests
    Private Shared ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory

    Private Shared Sub PointHostHere(name As String)
        ' Field 0 of each line is the address, and the host may appear in any later field. A host
        ' already mapped to any address is left as it is.
        Dim known = File.ReadAllLines("/etc/hosts").Any(Function(l) l.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries).Skip(1).Contains(name))
        If Not known Then File.AppendAllText("/etc/hosts", "127.0.0.1 " & name & vbLf)
    End Sub

    ' Waits (up to a minute) while another test run holds the port.
    Private Shared Function StartStandIn(exe As String, args As String) As Process
        For i = 1 To 60
            Dim p = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(Bin, exe) & """ " & args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            If If(p.StandardOutput.ReadLine(), "").Contains("listening") Then Return p
            ' Otherwise the process has stopped, for example because the port is busy. The loop
            ' then waits a second and tries again, for up to 60 tries.
            p.WaitForExit()
            Threading.Thread.Sleep(1000)
        Next
        Throw New TimeoutException(exe & " could not listen")
    End Function

    Private Shared Sub StopStandIn(p As Process)
        ' The process is killed only if still running, and the wait is capped at 5 seconds so
        ' cleanup cannot hang.
        If Not p.HasExited Then p.Kill()
        p.WaitForExit(5000)
    End Sub

    Private Shared Function NewFolder() As String
        ' The path ends with "/" so callers can append file names directly.
        Dim d = Path.Combine(Path.GetTempPath(), "ellaLiaSign_" & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(d)
        Return d
    End Function

    ' A self-signed certificate with its private key, as one installed in the user's store would be.
    Private Shared Function MakeCertificate(cn As String) As X509Certificate2
        Dim random As New SecureRandom()
        Dim kg As New RsaKeyPairGenerator()
        kg.Init(New Org.BouncyCastle.Crypto.KeyGenerationParameters(random, 2048))
        Dim keys = kg.GenerateKeyPair()
        Dim g As New Org.BouncyCastle.X509.X509V3CertificateGenerator()
        Dim name As New Org.BouncyCastle.Asn1.X509.X509Name("CN=" & cn)
        ' The serial number comes from the tick count, so certificates made in quick succession
        ' still differ.
        g.SetSerialNumber(Org.BouncyCastle.Math.BigInteger.ValueOf(Date.UtcNow.Ticks))
        g.SetIssuerDN(name) : g.SetSubjectDN(name) : g.SetPublicKey(keys.Public)
        ' The validity starts a day back so that a small clock difference cannot make the
        ' certificate not yet valid.
        g.SetNotBefore(Date.UtcNow.AddDays(-1)) : g.SetNotAfter(Date.UtcNow.AddDays(30))
        Dim cert = g.Generate(New Asn1SignatureFactory("SHA256WITHRSA", keys.Private, random))
        Dim store = New Pkcs12StoreBuilder().Build()
        store.SetKeyEntry("firma", New AsymmetricKeyEntry(keys.Private), {New X509CertificateEntry(cert)})
        Dim ms As New MemoryStream()
        store.Save(ms, "clave".ToCharArray(), random)
        ' The round trip through PKCS#12 gives an X509Certificate2 that carries the private key,
        ' which SignHashed needs for signing.
        Return New X509Certificate2(ms.ToArray(), "clave", X509KeyStorageFlags.Exportable)
    End Function

    Private Shared Function MakePdf(path As String) As String
        Dim doc As New iTextSharp.text.Document()
        Using fs As New FileStream(path, FileMode.Create)
            ' GetInstance attaches the writer to doc. doc.Close writes the PDF before the Using
            ' block closes the file stream.
            iTextSharp.text.pdf.PdfWriter.GetInstance(doc, fs)
            doc.Open()
            doc.Add(New iTextSharp.text.Paragraph("Documento a firmar"))
            doc.Close()
        End Using
        Return path
    End Function

    <Fact>
    Public Sub SignHashed_TimestampedDocument_IsListedAsValid()
        PointHostHere("tsa.izenpe.com")
        Dim dir = NewFolder()
        Dim app As New ellaLia.Application(dir, False)
        Dim src = MakePdf(dir & "original.pdf"), target = dir & "firmado.pdf"
        Dim tsa = StartStandIn("TimeStamp.exe", "")
        Try
            Dim ok = New ellaLia.clsSigner().SignHashed(app, 1, MakeCertificate("Firmante de Prueba"), src, target, ellaLia.clsSigner.eHash.SHA256, False, 0, 0, 0, 0, False, "Conforme", "Madrid")
            Assert.True(ok)
        Finally
            StopStandIn(tsa)
        End Try
        ' The signed file must hold exactly one signature, by this subject, that verifies.
        Dim firmas = New ellaLia.clsSigner().oListSignatures(target)
        Dim firma = Assert.Single(firmas)
        Assert.Equal("Firmante de Prueba", firma.pSubject)
        Assert.True(firma.pVerify)
        ' The signature carries a token that the stand-in signed.
        Dim reader As New iTextSharp.text.pdf.PdfReader(target)
        ' The timestamp token is read from the first signature field of the signed PDF.
        Dim token = reader.AcroFields.VerifySignature(reader.AcroFields.GetSignatureNames()(0)).TimeStampToken
        reader.Close()
        ' The token's signer is picked by SignerID. Validate throws unless the token's signature
        ' verifies with that certificate.
        Dim tsaCert = token.GetCertificates().EnumerateMatches(token.SignerID).Single()
        token.Validate(tsaCert)
        Assert.Equal("CN=SolroLia TSA stand-in", tsaCert.SubjectDN.ToString())
    End Sub

    <Fact>
    Public Sub SignHashed_WithoutTimestampServer_ReturnsFalse()
        PointHostHere("tsa.izenpe.com")
        Dim dir = NewFolder()
        Dim src = MakePdf(dir & "original.pdf")
        Assert.False(New ellaLia.clsSigner().SignHashed(New ellaLia.Application(dir, False), 1, MakeCertificate("Sin Sello"), src, dir & "firmado.pdf", ellaLia.clsSigner.eHash.SHA256))
    End Sub

    <Fact>
    Public Sub EnvioMailSoporte_ArrivesAtMailServer()
        PointHostHere("mail.avisos.example")
        Dim dir = NewFolder()
        File.WriteAllText(dir & "logs.txt", "linea de log")
        Dim smtp = StartStandIn("Smtp.exe", """" & dir & "mail""")
        Try
            ellaLia.clsUtils.EnvioMailSoporte("Fallo al firmar", "42", "Cliente Prueba", dir & "logs.txt")
        Finally
            StopStandIn(smtp)
        End Try
        ' Exactly one file means exactly one mail arrived.
        Dim mail = File.ReadAllText(Assert.Single(Directory.GetFiles(dir & "mail")))
        Assert.Contains("To: soporte@soporte.example", mail)
        Assert.Contains("Subject: Error en SOLROLIA (42)- Cliente Prueba", mail)
        Assert.Contains("filename=logs.txt", mail)
        ' The attachment travels base64-encoded. Since the log is short, its encoding appears as
        ' one unbroken string in the mail.
        Assert.Contains(Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("linea de log")), mail)
    End Sub
End Class
