Imports ellaLia
Imports Patagames.Pdf.Net

''' <summary>
''' The tab's jobs on the open document: merge, split, stamps, digital signature and scanning. Each
''' opens its dialog as the dialog expects and does the work with the ellaLia classes on its result.
''' </summary>
Partial Class frmDocumentos

    Private m_oGeneraPDF As clsGeneraPDF

    Private Sub Accion(sender As Object, e As EventArgs) Handles mnuUnir.Click, mnuSepararPaginas.Click, mnuSepararAuto.Click, mnuInsertarSello.Click, mnuSelloPredeterminado.Click, mnuGestionarSellos.Click, mnuFirmar.Click, OpFirma.Click, mnuEscanearNuevo.Click, mnuEscanearAnadir.Click, mnuOpcionesOCR.Click, mnuIdiomasOCR.Click
        ' Jobs on the open document need one.
        If PdfViewer1.Document Is Nothing AndAlso Not (sender Is mnuUnir OrElse sender Is mnuGestionarSellos OrElse sender Is mnuEscanearNuevo OrElse sender Is mnuOpcionesOCR OrElse sender Is mnuIdiomasOCR) Then Return
        Try
            If sender Is mnuUnir Then
                Unir()
            ElseIf sender Is mnuSepararPaginas Then
                SepararPaginas()
            ElseIf sender Is mnuSepararAuto Then
                SepararAuto()
            ElseIf sender Is mnuInsertarSello Or sender Is mnuSelloPredeterminado Or sender Is mnuGestionarSellos Then
                Sellar(sender IsNot mnuGestionarSellos, sender Is mnuSelloPredeterminado)
            ElseIf sender Is mnuFirmar Then
                Firmar()
            ElseIf sender Is OpFirma Then
                Dim frm As New frmInfoCertificados With {.pApplication = mApplication, .pCertificados = New clsSigner().oListSignatures(pRutaFicheroTemporal)}
                frm.ShowDialog(Me)
            ElseIf sender Is mnuEscanearNuevo Or sender Is mnuEscanearAnadir Then
                Escanear(sender Is mnuEscanearAnadir)
            ElseIf sender Is mnuOpcionesOCR Then
                Dim frm As New frmOptions With {.pApplication = mApplication}
                frm.ShowDialog(Me)
            Else
                ' The OCR engine resets the languages when it is made, so it is made first.
                GeneraPDF()
                Dim frm As New frmLangs With {.pApplication = mApplication}
                frm.ShowDialog(Me)
                mApplication.Config.GuardaPropiedadesOCR()
            End If
        Catch ex As Exception
            Libre()
            InformarError(ex)
        End Try
    End Sub

    ''' <summary>The OCR engine (licence key redacted), made once for the tab and handed to the scan dialog.</summary>
    Private Function GeneraPDF() As clsGeneraPDF
        If m_oGeneraPDF Is Nothing Then m_oGeneraPDF = mApplication.newGeneraPDF("LICENSE_KEY_PLACEHOLDER")
        Return m_oGeneraPDF
    End Function

    ''' <summary>Shows an edited working copy; the document keeps its file (none for a new one) and is unsaved.</summary>
    Private Sub AbrirEdicion(ByVal cTemp As String, ByVal bNuevo As Boolean)
        Dim cPrincipal As String = If(bNuevo, "", pRutaFicheroPrincipal)
        AbrirDocumento(cTemp)
        FicheroPrincipal(cPrincipal, False)
    End Sub

    ''' <summary>The list order is the join order; the result is a new document.</summary>
    Private Sub Unir()
        Dim frm As New frmUnirPDFs(mApplication, m_oclsSolroLiaSharp, Me)
        frm.ShowDialog(Me)
        If frm.pSeguir AndAlso frm.pListPDFsUnion.Count >= 2 Then
            Dim oPdfs As New List(Of Byte())
            For Each cPdf As String In frm.pListPDFsUnion
                oPdfs.Add(m_oclsSolroLiaSharp.GetFileBytes(cPdf))
            Next
            Dim cTemp As String = ScanToTemp
            IO.File.WriteAllBytes(cTemp, m_oclsSolroLiaSharp.Combine(oPdfs))
            AbrirEdicion(cTemp, True)
        End If
    End Sub

    ''' <summary>The ticked pages form one new PDF, written to the file chosen in sfdGuardar.</summary>
    Private Sub SepararPaginas()
        Dim nTotal As Integer = PdfViewer1.Document.Pages.Count
        Ocupado(My.Resources.resTitleSepararPDFs)
        Dim frm As New frmSeparaPDFs(mApplication, pRutaFicheroTemporal, m_oclsSolroLiaSharp, Me, nTotal)
        frm.ShowDialog(Me)
        ' The dialog disposed the thumbnails it was lent.
        LoadPages(True, -1)
        Dim aPag As List(Of Integer) = frm.pListPagesSepartate
        If Not frm.pSeguir OrElse aPag.Count = 0 OrElse sfdGuardar.ShowDialog(Me) <> DialogResult.OK Then Return
        Dim oTramos As New List(Of Byte())
        Dim i As Integer = 0
        While i < aPag.Count
            Dim j As Integer = i
            While j + 1 < aPag.Count AndAlso aPag(j + 1) = aPag(j) + 1
                j += 1
            End While
            oTramos.Add(m_oclsSolroLiaSharp.SaveFileBytes(pRutaFicheroTemporal, nTotal, aPag(i), aPag(j)))
            i = j + 1
        End While
        IO.File.WriteAllBytes(sfdGuardar.FileName, If(oTramos.Count = 1, oTramos(0), m_oclsSolroLiaSharp.Combine(oTramos)))
    End Sub

    ''' <summary>Parts go beside the file chosen in sfdGuardar, as name_1.pdf, name_2.pdf... (SeparaPorTamano's naming).</summary>
    Private Sub SepararAuto()
        Dim nTotal As Integer = PdfViewer1.Document.Pages.Count
        Ocupado(My.Resources.resTitleSepararPDFsAuto)
        Dim frm As New frmSeparaPDFsAuto(mApplication, pRutaFicheroTemporal, m_oclsSolroLiaSharp, Me, nTotal)
        frm.ShowDialog(Me)
        ' pManual turns False only on the dialog's accepted OK.
        If Not frm.pSeguir OrElse frm.pManual OrElse sfdGuardar.ShowDialog(Me) <> DialogResult.OK Then Return
        Dim cBase As String = IO.Path.Combine(IO.Path.GetDirectoryName(sfdGuardar.FileName), IO.Path.GetFileNameWithoutExtension(sfdGuardar.FileName))
        If frm.pAutomatico Then
            Dim n As Integer = CInt(frm.txtNPag.Text)
            For nDesde As Integer = 1 To nTotal Step n
                IO.File.WriteAllBytes(cBase & "_" & ((nDesde - 1) \ n + 1).ToString & ".pdf", m_oclsSolroLiaSharp.SaveFileBytes(pRutaFicheroTemporal, nTotal, nDesde, Math.Min(nDesde + n - 1, nTotal)))
            Next
        Else
            Ocupado(My.Resources.resTitleSepararPDFsAuto)
            Dim oProgreso As SOLROLIASharp.ActuValueEventHandler = Sub(nPag, nPags) pbMitaNo.Progreso = nPag * 100 / nPags
            AddHandler m_oclsSolroLiaSharp.ActuValue, oProgreso
            Try
                m_oclsSolroLiaSharp.SeparaPorTamano(mApplication, pRutaFicheroTemporal, cBase, 1, CDbl(frm.txtMb.Text))
            Finally
                RemoveHandler m_oclsSolroLiaSharp.ActuValue, oProgreso
                Libre()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' bInsertar stamps the current page at the place chosen in frmDesignSello (bPredeterminado with
    ''' the default stamp, accepted at once); otherwise the dialog only manages the stamp library.
    ''' </summary>
    Private Sub Sellar(ByVal bInsertar As Boolean, ByVal bPredeterminado As Boolean)
        Dim frm As frmSello
        Dim nPag As Integer = PdfViewer1.CurrentIndex
        If bInsertar Then
            Dim oPag As PdfPage = PdfViewer1.Document.Pages(nPag)
            Dim oBmp As PdfBitmap = Nothing
            frm = New frmSello(mApplication, m_oclsSolroLiaSharp.RasterizePage(mclsPdfViewer, nPag, oBmp), CInt(oPag.Width), CInt(oPag.Height), Me)
        Else
            frm = New frmSello(mApplication, Nothing, 0, 0, Me)
        End If
        frm.pApplicationDlg = mApplicationDlg
        frm.pInsertar = bInsertar
        frm.pPredeterminado = bPredeterminado
        frm.ShowDialog(Me)
        If bInsertar AndAlso frm.pSeguir AndAlso frm.pImageGenerated IsNot Nothing Then
            Dim cTemp As String = ScanToTemp
            m_oclsSolroLiaSharp.AddSellotoPage(mApplication, nPag, frm.pImageGenerated, frm.pPoint, pRutaFicheroTemporal, cTemp, PdfViewer1.Document.Pages.Count)
            AbrirEdicion(cTemp, False)
        End If
    End Sub

    ''' <summary>Signs on the current page with the certificate, hash, place and image chosen; the signed copy opens.</summary>
    Private Sub Firmar()
        Dim nPag As Integer = PdfViewer1.CurrentIndex
        Dim oPag As PdfPage = PdfViewer1.Document.Pages(nPag)
        Dim oBmp As PdfBitmap = Nothing
        Dim frm As New frmSelectorCertificados(Me, m_oclsSolroLiaSharp.RasterizePage(mclsPdfViewer, nPag, oBmp), CInt(oPag.Width), CInt(oPag.Height))
        frm.pApplication = mApplication
        frm.ShowDialog(Me)
        If Not frm.pSeguir OrElse frm.pCertificate Is Nothing Then Return
        Dim oImagen As iTextSharp.text.Image = Nothing
        If frm.pImageFirma IsNot Nothing Then
            Using ms As New IO.MemoryStream()
                frm.pImageFirma.Save(ms, Imaging.ImageFormat.Png)
                oImagen = iTextSharp.text.Image.GetInstance(ms.ToArray())
            End Using
        End If
        Dim cTemp As String = ScanToTemp
        If New clsSigner().SignHashed(mApplication, nPag + 1, frm.pCertificate, pRutaFicheroTemporal, cTemp, frm.pHash, frm.pFirmaVisible, frm.LowerLeftX, frm.LowerLeftY, frm.UpperRightX, frm.UpperRightY, frm.pLockPdf, , , , oImagen) Then
            AbrirEdicion(cTemp, False)
        End If
    End Sub

    ''' <summary>The scan dialog opens its result itself (bAnadir joins it after the open document).</summary>
    Private Sub Escanear(ByVal bAnadir As Boolean)
        Ocupado(My.Resources.resTitleEscaneando)
        Dim frm As New frmSelectEscaner With {.pParent = Me, .pApplication = mApplication, .pclsGeneraOCRPDF = GeneraPDF(), .pWcfServer = mApplicationDlg.pWcfServer, .pMultiescaneo = bAnadir, .pclsSolroLiaSharp = m_oclsSolroLiaSharp}
        frm.ShowDialog(Me)
        Libre()
    End Sub

End Class
