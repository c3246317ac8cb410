Imports System.IO
Imports System.Drawing.Imaging
Imports iTextSharp.text.pdf
Imports iTextSharp.text.xml.xmp

''' <summary>
''' Rewrites a PDF to another file with iTextSharp, whose reader rebuilds a broken cross-reference
''' table, so it also repairs files PdfSharp cannot open.
''' </summary>
Public Class clsLTSavePDF
    ''' <summary>
    ''' Standard re-encodes RGB JPEG pictures at quality 75 where that makes them smaller.
    ''' </summary>
    Public Enum eQuality
        Ninguna = 0
        Standard = 1
    End Enum

    ''' <summary>
    ''' PDF1A writes PDF 1.4 with the PDF/A-1b identification in its XMP metadata.
    ''' </summary>
    Public Enum eTypePdf
        Normal = 0
        PDF1A = 1
    End Enum

    Private m_cInputFile As String
    Private m_cOutputFile As String
    Private m_eQuality As eQuality
    Private m_eTypePdf As eTypePdf
    Private m_cAuthor As String

    Public Sub New(ByVal cInputFile As String, ByVal cOutputFile As String, ByVal mQuality As eQuality, ByVal mTypePdf As eTypePdf, ByVal cAuthor As String)
        m_cInputFile = cInputFile
        m_cOutputFile = cOutputFile
        m_eQuality = mQuality
        m_eTypePdf = mTypePdf
        m_cAuthor = cAuthor
    End Sub

    Public Sub ExecuteLTSavePDF()
        ' The reader holds the whole document and stays open until the stamper has written the
        ' output.
        Dim oReader As New PdfReader(m_cInputFile)
        ' Runs before the stamper is created, so the replaced image streams are what gets written
        ' out.
        If m_eQuality = eQuality.Standard Then RecompressImages(oReader)
        Using oOutput As New FileStream(m_cOutputFile, FileMode.Create)
            ' The '4'c argument makes the stamper write a PDF 1.4 header, as PDF/A-1 requires.
            Dim oStamper = If(m_eTypePdf = eTypePdf.PDF1A, New PdfStamper(oReader, oOutput, "4"c), New PdfStamper(oReader, oOutput))
            ' Used only as input to XmpWriter. It stays empty unless an author is given.
            Dim oInfo As New PdfDictionary()
            If m_cAuthor <> "" Then
                ' MoreInfo sets Author in the document's Info dictionary, while oInfo carries the
                ' same value into the XMP.
                oStamper.MoreInfo = New System.util.NullValueDictionary(Of String, String) From {{"Author", m_cAuthor}}
                oInfo.Put(PdfName.Author, New PdfString(m_cAuthor, PdfObject.TEXT_UNICODE))
            End If
            If m_eTypePdf = eTypePdf.PDF1A Then
                Dim oXmp As New MemoryStream()
                ' PDFA1B writes the PDF/A part 1, conformance B identification. Close completes
                ' the XMP packet before ToArray reads it.
                Dim oXmpWriter As New XmpWriter(oXmp, oInfo, PdfWriter.PDFA1B)
                oXmpWriter.Close()
                oStamper.XmpMetadata = oXmp.ToArray()
            End If
            ' Close writes the output. It must happen inside the Using, before the file stream is
            ' disposed.
            oStamper.Close()
        End Using
        oReader.Close()
    End Sub

    Private Sub RecompressImages(ByVal oReader As PdfReader)
        Dim oJpeg = ImageCodecInfo.GetImageEncoders().First(Function(c) c.FormatID = ImageFormat.Jpeg.Guid)
        Dim oParams As New EncoderParameters(1)
        oParams.Param(0) = New EncoderParameter(Encoder.Quality, 75L)
        ' Visits every object number. Free or non-stream entries give Nothing from TryCast and are
        ' skipped.
        For i As Integer = 0 To oReader.XrefSize - 1
            Dim oStream = TryCast(oReader.GetPdfObject(i), PRStream)
            ' Only streams whose Filter is the single name DCTDecode and whose colour space is
            ' DeviceRGB qualify. A filter array, CMYK or grey image is left alone.
            If oStream Is Nothing OrElse Not PdfName.Dctdecode.Equals(oStream.Get(PdfName.Filter)) OrElse Not PdfName.Devicergb.Equals(oStream.Get(PdfName.Colorspace)) Then Continue For
            Dim aOriginal = PdfReader.GetStreamBytesRaw(oStream)
            Using oImage = Image.FromStream(New MemoryStream(aOriginal)), oNew As New MemoryStream()
                oImage.Save(oNew, oJpeg, oParams)
                ' The smaller one is kept. A 120000-byte picture re-encoded to 80000 bytes is
                ' replaced, while one that grows to 130000 keeps its original bytes.
                If oNew.Length < aOriginal.Length Then
                    oStream.SetData(oNew.ToArray(), False)
                    ' SetData without compression removes the Filter entry, so DCTDecode is put
                    ' back to keep the bytes read as JPEG.
                    oStream.Put(PdfName.Filter, PdfName.Dctdecode)
                End If
            End Using
        Next
    End Sub
End Class
