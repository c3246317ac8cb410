' Declares the WCF service contract for the customer service and the enum it exchanges, so a
' channel or proxy built on IClientes can call each operation. Every operation appears twice, once
' blocking and once returning a Task, and both variants carry the same Action and ReplyAction
' URIs, so WCF maps them to one operation and sends identical messages. ClienteseTypeValidation
' travels only as the last argument of ComprobarUsuario.
Namespace WSLTAdminCliente
    
    ''' <summary>
    ''' The DataContract Name and Namespace, not the VB enum name, are what appear in the message,
    ''' so the enum can be renamed locally but those two strings must keep matching the service's
    ''' definition.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Clientes.eTypeValidation", [Namespace]:="http://schemas.datacontract.org/2004/07/")>  _
    Public Enum ClienteseTypeValidation
        
        ''' <summary>
        ''' Enum members are serialized by name, and Email is also the value 0, so a
        ''' ClienteseTypeValidation variable that is never assigned holds Email.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Email = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        IdCliente = 1
    End Enum
    
    ''' <summary>
    ''' ConfigurationName is the key that an endpoint's contract setting in the application
    ''' configuration must use to bind to this interface; changing it without updating the
    ''' configuration breaks endpoint lookup.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="WSLTAdminCliente.IClientes")>  _
    Public Interface IClientes
        
        ''' <summary>
        ''' IrACursos takes the customer id as a String, whereas GetEstadoLT takes it as a Long, so
        ''' callers must convert the same id differently for each operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IClientes/IrACursos", ReplyAction:="http://tempuri.org/IClientes/IrACursosResponse")>  _
        Function IrACursos(ByVal cIdCliente As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IClientes/IrACursos", ReplyAction:="http://tempuri.org/IClientes/IrACursosResponse")>  _
        Function IrACursosAsync(ByVal cIdCliente As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IClientes/GetEstadoLT", ReplyAction:="http://tempuri.org/IClientes/GetEstadoLTResponse")>  _
        Function GetEstadoLT(ByVal idCliente As Long) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IClientes/GetEstadoLT", ReplyAction:="http://tempuri.org/IClientes/GetEstadoLTResponse")>  _
        Function GetEstadoLTAsync(ByVal idCliente As Long) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IClientes/ComprobarEmail", ReplyAction:="http://tempuri.org/IClientes/ComprobarEmailResponse")>  _
        Function ComprobarEmail(ByVal cEmail As String) As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IClientes/ComprobarEmail", ReplyAction:="http://tempuri.org/IClientes/ComprobarEmailResponse")>  _
        Function ComprobarEmailAsync(ByVal cEmail As String) As System.Threading.Tasks.Task(Of Boolean)
        
        ''' <summary>
        ''' Returns a whole System.Data.DataSet, so schema and rows travel together in the reply and
        ''' callers read its tables rather than a typed result.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IClientes/ComprobarUsuario", ReplyAction:="http://tempuri.org/IClientes/ComprobarUsuarioResponse")>  _
        Function ComprobarUsuario(ByVal userName As String, ByVal password As String, ByVal typevalidation As CalleDor.WSLTAdminCliente.ClienteseTypeValidation) As System.Data.DataSet
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IClientes/ComprobarUsuario", ReplyAction:="http://tempuri.org/IClientes/ComprobarUsuarioResponse")>  _
        Function ComprobarUsuarioAsync(ByVal userName As String, ByVal password As String, ByVal typevalidation As CalleDor.WSLTAdminCliente.ClienteseTypeValidation) As System.Threading.Tasks.Task(Of System.Data.DataSet)
        
        ''' <summary>
        ''' The sixteen parameter names and their order form the request body, so they must match
        ''' the service exactly here and in the Async variant; most are Strings, so swapping two
        ''' arguments at a call site still compiles but sends wrong values.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IClientes/GuardaClienteSolroLia", ReplyAction:="http://tempuri.org/IClientes/GuardaClienteSolroLiaResponse")>  _
        Function GuardaClienteSolroLia(ByVal cTipoCliente As String, ByVal oFechaAlta As Date, ByVal cApellidos As String, ByVal cNombre As String, ByVal cEmail As String, ByVal cDomicilio As String, ByVal cCP As String, ByVal cProvincia As String, ByVal cPoblacion As String, ByVal cTelefono1 As String, ByVal cTelefono2 As String, ByVal cFax As String, ByVal cMovil As String, ByVal cContrasena As String, ByVal bNoRecibirInfo As Boolean, ByVal cLang As String) As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IClientes/GuardaClienteSolroLia", ReplyAction:="http://tempuri.org/IClientes/GuardaClienteSolroLiaResponse")>  _
        Function GuardaClienteSolroLiaAsync(ByVal cTipoCliente As String, ByVal oFechaAlta As Date, ByVal cApellidos As String, ByVal cNombre As String, ByVal cEmail As String, ByVal cDomicilio As String, ByVal cCP As String, ByVal cProvincia As String, ByVal cPoblacion As String, ByVal cTelefono1 As String, ByVal cTelefono2 As String, ByVal cFax As String, ByVal cMovil As String, ByVal cContrasena As String, ByVal bNoRecibirInfo As Boolean, ByVal cLang As String) As System.Threading.Tasks.Task(Of Boolean)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IClientes/RecordarPassword", ReplyAction:="http://tempuri.org/IClientes/RecordarPasswordResponse")>  _
        Function RecordarPassword(ByVal cEmail As String, ByVal cLang As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IClientes/RecordarPassword", ReplyAction:="http://tempuri.org/IClientes/RecordarPasswordResponse")>  _
        Function RecordarPasswordAsync(ByVal cEmail As String, ByVal cLang As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IClientes/PermitirActualizarLTADV", ReplyAction:="http://tempuri.org/IClientes/PermitirActualizarLTADVResponse")>  _
        Function PermitirActualizarLTADV(ByVal nIdCliente As Long) As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IClientes/PermitirActualizarLTADV", ReplyAction:="http://tempuri.org/IClientes/PermitirActualizarLTADVResponse")>  _
        Function PermitirActualizarLTADVAsync(ByVal nIdCliente As Long) As System.Threading.Tasks.Task(Of Boolean)
    End Interface
End Namespace
