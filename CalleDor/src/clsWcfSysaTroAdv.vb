Imports System.ServiceModel
Imports TorlaRia
''' <summary>
''' Starts an LTParser.exe process tagged with a random session id and waits for its window. It then
''' docks that window inside a panel of FrmWcfCapture and reaches the process through a WCF client
''' at an address built from the same id. FinalizarLTParser kills the process and resets the client,
''' the id and the process number together.
''' </summary>
Public Class clsWcfSysaTroAdv

    Private _wcfSysaTroAdv_ServidorNegocios As CalleDor.wcfSysaTroAdv.ServidorSysaTroClient = Nothing
    Private _wcfSysaTroAdv_IdentificadorSesion As String = ""
    Private _wcfSysaTroAdv_IdProceso As Integer = 0
    Private _FrmWcfCapture As New FrmWcfCapture()
    Private _ConfigSysatro As wcfSysaTroAdv.clsConfigModelo = Nothing

    ''' <summary>
    ''' The configuration is cached after the first non-Nothing result. The first fetch starts a
    ''' fresh process just for GetConfig and ends it afterwards. If no client can be made, the
    ''' resulting exception is caught, Nothing is returned and the next access tries again.
    ''' </summary>
    Public ReadOnly Property ConfigSysatro() As wcfSysaTroAdv.clsConfigModelo
        Get
            Try
                If IsNothing(_ConfigSysatro) Then
                    Me.FinalizarLTParser()
                    Me.wcfSysaTroAdv_ServidorNegocios = Nothing
                    _ConfigSysatro = Me.wcfSysaTroAdv_ServidorNegocios.GetConfig
                    Me.FinalizarLTParser()
                    If _ConfigSysatro Is Nothing Then Return Nothing
                End If
                Return _ConfigSysatro
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' It acts only when a process was recorded. ArgumentException (the process has already exited)
    ''' and InvalidOperationException (it exits before Kill) are ignored so the reset still happens.
    ''' </summary>
    Public Sub FinalizarLTParser()
        If _wcfSysaTroAdv_IdProceso > 0 Then
            Try
                Dim oProceso = Process.GetProcessById(_wcfSysaTroAdv_IdProceso)
                oProceso.Kill()
            Catch ex As ArgumentException
            Catch ex As InvalidOperationException
            End Try
            If Me._wcfSysaTroAdv_ServidorNegocios IsNot Nothing Then Me._wcfSysaTroAdv_ServidorNegocios.Abort()
            Me.wcfSysaTroAdv_ServidorNegocios = Nothing
            _wcfSysaTroAdv_IdProceso = 0
            _wcfSysaTroAdv_IdentificadorSesion = ""
        End If
    End Sub
    Public ReadOnly Property PathSysatro() As String
        Get
            Try
                Return My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SoftWare\Microsoft\Windows\CurrentVersion\App Paths\SysaTroAdv.exe", "Path", "")
            Catch ex As Exception
                Return ""
            End Try
        End Get
    End Property
    Public Property wcfSysaTroAdv_ServidorNegocios() As wcfSysaTroAdv.ServidorSysaTroClient
        Get
            If _wcfSysaTroAdv_ServidorNegocios Is Nothing Then
                _wcfSysaTroAdv_IdentificadorSesion = New Random().Next(1, 9999)
                CargarWcfSysaTroAdv()
                ' CargarWcfSysaTroAdv leaves the process number at 0 on a timeout or any failure,
                ' so no client is made.
                If _wcfSysaTroAdv_IdProceso = 0 Then Return Nothing
                Dim URI As String = If(System.Configuration.ConfigurationManager.AppSettings("WcfSysaTroAdv"), "net.pipe://localhost/") & System.Windows.Forms.SystemInformation.UserName & "/SOLROLIA/" + _wcfSysaTroAdv_IdentificadorSesion
                Dim datSysaTroAdv As New NetNamedPipeBinding(NetNamedPipeSecurityMode.None) With {
                    .OpenTimeout = New TimeSpan(2, 0, 0),
                    .ReceiveTimeout = New TimeSpan(2, 0, 0),
                    .CloseTimeout = New TimeSpan(2, 0, 0),
                    .SendTimeout = New TimeSpan(2, 0, 0)
                }
                ' Named-pipe addresses get the two-hour binding, while other schemes go through
                ' clsServidorLTPDF.Enlace. The client is cached only after the Inicializa
                ' handshake succeeds. On failure it is aborted and the process ended.
                Dim _wcfSysaTroAdv_ServidorNegocios As New wcfSysaTroAdv.ServidorSysaTroClient(If(URI.StartsWith("net.pipe"), datSysaTroAdv, clsServidorLTPDF.Enlace(URI)), New EndpointAddress(URI))
                Try
                    _wcfSysaTroAdv_ServidorNegocios.Inicializa(0, "ADV")
                Catch ex As Exception
                    _wcfSysaTroAdv_ServidorNegocios.Abort()
                    Me.FinalizarLTParser()
                    Return Nothing
                End Try
                Me._wcfSysaTroAdv_ServidorNegocios = _wcfSysaTroAdv_ServidorNegocios
            End If
            Return Me._wcfSysaTroAdv_ServidorNegocios
        End Get
        Set(value As wcfSysaTroAdv.ServidorSysaTroClient)
            Me._wcfSysaTroAdv_ServidorNegocios = value
        End Set
    End Property
    Private Sub CargarWcfSysaTroAdv()
        Try
            Dim Ventana As Long
            Dim TimeOut As Long = 30 ' Segundos
            Dim T1 As Date
            ' Shell returns the process id. The window title polled for below must carry the same
            ' session id that is passed on the command line.
            _wcfSysaTroAdv_IdProceso = Shell(Me.PathSysatro & "\LTParser.Exe /SOLROLIA_" & _wcfSysaTroAdv_IdentificadorSesion, AppWinStyle.MinimizedNoFocus)
            T1 = Now
            While Ventana = 0 And Now < DateAdd("s", TimeOut, T1)
                Ventana = WinAPI.FindWindow(vbNullString, "Servicio WcfSysaTroAdv SOLROLIA (" & _wcfSysaTroAdv_IdentificadorSesion & ")")
            End While
            If Ventana = 0 Then
                MsgBox("Se ha excedido el tiempo de espera mientras se cargaba el módulo de conexión con el aplicativo SysaTroAdv. TimeOut.")
                Me.FinalizarLTParser()
                Exit Sub
            End If
            If Ventana > 0 Then
                ' The window is sized to the panel less 4 pixels and then reparented into it.
                WinAPI.MoveWindow(Ventana, 0, 0, Me._FrmWcfCapture.PanPrincipal.Width - 4, Me._FrmWcfCapture.PanPrincipal.Height - 4, 1)
                WinAPI.SetParent(Ventana, Me._FrmWcfCapture.PanPrincipal.Handle)
            End If

        Catch ex As Exception
            Me.FinalizarLTParser()
        End Try
    End Sub
End Class
