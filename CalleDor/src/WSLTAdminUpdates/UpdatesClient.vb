' Calls the IUpdates web service through a WCF channel. Both operations take a product value of
' type UpdateseProductos and a version String, and each has a blocking form and a Task-returning
' form. The proxy passes every argument through unchanged.
Namespace WSLTAdminUpdates
    <System.Diagnostics.DebuggerStepThrough(), _
     System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0")> _
    Public Class UpdatesClient
        Inherits System.ServiceModel.ClientBase(Of IUpdates)
        Implements IUpdates

        ''' <summary>
        ''' Uses the only IUpdates endpoint in configuration. The other overloads choose an
        ''' endpoint, an address or a binding.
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

        ''' <summary>
        ''' The array's length and contents come entirely from the service. Callers should check for
        ''' Nothing and for Length 0 before indexing.
        ''' </summary>
        Public Function ComprobarUpdate(ByVal eProducto As UpdateseProductos, ByVal cVersion As String) As String() Implements IUpdates.ComprobarUpdate
            Return MyBase.Channel.ComprobarUpdate(eProducto, cVersion)
        End Function

        Public Function ComprobarUpdateAsync(ByVal eProducto As UpdateseProductos, ByVal cVersion As String) As System.Threading.Tasks.Task(Of String()) Implements IUpdates.ComprobarUpdateAsync
            Return MyBase.Channel.ComprobarUpdateAsync(eProducto, cVersion)
        End Function

        ''' <summary>
        ''' Returns one String for the given product and version, exactly as the service sends it.
        ''' </summary>
        Public Function GetHashVersion(ByVal eProducto As UpdateseProductos, ByVal cVersion As String) As String Implements IUpdates.GetHashVersion
            Return MyBase.Channel.GetHashVersion(eProducto, cVersion)
        End Function

        Public Function GetHashVersionAsync(ByVal eProducto As UpdateseProductos, ByVal cVersion As String) As System.Threading.Tasks.Task(Of String) Implements IUpdates.GetHashVersionAsync
            Return MyBase.Channel.GetHashVersionAsync(eProducto, cVersion)
        End Function
    End Class
End Namespace
