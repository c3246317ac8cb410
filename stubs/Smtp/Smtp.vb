' Stand-in for the support mail server (mail.avisos.example:25): accepts any AUTH and stores each message as a .eml file.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Smtp
    Private mFolder As String

    ' Usage: Smtp.exe [folder] [port]  (defaults: "received" beside the exe, 25)
    Sub Main(args As String())
        mFolder = If(args.Length > 0, args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "received"))
        Dim port = If(args.Length > 1, CInt(args(1)), 25)
        Directory.CreateDirectory(mFolder)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("Smtp stand-in listening on port " & port & ", storing in " & mFolder)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Serve(client))
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

    Private Sub Serve(client As TcpClient)
        Using client
            Dim stream = client.GetStream()
            Dim reader As New StreamReader(stream, Encoding.ASCII)
            Dim writer As New StreamWriter(stream, Encoding.ASCII) With {.NewLine = vbCrLf, .AutoFlush = True}
            writer.WriteLine("220 localhost SMTP stand-in")
            Do
                Dim line = reader.ReadLine()
                If line Is Nothing Then Exit Do
                Dim cmd = line.ToUpperInvariant()
                If cmd.StartsWith("EHLO") Then
                    writer.WriteLine("250-localhost")
                    writer.WriteLine("250 AUTH LOGIN PLAIN")
                ElseIf cmd = "AUTH LOGIN" Then
                    writer.WriteLine("334 VXNlcm5hbWU6")
                    reader.ReadLine()
                    writer.WriteLine("334 UGFzc3dvcmQ6")
                    reader.ReadLine()
                    writer.WriteLine("235 2.7.0 Authentication successful")
                ElseIf cmd.StartsWith("AUTH") Then
                    If cmd = "AUTH PLAIN" Then writer.WriteLine("334 ") : reader.ReadLine()
                    writer.WriteLine("235 2.7.0 Authentication successful")
                ElseIf cmd = "DATA" Then
                    writer.WriteLine("354 End data with <CR><LF>.<CR><LF>")
                    Dim msg As New StringBuilder()
                    Do
                        Dim l = reader.ReadLine()
                        If l Is Nothing OrElse l = "." Then Exit Do
                        msg.Append(If(l.StartsWith("."), l.Substring(1), l)).Append(vbCrLf)
                    Loop
                    Dim file = Path.Combine(mFolder, DateTime.UtcNow.ToString("yyyyMMddHHmmssfff") & "_" & Guid.NewGuid().ToString("N") & ".eml")
                    System.IO.File.WriteAllText(file, msg.ToString(), Encoding.ASCII)
                    Console.WriteLine("Stored " & file)
                    writer.WriteLine("250 OK")
                ElseIf cmd = "QUIT" Then
                    writer.WriteLine("221 Bye")
                    Exit Do
                ElseIf cmd.StartsWith("HELO") OrElse cmd.StartsWith("MAIL") OrElse cmd.StartsWith("RCPT") OrElse cmd = "RSET" OrElse cmd = "NOOP" Then
                    writer.WriteLine("250 OK")
                Else
                    writer.WriteLine("502 Command not implemented")
                End If
            Loop
        End Using
    End Sub
End Module
