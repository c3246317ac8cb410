Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Reflection
Imports System.Security.Cryptography.X509Certificates

' What the tests give the server mode: a program folder whose Debug.txt names the web-service stand-in of stubs/WebServices
' on loopback, a PDF, and a timer that answers the modal forms it opens.
Friend Module Entorno
    Private mPuerto As Integer = 0
    ''' <summary>The stand-in's data folder (its Updates\ holds the installers it offers).</summary>
    Public ReadOnly Datos As String = Path.Combine(Path.GetTempPath(), "CalleDorWcf_" & Guid.NewGuid.ToString("N"))

    Private Function Servicio() As Integer
        If mPuerto <> 0 Then Return mPuerto
        Directory.CreateDirectory(Datos)
        Openssl("req -x509 -newkey rsa:2048 -nodes -keyout k.pem -out c.pem -days 2 -subj /CN=localhost")
        Openssl("pkcs12 -export -in c.pem -inkey k.pem -out c.pfx -passout pass: -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1")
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

    Private Sub Openssl(cArgs As String)
        Using p = Process.Start(New ProcessStartInfo("openssl", cArgs) With {.WorkingDirectory = Datos, .UseShellExecute = False, .RedirectStandardError = True})
            p.StandardError.ReadToEnd()
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>A new folder; with bServicio its Debug.txt names the stand-in.</summary>
    Public Function NuevaRuta(Optional bServicio As Boolean = True) As String
        Dim cRuta = Path.Combine(Path.GetTempPath(), "CalleDorWcf_" & Guid.NewGuid.ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(cRuta)
        If bServicio Then File.WriteAllText(cRuta & "Debug.txt", "https://localhost:" & Servicio() & "/1.0/")
        Return cRuta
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
