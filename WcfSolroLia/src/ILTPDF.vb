' Declares a WCF service contract; every member carries OperationContract, so each one is exposed
' as its own operation that clients call through a proxy built from this interface.
Imports System.ServiceModel

<ServiceContract()> _
Public Interface ILTPDF

    <OperationContract()> _
    Sub ShowSOLROLIA(ByVal cRuta As String, ByVal cSugerirRuta As String)

    ''' <summary>
    ''' WCF rejects duplicate operation names, so this cannot overload ShowSOLROLIA.
    ''' </summary>
    <OperationContract()> _
    Sub ShowSOLROLIAWithId(ByVal cRuta As String, ByVal cSugerirRuta As String, ByVal nId As Long, ByVal nTipoAsociacion As Integer)

    ''' <summary>
    ''' InicializaNET and Inicializa take identical parameter lists, so they are kept apart only by
    ''' their distinct names, which WCF requires for operations.
    ''' </summary>
    <OperationContract()> _
     Sub InicializaNET(ByVal p_nIdCliente As Long, ByVal p_cLogin As String, ByVal p_cApellidos As String, ByVal p_cNombre As String, ByVal p_cIdioma As String)

    <OperationContract()> _
     Sub Inicializa(ByVal p_nIdCliente As Long, ByVal p_cLogin As String, ByVal p_cApellidos As String, ByVal p_cNombre As String, ByVal p_cIdioma As String)

    <OperationContract()> _
     Function ExportarAPDF_ACONOCR(ByVal PathSource As String, ByVal PathDestino As String, ByVal bModal As Boolean) As String

    <OperationContract()> _
     Function GetVentanaActiva() As String

    <OperationContract()>
    Function LastDocument() As Long

    ''' <summary>
    ''' The index is a Long, the same type LastDocument returns, though the contract itself does not
    ''' link the two calls.
    ''' </summary>
    <OperationContract()>
    Function ConvirtiendoDocumento(ByVal index As Long) As Boolean

    <OperationContract()>
    Function ComprobarVersion() As String

End Interface
