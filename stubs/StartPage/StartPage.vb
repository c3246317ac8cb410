' Stand-in for the program's start page (https://pdf.example/ and https://staging.example/pdf/index.aspx): one plain page with the "conectar" link, over https on loopback.
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading

Module StartPage
    Const Pagina As String = "<html><head><title>SolroLia</title></head><body><h1>SolroLia</h1><p>{0}</p><a id=""conectar"" href=""#"">Conectar</a></body></html>"
    Private mCert As X509Certificate2

    ' Usage: StartPage.exe <certificate.pfx> [address, default 127.0.0.3] [port, default 443]
    Sub Main(args As String())
        mCert = New X509Certificate2(args(0), "")
        Dim oListener As New TcpListener(IPAddress.Parse(If(args.Length > 1, args(1), "127.0.0.3")), If(args.Length > 2, CInt(args(2)), 443))
        oListener.Start()
        Console.WriteLine("StartPage listening on " & oListener.LocalEndpoint.ToString())
        Do
            Dim oClient = oListener.AcceptTcpClient()
            Dim t As New Thread(Sub() Serve(oClient)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    ''' <summary>Answers each GET with the page, naming the query it was asked with (ID, VERSION, KEY, LANG).</summary>
    Private Sub Serve(oClient As TcpClient)
        Try
            Using oSsl As New SslStream(oClient.GetStream())
                oSsl.AuthenticateAsServer(mCert, False, System.Security.Authentication.SslProtocols.Tls12, False)
                Dim oReader As New IO.StreamReader(oSsl, Encoding.ASCII)
                Dim cLine = oReader.ReadLine()
                Do While oReader.ReadLine() <> ""
                Loop
                Console.WriteLine(cLine)
                Dim cUrl = cLine.Split(" "c)(1)
                Dim aBody = Encoding.UTF8.GetBytes(String.Format(Pagina, WebUtility.HtmlEncode(If(cUrl.Contains("?"), cUrl.Substring(cUrl.IndexOf("?"c) + 1), ""))))
                Dim aHead = Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Type: text/html; charset=utf-8" & vbCrLf & "Content-Length: " & aBody.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                oSsl.Write(aHead, 0, aHead.Length)
                oSsl.Write(aBody, 0, aBody.Length)
            End Using
        Catch ex As Exception
            Console.WriteLine("connection: " & ex.Message)
        Finally
            oClient.Close()
        End Try
    End Sub
End Module
