' Stand-in for the RFC 3161 timestamp server clsSigner calls (http://tsa.izenpe.com): signs real tokens with BouncyCastle.
Imports System.IO
Imports System.Net
Imports Org.BouncyCastle.Asn1.X509
Imports Org.BouncyCastle.Crypto.Generators
Imports Org.BouncyCastle.Crypto.Operators
Imports Org.BouncyCastle.Math
Imports Org.BouncyCastle.Security
Imports Org.BouncyCastle.Tsp
Imports Org.BouncyCastle.Utilities.Collections
Imports Org.BouncyCastle.X509

Module TimeStamp
    ' Usage: TimeStamp.exe [port]  (default 80, as the URL in clsSigner implies)
    Sub Main(args As String())
        Dim port = If(args.Length > 0, args(0), "80")
        Dim random As New SecureRandom()
        Dim keyGen As New RsaKeyPairGenerator()
        keyGen.Init(New Org.BouncyCastle.Crypto.KeyGenerationParameters(random, 2048))
        Dim keys = keyGen.GenerateKeyPair()

        ' The TSA certificate: self-signed, with the critical timeStamping key usage RFC 3161 asks for.
        Dim certGen As New X509V3CertificateGenerator()
        Dim name As New X509Name("CN=SolroLia TSA stand-in")
        certGen.SetSerialNumber(BigInteger.ValueOf(DateTime.UtcNow.Ticks))
        certGen.SetIssuerDN(name)
        certGen.SetSubjectDN(name)
        certGen.SetNotBefore(DateTime.UtcNow.AddDays(-1))
        certGen.SetNotAfter(DateTime.UtcNow.AddYears(5))
        certGen.SetPublicKey(keys.Public)
        certGen.AddExtension(X509Extensions.ExtendedKeyUsage, True, New ExtendedKeyUsage(KeyPurposeID.id_kp_timeStamping))
        Dim cert = certGen.Generate(New Asn1SignatureFactory("SHA256WITHRSA", keys.Private, random))

        Dim tokenGen As New TimeStampTokenGenerator(keys.Private, cert, TspAlgorithms.Sha256, "1.3.6.1.4.1.99999.1")
        tokenGen.SetCertificates(CollectionUtilities.CreateStore({cert}))
        Dim respGen As New TimeStampResponseGenerator(tokenGen, TspAlgorithms.Allowed)

        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://*:" & port & "/")
        listener.Start()
        Console.WriteLine("TimeStamp stand-in listening on port " & port)
        Dim serial As Long = 0
        Do
            Dim ctx = listener.GetContext()
            Try
                Dim body As New MemoryStream()
                ctx.Request.InputStream.CopyTo(body)
                Dim reply As TimeStampResponse
                Try
                    Dim request As New TimeStampRequest(body.ToArray())
                    serial += 1
                    reply = respGen.Generate(request, BigInteger.ValueOf(serial), DateTime.UtcNow)
                Catch ex As Exception
                    reply = respGen.GenerateFailResponse(Org.BouncyCastle.Asn1.Cmp.PkiStatus.Rejection, Org.BouncyCastle.Asn1.Cmp.PkiFailureInfo.BadDataFormat, ex.Message)
                End Try
                Dim bytes = reply.GetEncoded()
                ctx.Response.ContentType = "application/timestamp-reply"
                ctx.Response.ContentLength64 = bytes.Length
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
                Console.WriteLine("Request " & serial & ": status " & reply.Status)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
            ctx.Response.Close()
        Loop
    End Sub
End Module
