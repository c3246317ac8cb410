Imports System.Collections.Concurrent
Imports System.IO
Imports System.Reflection
Imports CalleDor.My.Resources
Imports Microsoft.Win32
Imports Xunit

' The screens and links around the documents tab, each from frmMain behind the login (Entorno.Conectada, AbreMain).
' Modal forms are answered from a timer. The names the code calls point here through /etc/hosts (added when missing).
Public Class PantallasTests
    ''' <summary>
    ''' Folder of the test assembly, where Arranca finds the helper executables and where LTPred.exe
    ''' is copied from.
    ''' </summary>
    Private Shared ReadOnly Bin As String = Path.GetDirectoryName(GetType(PantallasTests).Assembly.Location)
    ''' <summary>
    ''' The two Predeterminar tests delete this key or give it a ProductName, always in Mono's
    ''' registry through RegistroDeMono.
    ''' </summary>
    Private Const ClaveWindows As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion"

    ''' <summary>frmInicio's KEY is refused by clsLic2 at Load; behind that check, Navega goes nowhere under Mono.</summary>
    <Fact>
    Public Sub InicioQuedaEnBlancoConElWebBrowserDeMono()
        ApuntaAqui("127.0.0.3", "pdf.example", "staging.example")
        Dim Salida As New ConcurrentQueue(Of String)
        ' StartPage.exe gets the quoted path of a new pdf.example certificate and the address that
        ' name now resolves to. Each of its stdout lines is queued in Salida, where a line
        ' starting with GET counts as a request that reached it.
        Dim oPagina = Arranca("StartPage.exe", """" & Certificado() & """ " & Net.Dns.GetHostAddresses("pdf.example")(0).ToString(), Salida)
        Try
            Using frm = AbreMain(Conectada())
                ' AbreMain fills Rechazos from Application.ThreadException during Show, so exactly
                ' one exception, the licence-code refusal, must have reached that handler.
                Assert.IsType(Of TorlaRia.clsLic2.ExcepcionCodeIncorrecto)(Rechazos.Single())
                ' The Start tab is the first page, and its first control is the frmInicio.
                Dim oInicio As CalleDor.frmInicio = frm.tbControl.TabPages(0).Controls(0)
                ' The URL is built from the form's own PaginaOnline, with ID, VERSION, an empty
                ' KEY and LANG in the query.
                oInicio.Navega(oInicio.PaginaOnline & "?ID=1&VERSION=1.0.0.0&KEY=&LANG=es")
                ' The condition is never true, so this only pumps the UI thread for 3 seconds and
                ' gives the browser time to navigate.
                Espera(Function() False, 3000)
                ' Both Url and Document stay Nothing because the browser never loaded a page.
                Assert.Null(oInicio.Navegador.Url)
                Assert.Null(oInicio.Navegador.Document)
            End Using
        Finally
            ' The server is killed in Finally so it cannot outlive a failed assertion, and Salida
            ' is only read after that.
            oPagina.Kill()
        End Try
        ' The test passes only if no GET request reached the server.
        Assert.DoesNotContain(Salida, Function(l) l.StartsWith("GET"))
    End Sub

    ''' <summary>
    ''' The About link's dialog is answered from the timer, which reads its rich text box and then
    ''' closes it.
    ''' </summary>
    <Fact>
    Public Sub AcercadeMuestraVersionYCliente()
        Using frm = AbreMain(Conectada())
            Dim cTexto As String = ""
            ' Pulsa raises the link's click. Its dialog blocks here until the responder closes it,
            ' and then ConModales returns the forms it saw.
            Dim Vistos = ConModales(Sub() Pulsa(frm.lnkAcercade), Sub(f)
                                                                    cTexto = CType(f, CalleDor.frmAcercade).rbAcercade.Text
                                                                    f.Close()
                                                                End Sub)
            Assert.IsType(Of CalleDor.frmAcercade)(Vistos.Single())
            ' The expected start joins version, client id and name fields from Conectada with LF,
            ' and CR characters are removed so CRLF line ends still match. StartsWith allows more
            ' text after these lines.
            Assert.StartsWith(Resources.resSolroLiaVersion & ": " & Assembly.GetEntryAssembly().GetName().Version.ToString() & vbLf & Resources.resIdCliente & ": 1" & vbLf & Resources.resCliente & ": Ruiz, Ana", cTexto.Replace(vbCr, ""))
        End Using
    End Sub

    ''' <summary>A document that fails to open goes to the report dialog; sending it mails the report and the log to support.</summary>
    <Fact>
    Public Sub ElInformeDeErrorLlegaAlSoporte()
        ' The SMTP host resolves to loopback, so the program's mail reaches Smtp.exe on this
        ' machine.
        ApuntaAqui("127.0.0.1", "mail.avisos.example")
        Dim app = Conectada()
        ' pRuta ends with a directory separator, so plain concatenation gives a file inside the
        ' program folder.
        Dim cRoto = app.pRuta & "roto.pdf"
        ' The file is plain text under a .pdf name, so opening it fails and leads to the report
        ' dialog.
        File.WriteAllText(cRoto, "no es un PDF")
        Using frm = AbreMain(app)
            ' Smtp.exe is given the correo folder, which the test later reads the received message
            ' from.
            Dim oSmtp = Arranca("Smtp.exe", """" & app.pRuta & "correo""", New ConcurrentQueue(Of String))
            Try
                Dim Vistos = ConModales(Sub() Documentos(frm).AbrirDocumento(cRoto), Sub(f)
                                                                                       ' Any modal form other than the report, such as the
                                                                                       ' confirmation shown after sending, gets OK. Setting
                                                                                       ' DialogResult ends its modal loop.
                                                                                       If TypeOf f IsNot CalleDor.frmError Then f.DialogResult = DialogResult.OK : Return
                                                                                       CType(f, CalleDor.frmError).txtObservaciones.Text = "Al abrir"
                                                                                       ' BeginInvoke queues the OK click rather than
                                                                                       ' running it inside the timer tick. Sending and the
                                                                                       ' box it opens then run from the form's own message
                                                                                       ' loop, where the next tick can find that box.
                                                                                       f.BeginInvoke(New Action(Sub() Boton(f, "bkOK").PerformClick()))
                                                                                   End Sub)
                ' Vistos keeps the order of appearance: first the report, then the box titled
                ' resTitleControlErrores. The report is hidden once it has been sent.
                Assert.IsType(Of CalleDor.frmError)(Vistos(0))
                Assert.Equal(Resources.resTitleControlErrores, Vistos(1).Text)
                Assert.False(Vistos(0).Visible)
            Finally
                ' The SMTP process is killed while frm is still open, after the dialogs have
                ' closed.
                oSmtp.Kill()
            End Try
        End Using
        ' Single fails unless exactly one message reached the folder.
        Dim cCorreo = File.ReadAllText(Directory.GetFiles(app.pRuta & "correo").Single())
        ' The subject carries the client id, login and first name that Conectada sets.
        Assert.Contains("Subject: Error en SOLROLIA (1)- LT000001, Ana", cCorreo)
        Assert.Contains("filename=logs.txt", cCorreo)
    End Sub

    ''' <summary>
    ''' Sending fails when nothing accepts connections on port 25, and the report must then stay
    ''' open.
    ''' </summary>
    <Fact>
    Public Sub ElInformeSigueAbiertoSiNoSePuedeEnviar()
        ApuntaAqui("127.0.0.1", "mail.avisos.example")
        Dim app = Conectada()
        File.WriteAllText(app.pRuta & "roto.pdf", "no es un PDF")
        Using frm = AbreMain(app)
            Dim oFallo As Exception = Nothing, bAbierto As Boolean
            Dim Vistos = ConModales(Sub() Documentos(frm).AbrirDocumento(app.pRuta & "roto.pdf"), Sub(f)
                                                                                                       Espera(Function() Not Escucha(25), 10000)
                                                                                                       ' The exception is kept rather than left to escape
                                                                                                       ' the timer tick, and it is checked as SmtpException
                                                                                                       ' after ConModales returns.
                                                                                                       Try
                                                                                                           Boton(f, "bkOK").PerformClick()
                                                                                                       Catch ex As Exception
                                                                                                           oFallo = ex
                                                                                                       End Try
                                                                                                       ' Visibility is read straight after the failed send,
                                                                                                       ' before Cancel closes the form.
                                                                                                       bAbierto = f.Visible
                                                                                                       ' Cancel closes the report, so its modal loop ends
                                                                                                       ' and ConModales can return.
                                                                                                       Boton(f, "btoCancelar").PerformClick()
                                                                                                   End Sub)
            Assert.IsType(Of CalleDor.frmError)(Vistos.Single())
            Assert.IsType(Of Net.Mail.SmtpException)(oFallo)
            Assert.True(bAbierto)
        End Using
    End Sub

    ''' <summary>"Don't show again" goes to Config.xml, which the next start reads; here no office suite converts the document.</summary>
    <Fact>
    Public Sub AvisoWordNoVolverAMostrarSeGuardaYSeRespeta()
        Dim app = Conectada()
        ' Config.xml in the config folder is the file the next start reads.
        Dim cConfig = app.mApplication.Config.Ruta & "Config.xml"
        ' The file is seeded with the current credentials serialized as UTF-8, so the deserializer
        ' finds a complete file to read back.
        File.WriteAllBytes(cConfig, New Text.UTF8Encoding(True).GetBytes(app.pCredenciales.Serializer()))
        Dim cDoc = app.pRuta & "carta.docx"
        ' The Open XML SDK builds a minimal valid .docx whose body holds one paragraph.
        Using oWord = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Create(cDoc, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
            oWord.AddMainDocumentPart().Document = New DocumentFormat.OpenXml.Wordprocessing.Document(New DocumentFormat.OpenXml.Wordprocessing.Body(New DocumentFormat.OpenXml.Wordprocessing.Paragraph(New DocumentFormat.OpenXml.Wordprocessing.Run(New DocumentFormat.OpenXml.Wordprocessing.Text("carta")))))
        End Using
        Using frm = AbreMain(app)
            Dim Vistos = ConModales(Sub() Documentos(frm).AbrirDocumento(cDoc), Sub(f)
                                                                                   ' Every other modal form is closed. The notice gets
                                                                                   ' its checkbox ticked and its OK pressed.
                                                                                   If TypeOf f IsNot CalleDor.frmAvisoWord Then f.Close() : Return
                                                                                   CType(f, CalleDor.frmAvisoWord).chkNoMostrar.Checked = True
                                                                                   Boton(f, "bkOK").PerformClick()
                                                                               End Sub)
            ' The notice, then the document converted to PDF (LibreOffice through the UNO stand-in) in the tab.
            Assert.IsType(Of CalleDor.frmAvisoWord)(Vistos.Single())
            ' The converted document is a one-page PDF shown in the tab's viewer.
            Assert.Equal(1, Documentos(frm).PdfViewer1.Document.Pages.Count)
            ' The credentials are read back from the file on disk rather than from memory, which
            ' proves the choice was saved.
            app.pCredenciales = ellaLia.clsCredenciales.Deserializer(File.ReadAllText(cConfig))
            Assert.True(app.pCredenciales.pAvisoWord)
            ' A document that can't be converted (here: gone) goes to the error report, with no notice now.
            File.Delete(cDoc)
            ' With the document deleted, closing each modal form ends the loop. Single then shows
            ' that only the error report appeared and no notice.
            Vistos = ConModales(Sub() Documentos(frm).AbrirDocumento(cDoc), Sub(f) f.Close())
            ' The report's text is the resAvisoWord string itself.
            Assert.Equal(Resources.resAvisoWord, CType(Vistos.Single(), CalleDor.frmError).txtError.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PredeterminarSinVersionDeWindowsDaSuError()
        ' False makes the delete succeed even when the key does not exist.
        RegistroDeMono().DeleteSubKeyTree(ClaveWindows, False)
        Using frm = AbreMain(Conectada())
            ' ConDialogos answers No by default. Exactly one box is expected, holding the
            ' Predeterminar title and resMainMsgBox4.
            Assert.Equal({Resources.resTitlePredeterminar & "|" & Resources.resMainMsgBox4}, ConDialogos(Sub() Pulsa(frm.LinkLabel1)))
        End Using
    End Sub

    <Fact>
    Public Sub PredeterminarPasaElProgramaALTPred()
        ' A ProductName under the key lets the link get past the Windows version check.
        Using k = RegistroDeMono().CreateSubKey(ClaveWindows)
            k.SetValue("ProductName", "Windows 7 Professional")
        End Using
        ' frmMain looks for LTPred.exe beside the entry assembly, here the test host.
        Dim cPrograma = Path.GetDirectoryName(Assembly.GetEntryAssembly().Location)
        ' True overwrites any copy left by an earlier run.
        File.Copy(Path.Combine(Bin, "LTPred.exe"), Path.Combine(cPrograma, "LTPred.exe"), True)
        ' LTPred.txt in the current directory is what the test waits for. It is deleted first so
        ' an old file cannot satisfy the wait.
        Dim cRegistro = Path.Combine(Environment.CurrentDirectory, "LTPred.txt")
        File.Delete(cRegistro)
        Try
            Using frm = AbreMain(Conectada())
                ' Answering Yes to resMainMsgBox6 lets the program go on and start LTPred.exe.
                Assert.Equal({Resources.resTitlePredeterminar & "|" & Resources.resMainMsgBox6}, ConDialogos(Sub() Pulsa(frm.LinkLabel1), DialogResult.Yes))
            End Using
            ' LTPred.exe runs as a separate process, so its output file is polled for up to 10 s.
            Espera(Function() File.Exists(cRegistro), 10000)
            ' The recorded line is the program folder followed by \SolroLia.exe and one LF.
            Assert.Equal(cPrograma & "\SolroLia.exe" & vbLf, File.ReadAllText(cRegistro))
        Finally
            ' Removing the key and the copied program leaves no state behind for the other tests.
            RegistroDeMono().DeleteSubKeyTree(ClaveWindows, False)
            File.Delete(Path.Combine(cPrograma, "LTPred.exe"))
        End Try
    End Sub

    ''' <summary>Runs Accion; Responder answers (and must close) each modal form it shows. Returns those forms in order.</summary>
    Private Function ConModales(Accion As Action, Responder As Action(Of Form)) As List(Of Form)
        ' The forms are recorded in the order they were first seen.
        Dim Vistos As New List(Of Form)
        ' A Windows Forms timer ticks on the UI thread, also inside the modal loop of a ShowDialog
        ' that Accion runs. Responder can therefore act while Accion is still blocked.
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   ' ToList takes a snapshot because Responder may close forms and
                                   ' change OpenForms during the loop.
                                   For Each f In System.Windows.Forms.Application.OpenForms.Cast(Of Form).ToList()
                                       ' Modal leaves frmMain out. Vistos stops a form that is
                                       ' still closing from being handed to Responder again on a
                                       ' later tick.
                                       If f.Modal AndAlso f.Visible AndAlso Not Vistos.Contains(f) Then
                                           Vistos.Add(f)
                                           Responder(f)
                                       End If
                                   Next
                               End Sub
            t.Start()
            ' Accion returns only when its modal forms have closed, and disposing the timer then
            ' stops any further ticks.
            Accion()
        End Using
        Return Vistos
    End Function

    Private Shared Function Boton(f As Form, cNombre As String) As Button
        ' Find searches nested containers too. Single throws unless exactly one control has that
        ' name.
        Return f.Controls.Find(cNombre, True).Single()
    End Function

    Private Shared Sub Espera(Hecho As Func(Of Boolean), nMs As Integer)
        Dim t = Stopwatch.StartNew()
        ' The loop ends when the condition holds or the time runs out, with no error on timeout,
        ' so callers must assert afterwards.
        Do Until Hecho() OrElse t.ElapsedMilliseconds > nMs
            ' DoEvents keeps the form's messages processed while the loop waits.
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    Private Shared Function Escucha(nPuerto As Integer) As Boolean
        ' A successful connection means something listens on the port.
        Try
            Using c As New Net.Sockets.TcpClient("127.0.0.1", nPuerto)
            End Using
            Return True
        Catch ex As Net.Sockets.SocketException
            ' A refused connection raises SocketException, which is read as nothing listening.
            Return False
        End Try
    End Function

    ''' <summary>Mono's own registry (under /etc/mono/registry); the test refuses to touch a Windows one.</summary>
    Private Shared Function RegistroDeMono() As RegistryKey
        ' The Mono.Runtime type exists only under Mono, so on any other runtime the test stops
        ' here before LocalMachine is touched.
        Assert.NotNull(Type.GetType("Mono.Runtime"))
        Return Registry.LocalMachine
    End Function

    ''' <summary>Starts a stand-in of stubs/ and waits until it listens, trying again while its port is taken.</summary>
    Private Shared Function Arranca(cExe As String, cArgs As String, Salida As ConcurrentQueue(Of String)) As Process
        ' Up to 20 attempts are made. A process that exits before listening, for example because
        ' its port is taken, is started again.
        For i = 1 To 20
            ' The executable is run through mono with both output streams redirected. Standard
            ' error is kept for the failure message.
            Dim p As New Process With {.StartInfo = New ProcessStartInfo("mono", """" & Path.Combine(Bin, cExe) & """ " & cArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}}
            ' Nothing data marks the end of the stream and is not queued.
            AddHandler p.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing Then Salida.Enqueue(e.Data)
            p.Start()
            p.BeginOutputReadLine()
            ' This waits up to 10 s until the process either exits or prints a line containing
            ' "listening".
            Espera(Function() p.HasExited OrElse Salida.Any(Function(l) l.Contains("listening")), 10000)
            ' A process still running at this point is listening, and it is returned.
            If Not p.HasExited Then Return p
            Threading.Thread.Sleep(500)
            ' After the 20th failed attempt the exception carries the process's standard error.
            If i = 20 Then Throw New Exception(cExe & " did not start: " & p.StandardError.ReadToEnd())
        Next
    End Function

    Private Shared Function Certificado() As String
        ' Each call gets its own temporary folder, so certificates from different calls never
        ' overwrite each other.
        Dim cDir = Path.Combine(Path.GetTempPath(), "Pantallas_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(cDir)
        ' NuevoCertificado writes k.pem, c.pem and c.pfx for CN pdf.example, and only the .pfx
        ' path is returned.
        NuevoCertificado(cDir, "pdf.example")
        Return Path.Combine(cDir, "c.pfx")
    End Function
End Class
