' Calls the IProductos web service through a WCF channel, mostly with a Long product identifier.
' Each operation forwards its arguments unchanged and has a blocking form and a Task-returning
' form. ComprobarAcceso and UpdateAcceso return nothing, and their Async forms return a plain
' Task. The other operations return strings, integers, a DataSet or an array of nullable Booleans
' exactly as the service sends them. As with any ClientBase proxy, one failed call can fault the
' channel for every later call on the same instance.
Namespace WSLTAdminProductos
    <System.Diagnostics.DebuggerStepThrough(), _
     System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0")> _
    Public Class ProductosClient
        Inherits System.ServiceModel.ClientBase(Of IProductos)
        Implements IProductos

        ''' <summary>
        ''' Uses the only IProductos endpoint in configuration; the other overloads choose an
        ''' endpoint, an address or a binding explicitly.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        Public Function InsertarSolroLia(ByVal IdProducto As Long) As Boolean Implements IProductos.InsertarSolroLia
            Return MyBase.Channel.InsertarSolroLia(IdProducto)
        End Function

        Public Function InsertarSolroLiaAsync(ByVal IdProducto As Long) As System.Threading.Tasks.Task(Of Boolean) Implements IProductos.InsertarSolroLiaAsync
            Return MyBase.Channel.InsertarSolroLiaAsync(IdProducto)
        End Function

        ''' <summary>
        ''' Takes the client as a Long, the product type as an Integer and the licences as one
        ''' String, and returns the service's text unchanged.
        ''' </summary>
        Public Function ComprobarAccesoProducto(ByVal IdCliente As Long, ByVal nTipoProducto As Integer, ByVal cLicencias As String) As String Implements IProductos.ComprobarAccesoProducto
            Return MyBase.Channel.ComprobarAccesoProducto(IdCliente, nTipoProducto, cLicencias)
        End Function

        Public Function ComprobarAccesoProductoAsync(ByVal IdCliente As Long, ByVal nTipoProducto As Integer, ByVal cLicencias As String) As System.Threading.Tasks.Task(Of String) Implements IProductos.ComprobarAccesoProductoAsync
            Return MyBase.Channel.ComprobarAccesoProductoAsync(IdCliente, nTipoProducto, cLicencias)
        End Function

        ''' <summary>
        ''' Has no return value, so a problem reaches the caller only as an exception from the
        ''' channel.
        ''' </summary>
        Public Sub ComprobarAcceso(ByVal idSession As String, ByVal IdProducto As Long, ByVal Usuario As String, ByVal bTipo As ProductosenumTipoSession) Implements IProductos.ComprobarAcceso
            MyBase.Channel.ComprobarAcceso(idSession, IdProducto, Usuario, bTipo)
        End Sub

        Public Function ComprobarAccesoAsync(ByVal idSession As String, ByVal IdProducto As Long, ByVal Usuario As String, ByVal bTipo As ProductosenumTipoSession) As System.Threading.Tasks.Task Implements IProductos.ComprobarAccesoAsync
            Return MyBase.Channel.ComprobarAccesoAsync(idSession, IdProducto, Usuario, bTipo)
        End Function

        ''' <summary>
        ''' Takes the same four arguments, in the same order, as ComprobarAcceso, including the
        ''' session type value.
        ''' </summary>
        Public Sub UpdateAcceso(ByVal idSession As String, ByVal IdProducto As Long, ByVal Usuario As String, ByVal bTipo As ProductosenumTipoSession) Implements IProductos.UpdateAcceso
            MyBase.Channel.UpdateAcceso(idSession, IdProducto, Usuario, bTipo)
        End Sub

        Public Function UpdateAccesoAsync(ByVal idSession As String, ByVal IdProducto As Long, ByVal Usuario As String, ByVal bTipo As ProductosenumTipoSession) As System.Threading.Tasks.Task Implements IProductos.UpdateAccesoAsync
            Return MyBase.Channel.UpdateAccesoAsync(idSession, IdProducto, Usuario, bTipo)
        End Function

        ''' <summary>
        ''' Each element can be True, False or Nothing, and the array itself can be Nothing if the
        ''' service returns none. For example, If(a(i), False) treats a missing value as False.
        ''' </summary>
        Public Function GetPestanas(ByVal IdProducto As Long) As System.Nullable(Of Boolean)() Implements IProductos.GetPestanas
            Return MyBase.Channel.GetPestanas(IdProducto)
        End Function

        Public Function GetPestanasAsync(ByVal IdProducto As Long) As System.Threading.Tasks.Task(Of System.Nullable(Of Boolean)()) Implements IProductos.GetPestanasAsync
            Return MyBase.Channel.GetPestanasAsync(IdProducto)
        End Function

        ''' <summary>
        ''' The DataSet is rebuilt from the reply, and its tables are defined by the service.
        ''' </summary>
        Public Function GetUltimasSesiones(ByVal IdProducto As Long) As System.Data.DataSet Implements IProductos.GetUltimasSesiones
            Return MyBase.Channel.GetUltimasSesiones(IdProducto)
        End Function

        Public Function GetUltimasSesionesAsync(ByVal IdProducto As Long) As System.Threading.Tasks.Task(Of System.Data.DataSet) Implements IProductos.GetUltimasSesionesAsync
            Return MyBase.Channel.GetUltimasSesionesAsync(IdProducto)
        End Function

        ''' <summary>
        ''' This and GetLicLecturaEscritura are separate calls. Reading both takes two round trips,
        ''' and the two values can come from different moments on the service.
        ''' </summary>
        Public Function GetLicLectura(ByVal IdProducto As Long) As Integer Implements IProductos.GetLicLectura
            Return MyBase.Channel.GetLicLectura(IdProducto)
        End Function

        Public Function GetLicLecturaAsync(ByVal IdProducto As Long) As System.Threading.Tasks.Task(Of Integer) Implements IProductos.GetLicLecturaAsync
            Return MyBase.Channel.GetLicLecturaAsync(IdProducto)
        End Function

        Public Function GetLicLecturaEscritura(ByVal IdProducto As Long) As Integer Implements IProductos.GetLicLecturaEscritura
            Return MyBase.Channel.GetLicLecturaEscritura(IdProducto)
        End Function

        Public Function GetLicLecturaEscrituraAsync(ByVal IdProducto As Long) As System.Threading.Tasks.Task(Of Integer) Implements IProductos.GetLicLecturaEscrituraAsync
            Return MyBase.Channel.GetLicLecturaEscrituraAsync(IdProducto)
        End Function

        ''' <summary>
        ''' The returned String is passed back as sent, with no check that it names an existing
        ''' path.
        ''' </summary>
        Public Function GetRutaBackup(ByVal IdProducto As Long) As String Implements IProductos.GetRutaBackup
            Return MyBase.Channel.GetRutaBackup(IdProducto)
        End Function

        Public Function GetRutaBackupAsync(ByVal IdProducto As Long) As System.Threading.Tasks.Task(Of String) Implements IProductos.GetRutaBackupAsync
            Return MyBase.Channel.GetRutaBackupAsync(IdProducto)
        End Function
    End Class
End Namespace
