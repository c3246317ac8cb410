Imports Patagames.Pdf.Net
Imports Patagames.Pdf.Enums

''' <summary>
''' The viewer's model of one PDF file: opens it for the viewer control and renders pages.
''' </summary>
Public Class clsPdfViewer
    Public Property pRutaFicheroTemporal As String

    Friend Sub New(ByVal oApplication As Application, ByVal cRutaFichero As String)
        pRutaFicheroTemporal = clsUtils.CopyToTemp(oApplication, cRutaFichero)
    End Sub

    Public Function OpenDocument() As PdfDocument
        Return PdfDocument.Load(pRutaFicheroTemporal)
    End Function

    ''' <summary>
    ''' Renders page nPage (0-based) at its size in points into a new bitmap, handed back in oImg for the caller to dispose.
    ''' </summary>
    Public Function RasterizePage(ByVal nPage As Integer, ByRef oImg As PdfBitmap) As Image
        Using oDoc = OpenDocument(), oPage = oDoc.Pages(nPage)
            oImg = New PdfBitmap(CInt(oPage.Width), CInt(oPage.Height), True)
            oPage.Render(oImg, New Rectangle(0, 0, oImg.Image.Width, oImg.Image.Height), PageRotate.Normal, RenderFlags.FPDF_LCD_TEXT)
        End Using
        Return oImg.Image
    End Function
End Class
