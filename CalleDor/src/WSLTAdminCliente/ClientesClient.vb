' Calls the IClientes web service through a WCF channel. Every operation passes its arguments
' unchanged to the channel that ClientBase builds, either from endpoint configuration or from a
' binding and address supplied in code. Each operation has a blocking form and a Task-returning
' form. The proxy holds no state of its own besides the channel. As usual for ClientBase, a call
' that fails with a communication error leaves the channel Faulted, and a new client instance is
' then needed.
Namespace WSLTAdminCliente
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these one-line forwarding members instead
    ''' of stopping inside them.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
     System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0")> _
    Public Class ClientesClient
        Inherits System.ServiceModel.ClientBase(Of IClientes)
        Implements IClientes

        ''' <summary>
        ''' Uses the only IClientes endpoint in configuration. ClientBase throws if none exists or
        ''' if more than one exists.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Picks an endpoint by its configuration name when several are configured.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Takes the binding from the named endpoint but sends calls to the given address instead
        ''' of the configured one.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Builds the client entirely from code, so no configuration entry is needed.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        Public Function IrACursos(ByVal cIdCliente As String) As String Implements IClientes.IrACursos
            Return MyBase.Channel.IrACursos(cIdCliente)
        End Function

        ''' <summary>
        ''' The Async forms return the Task from the channel. Faults and timeouts surface only when
        ''' that Task is awaited or its result is read.
        ''' </summary>
        Public Function IrACursosAsync(ByVal cIdCliente As String) As System.Threading.Tasks.Task(Of String) Implements IClientes.IrACursosAsync
            Return MyBase.Channel.IrACursosAsync(cIdCliente)
        End Function

        ''' <summary>
        ''' The client identifier is a Long here and in PermitirActualizarLTADV, but a String in
        ''' IrACursos, so callers convert differently depending on the operation.
        ''' </summary>
        Public Function GetEstadoLT(ByVal idCliente As Long) As String Implements IClientes.GetEstadoLT
            Return MyBase.Channel.GetEstadoLT(idCliente)
        End Function

        Public Function GetEstadoLTAsync(ByVal idCliente As Long) As System.Threading.Tasks.Task(Of String) Implements IClientes.GetEstadoLTAsync
            Return MyBase.Channel.GetEstadoLTAsync(idCliente)
        End Function

        Public Function ComprobarEmail(ByVal cEmail As String) As Boolean Implements IClientes.ComprobarEmail
            Return MyBase.Channel.ComprobarEmail(cEmail)
        End Function

        Public Function ComprobarEmailAsync(ByVal cEmail As String) As System.Threading.Tasks.Task(Of Boolean) Implements IClientes.ComprobarEmailAsync
            Return MyBase.Channel.ComprobarEmailAsync(cEmail)
        End Function

        ''' <summary>
        ''' The DataSet is rebuilt from the reply message. Which tables and rows it holds, and
        ''' whether it can be Nothing, is decided by the service.
        ''' </summary>
        Public Function ComprobarUsuario(ByVal userName As String, ByVal password As String, ByVal typevalidation As ClienteseTypeValidation) As System.Data.DataSet Implements IClientes.ComprobarUsuario
            Return MyBase.Channel.ComprobarUsuario(userName, password, typevalidation)
        End Function

        Public Function ComprobarUsuarioAsync(ByVal userName As String, ByVal password As String, ByVal typevalidation As ClienteseTypeValidation) As System.Threading.Tasks.Task(Of System.Data.DataSet) Implements IClientes.ComprobarUsuarioAsync
            Return MyBase.Channel.ComprobarUsuarioAsync(userName, password, typevalidation)
        End Function

        ''' <summary>
        ''' Sixteen arguments are passed by position in this exact order. Any change to the order or
        ''' types here must match the IClientes contract, or the values reach the service in the
        ''' wrong fields.
        ''' </summary>
        Public Function GuardaClienteSolroLia(ByVal cTipoCliente As String, ByVal oFechaAlta As Date, ByVal cApellidos As String, ByVal cNombre As String, ByVal cEmail As String, ByVal cDomicilio As String, ByVal cCP As String, ByVal cProvincia As String, ByVal cPoblacion As String, ByVal cTelefono1 As String, ByVal cTelefono2 As String, ByVal cFax As String, ByVal cMovil As String, ByVal cContrasena As String, ByVal bNoRecibirInfo As Boolean, ByVal cLang As String) As Boolean Implements IClientes.GuardaClienteSolroLia
            Return MyBase.Channel.GuardaClienteSolroLia(cTipoCliente, oFechaAlta, cApellidos, cNombre, cEmail, cDomicilio, cCP, cProvincia, cPoblacion, cTelefono1, cTelefono2, cFax, cMovil, cContrasena, bNoRecibirInfo, cLang)
        End Function

        Public Function GuardaClienteSolroLiaAsync(ByVal cTipoCliente As String, ByVal oFechaAlta As Date, ByVal cApellidos As String, ByVal cNombre As String, ByVal cEmail As String, ByVal cDomicilio As String, ByVal cCP As String, ByVal cProvincia As String, ByVal cPoblacion As String, ByVal cTelefono1 As String, ByVal cTelefono2 As String, ByVal cFax As String, ByVal cMovil As String, ByVal cContrasena As String, ByVal bNoRecibirInfo As Boolean, ByVal cLang As String) As System.Threading.Tasks.Task(Of Boolean) Implements IClientes.GuardaClienteSolroLiaAsync
            Return MyBase.Channel.GuardaClienteSolroLiaAsync(cTipoCliente, oFechaAlta, cApellidos, cNombre, cEmail, cDomicilio, cCP, cProvincia, cPoblacion, cTelefono1, cTelefono2, cFax, cMovil, cContrasena, bNoRecibirInfo, cLang)
        End Function

        ''' <summary>
        ''' Sends the email and language code and returns whatever text the service sends back.
        ''' </summary>
        Public Function RecordarPassword(ByVal cEmail As String, ByVal cLang As String) As String Implements IClientes.RecordarPassword
            Return MyBase.Channel.RecordarPassword(cEmail, cLang)
        End Function

        Public Function RecordarPasswordAsync(ByVal cEmail As String, ByVal cLang As String) As System.Threading.Tasks.Task(Of String) Implements IClientes.RecordarPasswordAsync
            Return MyBase.Channel.RecordarPasswordAsync(cEmail, cLang)
        End Function

        ''' <summary>
        ''' Only forwards the call; the Boolean comes entirely from the service.
        ''' </summary>
        Public Function PermitirActualizarLTADV(ByVal nIdCliente As Long) As Boolean Implements IClientes.PermitirActualizarLTADV
            Return MyBase.Channel.PermitirActualizarLTADV(nIdCliente)
        End Function

        Public Function PermitirActualizarLTADVAsync(ByVal nIdCliente As Long) As System.Threading.Tasks.Task(Of Boolean) Implements IClientes.PermitirActualizarLTADVAsync
            Return MyBase.Channel.PermitirActualizarLTADVAsync(nIdCliente)
        End Function
    End Class

End Namespace
