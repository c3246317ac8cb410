Imports System.IO
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.Threading
Imports System.Threading.Tasks

''' <summary>
''' WCF server mode (SolroLia.exe /WCF [address]): answers a host program's ILTPDF calls on the UI
''' thread it was made on, since they open forms. The address's scheme picks the binding (net.pipe,
''' net.tcp, http).
''' </summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Public Class clsServidorLTPDF
    Implements WcfSolroLia.ILTPDF

    Public Const DireccionPorDefecto As String = "net.pipe://localhost/SolroLia"
    Private ReadOnly mApp As Application
    Private ReadOnly mConversiones As New List(Of Task)
    Private ReadOnly mHilo As SynchronizationContext = TryCast(SynchronizationContext.Current, WindowsFormsSynchronizationContext)

    Public Sub New(ByVal oApp As Application)
        mApp = oApp
    End Sub

    Public Shared Function Enlace(ByVal cDireccion As String) As Binding
        Select Case New Uri(cDireccion).Scheme
            Case "net.pipe" : Return New NetNamedPipeBinding(NetNamedPipeSecurityMode.None)
            Case "net.tcp" : Return New NetTcpBinding(SecurityMode.None)
            Case Else : Return New BasicHttpBinding()
        End Select
    End Function

    ''' <summary>Hosts ILTPDF at cDireccion behind the window "Servicio WcfSolroLia (cDireccion)" until Application raises Close.</summary>
    Public Shared Sub Servir(ByVal cDireccion As String)
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim app As New Application(True)
        Dim frm As New Form With {.Text = "Servicio WcfSolroLia (" & cDireccion & ")", .ShowInTaskbar = False, .WindowState = FormWindowState.Minimized}
        AddHandler app.Close, Sub(s) frm.Close()
        Using oHost As New ServiceHost(New clsServidorLTPDF(app))
            oHost.AddServiceEndpoint(GetType(WcfSolroLia.ILTPDF), Enlace(cDireccion), cDireccion)
            AddHandler frm.Load, Sub() oHost.Open()
            System.Windows.Forms.Application.Run(frm)
        End Using
    End Sub

    ''' <summary>Runs f on the UI thread (Mono's WCF does not honour UseSynchronizationContext).</summary>
    Private Function EnHilo(Of T)(ByVal f As Func(Of T)) As T
        If mHilo Is Nothing Then Return f()
        Dim r As T
        mHilo.Send(Sub() r = f(), Nothing)
        Return r
    End Function

    Public Sub Inicializa(p_nIdCliente As Long, p_cLogin As String, p_cApellidos As String, p_cNombre As String, p_cIdioma As String) Implements WcfSolroLia.ILTPDF.Inicializa
        EnHilo(Function() Credenciales(False, p_nIdCliente, p_cLogin, p_cApellidos, p_cNombre, p_cIdioma))
    End Sub

    Public Sub InicializaNET(p_nIdCliente As Long, p_cLogin As String, p_cApellidos As String, p_cNombre As String, p_cIdioma As String) Implements WcfSolroLia.ILTPDF.InicializaNET
        EnHilo(Function() Credenciales(True, p_nIdCliente, p_cLogin, p_cApellidos, p_cNombre, p_cIdioma))
    End Sub

    ''' <summary>The host's user goes into ConfigService.xml; frmSplash reads and checks it on the next ShowSOLROLIA.</summary>
    Private Function Credenciales(bNET As Boolean, nIdCliente As Long, cLogin As String, cApellidos As String, cNombre As String, cIdioma As String) As Boolean
        mApp.pNET = bNET
        Dim oCliente As New ellaLia.clsCredenciales With {.pIdCliente = nIdCliente, .pLogin = cLogin, .pApellidos = cApellidos, .pNombre = cNombre, .pIdioma = cIdioma}
        File.WriteAllBytes(mApp.mApplication.Config.Ruta & "ConfigService.xml", New System.Text.UTF8Encoding(True).GetBytes(oCliente.Serializer))
        Return True
    End Function

    Public Sub ShowSOLROLIA(cRuta As String, cSugerirRuta As String) Implements WcfSolroLia.ILTPDF.ShowSOLROLIA
        EnHilo(Function() Mostrar(cRuta, cSugerirRuta))
    End Sub

    Public Sub ShowSOLROLIAWithId(cRuta As String, cSugerirRuta As String, nId As Long, nTipoAsociacion As Integer) Implements WcfSolroLia.ILTPDF.ShowSOLROLIAWithId
        EnHilo(Function()
                   mApp.pId = nId
                   mApp.pTipoAsociacion = CType(nTipoAsociacion, Application.eTipoAsociacion)
                   Return Mostrar(cRuta, cSugerirRuta)
               End Function)
    End Sub

    ''' <summary>Login or licence check (frmSplash in server mode), then the document in frmMain; closing the splash ends the session.</summary>
    Private Function Mostrar(cRuta As String, cSugerirRuta As String) As Boolean
        mApp.pSugerirRuta = cSugerirRuta
        Dim frm As frmMain
        Try
            frm = mApp.newfrmMain(True)
        Catch ex As Exception When TypeOf ex Is Application.ExcepcionClose OrElse TypeOf ex Is Application.ExcepcionCredencialesNoInicializadas
            mApp.Finalizar()
            Return False
        End Try
        frm.pOpenDoc = cRuta
        frm.Show()
        Return True
    End Function

    ''' <summary>Saves PathSource as PDF/A at PathDestino in the background; bModal waits and returns "" or the error text.</summary>
    Public Function ExportarAPDF_ACONOCR(PathSource As String, PathDestino As String, bModal As Boolean) As String Implements WcfSolroLia.ILTPDF.ExportarAPDF_ACONOCR
        Dim oTarea = EnHilo(Function() Convertir(PathSource, PathDestino))
        If Not bModal Then Return ""
        Try
            oTarea.Wait()
            Return ""
        Catch ex As AggregateException
            Return ex.InnerException.Message
        End Try
    End Function

    Private Function Convertir(PathSource As String, PathDestino As String) As Task
        Dim oTarea = Task.Run(Sub() Call New ellaLia.SOLROLIASharp().SaveFile(PathSource, PathDestino, ellaLia.clsLTSavePDF.eQuality.Standard, "", ellaLia.clsLTSavePDF.eTypePdf.PDF1A))
        mConversiones.Add(oTarea)
        Return oTarea
    End Function

    ''' <summary>Name of the last open top-level SolroLia window, or "".</summary>
    Public Function GetVentanaActiva() As String Implements WcfSolroLia.ILTPDF.GetVentanaActiva
        Return EnHilo(Function()
                          Dim frm = System.Windows.Forms.Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f.TopLevel AndAlso f.GetType() IsNot GetType(Form))
                          Return If(frm Is Nothing, "", frm.Name)
                      End Function)
    End Function

    ''' <summary>Index of the last conversion ExportarAPDF_ACONOCR started (-1: none).</summary>
    Public Function LastDocument() As Long Implements WcfSolroLia.ILTPDF.LastDocument
        Return EnHilo(Function() mConversiones.Count - 1)
    End Function

    Public Function ConvirtiendoDocumento(index As Long) As Boolean Implements WcfSolroLia.ILTPDF.ConvirtiendoDocumento
        Return EnHilo(Function() Not mConversiones(CInt(index)).IsCompleted)
    End Function

    Public Function ComprobarVersion() As String Implements WcfSolroLia.ILTPDF.ComprobarVersion
        Return EnHilo(Function() mApp.GetNuevaVersion())
    End Function

End Class
