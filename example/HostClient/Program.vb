' Example of the host program's part: connects to SolroLia.exe started with /WCF, signs in its user, opens a PDF for record 1 and asks for an update.
Imports System.ServiceModel
Imports System.ServiceModel.Channels

Module Program
    Function Main(args() As String) As Integer
        ' Address and PDF are required; the record folder is optional and defaults to the PDF's
        ' folder.
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: HostClient.exe <address, e.g. net.tcp://localhost:8095/SolroLia> <file.pdf> [folder for the record's files]")
            Return 1
        End If
        Dim cDireccion = args(0)
        Dim cPdf = IO.Path.GetFullPath(args(1))
        Dim cCarpeta = If(args.Length > 2, args(2), IO.Path.GetDirectoryName(cPdf))
        Dim oEnlace As Binding
        ' The URI scheme picks the binding, which must match the server's, with security off. Any
        ' scheme other than net.pipe or net.tcp gets BasicHttpBinding.
        Select Case New Uri(cDireccion).Scheme
            Case "net.pipe" : oEnlace = New NetNamedPipeBinding(NetNamedPipeSecurityMode.None)
            Case "net.tcp" : oEnlace = New NetTcpBinding(SecurityMode.None)
            Case Else : oEnlace = New BasicHttpBinding()
        End Select
        ' Replaces WCF's default one-minute send timeout, so long-running calls do not fault the
        ' channel.
        oEnlace.SendTimeout = TimeSpan.FromHours(2)
        Dim oSolroLia = ChannelFactory(Of WcfSolroLia.ILTPDF).CreateChannel(oEnlace, New EndpointAddress(cDireccion))
        oSolroLia.Inicializa(1, "LT000001", "Ruiz", "Ana", "es-ES")
        oSolroLia.ShowSOLROLIAWithId(cPdf, cCarpeta, 1, 0)
        Console.WriteLine("Ventana: " & oSolroLia.GetVentanaActiva())
        Dim cVersion = oSolroLia.ComprobarVersion()
        Console.WriteLine(If(cVersion = "", "Sin actualización", "Actualización: " & cVersion))
        ' The proxy from CreateChannel also implements IClientChannel; closing it ends the session
        ' cleanly.
        CType(oSolroLia, IClientChannel).Close()
        Return 0
    End Function
End Module
