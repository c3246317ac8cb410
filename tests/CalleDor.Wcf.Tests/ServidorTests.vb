Imports System.IO
Imports System.ServiceModel
Imports System.Threading
Imports CalleDor
Imports Xunit

''' <summary>
''' These tests exercise clsServidorLTPDF both through a live WCF host and by direct calls on an
''' instance, with the application built in host mode (True).
''' </summary>
Public Class ServidorTests

    ''' <summary>
    ''' A host over net.tcp: Inicializa writes its user into ConfigService.xml, ShowSOLROLIAWithId sets the record and
    ''' opens the server-mode splash, whose code check (redacted key) refuses; closing the splash ends the session.
    ''' </summary>
    <Fact>
    Public Sub ElAnfitrionPorNetTcpInicializaYAbreLaSesion()
        Dim app As New CalleDor.Application(True, NuevaRuta())
        Dim bCerrada = False
        ' The flag records that the session ended, and it is checked after the host is disposed.
        AddHandler app.Close, Sub(s) bCerrada = True
        ' Random.Next excludes its upper bound, so the port falls between 20000 and 39999, which
        ' lowers the chance of a clash with a port left in use.
        Dim cDir = "net.tcp://localhost:" & New Random().Next(20000, 40000) & "/SolroLia"
        Dim oAnterior = SynchronizationContext.Current
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Try
            Using oHost As New ServiceHost(New clsServidorLTPDF(app))
                ' Enlace builds the binding for the address, and the client channel uses the same
                ' call so both ends match.
                oHost.AddServiceEndpoint(GetType(WcfSolroLia.ILTPDF), clsServidorLTPDF.Enlace(cDir), cDir)
                oHost.Open()
                Dim oCanal = ChannelFactory(Of WcfSolroLia.ILTPDF).CreateChannel(clsServidorLTPDF.Enlace(cDir), New EndpointAddress(cDir))
                Dim cPdf = NuevoPdf(app.pRuta & "doc.pdf", 2)
                Dim bAvisado = False
                ' The two calls run on a pool thread, so the thread that owns the sync context is
                ' not blocked inside them and can run the dispatched operations and their dialogs.
                Dim Vistos = ConDialogos(Sub() Esperar(Tasks.Task.Run(Sub()
                                                                          oCanal.Inicializa(12, "LT000012", "Ruiz", "Ana", "es-ES")
                                                                          oCanal.ShowSOLROLIAWithId(cPdf, app.pRuta, 7, 2)
                                                                      End Sub)),
                                         Function(f)
                                             ' Any dialog other than the splash is the code-check
                                             ' error. It is answered OK and noted, and after that
                                             ' the splash is closed with its own close button.
                                             If TypeOf f IsNot frmSplash Then f.DialogResult = DialogResult.OK : bAvisado = True
                                             If bAvisado AndAlso TypeOf f Is frmSplash Then CType(f, frmSplash).btoClose.PerformClick()
                                             Return bAvisado
                                         End Function)
                ' The captions come in order: the error message first, then the splash.
                Assert.Equal({New TorlaRia.clsEncrypt.ExcepcionCodeIncorrecto().Message, "frmSplash"}, Vistos)
            End Using
        Finally
            SynchronizationContext.SetSynchronizationContext(oAnterior)
            ' The null-conditional call closes the loading form only if one is still open.
            app.m_ofrmLoad?.Close()
        End Try
        ' Inicializa wrote all five values it received into ConfigService.xml.
        Dim oCred = ellaLia.clsCredenciales.Deserializer(File.ReadAllText(app.pRuta & "ConfigService.xml"))
        Assert.Equal({12, "LT000012", "Ruiz", "Ana", "es-ES"}, New Object() {oCred.pIdCliente, oCred.pLogin, oCred.pApellidos, oCred.pNombre, oCred.pIdioma})
        ' pNET stays False after Inicializa, the opposite of InicializaNET below.
        Assert.False(app.pNET)
        ' The 7 and 2 passed to ShowSOLROLIAWithId land as pId 7L and type CUENTAS, and the folder
        ' becomes the suggested path.
        Assert.Equal({7L, CalleDor.Application.eTipoAsociacion.CUENTAS, app.pRuta}, New Object() {app.pId, app.pTipoAsociacion, app.pSugerirRuta})
        Assert.Null(app.pCredenciales)
        Assert.True(bCerrada)
    End Sub

    <Fact>
    Public Sub InicializaNETEligeElServidorNET()
        Dim app As New CalleDor.Application(True, NuevaRuta(""))
        ' This is called directly, with no host or channel.
        Call New clsServidorLTPDF(app).InicializaNET(3, "LT000003", "Gil", "Eva", "en-GB")
        Assert.True(app.pNET)
        Assert.Equal("LT000003", ellaLia.clsCredenciales.Deserializer(File.ReadAllText(app.pRuta & "ConfigService.xml")).pLogin)
    End Sub

    ''' <summary>
    ''' Behind the code check (credentials as frmSplash keeps them): closing an unsaved document asks for a name in
    ''' frmPedirNombreFichero, which lists the record's folder through the SysaTroAdv stand-in, saves there and ends the session.
    ''' </summary>
    <Fact>
    Public Sub CerrarSinGuardarAsociaElDocumentoAlExpediente()
        Dim app As New CalleDor.Application(True, NuevaRuta())
        ' The credentials are set by hand, so no splash or code check runs.
        app.pCredenciales = New ellaLia.clsCredenciales() With {.pIdCliente = 12, .pLogin = "LT000012", .pNombre = "Ana", .pApellidos = "Ruiz", .pIdioma = "es-ES"}
        Dim cExpediente = NuevaRuta("")
        ' The empty file gives the record's folder exactly one entry to list.
        File.WriteAllText(cExpediente & "acta.pdf", "")
        app.pId = 7 : app.pSugerirRuta = cExpediente
        Dim bCerrada = False
        AddHandler app.Close, Sub(s) bCerrada = True
        ' pOpenDoc is set before Show, so loading the form opens the document.
        Dim frm As New frmMain(app) With {.pOpenDoc = NuevoPdf(app.pRuta & "doc.pdf", 2)}
        frm.Show()
        Dim doc As frmDocumentos = frm.tbControl.TabPages(0).Controls(0)
        ' In host mode main has a single tab, unlike the two tabs of the desktop login test.
        Assert.Equal({"SolroLia"}, frm.tbControl.TabPages.Cast(Of TabPage).Select(Function(t) t.Text))
        Assert.Equal(2, doc.PdfViewer1.Document.Pages.Count)
        Assert.Equal("frmMain", New clsServidorLTPDF(app).GetVentanaActiva())
        doc.m_bGuardado = False
        Dim Listados As String() = Nothing
        ' The name dialog is read, filled and accepted through its bkOK button, which is found by
        ' name. Every other dialog, such as the save question, is answered Yes.
        ConDialogos(Sub() frm.CerrarApp(), Function(f)
                                               If TypeOf f Is frmPedirNombreFichero Then
                                                   Dim p As frmPedirNombreFichero = f
                                                   Listados = p.lvAttachment.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
                                                   p.txtTexto.Text = "demanda"
                                                   CType(p.Controls.Find("bkOK", True)(0), Button).PerformClick()
                                               Else
                                                   f.DialogResult = DialogResult.Yes
                                               End If
                                               Return True
                                           End Function)
        Assert.Equal({"acta.pdf"}, Listados)
        ' The typed name "demanda" gains ".pdf" and is saved into the record's folder with both
        ' pages.
        Assert.Equal(2, Patagames.Pdf.Net.PdfDocument.Load(cExpediente & "demanda.pdf").Pages.Count)
        Assert.True(bCerrada)
    End Sub

    <Fact>
    Public Sub ComprobarVersionDevuelveSoloUnInstaladorVerificado()
        Dim app As New CalleDor.Application(True, NuevaRuta())
        Dim oServidor As New clsServidorLTPDF(app)
        ' With no installer offered, the method returns an empty string.
        Assert.Equal("", oServidor.ComprobarVersion())
        Dim cNombre = "SOLROLIA_99_0_0_0.exe"
        Dim cOfrecido = Path.Combine(Datos, "Updates", cNombre)
        Try
            File.WriteAllText(cOfrecido, "instalador 99")
            ' The same installer text is placed in both the shared Updates folder and RutaUpdates.
            ' Only then does the method return the path in RutaUpdates.
            File.WriteAllText(app.mApplication.Config.RutaUpdates & cNombre, "instalador 99")
            Assert.Equal(app.mApplication.Config.RutaUpdates & cNombre, oServidor.ComprobarVersion())
        Finally
            ' The shared data file is removed so that other tests find no update on offer.
            File.Delete(cOfrecido)
        End Try
    End Sub

    ''' <summary>The host's PDF/A export: modal waits and answers "" (or the error), and the conversion is listed for polling.</summary>
    <Fact>
    Public Sub ExportarAPDF_AEscribePdfAYLaDejaEnLaLista()
        Dim app As New CalleDor.Application(True, NuevaRuta(""))
        Dim oServidor As New clsServidorLTPDF(app)
        ' The value is -1 before any export has been started.
        Assert.Equal(-1L, oServidor.LastDocument())
        Assert.Equal("", oServidor.ExportarAPDF_ACONOCR(NuevoPdf(app.pRuta & "doc.pdf", 3), app.pRuta & "pdfa.pdf", True))
        ' The first export takes id 0, and since the call waits, that conversion is already
        ' finished.
        Assert.Equal(0L, oServidor.LastDocument())
        Assert.False(oServidor.ConvirtiendoDocumento(0))
        Assert.Equal(3, Patagames.Pdf.Net.PdfDocument.Load(app.pRuta & "pdfa.pdf").Pages.Count)
        ' "pdfaid:part" is the PDF/A identification property in the file's XMP metadata.
        Assert.Contains("pdfaid:part", File.ReadAllText(app.pRuta & "pdfa.pdf"))
        ' A missing input returns non-empty error text but still uses the next id, 1.
        Assert.NotEqual("", oServidor.ExportarAPDF_ACONOCR(app.pRuta & "falta.pdf", app.pRuta & "x.pdf", True))
        Assert.Equal(1L, oServidor.LastDocument())
    End Sub

End Class
