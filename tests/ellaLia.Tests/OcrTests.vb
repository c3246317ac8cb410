Imports ellaLia

Public Class OcrTests
    <Fact>
    Public Sub A_picture_becomes_a_PDF_page_with_a_licensed_engine()
        ' The same key is set on the engine class and passed to newGeneraPDF.
        NSOCRLib.NSOCRClass.AcceptedLicenseKey = "clave-de-prueba"
        Dim cDir As String = Nothing
        Dim oGenera = NewApp(cDir).newGeneraPDF("clave-de-prueba")
        Dim oImage As Image = New Bitmap(300, 400)

        Dim aPdf = oGenera.Save_IMGtoOCRPdf_A(oImage)

        Dim oReader As New PdfReader(aPdf)
        Assert.Equal(1, oReader.NumberOfPages)
        ' 225 points is 300 pixels at 96 per inch (300 × 72 / 96); the last assertion expects the
        ' method to clear the caller's image variable.
        Assert.Equal(225.0F, oReader.GetPageSize(1).Width, 1)
        Assert.Null(oImage)
    End Sub
End Class
