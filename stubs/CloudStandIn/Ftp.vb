' Stand-in for an FTP server (login, PWD, TYPE, SIZE, RETR over PORT/EPRT or PASV/EPSV) serving the files under data/ftp.
Imports System.Net
Imports System.Net.Sockets

Friend Module Ftp
    Sub Serve(c As TcpClient)
        Dim dataAddr As IPEndPoint = Nothing
        Dim pasv As TcpListener = Nothing
        Dim root = IO.Path.Combine(Data, "ftp")
        Directory.CreateDirectory(root)
        Try
            Using s = c.GetStream()
                Dim say = Sub(t As String) Write(s, t & vbCrLf, Nothing)
                say("220 CloudStandIn FTP")
                Do
                    Dim line = ReadLine(s)
                    If line Is Nothing Then Exit Do
                    Dim cmd = line.Split(" "c)(0).ToUpper(), arg = If(line.Contains(" "), line.Substring(line.IndexOf(" "c) + 1), "")
                    Dim f = IO.Path.Combine(root, arg.TrimStart("/"c).Replace("/"c, IO.Path.DirectorySeparatorChar))
                    Select Case cmd
                        Case "USER" : say("331 Password required")
                        ' Any user name and password are accepted, where a real FTP server checks
                        ' them before replying 230.
                        Case "PASS" : say("230 Logged in")
                        Case "PWD" : say("257 ""/"" is the current directory")
                        ' CWD replies 250 without changing anything: names are always resolved
                        ' from the data/ftp folder, and PWD always answers /.
                        Case "CWD" : say("250 OK")
                        ' TYPE is accepted but ignored; RETR sends raw bytes, so ASCII type gets
                        ' no line-ending conversion as on a real server.
                        Case "TYPE", "OPTS", "MODE", "STRU" : say("200 OK")
                        Case "SYST" : say("215 UNIX Type: L8")
                        Case "FEAT" : say("211 No features")
                        Case "SIZE" : say(If(File.Exists(f), "213 " & New FileInfo(f).Length, "550 No such file"))
                        Case "PORT"
                            Dim n = arg.Split(","c).Select(Function(x) CInt(x)).ToArray()
                            dataAddr = New IPEndPoint(IPAddress.Parse(String.Join(".", n.Take(4))), n(4) * 256 + n(5))
                            say("200 PORT OK")
                        Case "EPRT"
                            Dim n = arg.Split(arg(0))
                            dataAddr = New IPEndPoint(IPAddress.Parse(n(2)), CInt(n(3)))
                            say("200 EPRT OK")
                        Case "PASV", "EPSV"
                            pasv = New TcpListener(CType(c.Client.LocalEndPoint, IPEndPoint).Address, 0)
                            pasv.Start()
                            Dim p = CType(pasv.LocalEndpoint, IPEndPoint)
                            say(If(cmd = "EPSV", "229 Entering Extended Passive Mode (|||" & p.Port & "|)",
                                "227 Entering Passive Mode (" & p.Address.ToString().Replace("."c, ","c) & "," & (p.Port \ 256) & "," & (p.Port Mod 256) & ")"))
                        Case "RETR"
                            If Not File.Exists(f) Then
                                say("550 No such file")
                                Continue Do
                            End If
                            say("150 Opening BINARY mode data connection")
                            Dim d = If(pasv IsNot Nothing, pasv.AcceptTcpClient(), New TcpClient(New IPEndPoint(CType(c.Client.LocalEndPoint, IPEndPoint).Address, 0)))
                            If pasv Is Nothing Then d.Connect(dataAddr)
                            Using ds = d.GetStream()
                                Dim b = File.ReadAllBytes(f)
                                ds.Write(b, 0, b.Length)
                            End Using
                            d.Close()
                            pasv?.Stop()
                            pasv = Nothing
                            say("226 Transfer complete")
                        Case "QUIT"
                            say("221 Bye")
                            Exit Do
                        Case Else : say("502 Not implemented")
                    End Select
                Loop
            End Using
        Catch ex As Exception
            Console.WriteLine("ftp: " & ex.Message)
        Finally
            c.Close()
        End Try
    End Sub
End Module
