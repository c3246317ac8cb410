Imports System.Xml
Imports Chilkat
Imports LanbeDor
Public Class frmDescargaUpdateCopia
    Private mApplication As ellaLia.Application
    ''' <summary>
    ''' This is the remote path of the file to download. Its last "/" segment also becomes the local
    ''' file name.
    ''' </summary>
    Private m_cFileDescarga As String = ""
    ''' <summary>
    ''' This flag is set by the cancel prompt. The percent-done handler reads it to stop the
    ''' transfer, and conectarFTP reads it to choose between deleting the partial file and reporting
    ''' an error.
    ''' </summary>
    Private mbAbortar As Boolean = False
    Public Property pApplication() As ellaLia.Application
        Get
            Return mApplication
        End Get
        Set(value As ellaLia.Application)
            mApplication = value
        End Set
    End Property

    Public Property pAbortar() As Boolean
        Get
            Return mbAbortar
        End Get
        Set(value As Boolean)
            mbAbortar = value
        End Set
    End Property

    Private WithEvents ftp As New Chilkat.Ftp2
    Private mFTPHostName As String = ""
    Private mFTPPuerto As Integer = 22
    Private mFTPLogin As String = ""
    Private mFTPPass As String = ""
    ''' <summary>
    ''' Marks a failed connection or download so the final success message is not shown.
    ''' </summary>
    Private mbError As Boolean = False

    ''' <summary>
    ''' oList must hold at least five entries, in this order: host, port, login, password and remote
    ''' file path. A port that is not numeric makes CInt throw before the form opens.
    ''' </summary>
    Public Sub New(ByVal oList As String())
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Incluya cualquier inicialización después de la llamada a InitializeComponent().
        mFTPHostName = oList(0)
        mFTPPuerto = CInt(oList(1))
        mFTPLogin = oList(2)
        mFTPPass = oList(3)
        m_cFileDescarga = oList(4)
        lblInfoDescarga.Text = "Descargando nueva versión, esta operación puede tardar unos minutos."
    End Sub

    Private Sub LtTitleBar1_btnCerrar(sender As Object, e As EventArgs) Handles LtTitleBar1.btnCerrar
        CancelaProceso()
    End Sub

    Private Sub btoCancelar_Click(sender As Object, e As EventArgs) Handles btoCancelar.Click
        CancelaProceso()
    End Sub

    Private Sub CancelaProceso()
        If MsgBox("¿Seguro que desea cancelar el proceso?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Actualización SolroLia") = vbYes Then
            pAbortar = True
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole download synchronously from Shown. The UI only updates through the DoEvents
    ''' calls in the FTP event handlers, which is also how a cancel click can set pAbortar in the
    ''' middle of a transfer. Every path closes the form except an unlock failure.
    ''' </summary>
    Private Sub conectarFTP(ByVal cFileDescargar As String)
        Dim cLocalFile As String
        Dim listCountFile() As String
        Dim cAppPath As String

        listCountFile = cFileDescargar.Split("/"c)
        cAppPath = mApplication.Config.RutaUpdates
        ' For example, "/upd/v2/setup.zip" with RutaUpdates "C:\Upd\" gives "C:\Upd\setup.zip".
        ' RutaUpdates is concatenated directly, so it must end with a path separator.
        cLocalFile = cAppPath & listCountFile(listCountFile.Count - 1)

        Dim success As Boolean = ftp.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE")
        If (success <> True) Then
            MsgBox(GetErrorChilkat(ftp.LastErrorXml))
            Exit Sub
        End If

        ' EnableEvents makes the progress, rate and begin/end handlers below fire. HeartbeatMs
        ' sets how often progress callbacks arrive during the transfer.
        ftp.EnableEvents = True
        ftp.AutoXcrc = True
        ftp.ConnectTimeout = 60
        ftp.ReadTimeout = 60
        ftp.IdleTimeoutMs = 30000
        ftp.HeartbeatMs = 100

        ftp.Hostname = mFTPHostName
        ftp.Port = mFTPPuerto

        'Username/Password:
        ftp.Username = mFTPLogin
        ftp.Password = mFTPPass

        ' Active mode: the server opens the data connection back to this machine. A firewall that
        ' blocks it produces the timeout that GetMsgChilkat translates.
        ftp.Passive = False

        'Connect:
        success = ftp.Connect()

        If (success <> True) Then
            ' Retries the connection once, and only when the failure reason is 200.
            If ftp.ConnectFailReason = 200 Then
                success = ftp.Connect()
            End If
            If success <> True Then
                EliminarFile(cLocalFile)
                MsgBox(GetErrorChilkat(ftp.LastErrorXml))
                mbError = True
                DesconectarFTP()
                Close()
                Exit Sub
            End If
        End If

        'Descargar archivo
        success = ftp.GetFile(cFileDescargar, cLocalFile)
        If (success <> True) Then
            ' A failure that was not caused by cancelling shows the session log if there is one;
            ' otherwise it shows the FtpResponse text extracted from the error XML.
            If pAbortar = False Then
                If ftp.SessionLog <> "" Then
                    MsgBox(ftp.SessionLog)
                Else
                    MsgBox(GetMsgChilkat("FtpResponse", ftp.LastErrorXml), MsgBoxStyle.Critical, My.Resources.resTitleError)
                    mbError = True
                End If
            Else
                ' After a cancel, the partial local file is deleted so no incomplete update file
                ' is left in the updates folder.
                EliminarFile(cLocalFile)
                DesconectarFTP()
                Close()
                Exit Sub
            End If
        End If

        DesconectarFTP()

        If pAbortar = False And mbError = False Then
            MsgBox("Se descargó el archivo de actualización, reinicie la aplicación para actualizar", MsgBoxStyle.Information, "Actualización SolroLia")
        End If
        Close()
    End Sub

    ''' <summary>
    ''' Errors while deleting are swallowed so the cleanup never stops the form from closing.
    ''' </summary>
    Private Sub EliminarFile(ByVal cLocalFile As String)
        Try
            Dim fi As New System.IO.FileInfo(cLocalFile)
            If fi.Exists Then
                fi.Delete()
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' The client is disposed here, so each form instance runs a single download; Shown triggers it
    ''' once.
    ''' </summary>
    Private Sub DesconectarFTP()
        ftp.Disconnect()
        ftp.Dispose()
    End Sub

    Private Sub frmDescargaUpdate_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        conectarFTP(m_cFileDescarga)
    End Sub

