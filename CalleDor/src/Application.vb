Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.IO

''' <summary>
''' Holds the session state that every form it creates shares, since each factory method passes Me.
''' It wraps one ellaLia.Application that is built on mRuta, and it raises Close when Finalizar is
''' called.
''' </summary>
Public Class Application

    ''' <summary>
    ''' newfrmMain throws this when the splash closes without mCredenciles being set. Program.Main
    ''' and clsServidorLTPDF.Mostrar catch it and end the session without opening frmMain.
    ''' </summary>
    Public Class ExcepcionCredencialesNoInicializadas : Inherits System.Exception

        Public Sub New()
            MyBase.New("No se inicializaron las credenciales.")
        End Sub

        Public Sub New(ByVal mensaje As String)
            MyBase.New(mensaje)
        End Sub

        Public Sub New(ByVal mensaje As String, ByVal inner As Exception)
            MyBase.New(mensaje, inner)
        End Sub

        ''' <summary>
        ''' The serialization constructor follows the standard System.Exception pattern.
        ''' </summary>
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

    ''' <summary>
    ''' newfrmMain throws this after frmSplash reports mClose, once temporary files have been
    ''' cleared. Callers treat it like the missing-credentials case. The parameterless constructor
    ''' gives an empty message.
    ''' </summary>
    Public Class ExcepcionClose : Inherits System.Exception

        Public Sub New()
            MyBase.New("")
        End Sub

        Public Sub New(ByVal mensaje As String)
            MyBase.New(mensaje)
        End Sub

        Public Sub New(ByVal mensaje As String, ByVal inner As Exception)
            MyBase.New(mensaje, inner)
        End Sub

        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

    ''' <summary>
    ''' Only Finalizar raises this event. In server mode, Servir handles it by closing its hidden
    ''' window, which ends the message loop and disposes the ServiceHost.
    ''' </summary>
    Public Event Close(ByVal sender As Application)
    Public mApplication As ellaLia.Application
    Private mCredenciles As ellaLia.clsCredenciales
    ''' <summary>
    ''' The path ends in a backslash because file names are appended to it directly, as pServiceRuta
    ''' does with "Debug.txt". A cRuta passed to the constructor replaces it and needs the same
    ''' trailing separator.
    ''' </summary>
    Private mRuta As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\SolroLia\"
    Public m_ofrmLoad As frmLoad

    Public m_cRutaIrACursos As String = "https://admin.example/frmLogin.aspx"
    Public m_cRutaPredeterminar As String = "https://pdf.example/ayuda/predeterminar.aspx"
    Public m_cRutaPredeterminarEN As String = "https://pdf.example/en/help/predeterminar.aspx"

    ''' <summary>
    ''' GENERICO sits outside the 0 to 3 sequence. ShowSOLROLIAWithId converts the host's Integer
    ''' with CType, which stores any value, named or not.
    ''' </summary>
    Public Enum eTipoAsociacion
        GENERICO = 99
        EVOLUTIVO = 0
        PODER = 1
        CUENTAS = 2
        ENTREGAS = 3
    End Enum

    Private m_cLangSelected As String = ""
    Public Property pLangSelected As String
        Get
            Return m_cLangSelected
        End Get
        Set(value As String)
            m_cLangSelected = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor sets this, and newfrmMain overwrites it with its own argument on every call.
    ''' </summary>
    Private m_bWcfServer As Boolean = False
    Public Property pWcfServer As Boolean
        Get
            Return m_bWcfServer
        End Get
        Set(value As Boolean)
            m_bWcfServer = value
        End Set
    End Property


    Private m_bNET As Boolean = False
    Public Property pNET As Boolean
        Get
            Return m_bNET
        End Get
        Set(value As Boolean)
            m_bNET = value
        End Set
    End Property

    Private m_bPendienteActualizar As Boolean = False
    Public Property pPendienteActualizar As Boolean
        Get
            Return m_bPendienteActualizar
        End Get
        Set(value As Boolean)
            m_bPendienteActualizar = value
        End Set
    End Property

    Private m_bProcesarOCR As Boolean = False
    Public Property pProcesarOCR As Boolean
        Get
            Return m_bProcesarOCR
        End Get
        Set(value As Boolean)
            m_bProcesarOCR = value
        End Set
    End Property

    ''' <summary>
    ''' Mostrar sets this from the host's request before it opens frmMain.
    ''' </summary>
    Private m_cSugerirRuta As String = ""
    Public Property pSugerirRuta As String
        Get
            Return m_cSugerirRuta
        End Get
        Set(value As String)
            m_cSugerirRuta = value
        End Set
    End Property

    ''' <summary>
    ''' pId and pTipoAsociacion are set together by ShowSOLROLIAWithId before frmMain is created.
    ''' </summary>
    Private m_pId As Long
    Public Property pId() As Long
        Get
            Return m_pId
        End Get
        Set(ByVal Value As Long)
            m_pId = Value
        End Set
    End Property

    Private m_pTipoAsociacion As eTipoAsociacion
    Public Property pTipoAsociacion() As eTipoAsociacion
        Get
            Return m_pTipoAsociacion
        End Get
        Set(ByVal Value As eTipoAsociacion)
            m_pTipoAsociacion = Value
        End Set
    End Property

    ''' <summary>
    ''' newfrmMain reads the backing field once the splash has closed. It must be non-Nothing by
    ''' then, or the session ends with ExcepcionCredencialesNoInicializadas.
    ''' </summary>
    Public Property pCredenciales() As ellaLia.clsCredenciales
        Get
            Return mCredenciles
        End Get
        Set(ByVal Value As ellaLia.clsCredenciales)
            mCredenciles = Value
        End Set
    End Property

    Public ReadOnly Property pRuta() As String
        Get
            Return mRuta
        End Get
    End Property

    ''' <summary>
    ''' The file is re-read on every access, so editing Debug.txt redirects the services without a
    ''' restart. Its trimmed content becomes the base URL, which has to end in "/" because the
    ''' service names are appended to it without a separator.
    ''' </summary>
    Public ReadOnly Property pServiceRuta() As String
        Get
            Dim _PathLog As New FileInfo(mRuta + "Debug.txt")
            Dim cRutaServicio As String
            If _PathLog.Exists Then
                cRutaServicio = ""
                Dim _str As StreamReader = New StreamReader(mRuta + "Debug.txt")
                cRutaServicio = _str.ReadToEnd().Trim()
                _str.Close()
                Return cRutaServicio
            Else
                Return "https://services.example/1.0/"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Each of these service properties is pServiceRuta plus a fixed .svc name. Reading any of them
    ''' therefore reads Debug.txt again.
    ''' </summary>
    Public ReadOnly Property pServiceRutaClientes() As String
        Get
            Return Me.pServiceRuta & "Clientes.svc"
        End Get
    End Property

    Public ReadOnly Property pServiceRutaProductos() As String
        Get
            Return Me.pServiceRuta & "Productos.svc"
        End Get
    End Property

    Public ReadOnly Property pServiceRutaConversion() As String
        Get
            Return Me.pServiceRuta & "Conversion.svc"
        End Get
    End Property
    Public ReadOnly Property pServiceRutaUpdates() As String
        Get
            Return Me.pServiceRuta & "Updates.svc"
        End Get
    End Property

    ''' <summary>
    ''' An empty cRuta keeps the Documents-folder default. Any exception is logged under pRuta and
    ''' swallowed, which leaves mApplication as Nothing.
    ''' </summary>
    Public Sub New(ByVal bWcfServer As Boolean, Optional ByVal cRuta As String = "")
        Try
            Me.pWcfServer = bWcfServer
            If cRuta <> "" Then
                mRuta = cRuta
            End If

            mApplication = New ellaLia.Application(mRuta, Me.pWcfServer)
        Catch ex As Exception
            ellaLia.clsUtils.Logs(ex.Message, Me.pRuta)
        End Try
    End Sub

    ''' <summary>
    ''' Each factory hands the form this Application so they share session state, except
    ''' frmAvisoWord, which is built without it.
    ''' </summary>
    Public Function newfrmSplash() As frmSplash

        Dim frm As New frmSplash(Me)
        Return frm

    End Function
    Public Function newfrmLoad() As frmLoad

        Dim frm As New frmLoad(Me)
        Return frm

    End Function
    Public Function newfrmCalendario() As frmCalendario

        Dim frm As New frmCalendario(Me)
        Return frm

    End Function

    Public Function newfrmAvisoWord() As frmAvisoWord

        Dim frm As New frmAvisoWord
        Return frm

    End Function

    ''' <summary>
    ''' The steps run in this order: show frmLoad without blocking, let it paint, block on the modal
    ''' splash (login or licence), then check the splash's outcome. Only a splash that was not
    ''' closed and left credentials set yields an frmMain.
    ''' </summary>
    Public Function newfrmMain(Optional ByVal bWcfSOLROLIA As Boolean = False) As frmMain

        Me.pWcfServer = bWcfSOLROLIA

        Me.m_ofrmLoad = Me.newfrmLoad
        Me.m_ofrmLoad.Show()

        ' Pumping pending messages lets frmLoad draw before ShowDialog blocks this thread.
        System.Windows.Forms.Application.DoEvents()


        Dim ofrmSplash As frmSplash
        ofrmSplash = Me.newfrmSplash
        ofrmSplash.ShowDialog()

        If ofrmSplash.mClose Then
            ' Callers just return on ExcepcionClose, so temporary files are cleaned here, before
            ' the throw.
            ellaLia.clsUtils.LimpiarTemp(mApplication)
            Throw New ExcepcionClose
        End If

        If mCredenciles Is Nothing Then
            Throw New ExcepcionCredencialesNoInicializadas
        End If

        Dim frm As New frmMain(Me)
        Return frm

    End Function

    ''' <summary>
    ''' Both the ellaLia application and the caller-chosen Application instance are passed to the
    ''' dialog.
    ''' </summary>
    Public Function newfrmPedirNombreFichero(ByVal mApplicationDlg As Application, ByVal nIdEvolutivo As Long, ByVal cRuta As String, Optional ByVal cFichero As String = "") As frmPedirNombreFichero

        Dim frm As New frmPedirNombreFichero(mApplication, mApplicationDlg, nIdEvolutivo, cRuta, cFichero)
        Return frm

    End Function

    Public Function newfrmDocumentos() As frmDocumentos

        Dim frm As New frmDocumentos(Me)

        Return frm

    End Function

    Public Function newInicio() As frmInicio

        Dim frm As New frmInicio(Me)
        Return frm

    End Function

    Public Function newError(ByVal cMsgError) As frmError

        Dim frm As New frmError(Me, cMsgError)
        Return frm

    End Function

    ''' <summary>Closes a service client, or aborts it when it is faulted or closing fails. Nothing is ignored.</summary>
    Friend Shared Sub CerrarCliente(ByVal oClient As ICommunicationObject)
        If oClient Is Nothing Then Return
        Try
            ' Calling Close on a faulted channel throws, so it is aborted directly instead.
            If oClient.State = CommunicationState.Faulted Then
                oClient.Abort()
            Else
                oClient.Close()
            End If
        Catch
            oClient.Abort()
        End Try
    End Sub

    Public Sub Finalizar()
        RaiseEvent Close(Me)
    End Sub
    ''' <summary>
    ''' The method returns the full path of a verified update installer already downloaded for this
    ''' build, or "". The service's SHA1 hash for the version named in the file must match the
    ''' file's hash.
    ''' </summary>
    Public Function GetNuevaVersion() As String
        Dim cNP As String
        Dim cNuevoProgramaRutaDestino As String = ""

        cNP = Reflection.Assembly.GetEntryAssembly.GetName.Version.ToString

        Dim cServiceUrl As String = Me.pServiceRutaUpdates

        ' The binding uses Transport security, so pServiceRutaUpdates must be an https address.
        Dim svrWSLTAdminUpdate As WSLTAdminUpdates.IUpdates = New WSLTAdminUpdates.UpdatesClient(New System.ServiceModel.BasicHttpBinding() With {.Security = New System.ServiceModel.BasicHttpSecurity() With {.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport}}, New System.ServiceModel.EndpointAddress(cServiceUrl))
        Dim oUpdate As ellaLia.clsUpdates = Me.mApplication.newUpdates
        Dim cNombreArchivo As String = oUpdate.ComprobateDownloadedUpdate(cNP)

        If cNombreArchivo = "" Then Return ""

        Dim cHashVersion As String
        Try
            cHashVersion = svrWSLTAdminUpdate.GetHashVersion(WSLTAdminUpdates.UpdateseProductos.SOLROLIA, cNombreArchivo.ToUpper().Replace("SOLROLIA_", "").Replace("_", ".").Replace(".EXE", ""))
            CType(svrWSLTAdminUpdate, ICommunicationObject).Close()
        Catch
            CType(svrWSLTAdminUpdate, ICommunicationObject).Abort()
            ' The client is aborted and the exception rethrown, so callers such as
            ' ComprobarVersion see the service failure.
            Throw
        End Try
        Dim crypto As System.Security.Cryptography.SHA1 = System.Security.Cryptography.SHA1.Create()


        ' After the corrupt file is deleted, the recursion repeats the whole check. It stops when
        ' ComprobateDownloadedUpdate returns "" or a hash matches. If the deletion fails, the
        ' method gives "".
        If oUpdate.VerifyHash(crypto, cNombreArchivo, cHashVersion) = False Then
            Try
                MsgBox("Se encontro un error en el archivo de actualización del programa se volverá a descargar el actualizador.", MsgBoxStyle.Exclamation, "Aviso actualización")
                IO.File.Delete(Me.mApplication.Config.RutaUpdates & cNombreArchivo)
                Return GetNuevaVersion()
            Catch ex As Exception
                MsgBox("Se encontro un error en el archivo de actualización del programa y no se puedo eliminar automaticamente para realizar la descarga nuevamente.", MsgBoxStyle.Critical, "Error actualización")
                Return ""
            End Try
        End If

        If oUpdate.FileExistVersion(cNombreArchivo) Then
            ' RutaUpdates is concatenated directly with the file name, so it must end with a
            ' separator.
            cNuevoProgramaRutaDestino = Me.mApplication.Config.RutaUpdates & cNombreArchivo
        Else
            Return ""
        End If

        Return cNuevoProgramaRutaDestino
    End Function

    Private bw As New System.ComponentModel.BackgroundWorker

End Class
