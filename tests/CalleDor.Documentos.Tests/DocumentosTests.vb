Imports System.IO
Imports CalleDor
Imports CalleDor.My.Resources
Imports Xunit

' The Documents tab's jobs from frmMain behind the login, each through its dialog as a user answers it.
Public Class DocumentosTests

    ''' <summary>
    ''' A pixel counts as red when red is above 200 and green and blue are below 60, so a rendered
    ''' red that is not exactly 255,0,0 still passes, while white (255,255,255) fails on green.
    ''' </summary>
    Private Shared Function Rojo(c As Color) As Boolean
        Return c.R > 200 AndAlso c.G < 60 AndAlso c.B < 60
    End Function

    ''' <summary>frmDesignSello's preview is 400x500 for an upright page; the stamp is left at (40,pY) in it.</summary>
    Private Shared Sub Coloca(f As Form, Optional pY As Integer = 50)
        ' The cast throws for any other form, so every caller checks TypeOf f Is frmDesignSello
        ' first.
        Dim d = CType(f, frmDesignSello)
        ' With a 595x842 page the positions the tests assert match a plain scale from the preview:
        ' x 40 gives 40*595/400 = 59.5, about 60; y 50 gives 50*842/500 = 84.2, about 84; y 250
        ' gives 421.
        d.pX = 40 : d.pY = pY
        Clic(d, "bkOK")
    End Sub

    <Fact>
    Public Sub UnirPideDosPdfYAbreLaUnionEnElOrdenDeLaLista()
        Dim app = Conectada()
        ' a has one page 300 points wide and b has two, 400 and 500, so each page of the join can
        ' be told by its width.
        Dim a = Pdf(app.pRuta & "a.pdf", 300), b = Pdf(app.pRuta & "b.pdf", 400, 500)
        ' File dialogs take the names in this order: b on the first Add, then a.
        Dim Ficheros As New Queue(Of String)({b, a})
        Using frm = AbreMain(app, a)
            Dim doc = Documentos(frm)
            Dim Vistos = Conducir(Sub() doc.mnuUnir.PerformClick(),
                                  Sub(f, n)
                                      Dim u = TryCast(f, frmUnirPDFs)
                                      If u Is Nothing Then
                                          Escribir(f, Ficheros.Dequeue())
                                      Else
                                          ' On turn 0 only b is listed and OK is refused, which is
                                          ' the one message box asserted below, so the dialog
                                          ' stays open for turn 1; there a is added after b, and
                                          ' moving it up gives 300, 400, 500.
                                          Clic(u, "btoAnadir")
                                          If n = 1 Then u.lstPDFs.SelectedIndex = 1 : Clic(u, "btoSubir")
                                          Clic(u, "bkOK")
                                      End If
                                  End Sub)
            Assert.Equal({Resources.resAcercaDeMsgBox1}, Vistos)
            Assert.Equal({300, 400, 500}, Anchos(doc.pRutaFicheroTemporal))
            Assert.Equal(3, doc.oPanelPaginas.Controls.Count)
            ' The join becomes a new document with no file of its own, so there is no main path
            ' and it is not marked saved.
            Assert.Equal("", doc.pRutaFicheroPrincipal)
            Assert.False(doc.m_bGuardado)
        End Using
    End Sub

    ''' <summary>The ticked pages form the new PDF; the tab's thumbnails, lent to the dialog, are whole again.</summary>
    <Fact>
    Public Sub LasPaginasMarcadasFormanElNuevoPdf()
        Dim app = Conectada()
        Using frm = AbreMain(app, Pdf(app.pRuta & "doc.pdf", 300, 400, 500, 600))
            Dim doc = Documentos(frm)
            Conducir(Sub() doc.mnuSepararPaginas.PerformClick(),
                     Sub(f, n)
                         Dim s = TryCast(f, frmSeparaPDFs)
                         If s Is Nothing Then Escribir(f, app.pRuta & "paginas.pdf") : Return
                         For Each t As UCPageThumb In s.oPanelPaginas.Controls
                             ' Page is 1-based: unticking Page 2 drops the 400-point page, which
                             ' leaves 300, 500 and 600.
                             t.chkPage.Checked = t.Page <> 2
                         Next
                         Clic(s, "bkOK")
                     End Sub)
            Assert.Equal({300, 500, 600}, Anchos(app.pRuta & "paginas.pdf"))
            ' Every thumbnail's picture must be back and 150 wide; a thumbnail left with no Image
            ' would throw here rather than fail the check.
            Assert.Equal({150, 150, 150, 150}, doc.oPanelPaginas.Controls.Cast(Of UCPageThumb).Select(Function(t) t.picImg.Image.Width))
            ' The pages went to a separate file, so the open document stays marked saved.
            Assert.True(doc.m_bGuardado)
        End Using
    End Sub

    <Fact>
    Public Sub SepararCadaNPaginasRechazaUnNumeroQueNoSepara()
        Dim app = Conectada()
        Using frm = AbreMain(app, Pdf(app.pRuta & "doc.pdf", 300, 400, 500, 600, 700))
            Dim doc = Documentos(frm)
            Dim Vistos = Conducir(Sub() doc.mnuSepararAuto.PerformClick(),
                                  Sub(f, n)
                                      Dim s = TryCast(f, frmSeparaPDFsAuto)
                                      If s Is Nothing Then Escribir(f, app.pRuta & "partes.pdf") : Return
                                      ' Turn 0 asks for 5 with five pages, which gives a single
                                      ' part; the one message box asserted below is its refusal,
                                      ' and turn 1's 2 splits the pages 2, 2 and 1.
                                      s.txtNPag.Text = If(n = 0, "5", "2")
                                      Clic(s, "bkOK")
                                  End Sub)
            Assert.Equal({Resources.resSepararPDFsAutoMsgBox2}, Vistos)
            ' Parts are named from the typed path with _1, _2 and _3 before the extension, in page
            ' order.
            Assert.Equal({300, 400}, Anchos(app.pRuta & "partes_1.pdf"))
            Assert.Equal({500, 600}, Anchos(app.pRuta & "partes_2.pdf"))
            Assert.Equal({700}, Anchos(app.pRuta & "partes_3.pdf"))
        End Using
    End Sub

    ''' <summary>4 pages of about 0.065 MB each with a 0.15 MB limit: two parts of two pages.</summary>
    <Fact>
    Public Sub SepararPorTamanoEscribePartesQueNoPasanDelLimite()
        Dim app = Conectada()
        Using frm = AbreMain(app, PdfPesado(app.pRuta & "doc.pdf", 4))
            Dim doc = Documentos(frm)
            Conducir(Sub() doc.mnuSepararAuto.PerformClick(),
                     Sub(f, n)
                         Dim s = TryCast(f, frmSeparaPDFsAuto)
                         If s Is Nothing Then Escribir(f, app.pRuta & "trozos.pdf") : Return
                         s.rbAutomaticoMb.Checked = True
                         ' ToString uses the current culture, so the decimal separator is the one
                         ' that culture writes, not always a point.
                         s.txtMb.Text = (0.15).ToString()
                         Clic(s, "bkOK")
                     End Sub)
            ' At about 0.065 MB a page, two pages make about 0.13 MB, which is under 0.15, and
            ' three would make about 0.195, which is over it, so the four pages split 2 and 2.
            Assert.Equal(2, Anchos(app.pRuta & "trozos_1.pdf").Length)
            Assert.Equal(2, Anchos(app.pRuta & "trozos_2.pdf").Length)
            Assert.False(File.Exists(app.pRuta & "trozos_3.pdf"))
            Assert.Equal(100, doc.pbMitaNo.Progreso)
        End Using
    End Sub

    ''' <summary>A new stamp (after an empty name is refused) with a red background, placed at (60,84) of the page.</summary>
    <Fact>
    Public Sub ElSelloSeDibujaDondeSeColoca()
        Dim app = Conectada()
        Dim cPdf = Pdf(app.pRuta & "doc.pdf", 595)
        ' The empty name is refused with the message box asserted below, and the second name goes
        ' to the stamp.
        Dim Nombres As New Queue(Of String)({"", "Rojo"})
        Dim oTamano As Size
        Using frm = AbreMain(app, cPdf)
            Dim doc = Documentos(frm)
            Dim Vistos = Conducir(Sub() doc.mnuInsertarSello.PerformClick(),
                                  Sub(f, n)
                                      If TypeOf f Is frmDesignSello Then Coloca(f) : Return
                                      Dim s = TryCast(f, frmSello)
                                      If s Is Nothing Then Escribir(f, Nombres.Dequeue()) : Return
                                      ' Each click asks for a name; the first click takes the
                                      ' empty one, so a second click is needed for Rojo.
                                      Clic(s, "btoAddSello")
                                      Clic(s, "btoAddSello")
                                      s.oPanelColor.BackColor = Color.Red
                                      ' Clearing the box and then setting it ends with it checked
                                      ' and raises CheckedChanged at least once, whatever its
                                      ' state was before.
                                      s.ckTransparencia.Checked = False
                                      s.ckTransparencia.Checked = True
                                      ' The container's size, read before OK, stands below for the
                                      ' stamp's size in page points.
                                      oTamano = s.oPicContenedor.Size
                                      Clic(s, "bkOK")
                                  End Sub)
            Assert.Equal({Resources.resSelloMsgBox4}, Vistos)
            Assert.Equal(cPdf, doc.pRutaFicheroPrincipal)
            Assert.False(doc.m_bGuardado)
            Dim b = Pagina(doc.pRutaFicheroTemporal, 0)
            ' Three points in from the bottom-right corner, (60,84) plus the size, must be red,
            ' and so must the point 20 below the top at mid-width.
            Assert.True(Rojo(b.GetPixel(60 + oTamano.Width - 3, 84 + oTamano.Height - 3)))
            Assert.True(Rojo(b.GetPixel(60 + oTamano.Width \ 2, 84 + 20)))
            ' Five points left of the stamp and three past its right edge stay white, so the stamp
            ' starts at 60 and is no wider than its size.
            Assert.Equal(Color.White.ToArgb, b.GetPixel(55, 84 + 20).ToArgb)
            Assert.Equal(Color.White.ToArgb, b.GetPixel(60 + oTamano.Width + 3, 84 + 20).ToArgb)

            ' A shipped template lists its picture and text, previews the text and stamps it in red at (60,421).
            Dim cObjetos As String = Nothing
            ' This time the stamp is placed at (40,250) in the preview, which comes out at y 421
            ' on the page.
            Conducir(Sub() doc.mnuInsertarSello.PerformClick(),
                     Sub(f, n)
                         If TypeOf f Is frmDesignSello Then Coloca(f, 250) : Return
                         Dim s = CType(f, frmSello)
                         s.cbMisSellos.SelectedItem = "Aceptado (rojo)"
                         cObjetos = s.lbObjetos.Items.Count & "|" & String.Join("|", s.oPicContenedor.Controls.OfType(Of Label).Select(Function(l) l.Text))
                         Clic(s, "bkOK")
                     End Sub)
            Assert.Equal("2|ACEPTADO", cObjetos)
            b = Pagina(doc.pRutaFicheroTemporal, 0)
            ' The check looks for any red pixel in x 80 to 259 and y 441 to 470, that is 20 to 49
            ' points below the stamp's top, not at one exact point.
            Assert.True(Enumerable.Range(80, 180).Any(Function(x) Enumerable.Range(441, 30).Any(Function(y) Rojo(b.GetPixel(x, y)))))
        End Using
    End Sub

    ''' <summary>
    ''' Library: a stamp whose text was edited in frmSelloObjTexto is saved as the default and loads
    ''' back with that text; the default stamp is then applied without questions.
    ''' </summary>
    <Fact>
    Public Sub UnSelloGuardadoComoPredeterminadoVuelveConSuTextoYSeAplica()
        Dim app = Conectada()
        Dim cCargado As String = Nothing
        Dim nAlfa As Integer
        Using frm = AbreMain(app, Pdf(app.pRuta & "doc.pdf", 595))
            Dim doc = Documentos(frm)
            Dim Vistos = Conducir(Sub() doc.mnuGestionarSellos.PerformClick(),
                                  Sub(f, n)
                                      ' This form opens from the double-click below, while the
                                      ' Responde call for frmSello is still running.
                                      If TypeOf f Is frmSelloObjTexto Then
                                          CType(f, frmSelloObjTexto).txtTexto.Text = "Recibido"
                                          Clic(f, "bkOK")
                                          Return
                                      End If
                                      Dim s = TryCast(f, frmSello)
                                      If s Is Nothing Then Escribir(f, "Mi sello") : Return
                                      ' btoAddSello asks for the name that Escribir answers;
                                      ' btoNuevo then adds a text, whose label is the last one in
                                      ' the preview.
                                      Clic(s, "btoAddSello")
                                      Clic(s, "btoNuevo")
                                      nAlfa = s.oPicContenedor.Controls.OfType(Of Label).Last.ForeColor.A
                                      ' Item 1 is selected so that the double-click opens the text
                                      ' editor for it.
                                      s.lbObjetos.SelectedIndex = 1
                                      ' OnDoubleClick is Protected, so reflection calls it to
                                      ' raise DoubleClick as a user's double-click would.
                                      GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(s.lbObjetos, {EventArgs.Empty})
                                      s.oPanelColor.BackColor = Color.Red
                                      s.ckTransparencia.Checked = True
                                      s.chkPredeterminado.Checked = True
                                      Clic(s, "btoSave")
                                      ' (index + 1) Mod Count moves to the next item and wraps to
                                      ' 0 from the last one; selecting Mi sello again afterwards
                                      ' loads it back from what was saved.
                                      s.cbMisSellos.SelectedIndex = (s.cbMisSellos.SelectedIndex + 1) Mod s.cbMisSellos.Items.Count
                                      s.cbMisSellos.SelectedItem = "Mi sello"
                                      cCargado = String.Join("|", s.oPicContenedor.Controls.OfType(Of Label).Select(Function(l) l.Text))
                                      ' bkCancel closes the library without applying a stamp,
                                      ' which is why m_bGuardado is still True below.
                                      Clic(s, "bkCancel")
                                  End Sub)
            Assert.Equal({Resources.resSelloMsgBox1}, Vistos)
            Assert.Equal("Recibido", cCargado)
            ' A new text with no colour given is opaque.
            Assert.Equal(255, nAlfa)
            Assert.True(File.Exists(app.mApplication.Config.RutaSellos & "Predeterminado.xml"))
            Assert.True(doc.m_bGuardado)

            ' Only frmDesignSello is answered; any other form would be left open and the run would
            ' not finish.
            Conducir(Sub() doc.mnuSelloPredeterminado.PerformClick(), Sub(f, n) If TypeOf f Is frmDesignSello Then Coloca(f))
            Assert.False(doc.m_bGuardado)
            ' (250,274) lies 190 points right of and below the stamp's corner at (60,84), inside
            ' its red background.
            Assert.True(Rojo(Pagina(doc.pRutaFicheroTemporal, 0).GetPixel(60 + 190, 84 + 190)))
        End Using
    End Sub

    ''' <summary>
    ''' A certificate of the user's store signs visibly at the bottom-left preset with a handwritten
    ''' graphic, timestamped by the stand-in; the signatures dialog lists it as valid with its subject.
    ''' </summary>
    <Fact>
    Public Sub LaFirmaDigitalSeListaComoValidaConSuTitular()
        Dim app = Conectada()
        ' The certificate and its key are installed before the tab opens, and Finally removes them
        ' and stops tsa even when a step throws.
        Dim oCert = InstalaCertificado(app.pRuta, "Firmante Documentos")
        Dim tsa As Process = Nothing
        Dim cInfo As String = Nothing
        Try
            tsa = ArrancaTSA()
            Using frm = AbreMain(app, Pdf(app.pRuta & "doc.pdf", 595))
                Dim doc = Documentos(frm)
                Conducir(Sub() doc.mnuFirmar.PerformClick(),
                         Sub(f, n)
                             If TypeOf f Is frmFirmaHolografica Then
                                 Dim h = CType(f, frmFirmaHolografica)
                                 Dim m = GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                 ' Fifteen moves with the left button held, from (10,23) to
                                 ' (150,70), draw a stroke; OnMouseMove is Protected, so
                                 ' reflection calls it.
                                 For x = 10 To 150 Step 10
                                     m.Invoke(h.PictureBox1, {New MouseEventArgs(MouseButtons.Left, 1, x, 20 + x \ 3, 0)})
                                 Next
                                 Clic(h, "bkOK")
                                 Return
                             End If
                             Dim s = CType(f, frmSelectorCertificados)
                             ' The certificate picked is the one whose text contains the subject
                             ' given to InstalaCertificado.
                             s.cbCertificados.SelectedItem = s.cbCertificados.Items.Cast(Of Object).First(Function(c) c.ToString().Contains("Firmante Documentos"))
                             s.chkFirmaVisible.Checked = True
                             s.cbPosicionFirma.SelectedIndex = 3
                             Clic(s, "btoFirmaHolografica")
                             Clic(s, "bkOK")
                         End Sub)
                Assert.False(doc.m_bGuardado)
                Assert.True(doc.OpFirma.Visible)
                Dim r As New iTextSharp.text.pdf.PdfReader(doc.pRutaFicheroTemporal)
                ' iTextSharp gives the page and then the rectangle's lower-left and upper-right
                ' corners: page 1, from (100,100) to (200,200).
                Assert.Equal({1.0F, 100, 100, 200, 200}, r.AcroFields.GetFieldPositions(r.AcroFields.GetSignatureNames()(0)))
                r.Close()
                Conducir(Sub() doc.OpFirma.PerformClick(),
                         Sub(f, n)
                             cInfo = CType(f, frmInfoCertificados).rtCertificados.Text
                             Clic(f, "bkOK")
                         End Sub)
            End Using
        Finally
            If tsa IsNot Nothing AndAlso Not tsa.HasExited Then tsa.Kill()
            QuitaCertificado(oCert)
        End Try
        Assert.Contains(Resources.resTitleValida, cInfo)
        Assert.Contains("Firmante Documentos", cInfo)
    End Sub

    ''' <summary>
    ''' Pictures on the EZTwain stand-in's feeder (96 dpi: 200 pixels are 150 points), appended to the open
    ''' document, then one as a new document through the OCR engine, with the OCR options and languages
    ''' chosen from the tab (kept in Config.dat).
    ''' </summary>
    <Fact>
    Public Sub EscanearAnadeAlDocumentoOCreaUnoNuevoConOCR()
        Dim app = Conectada()
        app.pCredenciales.pOpEscaner = 1
        Dim cFuente = Directory.CreateDirectory(app.pRuta & "escaner").FullName
        For i = 1 To 2
            Using b As New Bitmap(200, 260)
                Using g = Graphics.FromImage(b)
                    g.Clear(Color.White)
                    ' The bar is 50 pixels wide on page 1 and 100 on page 2, so the two pages
                    ' differ.
                    g.FillRectangle(Brushes.Black, 20, 20, 50 * i, 30)
                End Using
                b.Save(Path.Combine(cFuente, "pag" & i & ".png"), Imaging.ImageFormat.Png)
            End Using
        Next
        Environment.SetEnvironmentVariable("EZTWAIN_SOURCE", cFuente)
        EZTwain.SetValidLicense("MitaNo.Exe", 0)
        NSOCRLib.NSOCRClass.AcceptedLicenseKey = "LICENSE_KEY_PLACEHOLDER"
        Dim cPdf = Pdf(app.pRuta & "doc.pdf", 595)
        Using frm = AbreMain(app, cPdf)
            Dim doc = Documentos(frm)
            Conducir(Sub() doc.mnuEscanearAnadir.PerformClick(), Sub(f, n) Clic(f, "bkScan"))
            ' The original 595-point page comes first, then one 150-point page for each picture.
            Assert.Equal({595, 150, 150}, Anchos(doc.pRutaFicheroTemporal))
            Assert.Equal(cPdf, doc.pRutaFicheroPrincipal)
            Assert.False(doc.m_bGuardado)

            Conducir(Sub() doc.mnuOpcionesOCR.PerformClick(), Sub(f, n)
                                                                  ' Ctl returns Object, so Checked is set by late
                                                                  ' binding.
                                                                  Ctl(f, "cbGrayMode").Checked = True
                                                                  Clic(f, "bkOK")
                                                              End Sub)
            Conducir(Sub() doc.mnuIdiomasOCR.PerformClick(), Sub(f, n)
                                                                 Dim l As CheckedListBox = Ctl(f, "cbLanguages")
                                                                 ' FindIndex gives -1 when no item reads French, and
                                                                 ' SetItemChecked then throws.
                                                                 l.SetItemChecked(l.Items.Cast(Of Object).ToList().FindIndex(Function(x) x.ToString() = "French"), True)
                                                                 Clic(f, "bkOK")
                                                             End Sub)
            Dim cConfig = File.ReadAllText(app.mApplication.Config.Ruta & "Config.dat")
            Assert.Contains("<GrayMode>Activo</GrayMode>", cConfig)
            ' \s* allows any whitespace or line breaks between the elements of the French entry.
            Assert.Matches("<Value>1</Value>\s*<id>9</id>\s*<Nombre>French</Nombre>", cConfig)

            ' One page: the OCR route joins pages in a TIFF with GDI+ SaveAdd, which libgdiplus lacks; and GDI+
            ' writes that TIFF under its literal name "Temp\ScanTiffTemp.tiff" (no MONO_IOMAP), so a link of
            ' that name leads it into the Temp folder, where the engine reads it.
            File.Delete(Path.Combine(cFuente, "pag2.png"))
            ' The link's target is relative, so it resolves against the link's own folder,
            ' app.pRuta, and writes to the literal backslash name land in app.pRuta/Temp.
            Process.Start("ln", "-s Temp/ScanTiffTemp.tiff '" & app.pRuta & "Temp\ScanTiffTemp.tiff'").WaitForExit()
            Conducir(Sub() doc.mnuEscanearNuevo.PerformClick(), Sub(f, n)
                                                                    Ctl(f, "chkOCR").Checked = True
                                                                    Clic(f, "bkScan")
                                                                End Sub)
            ' A single 150-point page with no path that is left unsaved shows a new document was
            ' made, not an append.
            Assert.Equal({150}, Anchos(doc.pRutaFicheroTemporal))
            Assert.Equal("", doc.pRutaFicheroPrincipal)
            Assert.False(doc.m_bGuardado)
        End Using
    End Sub
End Class