#Region "Eventos del FTP"

    Private Sub ftp_OnEndDownloadFile(ByVal sender As Object, ByVal args As Chilkat.FtpTreeEventArgs) Handles ftp.OnEndDownloadFile
        pbPorcentaje.Progreso = 100
        lblPorcentaje.Text = "100 %"
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub ftp_OnFtpPercentDone(ByVal sender As Object, ByVal args As Chilkat.PercentDoneEventArgs) Handles ftp.OnPercentDone

        If pAbortar Then
            ' Setting Abort makes Chilkat stop the transfer. GetFile then returns False, and
            ' conectarFTP takes its cancel branch.
            args.Abort = True
        End If

        pbPorcentaje.Progreso = CDbl(args.PercentDone)
        lblPorcentaje.Text = CStr(args.PercentDone) & " %"
        pbPorcentaje.Refresh()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub ftp_OnBeginDownloadFile(ByVal sender As Object, ByVal args As FtpTreeEventArgs) Handles ftp.OnBeginDownloadFile
        Dim list() As String
        ' Shows the file name that follows the last backslash in the local path.
        list = args.Path.Split("\"c)
        lblInfoDescarga.Text = "Descargando " & list(list.Count - 1)
        pbPorcentaje.Progreso = 0
        lblPorcentaje.Text = "0 %"
        System.Windows.Forms.Application.DoEvents()

        Dim fileSize As Integer
        fileSize = -1
        ' fileSize stays -1 when no local copy exists. When a local file already exists,
        ' RestartNext is turned off so the download does not resume from the existing bytes.
        If (System.IO.File.Exists(args.Path) = True) Then
            Dim fi As System.IO.FileInfo
            fi = New System.IO.FileInfo(args.Path)
            fileSize = CInt(fi.Length)
        End If

        If (fileSize >= 0) Then
            ftp.RestartNext = False
        End If
    End Sub


    Private Sub ftp_OnDownloadRate(sender As Object, args As DataRateEventArgs) Handles ftp.OnDownloadRate
        ' Bytes are divided by 1024 and formatted with thousands separators and no decimals. For
        ' example, 153600 bytes per second shows "150 KB/seg".
        lblVelocidad.Text = CDbl(args.BytesPerSec / 1024).ToString("#,##0") & " KB/seg"
        lblVelocidad.Refresh()
        lblTotal.Text = "Total descargado " & CDbl(args.ByteCount / 1024).ToString("#,##0") & " KB"
        lblTotal.Refresh()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Returns the text of the first error element. It returns an empty string when there is none
    ''' or when the XML does not parse, so the message box can show nothing.
    ''' </summary>
    Private Function GetErrorChilkat(ByVal msgXML As String) As String
        GetErrorChilkat = msgXML
        Try
            Dim xmlDoc As New XmlDocument
            xmlDoc.LoadXml(msgXML)

            Dim xmlNodo As XmlNode
            xmlNodo = xmlDoc.SelectSingleNode("//error")

            If Not xmlNodo Is Nothing Then
                GetErrorChilkat = xmlNodo.InnerText
            Else
                GetErrorChilkat = ""
            End If
        Catch ex As Exception
            GetErrorChilkat = ""
        End Try
    End Function

    Private Function GetMsgChilkat(ByVal elemento As String, ByVal msgXML As String) As String
        GetMsgChilkat = msgXML
        Try
            Dim xmlDoc As New XmlDocument
            xmlDoc.LoadXml(msgXML)

            Dim xmlNodo As XmlNode
            ' Selects the first element whose name begins with elemento. With "FtpResponse", both
            ' FtpResponse and any longer name with that prefix would match.
            xmlNodo = xmlDoc.SelectSingleNode("//*[starts-with(name(),'" & elemento & "')][1]")

            If Not xmlNodo Is Nothing Then
                GetMsgChilkat = xmlNodo.InnerText
            Else
                ' When no such element exists, the active-mode data-connection timeout is replaced
                ' with a firewall hint for the user. Any other error returns the raw XML.
                If msgXML.Contains("<error>Timeout waiting to accept the active-mode FTP data connection.</error>") Then
                    GetMsgChilkat = "El tiempo de espera para la descarga se ha agotado, es posible que su firewall esté bloqueando esta descarga, puede probar a desactivar momentaneamente el firewall y volver a iniciar la aplicación. " &
                    "Si el problema persiste puede ponerse en contacto con nuestro departamento de soporte a través del email: soporte@ejemplo.example"
                Else
                    GetMsgChilkat = msgXML
                End If


            End If
        Catch ex As Exception
            ' XML that cannot be parsed is returned unchanged rather than hidden.
            GetMsgChilkat = msgXML
        End Try
    End Function

#End Region
End Class
