Imports System.Collections.Generic
Imports System.Linq
Imports System.IO

Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.io
Imports System.Security.Cryptography.X509Certificates

Imports System.Security.Cryptography
Imports System.Security.Cryptography.Pkcs

Imports Org.BouncyCastle.Cms
Imports Org.BouncyCastle.X509
Imports Org.BouncyCastle.Security
Imports Org.BouncyCastle.Tsp
Imports Org.BouncyCastle.Asn1
Imports Org.BouncyCastle.Crypto
Imports Org.BouncyCastle.Math

Imports Org.BouncyCastle.Asn1.Tsp
Imports Org.BouncyCastle.Tsp.Tests
Imports Org.BouncyCastle.Asn1.Cmp
Imports Org.BouncyCastle.Asn1.Cms

Imports System.Net

Imports Patagames.Pdf.Net
Imports Patagames.Pdf.Net.Controls.WinForms
Imports Patagames.Pdf.Net.Controls

Public Class clsSigner

#Region "Variables privadas"
    Private m_cAliasCertificate As String = ""
    Private m_cSourcePDF As String = ""
    Private m_cTargetPDF As String = ""
    Private m_bAppendSign As Boolean = True
#End Region

#Region "Variables públicas"
    Public Enum eHash
        SHA1 = 0
        SHA256 = 1
        SHA384 = 2
        SHA512 = 3
        RIPEMD160 = 4
    End Enum
