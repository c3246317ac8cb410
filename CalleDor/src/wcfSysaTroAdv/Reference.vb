' Declares the client side of a remote service contract, a data-contract enum for server kinds,
' and two COM interfaces for use from .NET. Each service operation comes as a pair: a blocking
' form and a Task form that share one Action and ReplyAction. WCF therefore treats each pair as a
' single message exchange, and a channel or client built on the contract can call either form. The
' enum travels by member name under its own contract name and namespace. The COM interfaces let
' typed calls reach an HTML anchor element and a picture object without late binding.
Option Strict On
Option Explicit On

Imports CalleDor
Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.Threading.Tasks


Namespace wcfSysaTroAdv
    
    ''' <summary>
    ''' ConfigurationName is the contract name that client endpoint configuration must quote. If the
    ''' interface or namespace is renamed, endpoints still bind as long as this attribute is
    ''' unchanged. If the attribute is changed, every endpoint entry that names the contract must
    ''' change with it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="wcfSysaTroAdv.IServidorSysaTro")>  _
    Public Interface IServidorSysaTro
        
        ''' <summary>
        ''' The blocking and Task forms carry identical Action and ReplyAction values. WCF accepts
        ''' the duplicate only because the Task-returning method with the Async suffix is recognised
        ''' as the asynchronous shape of the same operation. Giving the two methods different
        ''' actions would make them separate operations, and the service would then need to expose
        ''' both.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/Prueba", ReplyAction:="http://tempuri.org/IServidorSysaTro/PruebaResponse")>  _
        Function Prueba() As String
        
        ''' <summary>
        ''' The Task completes when the reply message arrives. A fault or communication error is
        ''' raised when the Task is awaited, not when the method is called, so callers that never
        ''' await it never see the failure.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/Prueba", ReplyAction:="http://tempuri.org/IServidorSysaTro/PruebaResponse")>  _
        Function PruebaAsync() As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' None of the Sub operations is marked one-way, so each is still request-reply. The caller
        ''' blocks until the empty reply arrives, and service faults come back as exceptions.
        ''' Parameter names are used as element names in the message body. Renaming p_Login or
        ''' p_TipoClave changes the wire format, so the service's own parameter names must change
        ''' with it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/Inicializa", ReplyAction:="http://tempuri.org/IServidorSysaTro/InicializaResponse")>  _
        Sub Inicializa(ByVal p_Login As Integer, ByVal p_TipoClave As String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/Inicializa", ReplyAction:="http://tempuri.org/IServidorSysaTro/InicializaResponse")>  _
        Function InicializaAsync(ByVal p_Login As Integer, ByVal p_TipoClave As String) As System.Threading.Tasks.Task
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/InicializaLogin", ReplyAction:="http://tempuri.org/IServidorSysaTro/InicializaLoginResponse")>  _
        Sub InicializaLogin()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/InicializaLogin", ReplyAction:="http://tempuri.org/IServidorSysaTro/InicializaLoginResponse")>  _
        Function InicializaLoginAsync() As System.Threading.Tasks.Task
        
        ''' <summary>
        ''' The result is rebuilt on this side by the data contract serializer. Members that the
        ''' service sends but clsConfigModelo does not declare are dropped, and members it declares
        ''' but does not receive keep their default values.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/GetConfig", ReplyAction:="http://tempuri.org/IServidorSysaTro/GetConfigResponse")>  _
        Function GetConfig() As clsConfigModelo
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/GetConfig", ReplyAction:="http://tempuri.org/IServidorSysaTro/GetConfigResponse")>  _
        Function GetConfigAsync() As System.Threading.Tasks.Task(Of clsConfigModelo)
        
        ''' <summary>
        ''' A reachable service can reply True or False. An unreachable or timed-out service
        ''' produces no Boolean at all; the call throws a communication or timeout exception
        ''' instead. Code that uses this as a health check must catch those exceptions as well as
        ''' test the result.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/IsAlive", ReplyAction:="http://tempuri.org/IServidorSysaTro/IsAliveResponse")>  _
        Function IsAlive() As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/IsAlive", ReplyAction:="http://tempuri.org/IServidorSysaTro/IsAliveResponse")>  _
        Function IsAliveAsync() As System.Threading.Tasks.Task(Of Boolean)
        
        ''' <summary>
        ''' The enum argument is serialized by its member name. An unknown or unnamed value cannot
        ''' be sent and fails on this side before it reaches the service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmGestionaDoc_MostrarDialogo", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmGestionaDoc_MostrarDialogoResponse")>  _
        Sub FrmGestionaDoc_MostrarDialogo(ByVal eTipoVentana As FrmGestionaDocenumTipoVentanaFicheros)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmGestionaDoc_MostrarDialogo", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmGestionaDoc_MostrarDialogoResponse")>  _
        Function FrmGestionaDoc_MostrarDialogoAsync(ByVal eTipoVentana As FrmGestionaDocenumTipoVentanaFicheros) As System.Threading.Tasks.Task
        
        ''' <summary>
        ''' The FrmGestionaDoc operations are separate round trips with no parameters. Nothing on
        ''' this side links one call to the next, so any dependency between MostrarDialogo, Aceptar,
        ''' Documento and GetDocumento is held by the service and relies on its instance and session
        ''' settings.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmGestionaDoc_Aceptar", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmGestionaDoc_AceptarResponse")>  _
        Function FrmGestionaDoc_Aceptar() As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmGestionaDoc_Aceptar", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmGestionaDoc_AceptarResponse")>  _
        Function FrmGestionaDoc_AceptarAsync() As System.Threading.Tasks.Task(Of Boolean)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmGestionaDoc_Documento", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmGestionaDoc_DocumentoResponse")>  _
        Function FrmGestionaDoc_Documento() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmGestionaDoc_Documento", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmGestionaDoc_DocumentoResponse")>  _
        Function FrmGestionaDoc_DocumentoAsync() As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmGestionaDoc_GetDocumento", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmGestionaDoc_GetDocumentoResponse")>  _
        Function FrmGestionaDoc_GetDocumento() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmGestionaDoc_GetDocumento", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmGestionaDoc_GetDocumentoResponse")>  _
        Function FrmGestionaDoc_GetDocumentoAsync() As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' The FrmEscritos group follows the same pattern as FrmGestionaDoc. Each call is
        ''' independent on the wire, and the values returned by later calls depend only on what the
        ''' service keeps between them.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmEscritos_MostrarDialogo", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmEscritos_MostrarDialogoResponse")>  _
        Sub FrmEscritos_MostrarDialogo()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmEscritos_MostrarDialogo", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmEscritos_MostrarDialogoResponse")>  _
        Function FrmEscritos_MostrarDialogoAsync() As System.Threading.Tasks.Task
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmEscritos_Documento", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmEscritos_DocumentoResponse")>  _
        Function FrmEscritos_Documento() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmEscritos_Documento", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmEscritos_DocumentoResponse")>  _
        Function FrmEscritos_DocumentoAsync() As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmEscritos_GetDocumento", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmEscritos_GetDocumentoResponse")>  _
        Function FrmEscritos_GetDocumento() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmEscritos_GetDocumento", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmEscritos_GetDocumentoResponse")>  _
        Function FrmEscritos_GetDocumentoAsync() As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmEscritos_Aceptar", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmEscritos_AceptarResponse")>  _
        Function FrmEscritos_Aceptar() As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmEscritos_Aceptar", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmEscritos_AceptarResponse")>  _
        Function FrmEscritos_AceptarAsync() As System.Threading.Tasks.Task(Of Boolean)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmEscritos_Visible", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmEscritos_VisibleResponse")>  _
        Function FrmEscritos_Visible() As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmEscritos_Visible", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmEscritos_VisibleResponse")>  _
        Function FrmEscritos_VisibleAsync() As System.Threading.Tasks.Task(Of Boolean)
        
        ''' <summary>
        ''' Although it is a Sub, this still waits for the reply message. A failure while the
        ''' service finishes its work is therefore reported to the caller instead of being lost.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmEscritos_Finalize", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmEscritos_FinalizeResponse")>  _
        Sub FrmEscritos_Finalize()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmEscritos_Finalize", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmEscritos_FinalizeResponse")>  _
        Function FrmEscritos_FinalizeAsync() As System.Threading.Tasks.Task
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmEscritos_TipoPrototipo", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmEscritos_TipoPrototipoResponse")>  _
        Function FrmEscritos_TipoPrototipo() As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmEscritos_TipoPrototipo", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmEscritos_TipoPrototipoResponse")>  _
        Function FrmEscritos_TipoPrototipoAsync() As System.Threading.Tasks.Task(Of Integer)
        
        ''' <summary>
        ''' The result is a 64-bit Long, mapped to the xs:long schema type, so no value is narrowed
        ''' on the way back.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmLocalizaExp_LocalizarExpediente", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmLocalizaExp_LocalizarExpedienteResponse")>  _
        Function FrmLocalizaExp_LocalizarExpediente() As Long
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmLocalizaExp_LocalizarExpediente", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmLocalizaExp_LocalizarExpedienteResponse")>  _
        Function FrmLocalizaExp_LocalizarExpedienteAsync() As System.Threading.Tasks.Task(Of Long)
        
        ''' <summary>
        ''' The text is returned exactly as the service produced it. Any value the caller needs to
        ''' parse out of it is read on this side.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/SvrSysaTroNET_GetConnectionString", ReplyAction:="http://tempuri.org/IServidorSysaTro/SvrSysaTroNET_GetConnectionStringResponse")>  _
        Function SvrSysaTroNET_GetConnectionString() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/SvrSysaTroNET_GetConnectionString", ReplyAction:="http://tempuri.org/IServidorSysaTro/SvrSysaTroNET_GetConnectionStringResponse")>  _
        Function SvrSysaTroNET_GetConnectionStringAsync() As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' An array result can arrive as Nothing as well as empty when the service returns a null
        ''' array. Callers should check for both cases before they index into it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsCombinacion_CargarCtosCampos", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsCombinacion_CargarCtosCamposResponse")>  _
        Function clsCombinacion_CargarCtosCampos() As TorlaRia.LTListItem()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsCombinacion_CargarCtosCampos", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsCombinacion_CargarCtosCamposResponse")>  _
        Function clsCombinacion_CargarCtosCamposAsync() As System.Threading.Tasks.Task(Of TorlaRia.LTListItem())
        
        ''' <summary>
        ''' The Long argument is sent unchanged. The element type of the returned array is declared
        ''' in this same namespace, so its data contract must match the service's contract name and
        ''' members for elements to be filled.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsCombinacion_CargarCampos", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsCombinacion_CargarCamposResponse")>  _
        Function clsCombinacion_CargarCampos(ByVal PadreSelecionado As Long) As wcfSysaTroAdv.LTCampoCombinacionParser()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsCombinacion_CargarCampos", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsCombinacion_CargarCamposResponse")>  _
        Function clsCombinacion_CargarCamposAsync(ByVal PadreSelecionado As Long) As System.Threading.Tasks.Task(Of wcfSysaTroAdv.LTCampoCombinacionParser())
        
        ''' <summary>
        ''' All three arguments are plain values sent as named message parts. The two Booleans are
        ''' passed through to the service; nothing here checks them or combines them.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmDatosExpediente_MostrarFormulario", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmDatosExpediente_MostrarFormularioResponse")>  _
        Sub FrmDatosExpediente_MostrarFormulario(ByVal idExpediente As Long, ByVal blnModal As Boolean, ByVal blnTopMost As Boolean)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/FrmDatosExpediente_MostrarFormulario", ReplyAction:="http://tempuri.org/IServidorSysaTro/FrmDatosExpediente_MostrarFormularioResponse")>  _
        Function FrmDatosExpediente_MostrarFormularioAsync(ByVal idExpediente As Long, ByVal blnModal As Boolean, ByVal blnTopMost As Boolean) As System.Threading.Tasks.Task
        
        ''' <summary>
        ''' Both the argument and the result travel whole inside one message. Large content is
        ''' limited by the binding's receive quotas, such as MaxReceivedMessageSize and the reader
        ''' string-length quota, and a message over a quota fails with an exception instead of being
        ''' truncated.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/CargarFichero", ReplyAction:="http://tempuri.org/IServidorSysaTro/CargarFicheroResponse")>  _
        Function CargarFichero(ByVal documento As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/CargarFichero", ReplyAction:="http://tempuri.org/IServidorSysaTro/CargarFicheroResponse")>  _
        Function CargarFicheroAsync(ByVal documento As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Connect and disconnect are independent operations. This contract does not stop a caller
        ''' from disconnecting without connecting, or from connecting twice; any such rule lives in
        ''' the service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsLTEmail_ConectarConServidor", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsLTEmail_ConectarConServidorResponse")>  _
        Sub clsLTEmail_ConectarConServidor()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsLTEmail_ConectarConServidor", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsLTEmail_ConectarConServidorResponse")>  _
        Function clsLTEmail_ConectarConServidorAsync() As System.Threading.Tasks.Task
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsLTEmail_DesconectarServidor", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsLTEmail_DesconectarServidorResponse")>  _
        Sub clsLTEmail_DesconectarServidor()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsLTEmail_DesconectarServidor", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsLTEmail_DesconectarServidorResponse")>  _
        Function clsLTEmail_DesconectarServidorAsync() As System.Threading.Tasks.Task
        
        ''' <summary>
        ''' The attachment array is serialized as a sequence of strings; an empty array and Nothing
        ''' reach the service as different values. The Date is written as an xs:dateTime, and its
        ''' Kind decides whether an offset or UTC marker is written. A value's meaning on the
        ''' service can therefore shift with time zone unless the Kind is set on purpose.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsLTEmail_OutLookInsertaInBox", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsLTEmail_OutLookInsertaInBoxResponse")>  _
        Function clsLTEmail_OutLookInsertaInBox(ByVal datFecha As Date, ByVal strEmailRTE As String, ByVal strCCDst As String, ByVal strAsunto As String, ByVal strCuerpo As String, ByVal arrAdjuntos() As String, ByVal strEmailTo As String, ByVal lngIdExpediente As Long) As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsLTEmail_OutLookInsertaInBox", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsLTEmail_OutLookInsertaInBoxResponse")>  _
        Function clsLTEmail_OutLookInsertaInBoxAsync(ByVal datFecha As Date, ByVal strEmailRTE As String, ByVal strCCDst As String, ByVal strAsunto As String, ByVal strCuerpo As String, ByVal arrAdjuntos() As String, ByVal strEmailTo As String, ByVal lngIdExpediente As Long) As System.Threading.Tasks.Task(Of Boolean)
        
        ''' <summary>
        ''' The same Date serialization rule applies here. Local, UTC and unspecified values are
        ''' written differently, and the service reads them differently.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsLTEmail_SetFechaInbox", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsLTEmail_SetFechaInboxResponse")>  _
        Sub clsLTEmail_SetFechaInbox(ByVal fecha As Date)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsLTEmail_SetFechaInbox", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsLTEmail_SetFechaInboxResponse")>  _
        Function clsLTEmail_SetFechaInboxAsync(ByVal fecha As Date) As System.Threading.Tasks.Task
        
        ''' <summary>
        ''' The expedient identifier is sent as a 64-bit Long, and the reference comes back as text
        ''' exactly as the service returns it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsExpedientes_GetMiRef", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsExpedientes_GetMiRefResponse")>  _
        Function clsExpedientes_GetMiRef(ByVal lngIdExpediente As Long) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsExpedientes_GetMiRef", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsExpedientes_GetMiRefResponse")>  _
        Function clsExpedientes_GetMiRefAsync(ByVal lngIdExpediente As Long) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsEvolutivo_GetDir", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsEvolutivo_GetDirResponse")>  _
        Function clsEvolutivo_GetDir(ByVal lngIdEvolutivo As Long) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsEvolutivo_GetDir", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsEvolutivo_GetDirResponse")>  _
        Function clsEvolutivo_GetDirAsync(ByVal lngIdEvolutivo As Long) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' The caller blocks until the service replies, so a long-running operation is bounded by
        ''' the binding's send timeout on this side. If the service takes longer, the client raises
        ''' a timeout even though the service may still be working.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsBackup_BackupBD", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsBackup_BackupBDResponse")>  _
        Function clsBackup_BackupBD() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsBackup_BackupBD", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsBackup_BackupBDResponse")>  _
        Function clsBackup_BackupBDAsync() As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' All three arguments are sent as given, including the Boolean that forces the restore.
        ''' Any check on the server name or path is done by the service, and any outcome comes back
        ''' in the returned string or as a fault.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsBackup_Restaurar", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsBackup_RestaurarResponse")>  _
        Function clsBackup_Restaurar(ByVal Servidor As String, ByVal RutaBackup As String, ByVal ForzarRestauracion As Boolean) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServidorSysaTro/clsBackup_Restaurar", ReplyAction:="http://tempuri.org/IServidorSysaTro/clsBackup_RestaurarResponse")>  _
        Function clsBackup_RestaurarAsync(ByVal Servidor As String, ByVal RutaBackup As String, ByVal ForzarRestauracion As Boolean) As System.Threading.Tasks.Task(Of String)
    End Interface
    
    ''' <summary>
    ''' The contract name and namespace must match the service's enum for values to deserialize. The
    ''' name contains a dot, so it cannot be derived from the .NET type name and has to be kept
    ''' explicitly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="clsConfig.EnumTipoServidor", [Namespace]:="http://schemas.datacontract.org/2004/07/svrSysaTroNET")>  _
    Public Enum clsConfigEnumTipoServidor As Integer
        
        ''' <summary>
        ''' EnumMember has no Value set, so each member is sent by its name and the numeric values
        ''' stay local. Renaming a member changes the wire value. A name the service sends that is
        ''' not declared here makes deserialization of the whole message fail.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        SQLServer = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        SQLInternet = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Access = 2
    End Enum
End Namespace

Namespace Global.mshtml
    
    ''' <summary>
    ''' The interface is dispatch-based, so calls go through IDispatch with the DispId of each
    ''' member, not through a vtable. TypeIdentifier, with the Guid, makes the runtime treat this
    ''' declaration as the same type as any other declaration of that interface with the same GUID.
    ''' </summary>
    <System.Runtime.InteropServices.ComImportAttribute()>  _
    <System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)>  _
    <System.Reflection.DefaultMemberAttribute("href")>  _
    <System.Runtime.InteropServices.GuidAttribute("3050F502-98B5-11CF-BB82-00AA00BDCE0B")>  _
    <System.Runtime.InteropServices.TypeIdentifierAttribute()>  _
    Public Interface DispHTMLAnchorElement
        
        ''' <summary>
        ''' The attribute name is marshaled as a BSTR and the value as a VARIANT, which
        ''' UnmanagedType.Struct selects for an Object parameter. A caller that omits lFlags sends
        ''' 1. PreserveSig keeps the signature exactly as declared.
        ''' </summary>
        <System.Runtime.InteropServices.DispIdAttribute(-2147417611)>  _
        <System.Runtime.InteropServices.PreserveSigAttribute()>  _
        Sub setAttribute(<System.Runtime.InteropServices.InAttribute(),  _
        System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)> ByVal strAttributeName As String, <System.Runtime.InteropServices.InAttribute(),  _
        System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)> ByVal AttributeValue As Object, <System.Runtime.InteropServices.InAttribute()> Optional ByVal lFlags As Integer = 1)
        
        ''' <summary>
        ''' DispId zero is the COM default value member, which matches DefaultMember naming href.
        ''' Reading or assigning the object's default value therefore reaches href, as a BSTR in
        ''' both directions.
        ''' </summary>
        <System.Runtime.InteropServices.DispIdAttribute(0)>  _
        Property href() As <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)> String
    End Interface
End Namespace

Namespace Global.stdole
    
    ''' <summary>
    ''' This interface is IUnknown-based, so calls use vtable slots, not dispatch ids. Each declared
    ''' member must therefore match its position and signature in the COM interface layout, or calls
    ''' land on the wrong method.
    ''' </summary>
    <System.Runtime.InteropServices.ComImportAttribute()>  _
    <System.Runtime.InteropServices.GuidAttribute("7BF80980-BF32-101A-8BBB-00AA00300CAB")>  _
    <System.Runtime.InteropServices.InterfaceTypeAttribute(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIUnknown)>  _
    <System.Runtime.InteropServices.TypeIdentifierAttribute()>  _
    Public Interface IPicture
        
        ''' <summary>
        ''' Handle is read as a 32-bit Integer. Under Option Strict, widening it to another integer
        ''' type needs no conversion, but narrowing it does.
        ''' </summary>
        <System.Runtime.InteropServices.DispIdAttribute(1610678272)>  _
        ReadOnly Property Handle() As Integer
    End Interface
End Namespace
