Imports System.IO
Imports CalleDor.My.Resources
Imports ellaLia
Imports Xunit

''' <summary>
''' Each test builds the application over a folder from NuevaRuta, drives the real forms through
''' their controls, answers modal dialogs through ConDialogos, and then checks both the dialog
''' captions and the application's state.
''' </summary>
Public Class ProgramaTests

    <Fact>
    Public Sub LoginRechazaUnCampoVacio()
        ' The first argument is False here, while the host tests in ServidorTests pass True.
        Dim app As New CalleDor.Application(False, NuevaRuta())
        Using frm = app.newfrmSplash()
            frm.Show()
            Pulsa(frm.lnkInicioSession)
            frm.txtUsuario.Text = "LT000001"
            ' Only the user is filled in and the password stays empty, so Aceptar stops at the
            ' first check. It shows exactly one error dialog, seen as "caption|text", and stores
            ' no credentials.
            Dim Vistos = ConDialogos(Sub() frm.btoAceptar.PerformClick())
            Assert.Equal({Resources.resTitleError & "|" & Resources.resSplashMsgBox6}, Vistos)
            Assert.Null(app.pCredenciales)
        End Using
    End Sub

    <Fact>
    Public Sub LoginMuestraElErrorDeUnServicioInalcanzable()
        ' Nothing listens on port 1 of localhost, so the login request fails before any reply. The
        ' message depends on the failure, so only the single dialog and its error caption are
        ' asserted.
        Dim app As New CalleDor.Application(False, NuevaRuta("https://localhost:1/1.0/"))
        Using frm = app.newfrmSplash()
            frm.Show()
            Pulsa(frm.lnkInicioSession)
            frm.txtUsuario.Text = "LT000001"
            frm.txtContraseña.Text = "clave"
            Dim Vistos = ConDialogos(Sub() frm.btoAceptar.PerformClick())
            Assert.Single(Vistos)
            Assert.StartsWith(Resources.resTitleError & "|", Vistos(0))
            Assert.Null(app.pCredenciales)
        End Using
    End Sub

    <Fact>
    Public Sub TrasElLoginAbreMainConInicioYDocumentos()
        Using frm = AbreMain(Conectada())
            Assert.True(frm.Visible)
            ' After this login exactly one rejection is recorded, and it is the incorrect-code
            ' exception.
            Assert.IsType(Of TorlaRia.clsLic2.ExcepcionCodeIncorrecto)(Rechazos.Single())
            ' With no document given, main opens two tabs, start and documents, and the start tab
            ' stays selected.
            Assert.Equal(2, frm.tbControl.TabPages.Count)
            Assert.IsType(Of CalleDor.frmInicio)(frm.tbControl.TabPages(0).Controls(0))
            Assert.IsType(Of CalleDor.frmDocumentos)(frm.tbControl.TabPages(1).Controls(0))
            Assert.Same(frm.tbControl.TabPages(0), frm.tbControl.SelectedTab)
        End Using
    End Sub

    ''' <summary>Program.Main hands the command line's PDF to pOpenDoc before the form loads; the working copy's name has no accents.</summary>
    <Fact>
    Public Sub ElPdfDeLaLineaDeOrdenesSeVeConSusMiniaturas()
        Dim app = Conectada()
        Using frm = AbreMain(app, NuevoPdf(app.pRuta & "Acta reunión.pdf", 3))
            Dim doc = Documentos(frm)
            Assert.Same(frm.tbControl.TabPages(1), frm.tbControl.SelectedTab)
            Assert.Equal(3, doc.PdfViewer1.Document.Pages.Count)
            ' There is one thumbnail per page, in panel order, so three pages give pages 1, 2 and
            ' 3.
            Assert.Equal({1, 2, 3}, doc.oPanelPaginas.Controls.Cast(Of CalleDor.UCPageThumb).Select(Function(t) t.Page))
            Assert.Equal("Acta reunión.pdf", doc.lblFicheroEdicion.Text)
            ' The working name is the base name without the accent plus five digits, for example
            ' "Acta reunion04211.pdf".
            Assert.Matches("Acta reunion\d{5}\.pdf$", doc.pRutaFicheroTemporal)
            ' A document that was just opened counts as saved.
            Assert.True(doc.m_bGuardado)
        End Using
    End Sub

    <Fact>
    Public Sub GuardarComoEscribeUnPdfQueSeVuelveAAbrir()
        Dim app = Conectada()
        Using frm = AbreMain(app, NuevoPdf(app.pRuta & "doc.pdf", 3))
            Dim doc = Documentos(frm)
            ' The flag is cleared first, so the assertion after GuardarComo shows that the save
            ' itself set it back.
            doc.m_bGuardado = False
            doc.sfdGuardar.FileName = app.pRuta & "copia.pdf"
            doc.GuardarComo(clsLTSavePDF.eQuality.Standard, False, False, clsLTSavePDF.eTypePdf.Normal)
            Assert.True(doc.m_bGuardado)
            ' Reopening the copy shows it is a readable PDF that becomes the main file, and its
            ' three pages give three thumbnails.
            doc.AbrirDocumento(app.pRuta & "copia.pdf")
            Assert.Equal(app.pRuta & "copia.pdf", doc.pRutaFicheroPrincipal)
            Assert.Equal(3, doc.oPanelPaginas.Controls.Count)
        End Using
    End Sub

    ''' <summary>An edit replaces the working copy (here with 5 pages); Guardar writes it over the open file.</summary>
    <Fact>
    Public Sub GuardarEscribeEnElMismoFichero()
        Dim app = Conectada()
        Dim cPdf = NuevoPdf(app.pRuta & "doc.pdf", 3)
        Using frm = AbreMain(app, cPdf)
            Dim doc = Documentos(frm)
            ' The working copy is replaced by a 5-page PDF while the open file still has 3 pages.
            NuevoPdf(doc.pRutaFicheroTemporal, 5)
            doc.m_bGuardado = False
            doc.Guardar(clsLTSavePDF.eQuality.Standard, False)
            Assert.True(doc.m_bGuardado)
            ' The file on disk went from 3 to 5 pages, so Guardar wrote the working copy over it.
            Assert.Equal(5, Patagames.Pdf.Net.PdfDocument.Load(cPdf).Pages.Count)
        End Using
    End Sub

    <Fact>
    Public Sub CerrarConCambiosSinGuardarPreguntaSiGuardar()
        Dim app = Conectada()
        ' The form is not in a Using block because CerrarApp may already dispose it.
        Dim frm = AbreMain(app, NuevoPdf(app.pRuta & "doc.pdf", 2))
        Documentos(frm).m_bGuardado = False
        ' The save question is answered No, so closing goes on without writing.
        Dim Vistos = ConDialogos(Sub() frm.CerrarApp(), DialogResult.No)
        Assert.Equal({Resources.resTitleGuardar & "|" & Resources.resMainMsgBox1}, Vistos)
        Assert.True(frm.IsDisposed OrElse Not frm.Visible)
    End Sub

    <Fact>
    Public Sub CadaFormularioDe003SeCreaConSusRecursos()
        Dim app = Conectada()
        Dim cPdf = NuevoPdf(app.pRuta & "doc.pdf", 1)
        ' Constructors that take a frmDocumentos receive this one, whose working copy is the
        ' one-page PDF.
        Dim doc As New CalleDor.frmDocumentos(app) With {.pRutaFicheroTemporal = cPdf}
        ' This takes every concrete ContainerControl in the program's assembly, which covers forms
        ' and user controls alike.
        Dim Tipos = GetType(CalleDor.Application).Assembly.GetTypes().Where(Function(t) GetType(ContainerControl).IsAssignableFrom(t) AndAlso Not t.IsAbstract)
        ' The lower bound keeps the loop from passing when the filter finds almost no types.
        Assert.True(Tipos.Count() > 25)
        For Each t In Tipos
            ' The constructor with the fewest parameters is used, so parameterless ones win when
            ' they exist.
            Dim oCtor = t.GetConstructors().OrderBy(Function(c) c.GetParameters().Length).First()
            Dim aArgs = oCtor.GetParameters().Select(Function(p) Argumento(p.ParameterType, app, doc, cPdf)).ToArray()
            Using c As Control = oCtor.Invoke(aArgs)
                ' A non-empty size shows the constructor ran through its layout, and the type name
                ' in the message identifies a failure.
                Assert.False(c.Size.IsEmpty, t.Name)
            End Using
        Next
    End Sub

    ''' <summary>
    ''' This builds one argument from the parameter type. Select Case True takes the first case that
    ''' matches, so the exact types are checked before the value-type catch-all.
    ''' </summary>
    Private Function Argumento(t As Type, app As CalleDor.Application, doc As CalleDor.frmDocumentos, cPdf As String) As Object
        Select Case True
            Case t Is GetType(CalleDor.Application) : Return app
            Case t Is GetType(ellaLia.Application) : Return app.mApplication
            Case t Is GetType(CalleDor.frmDocumentos) : Return doc
            Case t Is GetType(SOLROLIASharp) : Return New SOLROLIASharp()
            Case t Is GetType(String) : Return cPdf
            ' The array has five entries, and only the first two are filled.
            Case t Is GetType(String()) : Return New String() {"localhost", "21", "", "", ""}
            Case t Is GetType(Image) : Return New Bitmap(200, 280)
            ' Any other value type gets 1 converted to it, for example 1 for Integer, 1.0 for
            ' Double and True for Boolean.
            Case t.IsValueType : Return Convert.ChangeType(1, t)
            ' Any reference type not listed above gets Nothing.
            Case Else : Return Nothing
        End Select
    End Function

End Class
