Imports ellaLia

''' <summary>
''' xUnit makes a new instance for each test, so every test gets its own temporary folder and its
''' own SOLROLIASharp.
''' </summary>
Public Class PdfJobsTests
    Private ReadOnly mDir As String = NewDir()
    Private ReadOnly mSharp As New SOLROLIASharp()

    Private Function Pdf(cName As String, nPages As Integer, Optional cText As String = "") As String
        Return MakePdf(Path.Combine(mDir, cName), nPages, cText)
    End Function

    <Fact>
    Public Sub Combine_joins_three_documents_in_order()
        ' One, two and three pages give six; page 6 must hold the paragraph of the third page of
        ' c.pdf, which shows the inputs keep their order.
        Dim aResult = mSharp.Combine(New List(Of Byte()) From {File.ReadAllBytes(Pdf("a.pdf", 1, "A")), File.ReadAllBytes(Pdf("b.pdf", 2, "B")), File.ReadAllBytes(Pdf("c.pdf", 3, "C"))})
        Dim oReader As New PdfReader(aResult)
        Assert.Equal(6, oReader.NumberOfPages)
        Assert.Contains("(Page 3 C)", Text.Encoding.ASCII.GetString(oReader.GetPageContent(6)))
    End Sub

    <Fact>
    Public Sub Combine_of_two_files_repairs_a_damaged_one()
        Dim cDamaged = Pdf("rota.pdf", 2)
        Dim aBytes = File.ReadAllBytes(cDamaged)
        Dim nXref = Text.Encoding.ASCII.GetString(aBytes).LastIndexOf("startxref")
        ' The file is cut at its last startxref and given a bogus offset of 999, so the
        ' cross-reference table can't be located; PdfSharp's import mode rejects it, yet Combine
        ' must still yield its two pages plus b.pdf's three, five in all.
        File.WriteAllBytes(cDamaged, aBytes.Take(nXref).Concat(Text.Encoding.ASCII.GetBytes("startxref" & vbLf & "999" & vbLf & "%%EOF")).ToArray())
        Assert.ThrowsAny(Of Exception)(Function() PdfSharp.Pdf.IO.PdfReader.Open(cDamaged, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import))

        mSharp.Combine(cDamaged, Pdf("b.pdf", 3), Path.Combine(mDir, "out.pdf"))

        Assert.Equal(5, PageCount(Path.Combine(mDir, "out.pdf")))
    End Sub

    <Fact>
    Public Sub SaveFileBytes_takes_the_inclusive_range()
        ' Pages 2 to 4 of a five-page file, both ends included, give three; the first output page
        ' is the old page 2, whose empty extra text leaves a trailing space in the paragraph.
        Dim oReader As New PdfReader(mSharp.SaveFileBytes(Pdf("a.pdf", 5), 5, 2, 4))
        Assert.Equal(3, oReader.NumberOfPages)
        Assert.Contains("(Page 2 )", Text.Encoding.ASCII.GetString(oReader.GetPageContent(1)))
    End Sub

    <Fact>
    Public Sub SeparaPorTamano_writes_parts_under_the_limit()
        Dim oRnd As New Random(7)
        ' A seeded sequence of random hex numbers gives every page the same reproducible amount of
        ' text from run to run.
        Dim cIn = Pdf("big.pdf", 6, String.Join(" ", Enumerable.Range(0, 250).Select(Function(i) oRnd.Next().ToString("X"))))
        ' The limit, in megabytes, is 2.5 times the size of a one-page extract, which is why the
        ' test accepts between two and five parts rather than an exact count.
        Dim nLimit = mSharp.SaveFileBytes(cIn, 6, 1, 1).Length * 2.5 / 1024 / 1024
        Dim cApp As String = Nothing
        Dim nEvents = 0
        ' The handler counts ActuValue events; at least one per page of the six-page input is
        ' expected.
        AddHandler mSharp.ActuValue, Sub(n, t) nEvents += 1
        Dim cOut = Path.Combine(mDir, "part")

        mSharp.SeparaPorTamano(NewApp(cApp), cIn, cOut, 1, nLimit)

        Dim aParts = Directory.GetFiles(mDir, "part_*.pdf")
        Assert.InRange(aParts.Length, 2, 5)
        Assert.Equal(6, aParts.Sum(Function(p) PageCount(p)))
        Assert.All(aParts, Sub(p) Assert.True(New FileInfo(p).Length / 1024 / 1024 <= nLimit))
        Assert.True(nEvents >= 6)
    End Sub

    <Theory>
    <InlineData(clsLTSavePDF.eQuality.Ninguna, clsLTSavePDF.eTypePdf.Normal)>
    <InlineData(clsLTSavePDF.eQuality.Standard, clsLTSavePDF.eTypePdf.Normal)>
    <InlineData(clsLTSavePDF.eQuality.Ninguna, clsLTSavePDF.eTypePdf.PDF1A)>
    <InlineData(clsLTSavePDF.eQuality.Standard, clsLTSavePDF.eTypePdf.PDF1A)>
    Public Sub SaveFile_writes_quality_type_and_author(eQuality As clsLTSavePDF.eQuality, eType As clsLTSavePDF.eTypePdf)
        ' A noisy JPEG saved at quality 100 leaves room for the Standard setting to shrink it.
        Dim aJpeg = MakeJpeg()
        Dim cIn = MakePdf(Path.Combine(mDir, "in.pdf"), 2, "", aJpeg)
        Dim cOut = Path.Combine(mDir, "out.pdf")

        mSharp.SaveFile(cIn, cOut, eQuality, "Autora", eType)

        Dim oReader As New PdfReader(cOut)
        Assert.Equal(2, oReader.NumberOfPages)
        Assert.Equal("Autora", oReader.Info("Author"))
        ' Takes the first stream filtered with DCTDecode, the embedded JPEG, and compares its
        ' length with the original: it must be smaller exactly when the quality is Standard.
        Dim nJpeg = Enumerable.Range(0, oReader.XrefSize).Select(Function(i) TryCast(oReader.GetPdfObject(i), PRStream)).First(Function(s) s IsNot Nothing AndAlso PdfName.Dctdecode.Equals(s.Get(PdfName.Filter))).Length
        Assert.Equal(eQuality = clsLTSavePDF.eQuality.Standard, nJpeg < aJpeg.Length)
        ' PDF/A is recognised by a pdfaid:part entry in the XMP metadata; when present the version
        ' character must be '4', that is PDF 1.4.
        Dim bPdfA = oReader.Metadata IsNot Nothing AndAlso Text.Encoding.UTF8.GetString(oReader.Metadata).Contains("pdfaid:part")
        Assert.Equal(eType = clsLTSavePDF.eTypePdf.PDF1A, bPdfA)
        If bPdfA Then Assert.Equal("4"c, oReader.PdfVersion)
    End Sub

    <Fact>
    Public Sub AddSellotoPage_stamps_a_template_on_the_chosen_page()
        Dim cApp As String = Nothing
        Dim oApp = NewApp(cApp)
        Dim oSello = clsSello.Deserializer(File.ReadAllText(oApp.Config.RutaSellos & "Notificado con fecha (rojo).xml"))
        Dim cIn = Pdf("in.pdf", 3)
        Dim cOut = Path.Combine(mDir, "sellado.pdf")

        ' The expected XObject on reader page 2 and none on page 1 show that the page argument 1
        ' counts from zero; MakePdf's pages use no XObjects of their own.
        mSharp.AddSellotoPage(oApp, 1, oSello.GetThumbnailSello(oSello.pWidthSello, oSello.pHeightSello), New PointF(50, 50), cIn, cOut, 3)

        Dim oReader As New PdfReader(cOut)
        Assert.Equal(3, oReader.NumberOfPages)
        Dim XObjects = Function(n As Integer) oReader.GetPageN(n).GetAsDict(PdfName.Resources).GetAsDict(PdfName.Xobject)
        Assert.NotNull(XObjects(2))
        Assert.Null(XObjects(1))
        ' The application's Temp folder must be left empty afterwards.
        Assert.Empty(Directory.GetFiles(Path.Combine(cApp, "Temp")))
    End Sub

    <Fact>
    Public Sub Attachments_are_added_listed_read_and_removed()
        Dim oAdjuntos As New clsAdjuntos()
        Dim cNota = Path.Combine(mDir, "nota.txt")
        File.WriteAllText(cNota, "contenido")
        Dim cPdf = Path.Combine(mDir, "adj.pdf")
        File.WriteAllBytes(cPdf, oAdjuntos.IncluirAdjunto(File.ReadAllBytes(Pdf("in.pdf", 1)), cNota))

        Assert.Equal(1, oAdjuntos.LeerNumAdjuntos(cPdf))
        ' The first entry of the first row read back is the attachment's file name without its
        ' folder.
        Assert.Equal("nota.txt", oAdjuntos.LeerAdjuntos(cPdf)(0)(0).ToString())
        Assert.Equal("contenido", Text.Encoding.UTF8.GetString(oAdjuntos.GetAdjunto(cPdf, "nota.txt")))
        Dim cSin = Path.Combine(mDir, "sin.pdf")
        Assert.True(oAdjuntos.RemoveAdjunto(cPdf, cSin, "nota.txt"))
        Assert.Equal(0, oAdjuntos.LeerNumAdjuntos(cSin))
        ' Once the attachment is gone, a second removal by the same name reports False.
        Assert.False(oAdjuntos.RemoveAdjunto(cSin, Path.Combine(mDir, "x.pdf"), "nota.txt"))
    End Sub

    <Fact>
    Public Sub SingCounter_counts_signatures()
        Dim cIn = Pdf("in.pdf", 1)
        Dim oGen As New Org.BouncyCastle.Crypto.Generators.RsaKeyPairGenerator()
        ' A 1024-bit RSA key and a self-signed certificate valid from a day ago to a day ahead are
        ' enough for one signature.
        oGen.Init(New Org.BouncyCastle.Crypto.KeyGenerationParameters(New Org.BouncyCastle.Security.SecureRandom(), 1024))
        Dim oKeys = oGen.GenerateKeyPair()
        Dim oCertGen As New Org.BouncyCastle.X509.X509V3CertificateGenerator()
        Dim oName As New Org.BouncyCastle.Asn1.X509.X509Name("CN=Prueba")
        oCertGen.SetSerialNumber(Org.BouncyCastle.Math.BigInteger.One)
        oCertGen.SetIssuerDN(oName)
        oCertGen.SetSubjectDN(oName)
        oCertGen.SetNotBefore(Date.UtcNow.AddDays(-1))
        oCertGen.SetNotAfter(Date.UtcNow.AddDays(1))
        oCertGen.SetPublicKey(oKeys.Public)
        Dim oCert = oCertGen.Generate(New Org.BouncyCastle.Crypto.Operators.Asn1SignatureFactory("SHA256WithRSA", oKeys.Private))
        Dim cSigned = Path.Combine(mDir, "firmado.pdf")
        Using oOut As New FileStream(cSigned, FileMode.Create)
            Dim oStamper = PdfStamper.CreateSignature(New PdfReader(cIn), oOut, Chr(0))
            oStamper.SignatureAppearance.SetCrypto(oKeys.Private, {oCert}, Nothing, PdfSignatureAppearance.SelfSigned)
            oStamper.Close()
        End Using
        Dim oSigner As New clsSigner()

        Assert.Equal(1, oSigner.SingCounter(cSigned))
        Assert.Equal(0, oSigner.SingCounter(cIn))
        ' A missing file counts as zero signatures instead of raising an error.
        Assert.Equal(0, oSigner.SingCounter(Path.Combine(mDir, "no.pdf")))
    End Sub

    <Fact>
    Public Sub RasterizePage_renders_the_page()
        Dim cApp As String = Nothing
        Dim oApp = NewApp(cApp)
        Dim oBitmap As Patagames.Pdf.Net.PdfBitmap = Nothing

        Dim oImage = mSharp.RasterizePage(oApp.newPdfViewer(oApp, Pdf("in.pdf", 2)), 1, oBitmap)

        Assert.Equal(New Size(595, 842), oImage.Size)
        ' The page is 595 by 842 pixels, one per point; the red square spans x 100-300 and y
        ' 500-700 from the bottom, so y 600 becomes row 242, where x 200 is red and x 400 white.
        Assert.Equal(Color.Red.ToArgb(), oImage.GetPixel(200, 842 - 600).ToArgb())
        Assert.Equal(Color.White.ToArgb(), oImage.GetPixel(400, 842 - 600).ToArgb())
        ' The bitmap comes back through the ByRef argument and is the caller's to dispose.
        oBitmap.Dispose()
    End Sub
End Class
