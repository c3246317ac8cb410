' Declares the WCF service contract for the product service and the session-type enum its access
' calls take. Most operations are keyed by a Long IdProducto, apart from ComprobarAccesoProducto,
' which takes a customer id, an Integer product type and the cLicencias string. ComprobarAcceso
' and UpdateAcceso take the same four parameters, including a ProductosenumTipoSession. Each
' operation has a blocking and a Task-returning variant sharing one Action.
Namespace WSLTAdminProductos
    
    ''' <summary>
    ''' ConfigurationName must match the contract setting of the configured endpoint the application
    ''' uses for this service.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="WSLTAdminProductos.IProductos")>  _
    Public Interface IProductos
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IProductos/InsertarSolroLia", ReplyAction:="http://tempuri.org/IProductos/InsertarSolroLiaResponse")>  _
        Function InsertarSolroLia(ByVal IdProducto As Long) As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IProductos/InsertarSolroLia", ReplyAction:="http://tempuri.org/IProductos/InsertarSolroLiaResponse")>  _
        Function InsertarSolroLiaAsync(ByVal IdProducto As Long) As System.Threading.Tasks.Task(Of Boolean)
        
        ''' <summary>
        ''' Unlike the rest of this contract, it is keyed by IdCliente rather than a product id.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IProductos/ComprobarAccesoProducto", ReplyAction:="http://tempuri.org/IProductos/ComprobarAccesoProductoResponse")>  _
        Function ComprobarAccesoProducto(ByVal IdCliente As Long, ByVal nTipoProducto As Integer, ByVal cLicencias As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IProductos/ComprobarAccesoProducto", ReplyAction:="http://tempuri.org/IProductos/ComprobarAccesoProductoResponse")>  _
        Function ComprobarAccesoProductoAsync(ByVal IdCliente As Long, ByVal nTipoProducto As Integer, ByVal cLicencias As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Declared as a Sub but still request-reply, since it has a ReplyAction and no IsOneWay,
        ''' so the call blocks until the service answers and faults are raised to the caller.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IProductos/ComprobarAcceso", ReplyAction:="http://tempuri.org/IProductos/ComprobarAccesoResponse")>  _
        Sub ComprobarAcceso(ByVal idSession As String, ByVal IdProducto As Long, ByVal Usuario As String, ByVal bTipo As CalleDor.WSLTAdminProductos.ProductosenumTipoSession)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IProductos/ComprobarAcceso", ReplyAction:="http://tempuri.org/IProductos/ComprobarAccesoResponse")>  _
        Function ComprobarAccesoAsync(ByVal idSession As String, ByVal IdProducto As Long, ByVal Usuario As String, ByVal bTipo As CalleDor.WSLTAdminProductos.ProductosenumTipoSession) As System.Threading.Tasks.Task
        
        ''' <summary>
        ''' Has the same parameters as ComprobarAcceso, so the two are told apart in the message
        ''' only by their Action URIs.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IProductos/UpdateAcceso", ReplyAction:="http://tempuri.org/IProductos/UpdateAccesoResponse")>  _
        Sub UpdateAcceso(ByVal idSession As String, ByVal IdProducto As Long, ByVal Usuario As String, ByVal bTipo As CalleDor.WSLTAdminProductos.ProductosenumTipoSession)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IProductos/UpdateAcceso", ReplyAction:="http://tempuri.org/IProductos/UpdateAccesoResponse")>  _
        Function UpdateAccesoAsync(ByVal idSession As String, ByVal IdProducto As Long, ByVal Usuario As String, ByVal bTipo As CalleDor.WSLTAdminProductos.ProductosenumTipoSession) As System.Threading.Tasks.Task
        
        ''' <summary>
        ''' Returns an array of Nullable(Of Boolean), so any element can be Nothing; check HasValue
        ''' before reading Value, which throws InvalidOperationException on an element with no
        ''' value.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IProductos/GetPestanas", ReplyAction:="http://tempuri.org/IProductos/GetPestanasResponse")>  _
        Function GetPestanas(ByVal IdProducto As Long) As Nullable(Of Boolean)()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IProductos/GetPestanas", ReplyAction:="http://tempuri.org/IProductos/GetPestanasResponse")>  _
        Function GetPestanasAsync(ByVal IdProducto As Long) As System.Threading.Tasks.Task(Of Nullable(Of Boolean)())
        
        ''' <summary>
        ''' Returns an untyped DataSet, so callers depend on the table and column names the service
        ''' puts in it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IProductos/GetUltimasSesiones", ReplyAction:="http://tempuri.org/IProductos/GetUltimasSesionesResponse")>  _
        Function GetUltimasSesiones(ByVal IdProducto As Long) As System.Data.DataSet
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IProductos/GetUltimasSesiones", ReplyAction:="http://tempuri.org/IProductos/GetUltimasSesionesResponse")>  _
        Function GetUltimasSesionesAsync(ByVal IdProducto As Long) As System.Threading.Tasks.Task(Of System.Data.DataSet)
        
        ''' <summary>
        ''' GetLicLectura and GetLicLecturaEscritura are separate Integer calls for the same
        ''' IdProducto, so reading both costs two round trips.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IProductos/GetLicLectura", ReplyAction:="http://tempuri.org/IProductos/GetLicLecturaResponse")>  _
        Function GetLicLectura(ByVal IdProducto As Long) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IProductos/GetLicLectura", ReplyAction:="http://tempuri.org/IProductos/GetLicLecturaResponse")>  _
        Function GetLicLecturaAsync(ByVal IdProducto As Long) As System.Threading.Tasks.Task(Of Integer)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IProductos/GetLicLecturaEscritura", ReplyAction:="http://tempuri.org/IProductos/GetLicLecturaEscrituraResponse")>  _
        Function GetLicLecturaEscritura(ByVal IdProducto As Long) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IProductos/GetLicLecturaEscritura", ReplyAction:="http://tempuri.org/IProductos/GetLicLecturaEscrituraResponse")>  _
        Function GetLicLecturaEscrituraAsync(ByVal IdProducto As Long) As System.Threading.Tasks.Task(Of Integer)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IProductos/GetRutaBackup", ReplyAction:="http://tempuri.org/IProductos/GetRutaBackupResponse")>  _
        Function GetRutaBackup(ByVal IdProducto As Long) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IProductos/GetRutaBackup", ReplyAction:="http://tempuri.org/IProductos/GetRutaBackupResponse")>  _
        Function GetRutaBackupAsync(ByVal IdProducto As Long) As System.Threading.Tasks.Task(Of String)
    End Interface
    
    ''' <summary>
    ''' The wire name and namespace come from this DataContract attribute; the VB name
    ''' ProductosenumTipoSession is local only.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Productos.enumTipoSession", [Namespace]:="http://schemas.datacontract.org/2004/07/")>  _
    Public Enum ProductosenumTipoSession
        
        ''' <summary>
        ''' Numbers run opposite to declaration order: Lectura is 1 and Lectura_Escritura is 0, so a
        ''' variable left at its default holds Lectura_Escritura, not Lectura.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Lectura = 1
        
        ''' <summary>
        ''' Members are sent by name, so the numeric values do not reach the message, but renaming a
        ''' member changes what is sent.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Lectura_Escritura = 0
    End Enum
End Namespace
