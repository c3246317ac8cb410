' Stand-in for the program's web services (Clientes.svc, Productos.svc, Updates.svc, SOAP 1.1) and its update download host, over https on loopback.
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Runtime.Serialization
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Module Program
    Const NsSoap As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Const NsTempuri As String = "http://tempuri.org/"
    Private mCert As X509Certificate2
    Private mData As String
    Private ReadOnly mLock As New Object

    Function Main(args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: WebServices.exe <certificate.pfx> <data folder> [port, default 443]")
            Return 1
        End If
        mCert = New X509Certificate2(args(0), "")
        mData = Path.GetFullPath(args(1))
        Directory.CreateDirectory(Path.Combine(mData, "Updates"))
        Dim nPort As Integer = If(args.Length > 2, CInt(args(2)), 443)
        Dim oListener As New TcpListener(IPAddress.Loopback, nPort)
        oListener.Start()
        Console.WriteLine("WebServices listening on https://localhost:" & nPort & "/, data in " & mData)
        Do
            Dim oClient = oListener.AcceptTcpClient()
            Dim t As New Thread(Sub() Serve(oClient)) With {.IsBackground = True}
            t.Start()
        Loop
    End Function

    ' One request per connection (answered with "Connection: close"): Mono's client can hang on a kept-alive https
    ' connection after "100 Continue".
    Private Sub Serve(oClient As TcpClient)
        Try
            Using oSsl As New SslStream(oClient.GetStream())
                oSsl.AuthenticateAsServer(mCert, False, System.Security.Authentication.SslProtocols.Tls12, False)
                Dim cLine = ReadLine(oSsl)
                If String.IsNullOrEmpty(cLine) Then Return
                Dim aReq = cLine.Split(" "c)
                Dim oHeaders As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                Do
                    Dim cHeader = ReadLine(oSsl)
                    If String.IsNullOrEmpty(cHeader) Then Exit Do
                    Dim i = cHeader.IndexOf(":"c)
                    oHeaders(cHeader.Substring(0, i).Trim()) = cHeader.Substring(i + 1).Trim()
                Loop
                If oHeaders.ContainsKey("Expect") Then Send(oSsl, "HTTP/1.1 100 Continue" & vbCrLf & vbCrLf, Nothing)
                Dim aBody(If(oHeaders.ContainsKey("Content-Length"), CInt(oHeaders("Content-Length")), 0) - 1) As Byte
                Dim n = 0
                While n < aBody.Length
                    Dim r = oSsl.Read(aBody, n, aBody.Length - n)
                    If r = 0 Then Return
                    n += r
                End While
                Dim cPath = Uri.UnescapeDataString(aReq(1).Split("?"c)(0))
                Dim cStatus = "200 OK", cMime = "text/xml; charset=utf-8", aOut As Byte()
                If aReq(0) = "GET" Then
                    Dim oMatch = Regex.Match(cPath, "^/(\w+)/Updates/([^/]+)$")
                    Dim cFile = If(oMatch.Success, Path.Combine(mData, "Updates", oMatch.Groups(2).Value), "")
                    If File.Exists(cFile) Then
                        aOut = File.ReadAllBytes(cFile)
                        cMime = "application/octet-stream"
                    Else
                        cStatus = "404 Not Found" : cMime = "text/plain" : aOut = Encoding.ASCII.GetBytes("not found")
                    End If
                Else
                    aOut = Soap(Path.GetFileName(cPath), aBody, cStatus)
                End If
                Console.WriteLine(Now.ToString("HH:mm:ss.fff") & " " & aReq(0) & " " & cPath & " -> " & cStatus)
                Send(oSsl, "HTTP/1.1 " & cStatus & vbCrLf & "Content-Type: " & cMime & vbCrLf & "Content-Length: " & aOut.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf, aOut)
            End Using
        Catch ex As Exception
            Console.WriteLine(Now.ToString("HH:mm:ss.fff") & " connection: " & ex.Message)
        Finally
            oClient.Close()
        End Try
    End Sub

    Private Function ReadLine(oStream As Stream) As String
        Dim oLine As New MemoryStream()
        Do
            Dim b = oStream.ReadByte()
            If b < 0 Then Return If(oLine.Length = 0, Nothing, Encoding.ASCII.GetString(oLine.ToArray()))
            If b = 10 Then Return Encoding.ASCII.GetString(oLine.ToArray()).TrimEnd(ChrW(13))
            oLine.WriteByte(CByte(b))
        Loop
    End Function

    Private Sub Send(oStream As Stream, cHead As String, aBody As Byte())
        Dim aHead = Encoding.ASCII.GetBytes(cHead)
        oStream.Write(aHead, 0, aHead.Length)
        If aBody IsNot Nothing Then oStream.Write(aBody, 0, aBody.Length)
        oStream.Flush()
    End Sub

    ' Answers one SOAP request of the service cSvc; the reply has the shape WCF's DataContractSerializer gives.
    Private Function Soap(cSvc As String, aBody As Byte(), ByRef cStatus As String) As Byte()
        Dim oDoc As New XmlDocument()
        Dim oOp As XmlElement = Nothing, cOp = ""
        Dim p As New Dictionary(Of String, String)
        Dim oResult As Object = Nothing, tResult As Type = GetType(String)
        Dim cFault As String = Nothing
        Try
            oDoc.Load(New MemoryStream(aBody))
            oOp = oDoc.GetElementsByTagName("Body", NsSoap)(0).SelectSingleNode("*")
            cOp = oOp.LocalName
            For Each e As XmlNode In oOp.ChildNodes
                If TypeOf e Is XmlElement Then p(e.LocalName) = e.InnerText
            Next
            SyncLock mLock
                Select Case cSvc & "/" & cOp
                    Case "Clientes.svc/ComprobarUsuario"
                        tResult = GetType(DataSet) : oResult = ComprobarUsuario(p("userName"), p("password"), p("typevalidation"))
                    Case "Clientes.svc/ComprobarEmail"
                        tResult = GetType(Boolean) : oResult = BuscaCliente("EMAIL", p("cEmail")) IsNot Nothing
                    Case "Clientes.svc/GuardaClienteSolroLia"
                        tResult = GetType(Boolean) : oResult = GuardaCliente(p)
                    Case "Clientes.svc/RecordarPassword"
                        oResult = RecordarPassword(p("cEmail"))
                    Case "Clientes.svc/IrACursos"
                        oResult = If(BuscaCliente("ID_CLIENTE", p("cIdCliente")) Is Nothing, "", Guid.NewGuid().ToString("N"))
                    Case "Productos.svc/ComprobarAccesoProducto"
                        oResult = "No dispone de licencia para este producto."
                    Case "Productos.svc/InsertarSolroLia"
                        tResult = GetType(Boolean) : oResult = False
                    Case "Updates.svc/ComprobarUpdate"
                        Dim cFile = UltimaVersion(p("eProducto"), New Version(p("cVersion")))
                        tResult = GetType(String()) : oResult = New String() {"", "", "", "", If(cFile = "", "", "/WS/" & p("eProducto") & "/" & cFile)}
                    Case "Updates.svc/GetHashVersion"
                        oResult = HashVersion(p("eProducto"), p("cVersion"))
                    Case Else
                        cFault = "The operation " & cSvc & "/" & cOp & " is not offered by this stand-in."
                End Select
            End SyncLock
        Catch ex As Exception
            cFault = ex.Message
        End Try
        Dim oOut As New MemoryStream()
        Using w = XmlWriter.Create(oOut, New XmlWriterSettings With {.Encoding = New UTF8Encoding(False)})
            w.WriteStartElement("s", "Envelope", NsSoap)
            w.WriteStartElement("s", "Body", NsSoap)
            If cFault Is Nothing Then
                w.WriteStartElement(cOp & "Response", NsTempuri)
                Dim oSerializer As New DataContractSerializer(tResult, cOp & "Result", NsTempuri)
                oSerializer.WriteObject(w, oResult)
                w.WriteEndElement()
            Else
                cStatus = "500 Internal Server Error"
                w.WriteStartElement("s", "Fault", NsSoap)
                w.WriteElementString("faultcode", "s:Client")
                w.WriteElementString("faultstring", cFault)
                w.WriteEndElement()
            End If
            w.WriteEndElement()
            w.WriteEndElement()
        End Using
        Return oOut.ToArray()
    End Function

    ' The registered clients, kept in clientes.xml of the data folder (a table with the columns ellaLia.clsCredenciales reads).
    Private Function Clientes() As DataSet
        Dim ds As New DataSet("CLIENTES")
        Dim cFile = Path.Combine(mData, "clientes.xml")
        If File.Exists(cFile) Then
            ds.ReadXml(cFile, XmlReadMode.ReadSchema)
            Return ds
        End If
        Dim t = ds.Tables.Add("CLIENTE")
        t.Columns.Add("ID_CLIENTE", GetType(Integer))
        t.Columns.Add("TIPO")
        t.Columns.Add("FECHA_ALTA", GetType(Date))
        For Each c In {"APELLIDOS", "NOMBRE", "TELEFONO1", "TELEFONO2", "MOVIL", "FAX", "LOGIN", "CONTRASENA", "DOMICILIO", "PROVINCIA", "POBLACION", "CP", "EMAIL"}
            t.Columns.Add(c)
        Next
        t.Columns.Add("ACTUALIZACIONES", GetType(Integer))
        Return ds
    End Function

    Private Function BuscaCliente(cColumna As String, cValor As String) As DataRow
        For Each r As DataRow In Clientes().Tables(0).Rows
            If String.Equals(r(cColumna).ToString(), cValor, StringComparison.OrdinalIgnoreCase) Then Return r
        Next
        Return Nothing
    End Function

    Private Function ComprobarUsuario(cUsuario As String, cPassword As String, cTipo As String) As DataSet
        Dim r = BuscaCliente(If(cTipo = "IdCliente", "LOGIN", "EMAIL"), cUsuario)
        If r Is Nothing OrElse r("CONTRASENA").ToString() <> cPassword Then Return Nothing
        Dim ds = r.Table.DataSet.Clone()
        ds.Tables(0).ImportRow(r)
        Return ds
    End Function

    Private Function GuardaCliente(p As Dictionary(Of String, String)) As Boolean
        If BuscaCliente("EMAIL", p("cEmail")) IsNot Nothing Then Return False
        Dim ds = Clientes()
        Dim t = ds.Tables(0)
        Dim nId = If(t.Rows.Count = 0, 1, CInt(t.Compute("MAX(ID_CLIENTE)", "")) + 1)
        t.Rows.Add(nId, p("cTipoCliente"), XmlConvert.ToDateTime(p("oFechaAlta"), XmlDateTimeSerializationMode.RoundtripKind), p("cApellidos"), p("cNombre"),
                   p("cTelefono1"), p("cTelefono2"), p("cMovil"), p("cFax"), "LT" & nId.ToString("000000"), p("cContrasena"), p("cDomicilio"),
                   p("cProvincia"), p("cPoblacion"), p("cCP"), p("cEmail"), If(XmlConvert.ToBoolean(p("bNoRecibirInfo")), 1, 0))
        ds.WriteXml(Path.Combine(mData, "clientes.xml"), XmlWriteMode.WriteSchema)
        Return True
    End Function

    ' The reminder mail goes to correo.txt in the data folder instead of a mail server.
    Private Function RecordarPassword(cEmail As String) As String
        Dim r = BuscaCliente("EMAIL", cEmail)
        If r Is Nothing Then Return "Error: no hay ningún cliente con el e-mail " & cEmail & "."
        File.AppendAllText(Path.Combine(mData, "correo.txt"), "To: " & cEmail & vbLf & "Usuario: " & r("LOGIN").ToString() & vbLf & "Contraseña: " & r("CONTRASENA").ToString() & vbLf & vbLf)
        Return "Se ha enviado su contraseña a " & cEmail & "."
    End Function

    ' The newest update file <PRODUCT>_a_b_c_d.exe newer than oVersion, or "".
    Private Function UltimaVersion(cProducto As String, oVersion As Version) As String
        Dim cFile = ""
        For Each f In Directory.GetFiles(Path.Combine(mData, "Updates"))
            Dim m = Regex.Match(Path.GetFileName(f), "^" & cProducto & "_(\d+)_(\d+)_(\d+)_(\d+)\.exe$", RegexOptions.IgnoreCase)
            If Not m.Success Then Continue For
            Dim v As New Version(m.Groups(1).Value & "." & m.Groups(2).Value & "." & m.Groups(3).Value & "." & m.Groups(4).Value)
            If v > oVersion Then oVersion = v : cFile = Path.GetFileName(f)
        Next
        Return cFile
    End Function

    ' SHA1 of the update file of that version, as hex text; "" if there is none.
    Private Function HashVersion(cProducto As String, cVersion As String) As String
        Dim cName = (cProducto & "_" & cVersion.Replace(".", "_") & ".exe").ToLower()
        For Each f In Directory.GetFiles(Path.Combine(mData, "Updates"))
            If Path.GetFileName(f).ToLower() = cName Then
                Using oSha = System.Security.Cryptography.SHA1.Create(), oFile = File.OpenRead(f)
                    Return BitConverter.ToString(oSha.ComputeHash(oFile)).Replace("-", "")
                End Using
            End If
        Next
        Return ""
    End Function
End Module
