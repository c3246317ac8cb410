' Stand-in for SysaTroAdv's LTParser.exe ("LTParser.Exe /SOLROLIA_<id>"): hosts the IServidorSysaTro calls SolroLia makes, behind the window SolroLia waits for.
Imports System.Configuration
Imports System.IO
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.Windows.Forms

<ServiceContract(Name:="IServidorSysaTro", [Namespace]:="http://tempuri.org/")>
Public Interface IServidorSysaTro
    <OperationContract> Sub Inicializa(p_Login As Integer, p_TipoClave As String)
    <OperationContract> Function GetConfig() As clsConfigModelo
    <OperationContract> Function clsEvolutivo_GetDir(lngIdEvolutivo As Long) As String
    <OperationContract> Function SvrSysaTroNET_GetConnectionString() As String
End Interface

<DataContract(Name:="clsConfig.EnumTipoServidor", [Namespace]:="http://schemas.datacontract.org/2004/07/svrSysaTroNET")>
Public Enum EnumTipoServidor
    <EnumMember> SQLServer = 0
    <EnumMember> SQLInternet = 1
    <EnumMember> Access = 2
End Enum

<DataContract(Name:="clsConfigModelo", [Namespace]:="http://schemas.datacontract.org/2004/07/wcfSysaTroAdv")>
Public Class clsConfigModelo
    <DataMember> Public Property AppVersion As String
    <DataMember> Public Property PathEvolutivo As String
    <DataMember> Public Property PathTemp As String
    <DataMember> Public Property TipoServidor As EnumTipoServidor
End Class

''' <summary>Records (evolutivos) are folders PathEvolutivo\&lt;id&gt;\ on this machine; no database, so TipoServidor is Access.</summary>
Public Class ServidorSysaTro
    Implements IServidorSysaTro

    Public Shared Function Ajuste(cClave As String, cDefecto As String) As String
        Return If(ConfigurationManager.AppSettings(cClave), cDefecto)
    End Function

    Private ReadOnly Property Evolutivo As String
        Get
            Return Ajuste("PathEvolutivo", Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "SysaTroAdv", "Evolutivo"))
        End Get
    End Property

    Public Sub Inicializa(p_Login As Integer, p_TipoClave As String) Implements IServidorSysaTro.Inicializa
    End Sub

    Public Function GetConfig() As clsConfigModelo Implements IServidorSysaTro.GetConfig
        Return New clsConfigModelo With {.AppVersion = Ajuste("AppVersion", "5.2.2.0000"), .PathEvolutivo = Evolutivo, .PathTemp = Path.GetTempPath(), .TipoServidor = EnumTipoServidor.Access}
    End Function

    Public Function clsEvolutivo_GetDir(lngIdEvolutivo As Long) As String Implements IServidorSysaTro.clsEvolutivo_GetDir
        Return Directory.CreateDirectory(Path.Combine(Evolutivo, lngIdEvolutivo.ToString())).FullName & Path.DirectorySeparatorChar
    End Function

    Public Function SvrSysaTroNET_GetConnectionString() As String Implements IServidorSysaTro.SvrSysaTroNET_GetConnectionString
        Return Ajuste("ConnectionString", "")
    End Function
End Class

Module Program
    ''' <summary>Address: setting WcfSysaTroAdv (default net.pipe://localhost/) &amp; user &amp; "/SOLROLIA/" &amp; id, as SolroLia builds it.</summary>
    Sub Main(args As String())
        Dim cId = args.Select(Function(a) a.ToUpper()).FirstOrDefault(Function(a) a.StartsWith("/SOLROLIA_"))?.Substring(10)
        Dim cUri = ServidorSysaTro.Ajuste("WcfSysaTroAdv", "net.pipe://localhost/") & SystemInformation.UserName & "/SOLROLIA/" & cId
        Dim oEnlace As Channels.Binding
        Select Case New Uri(cUri).Scheme
            Case "net.pipe" : oEnlace = New NetNamedPipeBinding(NetNamedPipeSecurityMode.None)
            Case "net.tcp" : oEnlace = New NetTcpBinding(SecurityMode.None)
            Case Else : oEnlace = New BasicHttpBinding()
        End Select
        Using oHost As New ServiceHost(GetType(ServidorSysaTro))
            oHost.AddServiceEndpoint(GetType(IServidorSysaTro), oEnlace, cUri)
            oHost.Open()
            Application.Run(New Form With {.Text = "Servicio WcfSysaTroAdv SOLROLIA (" & cId & ")"})
        End Using
    End Sub
End Module
