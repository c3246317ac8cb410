''' <summary>
''' Downloads an update file over HTTP(S) into the configured updates folder and shows its progress.
''' The constructor keeps a server path from the list it receives. On Shown, the form builds a local
''' file name and a remote URL from that path and checks that the local path stays inside the
''' updates folder. It then starts an asynchronous WebClient download. Progress callbacks raise
''' MoveProgressBar, which the form handles itself to refresh its labels, and read the shared abort
''' flag to cancel. On completion the client is disposed, the partial file of a failed or cancelled
''' download is deleted, and the form closes.
''' </summary>
Public Class frmDescargaUpdate

    Private mApplication As    ellaLia.Application
    Public Property pApplication() As  ellaLia.Application
        Get
            Return mApplication
        End Get
        Set(ByVal Value As  ellaLia.Application)
            mApplication = Value
        End Set
    End Property
    Dim m_cFileDescarga As String = ""
    Dim m_cFileDownloaded As String = ""

    ''' <summary>
    ''' Set by the title bar close button and by a confirmed cancel. Only the progress handler reads
    ''' it, so cancelling takes effect at the next progress event.
    ''' </summary>
    Private mbAbortar As Boolean = False 'Inicializamos la variable
    Property pAbortar() As Boolean
        Get
            Return mbAbortar
        End Get
        Set(ByVal Value As Boolean)
            mbAbortar = Value
        End Set
    End Property

    ''' <summary>
    ''' Raised from every WebClient progress callback. The form subscribes to it itself in Shown,
    ''' before the download starts.
    ''' </summary>
    Public Event MoveProgressBar(nBytesReceived As Double, nTotalBytesToReceive As Double, nProgressPercentage As Double)

    Private WithEvents ftp As New Chilkat.Ftp2
    Private mFTPHostName As String = ""
    Private mFTPPuerto As Integer = 22
    Private mFTPLogin As String = ""
    Private mFTPPass As String = ""

    Private mbError As Boolean = False

    ''' <summary>
    ''' oList must hold at least five entries, or reading index 4 throws. That entry is the server
    ''' path that Shown later rewrites.
    ''' </summary>
    Public Sub New(oList() As String)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        m_cFileDescarga = oList(4)
        lblInfoDescarga.Text = My.Resources.resDescargaUpdateInfo

    End Sub

    Private Sub LtTitleBar1_btnCerrar(ByVal sender As Object, ByVal e As System.EventArgs) Handles LtTitleBar1.btnCerrar
        mbAbortar = True
    End Sub

    Private Sub btoCancelar_Click(sender As Object, e As EventArgs) Handles btoCancelar.Click
        CancelaProceso()
    End Sub

    Public Sub DownloadFile(ByVal address As String,
                            ByVal location As String)

        Dim Client As New System.Net.WebClient()
        Dim Uri As New System.Uri(address)

        ' Reset so that a caller polling DownloadCompleted sees False until the completion handler
        ' runs.
        _completed = False

        AddHandler Client.DownloadFileCompleted, New System.ComponentModel.AsyncCompletedEventHandler(AddressOf DownloadFileCompleted)
        AddHandler Client.DownloadProgressChanged, New System.Net.DownloadProgressChangedEventHandler(AddressOf DownloadProgressChanged)
        ' Returns at once. The two handlers run later on WebClient's progress and completion
        ' notifications.
        Client.DownloadFileAsync(Uri, location)

    End Sub

    Dim _completed As Boolean = False
    ''' <summary>
    ''' Becomes True once DownloadFileCompleted has run, whether the download succeeded, failed or
    ''' was cancelled.
    ''' </summary>
    Public Function DownloadCompleted() As Boolean

        Return _completed

    End Function

    Private Sub DownloadProgressChanged(sender As Object, e As System.Net.DownloadProgressChangedEventArgs)

        RaiseEvent MoveProgressBar(e.BytesReceived, e.TotalBytesToReceive, e.ProgressPercentage)

        If mbAbortar = True Then
            ' Cancelling makes the completion handler run with Cancelled set, which deletes the
            ' partial file.
            DirectCast(sender, System.Net.WebClient).CancelAsync()
        End If

    End Sub

    Private Sub DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs)

        DirectCast(sender, System.Net.WebClient).Dispose()
        ' A cancelled or failed download leaves a partial file, which is deleted here.
        If (e.Cancelled = True) OrElse e.Error IsNot Nothing Then
            If e.Error IsNot Nothing Then ellaLia.clsUtils.Logs(e.Error.Message, mApplication.Config.Ruta)
            EliminarFile(m_cFileDownloaded)
            Me.Close()
        Else
            MsgBox(My.Resources.resDescargaUpdateMsgBox1, MsgBoxStyle.Information, My.Resources.resDescargaUpdateMsgBox1Title)
            Me.Close()
        End If
        _completed = True
    End Sub

    Private Sub frmDescargaUpdate_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

        LtTitleBar1.Titulo = My.Resources.resTitleDescargaUpdate

        Dim cFTPHOST As String = "https://downloads.example/SOLROLIA/Updates"

        ' The local name is the server path minus "/WS/SOLROLIA/", e.g. "/WS/SOLROLIA/setup.exe" becomes
        ' "setup.exe" inside RutaUpdates.
        Dim cNombreLocal As String = m_cFileDescarga.Replace("/WS/SOLROLIA/", "")
        ' RutaUpdates is joined by plain concatenation, so it needs a trailing separator for the
        ' file to land inside that folder.
        m_cFileDownloaded = pApplication.Config.RutaUpdates & cNombreLocal

        ' A name such as "../x.exe" has a ".." segment and is rejected. The rejection is logged
        ' and the form closes without downloading.
        If Not RutaDentroDeCarpeta(pApplication.Config.RutaUpdates, cNombreLocal, m_cFileDownloaded) Then
            ellaLia.clsUtils.Logs("Ruta de descarga no válida: " & cNombreLocal, mApplication.Config.Ruta)
            Me.Close()
            Exit Sub
        End If

        ' Removing "/WS/SOLROLIA" without the trailing slash keeps the leading "/", giving cFTPHOST &
        ' "/setup.exe".
        m_cFileDescarga = cFTPHOST & m_cFileDescarga.Replace("/WS/SOLROLIA", "")

        lblInfoDescarga.Text = My.Resources.resDownloading & " " & m_cFileDescarga.Replace(cFTPHOST & "/", "")

        AddHandler MoveProgressBar, AddressOf ActulaizaMoveProgressBar

        DownloadFile(m_cFileDescarga, m_cFileDownloaded)

    End Sub

    Private Sub ActulaizaMoveProgressBar(nBytesReceived As Double, nTotalBytesToReceive As Double, nProgressPercentage As Double)

        pbPorcentaje.Progreso = nProgressPercentage
        lblPorcentaje.Text = pbPorcentaje.Progreso & " %"
        ' Letting pending messages run here keeps the form repainting and the Cancel button
        ' responsive between progress events.
        System.Windows.Forms.Application.DoEvents()
        ' Bytes are shown as whole kilobytes. For example, 2,048,000 of 4,096,000 bytes displays
        ' as 2,000 and 4,000 KB, with the group separator of the current culture.
        lblTotal.Text = My.Resources.resTotalDescargado & " " & CStr((nBytesReceived / 1024.0).ToString("#,##0") & " " & My.Resources.resTo & " " & (nTotalBytesToReceive / 1024.0).ToString("#,##0")) & " KB"
        lblTotal.Refresh()
        System.Windows.Forms.Application.DoEvents()

    End Sub


    Private Function RutaDentroDeCarpeta(ByVal cCarpeta As String, ByVal cNombre As String, ByVal cRuta As String) As Boolean

        Try
            ' The name is split on both separator characters, so ".." is caught whichever slash is
            ' used. Only whole ".." segments count; "a..b" passes this test.
            Dim aPartes() As String = cNombre.Split("/"c, "\"c)
            If Array.IndexOf(aPartes, "..") >= 0 Then
                Return False
            End If
            ' An empty folder falls back to the current directory. The prefix test ignores case,
            ' and any exception from GetFullPath, such as one for invalid characters, returns
            ' False.
            Dim cBase As String = System.IO.Path.GetFullPath(If(String.IsNullOrEmpty(cCarpeta), "." & System.IO.Path.DirectorySeparatorChar, cCarpeta))
            Dim cCompleta As String = System.IO.Path.GetFullPath(cRuta)
            Return cCompleta.StartsWith(cBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Errors are logged instead of raised, so the completion handler still goes on to close the
    ''' form.
    ''' </summary>
    Private Sub EliminarFile(ByVal cLocalFile As String)

        Try
            Dim f As New System.IO.FileInfo(cLocalFile)
            If f.Exists Then
                f.Delete()
            End If
        Catch ex As Exception
            ellaLia.clsUtils.Logs(ex.Message, mApplication.Config.Ruta)
        End Try

    End Sub


    ''' <summary>
    ''' Aviso, confirmación de abortar la descarga.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CancelaProceso()

        'Cargamos el mensaje para cancelar
        If MsgBox(My.Resources.resDescargaUpdateMsgBox2, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Resources.resDescargaUpdateMsgBox1Title) = vbYes Then
            ' The flag is set before closing, so the next progress event cancels the WebClient.
            pAbortar = True
            Me.Close()
        End If

    End Sub


End Class
