Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Reflection
Imports System.Security.Cryptography.X509Certificates

' What the tests give the program (and its server mode): its folder (Debug.txt naming the web-service stand-in of
' stubs/WebServices on loopback), the user the splash keeps after a successful login, a PDF, and answers to its modal forms.
Friend Module Entorno
    Private mPuerto As Integer = 0
    ''' <summary>The stand-in's data folder (its Updates\ holds the installers it offers).</summary>
    Public ReadOnly Datos As String = Path.Combine(Path.GetTempPath(), "CalleDorTests_" & Guid.NewGuid.ToString("N"))

    ''' <summary>Starts the stand-in once, with a localhost certificate made by openssl that this process trusts.</summary>
    Private Function Servicio() As Integer
        If mPuerto <> 0 Then Return mPuerto
        Directory.CreateDirectory(Datos)
        NuevoCertificado(Datos, "localhost")
        Dim cHash = New X509Certificate2(Path.Combine(Datos, "c.pem")).GetCertHashString()
        ServicePointManager.ServerCertificateValidationCallback = Function(s, c, ch, e) e = SslPolicyErrors.None OrElse c.GetCertHashString() = cHash
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start() : mPuerto = CType(l.LocalEndpoint, IPEndPoint).Port : l.Stop()
        Dim oMain = Assembly.Load("WebServices").GetType("WebServices.Program").GetMethod("Main")
        Dim aArgs = New Object() {New String() {Path.Combine(Datos, "c.pfx"), Datos, mPuerto.ToString()}}
        Dim t As New Threading.Thread(Sub() oMain.Invoke(Nothing, aArgs)) With {.IsBackground = True}
        t.Start()
        For i = 1 To 100
            Try
                Using c As New Sockets.TcpClient("127.0.0.1", mPuerto)
                End Using
                Exit For
            Catch ex As Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Return mPuerto
    End Function

    ''' <summary>k.pem, c.pem and c.pfx (password cClave) in cDir: a self-signed certificate for cCN made by openssl.</summary>
    Public Sub NuevoCertificado(cDir As String, cCN As String, Optional cClave As String = "")
        For Each cArgs In {"req -x509 -newkey rsa:2048 -nodes -keyout k.pem -out c.pem -days 2 -subj ""/CN=" & cCN & """",
                           "pkcs12 -export -in c.pem -inkey k.pem -out c.pfx -passout pass:" & cClave & " -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1"}
            Using p = Process.Start(New ProcessStartInfo("openssl", cArgs) With {.WorkingDirectory = cDir, .UseShellExecute = False, .RedirectStandardError = True})
                p.StandardError.ReadToEnd()
                p.WaitForExit()
            End Using
        Next
    End Sub

    ''' <summary>A new program folder whose Debug.txt names cServicio (by default the stand-in); with "" it has no Debug.txt.</summary>
    Public Function NuevaRuta(Optional cServicio As String = Nothing) As String
        Dim cRuta = Path.Combine(Path.GetTempPath(), "CalleDorTests_" & Guid.NewGuid.ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(cRuta)
        If cServicio Is Nothing Then cServicio = "https://localhost:" & Servicio() & "/1.0/"
        If cServicio <> "" Then File.WriteAllText(cRuta & "Debug.txt", cServicio)
        Return cRuta
    End Function

    ''' <summary>CalleDor.Application with the credentials frmSplash keeps after a successful login.</summary>
    Public Function Conectada() As CalleDor.Application
        Dim app As New CalleDor.Application(False, NuevaRuta())
        app.pCredenciales = New ellaLia.clsCredenciales() With {.pIdCliente = 1, .pLogin = "LT000001", .pNombre = "Ana", .pApellidos = "Ruiz", .pIdioma = "es-ES"}
        Return app
    End Function

    Public Function NuevoPdf(cFile As String, nPaginas As Integer) As String
        Using d As New PdfSharp.Pdf.PdfDocument()
            For i = 1 To nPaginas
                d.AddPage()
            Next
            d.Save(cFile)
        End Using
        Return cFile
    End Function

    ''' <summary>Lines in /etc/hosts pointing each of Nombres that no line names yet at cIp.</summary>
    Public Sub ApuntaAqui(cIp As String, ParamArray Nombres As String())
        Dim Conocidos = File.ReadAllLines("/etc/hosts").SelectMany(Function(l) l.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries).Skip(1))
        For Each cNombre In Nombres.Except(Conocidos)
            File.AppendAllText("/etc/hosts", cIp & " " & cNombre & vbLf)
        Next
    End Sub

    Public Rechazos As New List(Of Exception)

    ''' <summary>
    ''' Opens frmMain behind the login, with cOpenDoc as Program.Main hands over the command line. The Start tab's
    ''' key is refused by clsLic2 (the redacted code stays): Mono hands that Load exception to
    ''' Application.ThreadException, recorded in Rechazos.
    ''' </summary>
    Public Function AbreMain(app As CalleDor.Application, Optional cOpenDoc As String = "") As CalleDor.frmMain
        Dim frm As New CalleDor.frmMain(app) With {.pOpenDoc = cOpenDoc}
        Dim h As Threading.ThreadExceptionEventHandler = Sub(s, e) Rechazos.Add(e.Exception)
        Rechazos.Clear()
        AddHandler System.Windows.Forms.Application.ThreadException, h
        Try
            frm.Show()
        Finally
            RemoveHandler System.Windows.Forms.Application.ThreadException, h
        End Try
        Return frm
    End Function

    Public Function Documentos(frm As CalleDor.frmMain) As CalleDor.frmDocumentos
        Return frm.tbControl.TabPages(1).Controls(0)
    End Function

    Public Sub Pulsa(oLink As LinkLabel)
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oLink, {New LinkLabelLinkClickedEventArgs(oLink.Links(0))})
    End Sub

    ''' <summary>Runs Accion and answers each message box it shows with eRespuesta; returns "caption|text" of each.</summary>
    Public Function ConDialogos(Accion As Action, Optional eRespuesta As DialogResult = DialogResult.No) As List(Of String)
        Dim Vistos As New List(Of String)
        Dim oTexto = GetType(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm").GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).ToList()
                                       If f.Modal AndAlso f.Visible AndAlso f.DialogResult = DialogResult.None Then
                                           Vistos.Add(f.Text & "|" & If(oTexto.DeclaringType.IsInstanceOfType(f), oTexto.GetValue(f), ""))
                                           f.DialogResult = eRespuesta
                                       End If
                                   Next
                               End Sub
            t.Start()
            Accion()
        End Using
        Return Vistos
    End Function

    ''' <summary>Runs Accion while a timer hands each modal form it opens to Responder until it answers True; returns each one's text or name.</summary>
    Public Function ConDialogos(Accion As Action, Responder As Func(Of Form, Boolean)) As List(Of String)
        Dim Vistos As New List(Of Form)
        Dim Textos As New List(Of String)
        Dim oTexto = GetType(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm").GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).ToList()
                                       If f.Modal AndAlso f.Visible AndAlso Not Vistos.Contains(f) Then
                                           Dim cTexto = If(oTexto.DeclaringType.IsInstanceOfType(f), oTexto.GetValue(f), f.Name)
                                           If Responder(f) Then Vistos.Add(f) : Textos.Add(cTexto)
                                       End If
                                   Next
                               End Sub
            t.Start()
            Accion()
        End Using
        Return Textos
    End Function

    ''' <summary>Pumps the UI thread until Tarea ends (at most 30 s).</summary>
    Public Sub Esperar(Tarea As Threading.Tasks.Task)
        Dim dFin = Now.AddSeconds(30)
        While Not Tarea.IsCompleted AndAlso Now < dFin
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Tarea.Wait(0)
    End Sub
End Module
