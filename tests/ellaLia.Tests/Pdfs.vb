Imports iTextSharp.text

' Mono's loader fails on iTextSharp's types when test classes start them in parallel.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Test files made in code.</summary>
Friend Module Pdfs
    ''' <summary>A new empty folder, without its trailing separator.</summary>
    Friend Function NewDir() As String
        Dim cDir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(cDir)
        Return cDir
    End Function

    ''' <summary>The program's objects over a new folder, given with the trailing "\" the program uses.</summary>
    Friend Function NewApp(ByRef cDir As String) As ellaLia.Application
        cDir = NewDir()
        Return New ellaLia.Application(cDir & "\", False)
    End Function

    ''' <summary>A4 pages with a red square at (100,500)-(300,700), optional text and JPEG picture.</summary>
    Friend Function MakePdf(cFile As String, nPages As Integer, Optional cText As String = "", Optional aJpeg As Byte() = Nothing) As String
        Using oFile As New FileStream(cFile, FileMode.Create)
            Dim oDoc As New Document(PageSize.A4)
            Dim oWriter = PdfWriter.GetInstance(oDoc, oFile)
            oDoc.Open()
            For i = 1 To nPages
                If i > 1 Then oDoc.NewPage()
                oDoc.Add(New Paragraph("Page " & i & " " & cText))
                If aJpeg IsNot Nothing Then oDoc.Add(iTextSharp.text.Image.GetInstance(aJpeg))
                oWriter.DirectContent.SetRgbColorFill(255, 0, 0)
                oWriter.DirectContent.Rectangle(100, 500, 200, 200)
                oWriter.DirectContent.Fill()
            Next
            oDoc.Close()
        End Using
        Return cFile
    End Function

    Friend Function PageCount(aPdf As Byte()) As Integer
        Return New PdfReader(aPdf).NumberOfPages
    End Function

    Friend Function PageCount(cFile As String) As Integer
        Return PageCount(File.ReadAllBytes(cFile))
    End Function

    ''' <summary>A noisy picture as JPEG at quality 100.</summary>
    Friend Function MakeJpeg() As Byte()
        Dim oRnd As New Random(1)
        Using oBmp As New Bitmap(200, 150), oStream As New MemoryStream()
            For x = 0 To 199
                For y = 0 To 149
                    oBmp.SetPixel(x, y, Color.FromArgb(oRnd.Next(256), x, y))
                Next
            Next
            Dim oCodec = Imaging.ImageCodecInfo.GetImageEncoders().First(Function(c) c.FormatID = Imaging.ImageFormat.Jpeg.Guid)
            Dim oParams As New Imaging.EncoderParameters(1)
            oParams.Param(0) = New Imaging.EncoderParameter(Imaging.Encoder.Quality, 100L)
            oBmp.Save(oStream, oCodec, oParams)
            Return oStream.ToArray()
        End Using
    End Function
End Module