#End Region
    Private m_eHash As eHash = eHash.SHA1
    Public Property Hash As eHash
        Get
            Return m_eHash
        End Get
        Set(value As eHash)
            m_eHash = value
        End Set
    End Property
    Public Sub New()
    End Sub

    Public Function GetHash() As String
        Select Case m_eHash
            Case eHash.SHA1
                Return "SHA1"
            Case eHash.SHA256
                Return "SHA256"
            Case eHash.SHA384
                Return "SHA384"
            Case eHash.SHA512
                Return "SHA512"
            Case eHash.RIPEMD160
                Return "RIPEMD160"
            Case Else
                Return "SHA1"
        End Select
    End Function


    Public Function GetCertificateList() As List(Of miItemCertificates)
        Dim InfoList As New List(Of miItemCertificates)

        Try
            Dim store As New X509Store(StoreLocation.CurrentUser)
            store.Open(OpenFlags.ReadOnly)
            Dim nCounter As Integer = 0
            For Each cert In store.Certificates
                If cert.HasPrivateKey Then
                    Try
                        Dim dPass As System.Security.Cryptography.RSACryptoServiceProvider = cert.PrivateKey
                        InfoList.Add(New miItemCertificates(nCounter, cert, "(Exp:" & cert.NotAfter.ToString("dd/MM/yyyy") & ") - " & cert.GetNameInfo(X509NameType.SimpleName, False)))
                        nCounter += 1
                    Catch ex As Exception

                    End Try
                End If
            Next
            store.Close()
            Return InfoList
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function SingCounter(ByVal cSourcePDF As String) As Integer

        Dim nCounter As Integer = 0
        Try
            Dim pdfReader As New PdfReader(cSourcePDF)
            Dim af As AcroFields = pdfReader.AcroFields
            For Each Name As String In af.GetSignatureNames()
                nCounter += 1
            Next
            pdfReader.Close()
        Catch ex As Exception
            nCounter = 0
        End Try
        Return nCounter
    End Function
    Public Function oListSignatures(ByVal cSourcePDF As String) As List(Of clsInfoCertificado)
        Dim pdfReader As New iTextSharp.text.pdf.PdfReader(cSourcePDF)
        Dim af As iTextSharp.text.pdf.AcroFields = pdfReader.AcroFields
        Dim Names = af.GetSignatureNames()
        Dim nCounter As Integer = 1
        Dim lSignatures As New List(Of clsInfoCertificado)
        For Each Name As String In Names
            Dim pkcs7 As iTextSharp.text.pdf.PdfPKCS7 = af.VerifySignature(Name)
            lSignatures.Add(New clsInfoCertificado(pkcs7.SignName, pkcs7.SignDate, pkcs7.Reason, pkcs7.Location, pkcs7.Verify))
            nCounter += 1
        Next
        Try
            lSignatures.Sort(Function(x, y) ToInfoCertificateDate(x).CompareTo(ToInfoCertificateDate(y)))
        Catch ex As Exception

        End Try
        pdfReader.Close()
        Return lSignatures
    End Function
    Private Function ToInfoCertificateDate(obj As Object) As Date
        Try
            Return CDate(DirectCast(obj, clsInfoCertificado).pDateSign)
        Catch ex As Exception
            Return Date.MinValue
        End Try
    End Function

    Public Function SignHashed(mApplication As Application, nPage As Integer, oCertificate As X509Certificate2, cSourcePDF As String, cTargetPDF As String, Optional eHash As eHash = eHash.SHA1, Optional bVisibleSignature As Boolean = False, Optional nLowerLeftX As Long = 0, Optional nLowerLeftY As Long = 0, Optional nUpperRightX As Long = 0, Optional nUpperRightY As Long = 0, Optional bLockChanges As Boolean = False, Optional cReason As String = "", Optional cLocation As String = "", Optional oTVisualityType As PdfSignatureAppearance.SignatureRender = Nothing, Optional oImageFirma As iTextSharp.text.Image = Nothing) As Boolean
        Try
            Dim bnCertParser As New X509CertificateParser
            Dim bnCerts As Org.BouncyCastle.X509.X509Certificate() = {bnCertParser.ReadCertificate(oCertificate.RawData)}

            Dim reader = New PdfReader(cSourcePDF)
            Dim outStream As New System.IO.FileStream(cTargetPDF, System.IO.FileMode.Create)
            Dim oSignatureAppeareance As PdfSignatureAppearance = PdfStamper.CreateSignature(reader, outStream, Nothing, Nothing, True).SignatureAppearance

            If (bVisibleSignature = True) Then
                oSignatureAppeareance.SetVisibleSignature(New iTextSharp.text.Rectangle(nLowerLeftX, nLowerLeftY, nUpperRightX, nUpperRightY), nPage, Nothing)
            End If
            oSignatureAppeareance.SignDate = Date.Now
            oSignatureAppeareance.SetCrypto(Nothing, bnCerts, Nothing, Nothing)
            If cReason <> "" Then
                oSignatureAppeareance.Reason = cReason
            End If
            If cLocation <> "" Then
                oSignatureAppeareance.Location = cLocation
            End If
            If oImageFirma IsNot Nothing Then
                oSignatureAppeareance.Render = PdfSignatureAppearance.SignatureRender.GraphicAndDescription
                oSignatureAppeareance.SignatureGraphic = oImageFirma
            Else
                oSignatureAppeareance.Render = oTVisualityType
            End If
            oSignatureAppeareance.Acro6Layers = True

            Dim signature As New PdfSignature(PdfName.AdobePpklite, PdfName.AdbePkcs7Detached)
            signature.Date = New PdfDate(oSignatureAppeareance.SignDate)
            signature.Name = PdfPKCS7.GetSubjectFields(bnCerts(0)).GetField("CN")

            If oSignatureAppeareance.Reason <> "" Then
                signature.Reason = oSignatureAppeareance.Reason
            End If
            If oSignatureAppeareance.Location <> "" Then
                signature.Location = oSignatureAppeareance.Location
            End If
            oSignatureAppeareance.CryptoDictionary = signature

            Dim estimatedSize As Integer = 20000

            Dim exc As New System.util.NullValueDictionary(Of PdfName, Integer)
            exc(PdfName.CONTENTS) = (estimatedSize * 2) + 2


            oSignatureAppeareance.PreClose(exc)


            Dim s As System.IO.Stream = oSignatureAppeareance.RangeStream
            Dim i As Integer = 0
            Dim buf(8191) As Byte
            Dim ms As New System.IO.MemoryStream
            i = s.Read(buf, 0, 8192)
            While i > 0
                ms.Write(buf, 0, i)
                i = s.Read(buf, 0, 8192)
            End While
            Dim cHash = ""
            Select Case eHash
                Case eHash.SHA1
                    cHash = "SHA1"
                Case eHash.SHA256
                    cHash = "SHA256"
                Case eHash.SHA384
                    cHash = "SHA384"
                Case eHash.SHA512
                    cHash = "SHA512"
                Case eHash.RIPEMD160
                    cHash = "RIPEMD160"
                Case Else
                    cHash = "SHA1"
            End Select
            Dim outc = SignMsg(ms.ToArray, oCertificate, cHash)

            Dim outc2(estimatedSize - 1) As Byte
            Dim dic2 As New PdfDictionary()

            Array.Copy(outc, 0, outc2, 0, outc.Length)

            dic2.Put(PdfName.CONTENTS, New PdfString(outc2).SetHexWriting(True))
            oSignatureAppeareance.Close(dic2)
            outStream.Close()

            Return True
        Catch ex As Exception
            If ex.HResult = -2146232800 Then
                Throw
            End If
            Return False
        End Try
    End Function


    Private Function SignMsg(ByVal Message As Byte(), ByVal SignerCertificate As X509Certificate2, cHash As String) As Byte()
        Dim signedContent = New System.Security.Cryptography.Pkcs.ContentInfo(Message)
        Dim SignedCms = New SignedCms(signedContent, True)
        Dim csigner = New CmsSigner(SignerCertificate)
        Dim o As New System.Security.Cryptography.Oid
        o.FriendlyName = cHash
        csigner.DigestAlgorithm = o
        csigner.IncludeOption = X509IncludeOption.EndCertOnly
        SignedCms.ComputeSignature(csigner, False)

        Dim output As Byte() = SignedCms.Encode()

        Dim oCmsSignedData = New CmsSignedData(output)
        Dim list = New List(Of SignerInformation)
        Dim [oids] = "1.2.840.113549.1.9.16.2.14" ' OID for id-aa-signatureTimeStampToken 


        For Each signer As SignerInformation In oCmsSignedData.GetSignerInfos().GetSigners()

            Dim messageSignature As Byte() = signer.GetSignature()
            Dim md As Byte() = System.Security.Cryptography.SHA256.Create().ComputeHash(messageSignature)
            Dim error_Renamed As String = ""
            Dim tsToken = clsSigner.GetTimestampToken(TspAlgorithms.Sha256, "http://tsa.izenpe.com", "", "", md, error_Renamed)


            Dim unauthAttributes As New Dictionary(Of DerObjectIdentifier, Object)

            Dim input As Asn1InputStream = New Asn1InputStream(tsToken)

            Dim token As Asn1Object = input.ReadObject()

            Dim setBut = New DerSet(token)

            Dim attribute = New Org.BouncyCastle.Asn1.Cms.Attribute(New DerObjectIdentifier([oids]), setBut)

            unauthAttributes.Add(New DerObjectIdentifier([oids]), attribute)

            Dim attributes = New AttributeTable(unauthAttributes)

            list.Add(SignerInformation.ReplaceUnsignedAttributes(signer, attributes))

        Next
        Dim signerInformationStore = New SignerInformationStore(list)

        Return CmsSignedData.ReplaceSigners(oCmsSignedData, signerInformationStore).GetEncoded()
    End Function
    Public Shared Function GetTimestampToken(tsaAlgorithmsOID As String,
tsaURL As String,
    tsaUserName As String,
    tsaPassword As String,
 imprint As Byte(), ByRef [error] As String) As Byte()

        Dim tsqGenerator = New TimeStampRequestGenerator()
        tsqGenerator.SetCertReq(True)

        Dim nonce = BigInteger.ValueOf(DateTime.Now.Ticks)
        Dim request = tsqGenerator.Generate(tsaAlgorithmsOID, imprint, nonce)

        Dim requestBytes As Byte() = request.GetEncoded()

        Dim responseBytes As Byte() = GetTSAResponse(tsaURL, tsaUserName, tsaPassword, requestBytes)

        Dim response = New TimeStampResponse(responseBytes)

        response.Validate(request)

        Dim failure As PkiFailureInfo = response.GetFailInfo()
        Dim value = If(failure Is Nothing, 0, failure.IntValue)
        If value <> 0 Then
            [error] = String.Format("TSA_URL_ERROR", tsaURL, value)
            Return Nothing
        End If

        Dim tsToken = response.TimeStampToken

        If tsToken Is Nothing Then
            [error] = String.Format("TSA_READ_ERROR", tsaURL)
            Return Nothing
        End If

        Dim encoded As Byte() = tsToken.GetEncoded()
        Return encoded
    End Function

    Protected Shared Function GetTSAResponse(tsaURL As String, tsaUserName As String, tsaPassword As String, requestBytes As Byte()) As Byte()

        Dim con As HttpWebRequest = DirectCast(WebRequest.Create(New Uri(tsaURL)), HttpWebRequest)
        con.ContentType = "application/timestamp-query"
        con.ContentLength = CLng(requestBytes.Length)
        con.Method = "POST"

        If tsaUserName IsNot Nothing AndAlso tsaUserName <> "" Then
            Dim authInfo As String = tsaUserName & ":" & tsaPassword
            Dim cache As New CredentialCache()
            cache.Add(New Uri(tsaURL), "Basic", New NetworkCredential(tsaUserName, tsaPassword, tsaURL))
            con.Credentials = cache
        End If


        Dim outp As Stream = con.GetRequestStream()
        outp.Write(requestBytes, 0, requestBytes.Length)
        outp.Close()


        Dim inp As Stream
        Dim response As WebResponse = con.GetResponse()
        inp = response.GetResponseStream()
        Dim bout = New MemoryStream()
        Dim buffer = New Byte(4095) {}
        Dim data As Byte()

        Using memoryStream As MemoryStream = New MemoryStream()
            Dim num = 0

            Do
                num = inp.Read(buffer, 0, buffer.Length)
                memoryStream.Write(buffer, 0, num)
            Loop While num <> 0

            data = memoryStream.ToArray()

        End Using

        response.Close()
        Return data
    End Function
    Public Class ExcepcionJavaNoInstalado
        Inherits Exception

        Public Sub New()
            MyBase.New("No se encuentra la maquina virtual de java, vaya a la página de java e instalela.")
        End Sub

        Public Sub New(ByVal mensaje As String)
            MyBase.New(mensaje)
        End Sub

        Public Sub New(ByVal mensaje As String, ByVal inner As Exception)
            MyBase.New(mensaje, inner)
        End Sub

        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class
End Class
