Imports CalleDor
Imports CalleDor.My.Resources
Imports Xunit

' The program's jobs on its web services (sign-in, registration, password reminder, courses, updates), run
' through its own forms against the stand-in that .ci/run starts.
Public Class ServiciosTests
    ''' <summary>
    ''' NuevaRuta writes this base URL into Debug.txt, and Registra adds Clientes.svc to it.
    ''' </summary>
    Private Const Servicio As String = "https://localhost/1.0/"

    Private Shared Function NuevaRuta() As String
        ' Every test gets a new folder, so no Config.xml from an earlier run exists. The trailing
        ' slash lets callers concatenate file names.
        Dim cRuta = Path.Combine(Path.GetTempPath(), "Servicios_" & Guid.NewGuid.ToString("N")) & "/"
        Directory.CreateDirectory(cRuta)
        File.WriteAllText(cRuta & "Debug.txt", Servicio)
        Return cRuta
    End Function

    ''' <summary>A client registered at the stand-in through the program's own service client; returns its id.</summary>
    Private Shared Function Registra(cEmail As String) As Integer
        ' Transport mode makes the basic binding use HTTPS.
        Dim b As New ServiceModel.BasicHttpBinding(ServiceModel.BasicHttpSecurityMode.Transport)
        Dim c As New WSLTAdminCliente.ClientesClient(b, New ServiceModel.EndpointAddress(Servicio & "Clientes.svc"))
        ' GuardaClienteSolroLia must return True. The email, phone, password and culture are the
        ' values the later login checks rely on.
        Assert.True(c.GuardaClienteSolroLia("A", Now, "Ruiz", "Ana", cEmail, "", "", "", "", "912345678", "", "", "", "secreto123", True, "es-ES"))
        ' The id is read from the ID_CLIENTE column in the first row of the first table returned
        ' by the login check.
        Return c.ComprobarUsuario(cEmail, "secreto123", WSLTAdminCliente.ClienteseTypeValidation.Email).Tables(0).Rows(0)("ID_CLIENTE")
    End Function

    ''' <summary>
    ''' The same password goes into both boxes, so only its length or the e-mail can make the form
    ''' refuse.
    ''' </summary>
    Private Shared Sub Rellena(f As frmDatosCliente, cEmail As String, cPass As String)
        f.txtApellidos.Text = "Ruiz"
        f.txtNombre.Text = "Ana"
        f.txtEmail.Text = cEmail
        f.txtTelefono1.Text = "912345678"
        f.txtPass.Text = cPass
        f.txtRePass.Text = cPass
        ' Find searches nested containers for the register button by name, and PerformClick runs
        ' its handler as a user click would.
        CType(f.Controls.Find("btoRegistrar", True)(0), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub UnUsuarioDesconocidoNoEntraYSeLeOfreceRegistrarse()
        ' A new folder holds no saved credentials, so the splash asks for a login.
        Dim app As New Application(False, NuevaRuta())
        ' Pasos acts in order on the login link, an unknown e-mail and the Accept button. It
        ' answers No to the registration offer and then closes the splash.
        Dim p = New Pasos().Al(Of frmSplash)(Sub(f)
                                                 Pasos.Enlace(f.lnkInicioSession)
                                                 f.txtUsuario.Text = "nadie@example.com"
                                                 f.txtContraseña.Text = "secreto123"
                                                 f.btoAceptar.PerformClick()
                                             End Sub).Mensaje(DialogResult.No).Al(Of frmSplash)(Sub(f) f.btoClose.PerformClick())
        ' Closing the splash makes newfrmMain throw ExcepcionClose, which is asserted on Run's UI
        ' thread.
        p.Run(Sub() Assert.Throws(Of Application.ExcepcionClose)(Function() app.newfrmMain(False)))
        Assert.Equal({Resources.resTitleAviso & "|" & Resources.resSplashMsgBox4}, p.Mensajes)
        ' A refused login keeps no credentials.
        Assert.Null(app.pCredenciales)
    End Sub

    ''' <summary>frmDatosCliente refuses a short password and a taken e-mail; the registered login then passes the
    ''' sign-in, and the licence check refuses it (the licence key can't be made: its code is redacted).</summary>
    <Fact>
    Public Sub UnClienteRegistradoPasaElLoginYLaLicenciaLoRechaza()
        ' A new e-mail on every run means the service never sees it as already taken from an
        ' earlier run.
        Dim cEmail = Guid.NewGuid.ToString("N") & "@example.com"
        Dim app As New Application(False, NuevaRuta())
        ' The steps are: registration link, privacy link and its OK, a short password refused,
        ' valid data registered, then a second registration with the same e-mail refused. After
        ' that the form is closed, the sign-in brings the licence error, and the splash is closed.
        Dim p = New Pasos().Al(Of frmSplash)(Sub(f) Pasos.Enlace(f.lblRegistro)) _
            .Al(Of frmDatosCliente)(Sub(f) Pasos.Enlace(f.LinkPolitica)) _
            .Al(Of frmPoliticaDatos)(Sub(f) CType(f.Controls.Find("bkOK", True)(0), Button).PerformClick()) _
            .Al(Of frmDatosCliente)(Sub(f) Rellena(f, cEmail, "corta")).Mensaje() _
            .Al(Of frmDatosCliente)(Sub(f) Rellena(f, cEmail, "secreto123")).Mensaje() _
            .Al(Of frmSplash)(Sub(f) Pasos.Enlace(f.lblRegistro)) _
            .Al(Of frmDatosCliente)(Sub(f) Rellena(f, cEmail, "secreto456")).Mensaje() _
            .Al(Of frmDatosCliente)(Sub(f) f.Close()) _
            .Al(Of frmSplash)(Sub(f) f.btoAceptar.PerformClick()).Mensaje() _
            .Al(Of frmSplash)(Sub(f) f.btoClose.PerformClick())
        p.Run(Sub() Assert.Throws(Of Application.ExcepcionClose)(Function() app.newfrmMain(False)))
        ' The messages must appear in exactly this order: short password, registered, e-mail
        ' taken, then the licence-code refusal.
        Assert.Equal({Resources.resTitleAviso & "|" & Resources.resDatosClienteMsgBox12,
                      Resources.resDatosClienteMsgBox2Title & "|" & Resources.resDatosClienteMsgBox2,
                      Resources.resDatosClienteMsgBox3Title & "|" & Resources.resDatosClienteMsgBox3,
                      Resources.resTitleError & "|" & New TorlaRia.clsLic2.ExcepcionCodeIncorrecto().Message}, p.Mensajes)
        ' A refused licence leaves no credentials and no Config.xml written.
        Assert.Null(app.pCredenciales)
        Assert.False(File.Exists(app.pRuta & "Config.xml"))
    End Sub

    <Fact>
    Public Sub ElRecordatorioDeContraseñaAvisaYDevuelveElEmailAlLogin()
        Dim cEmail = Guid.NewGuid.ToString("N") & "@example.com"
        ' The client is registered first, so the reminder finds this e-mail.
        Registra(cEmail)
        Dim cUsuario As String = Nothing
        Dim app As New Application(False, NuevaRuta())
        Dim p = New Pasos().Al(Of frmSplash)(Sub(f)
                                                 Pasos.Enlace(f.LinkRecordar)
                                                 f.txtEmailRecordar.Text = cEmail
                                                 f.btoRecordar.PerformClick()
                                             End Sub).Mensaje() _
            .Al(Of frmSplash)(Sub(f)
                                  ' After a successful reminder, the login box holds the e-mail.
                                  cUsuario = f.txtUsuario.Text
                                  Pasos.Enlace(f.LinkRecordar)
                                  f.txtEmailRecordar.Text = "nadie@example.com"
                                  f.btoRecordar.PerformClick()
                              End Sub).Mensaje() _
            .Al(Of frmSplash)(Sub(f) f.btoClose.PerformClick())
        p.Run(Sub() Assert.Throws(Of Application.ExcepcionClose)(Function() app.newfrmMain(False)))
        Assert.Equal(cEmail, cUsuario)
        Assert.StartsWith(Resources.resTitleInformacion & "|", p.Mensajes(0))
        ' An unknown e-mail gives an error box whose text also starts with the error title and a
        ' colon.
        Assert.StartsWith(Resources.resTitleError & "|" & Resources.resTitleError & ":", p.Mensajes(1))
    End Sub

    ''' <summary>Behind the login. Mono hands the URL to the desktop as one quoted word; the quotes closing this
    ''' setting make it a script that receives the query, so the test sees the key the stand-in gave.</summary>
    <Fact>
    Public Sub CursosAbreLaPaginaConLaClaveYAvisaSinElla()
        ' A real client id is needed so the service returns a key for the courses page.
        Dim nId = Registra(Guid.NewGuid.ToString("N") & "@example.com")
        ' The credentials are set directly, which skips the login.
        Dim app As New Application(False, NuevaRuta()) With {.pCredenciales = New ellaLia.clsCredenciales With {.pIdCliente = nId, .pIdioma = "es-ES"}}
        Dim cScript = app.pRuta & "abrir.sh"
        ' The script writes its first argument into abierto.txt.
        File.WriteAllText(cScript, "#!/bin/sh" & vbLf & "echo ""$1"" > """ & app.pRuta & "abierto.txt""" & vbLf)
        ' chmod makes the script executable before the program runs it.
        Process.Start("chmod", "+x " & cScript).WaitForExit()
        app.m_cRutaIrACursos = cScript & """ """
        ' Only one box is expected, from the second click made after the id is cleared.
        Dim p = New Pasos().Mensaje()
        p.Run(Sub()
                  Using frm As New frmMain(app)
                      frm.Show()
                      Pasos.Enlace(frm.lnkCursos)
                      ' With client id 0 the second click warns with resMainMsgBox5 instead of
                      ' opening the page.
                      app.pCredenciales.pIdCliente = 0
                      Pasos.Enlace(frm.lnkCursos)
                  End Using
              End Sub)
        ' The script runs in its own process, so the test polls for its output for up to 10 s.
        Assert.True(Threading.SpinWait.SpinUntil(Function() File.Exists(app.pRuta & "abierto.txt"), 10000))
        ' The query must be exactly a 32-character lowercase hex key plus LANG=es, the language
        ' part of es-ES.
        Assert.Matches("^\?key=[0-9a-f]{32}&LANG=es$", File.ReadAllText(app.pRuta & "abierto.txt").Trim())
        Assert.Equal({Resources.resTitleAviso & "|" & Resources.resMainMsgBox5}, p.Mensajes)
        ' All also passes on an empty list, so this only checks that any recorded exception is the
        ' licence refusal.
        Assert.All(p.Rechazos, Sub(e) Assert.IsType(Of TorlaRia.clsLic2.ExcepcionCodeIncorrecto)(e))
    End Sub

    ''' <summary>frmMain's load finds a newer version, frmDescargaUpdate downloads it from the update host (pointed at
    ''' this machine by /etc/hosts); the next start checks its hash and offers to run it; a corrupted file is deleted.</summary>
    <Fact>
    Public Sub UnaVersionNuevaSeDescargaSeVerificaYSeOfreceAlSiguienteInicio()
        Dim v = Reflection.Assembly.GetEntryAssembly().GetName().Version
        ' The name uses the next major version, which makes it newer than the running program.
        Dim cNombre = "SOLROLIA_" & (v.Major + 1) & "_0_0_0.exe"
        Dim cServidor = Path.Combine(Environment.GetEnvironmentVariable("SOLROLIA_WEBSERVICES_DATA"), "Updates", cNombre)
        ' An upper bound of 300000 gives 300001 random bytes.
        Dim aDatos(300000) As Byte
        Call New Random().NextBytes(aDatos)
        File.WriteAllBytes(cServidor, aDatos)
        Try
            Dim cRuta = NuevaRuta()
            ' Every start uses the same folder and client id 1, so the downloaded file stays
            ' between starts. p.Espera pumps the UI until every step is done, inside Run's
            ' timeout.
            Dim Inicia = Sub(p As Pasos)
                             p.Run(Sub()
                                       Dim app As New Application(False, cRuta) With {.pCredenciales = New ellaLia.clsCredenciales With {.pIdCliente = 1, .pIdioma = "es-ES"}}
                                       Using frm As New frmMain(app)
                                           frm.Show()
                                           p.Espera()
                                       End Using
                                   End Sub)
                         End Sub
            ' At the first start, Yes accepts the newer version and OK closes the
            ' download-finished box.
            Dim p1 = New Pasos().Mensaje(DialogResult.Yes).Mensaje()
            Inicia(p1)
            Assert.Equal({Resources.resMainTitleMsgBox2 & "|" & Resources.resMainMsgBox2,
                          Resources.resDescargaUpdateMsgBox1Title & "|" & Resources.resDescargaUpdateMsgBox1}, p1.Mensajes)
            ' The downloaded file must equal the bytes the server holds.
            Assert.Equal(aDatos, File.ReadAllBytes(cRuta & "Updates/" & cNombre))

            ' At the second start the stored file passes its check and is offered, and No declines
            ' running it.
            Dim p2 = New Pasos().Mensaje(DialogResult.No)
            Inicia(p2)
            Assert.Equal({Resources.resMainTitleMsgBox2 & "|" & Resources.resMainMsgBox3}, p2.Mensajes)

            ' Three bytes replace the download, so the hash check fails at the next start.
            File.WriteAllBytes(cRuta & "Updates/" & cNombre, {1, 2, 3})
            ' At the third start the first box reports the error, and the second is the download
            ' offer again, answered No.
            Dim p3 = New Pasos().Mensaje().Mensaje(DialogResult.No)
            Inicia(p3)
            Assert.StartsWith("Aviso actualización|Se encontro un error", p3.Mensajes(0))
            Assert.Equal(Resources.resMainTitleMsgBox2 & "|" & Resources.resMainMsgBox2, p3.Mensajes(1))
            ' The corrupted file was deleted.
            Assert.False(File.Exists(cRuta & "Updates/" & cNombre))
        Finally
            ' The server's copy is removed even when an assertion fails.
            File.Delete(cServidor)
        End Try
    End Sub
End Class
