' Runs the main window: it embeds a start form and a documents form as tab pages, wires a custom
' title bar to close and minimize, and handles closing, restarting after a language change, update
' checks and several help links. Every step reads settings and services from the Application
' object given to the constructor. In WCF server mode the start tab is removed, and an unsaved
' document is associated rather than saved on close. Load builds the tabs and then runs the update
' check, which queries an updates SOAP service and may start a downloaded installer and close the
' form. pOpenDoc must be set before the form loads to affect the tab caption.
Imports ellaLia
Imports TorlaRia
Imports System.IO
Imports System.ComponentModel
Imports LanbeDor

Public Class frmMain

    ''' <summary>
    ''' Application object passed to the constructor; Load and every handler read mode flags, paths,
    ''' credentials and services from it, so it must be set before the form is shown.
    ''' </summary>
    Private mApplicartionDlg As Application
    Private mApplication As ellaLia.Application
    ''' <summary>
    ''' Created only outside WCF mode, so it stays Nothing in WCF mode and code that uses it checks
    ''' for that.
    ''' </summary>
    Dim mfrmInicio As frmInicio
    Dim mfrmDocumentos As frmDocumentos
    Dim mfrmLTCertificadocs As frmLTCertificadocs
    Private mActivo As Boolean = False
    ''' <summary>
    ''' Result of the in-form Yes/No panel: btnSi sets it True, btnNo sets it False, and both hide
    ''' pMsgBox.
    ''' </summary>
    Public bResultMsgBox As Boolean = False
    ''' <summary>
    ''' Path of a document to open at start. Load only checks whether it is empty: if not, the
    ''' documents tab caption is fixed at once and no blinking starts.
    ''' </summary>
    Private m_cOpenDoc As String = ""
    Private m_bPredeterminate As Boolean = False
    Public Property pPredeterminate As Boolean
        Get
            Return m_bPredeterminate
        End Get
        Set(ByVal value As Boolean)
            m_bPredeterminate = value
        End Set
    End Property
    Public Property pActivo As Boolean
        Get
            Return mActivo
        End Get
        Set(value As Boolean)
            mActivo = value
        End Set
    End Property

    Public Property pOpenDoc As String
        Get
            Return m_cOpenDoc
        End Get
        Set(ByVal value As String)
            m_cOpenDoc = value
        End Set
    End Property

    ''' <summary>
    ''' Only stores the application object; the child forms are built later in Load because they
    ''' need this form and the tab pages to exist.
    ''' </summary>
    Public Sub New(oApplication As Application)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        mApplicartionDlg = oApplication

    End Sub

    Private Sub LtTitleBar1_btnCerrar(sender As System.Object, e As EventArgs) Handles LtTitleBar1.btnCerrar
        Call CerrarApp()

    End Sub

    ''' <summary>
    ''' In every mode the user is asked to save only when the documents form reports m_bGuardado
    ''' False. Declining still closes; only a save error in non-WCF mode stops the close. After that
    ''' the documents form is closed with errors ignored, WCF mode calls Finalizar, and the working
    ''' directory is moved to the temp folder before this form closes.
    ''' </summary>
    Public Sub CerrarApp()

        If mApplicartionDlg.pWcfServer = False Then
            Try

                ' Outside WCF mode an unsaved document goes through Save As when pNET is False and
                ' is saved in place when it is True. A save error is logged and shown, and the
                ' close is abandoned.
                If mApplicartionDlg.pNET = False Then
                    If mfrmDocumentos.m_bGuardado = False Then
                        If MsgBox(My.Resources.resMainMsgBox1, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.resTitleGuardar) = MsgBoxResult.Yes Then
                            If mApplicartionDlg.pWcfServer Then
                                Call mfrmDocumentos.Guardar(clsLTSavePDF.eQuality.Standard, False)
                            Else
                                Call mfrmDocumentos.GuardarComo(clsLTSavePDF.eQuality.Standard, True, False, clsLTSavePDF.eTypePdf.Normal)
                            End If
                        End If

                    End If

                Else
                    If mfrmDocumentos.m_bGuardado = False Then
                        If MsgBox(My.Resources.resMainMsgBox1, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.resTitleGuardar) = MsgBoxResult.Yes Then
                            Call mfrmDocumentos.Guardar(clsLTSavePDF.eQuality.Standard, False)
                        End If


                    End If
                End If
            Catch ex As Exception
                Call clsUtils.Logs(ex.Message, mApplicartionDlg.pRuta)
                MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.resTitleGuardar)
                Exit Sub
            End Try
        Else

            ' WCF mode does not write a file; answering Yes associates the document using the id
            ' and association type held by the application object.
            If mfrmDocumentos.m_bGuardado = False Then
                If MsgBox(My.Resources.resMainMsgBox1, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.resTitleGuardar) = MsgBoxResult.Yes Then
                    Call mfrmDocumentos.AsociaDocumento(mApplicartionDlg.pId, mApplicartionDlg.pTipoAsociacion)
                End If

            End If


        End If

        ' Closing the embedded documents form first; any error it raises is ignored so the main
        ' form still closes.
        Try
            Call mfrmDocumentos.Close()
        Catch ex As Exception

        End Try

        If mApplicartionDlg.pWcfServer = True Then

            mApplicartionDlg.Finalizar()


        End If

        ChDir(Path.GetTempPath())
        Me.Close()
        Exit Sub


    End Sub

    ''' <summary>
    ''' bClose comes back False when the user declines to save or the save fails, and the caller
    ''' restarts only while it is still True. Save errors are logged and shown, set it False and
    ''' leave the document open.
    ''' </summary>
    Public Sub ResetApp(ByRef bClose As Boolean)

        ' The two save paths match CerrarApp, but declining the save here also sets bClose False,
        ' so the caller does not restart.
        Try

            If mApplicartionDlg.pNET = False Then
                If mfrmDocumentos.m_bGuardado = False Then
                    If MsgBox(My.Resources.resMainMsgBox1, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.resTitleGuardar) = MsgBoxResult.Yes Then
                        Call mfrmDocumentos.GuardarComo(clsLTSavePDF.eQuality.Standard, True, False, clsLTSavePDF.eTypePdf.Normal)
                    Else
                        bClose = False
                    End If


                End If

            Else
                If mfrmDocumentos.m_bGuardado = False Then
                    If MsgBox(My.Resources.resMainMsgBox1, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.resTitleGuardar) = MsgBoxResult.Yes Then
                        Call mfrmDocumentos.Guardar(clsLTSavePDF.eQuality.Standard, False)
                    Else

                        bClose = False
                    End If

                End If
            End If
        Catch ex As Exception
            bClose = False
            Call clsUtils.Logs(ex.Message, mApplicartionDlg.pRuta)
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.resTitleGuardar)
            Exit Sub
        End Try
        ' The viewer document is closed and disposed whichever way bClose ends up; errors there
        ' are ignored.
        If bClose Then
            Try

                mfrmDocumentos.PdfViewer1.CloseDocument()
                mfrmDocumentos.PdfViewer1.Document.Dispose()

            Catch ex As Exception

            End Try
        Else
            Try

                mfrmDocumentos.PdfViewer1.CloseDocument()
                mfrmDocumentos.PdfViewer1.Document.Dispose()

            Catch ex As Exception

            End Try
        End If

        Exit Sub


    End Sub

    Private Sub LtTitleBar1_btnMinimizar(sender As System.Object, e As EventArgs) Handles LtTitleBar1.btnMinimizar
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' Temporary files are cleared through clsUtils on every close of this form, including the
    ''' close triggered by launching an installer.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        clsUtils.LimpiarTemp(mApplicartionDlg.mApplication)

    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles Me.Load

        LtTitleBar1.Titulo = My.Resources.resTitleMain

        Try

            If mApplicartionDlg.pWcfServer = False Then

                mfrmInicio = mApplicartionDlg.newInicio()
                ' A Form must have TopLevel False before it can be added to another control's
                ' collection, so both child forms are made non-top-level and docked to fill their
                ' tab page.
                mfrmInicio.TopLevel = False
                tbControl.TabPages(0).Controls.Add(mfrmInicio)
                mfrmInicio.Dock = DockStyle.Fill
                mfrmInicio.Show()


                mfrmDocumentos = New frmDocumentos(mApplicartionDlg, Me)
                mfrmDocumentos.TopLevel = False
                tbControl.TabPages(1).Controls.Add(mfrmDocumentos)
                mfrmDocumentos.Dock = DockStyle.Fill
                mfrmDocumentos.Show()

                ' The documents tab is selected once and then the start tab, so the start tab is
                ' what the user sees. Tag is still unset at this point, so SelectedIndexChanged
                ' only focuses the documents form.
                tbControl.SelectedTab = tbControl.TabPages(1)
                tbControl.SelectedTab = tbControl.TabPages(0)
            Else

                mfrmDocumentos = New frmDocumentos(mApplicartionDlg, Me)
                mfrmDocumentos.TopLevel = False

                tbControl.TabPages(1).Controls.Add(mfrmDocumentos)
                mfrmDocumentos.Dock = DockStyle.Fill
                mfrmDocumentos.Show()
                tbControl.Tag = "Desactivado"
                tbControl.TabPages(1).Text = "SolroLia"
                tbControl.ColorTextoPestañaDisabled = Color.Black
                tbControl.AllowDrop = False
                tbControl.SelectedTab = tbControl.TabPages(1)
                ' Removing the start tab shifts the documents page to index 0, which is why the
                ' WCF branch below selects and renames TabPages(0).
                tbControl.TabPages.Remove(tbControl.TabPages(0))
            End If
            ' A document given at start fixes the caption and sets Tag to "Desactivado", so
            ' SelectedIndexChanged never resets it. With no document, outside WCF mode, the
            ' caption blinks and Tag "Activado" lets the first visit to the tab stop it.
            If m_cOpenDoc <> "" Then
                If mApplicartionDlg.pWcfServer = False Then
                    tbControl.SelectedTab = tbControl.TabPages(1)

                    tbControl.Tag = "Desactivado"
                    tbControl.TabPages(1).Text = "SolroLia"
                    tbControl.ColorTextoPestañaDisabled = Color.Black
                Else
                    tbControl.SelectedTab = tbControl.TabPages(0)

                    tbControl.Tag = "Desactivado"
                    tbControl.TabPages(0).Text = "SolroLia"
                    tbControl.ColorTextoPestañaDisabled = Color.Black
                End If

            Else
                If mApplicartionDlg.pWcfServer = False Then

                    ' The documents tab caption blinks until it is reset to "SolroLia".
                    oTimer1.Enabled = True
                    tbControl.Tag = "Activado"
                End If
            End If
            ' The update check runs synchronously during Load, and it may prompt, open the
            ' download form or close this form.
            ComprobarUpdate()
        Catch ex As Exception
            Call clsUtils.Logs(ex.Message, mApplicartionDlg.pRuta)

            ' Errors whose message mentions SOAP, such as an unreachable updates service, are
            ' logged and let the form finish loading; any other error is logged and rethrown out
            ' of Load.
            If ex.Message.Contains("SOAP") Then Exit Sub
            Throw

        End Try
    End Sub

    ''' <summary>
    ''' Same steps as ComprobarUpdate, except that when no downloaded installer is found it runs
    ''' ComprobarUpdate on a BackgroundWorker and returns at once; the completion handler does
    ''' nothing.
    ''' </summary>
    Private Sub ComprobarUpdateAsync()
        Dim cVersion As String = System.Reflection.Assembly.GetEntryAssembly.GetName.Version.ToString()


        Dim cUrlServer As String = mApplicartionDlg.pServiceRutaUpdates


        Dim oBindingSoap As New System.ServiceModel.BasicHttpBinding
        ' Transport security mode makes the basic HTTP binding require HTTPS for the updates
        ' endpoint.
        oBindingSoap.Security.Mode = ServiceModel.BasicHttpSecurityMode.Transport

        Dim oEndpoint As New System.ServiceModel.EndpointAddress(cUrlServer)
        Dim oClientSoap As New WSLTAdminUpdates.UpdatesClient(oBindingSoap, oEndpoint)

        Dim oUpdate = mApplicartionDlg.mApplication.newUpdates()
        Dim cFileNameDownload = oUpdate.ComprobateDownloadedUpdate(cVersion)
        If cFileNameDownload = "" Then
            Dim oBackgroundWorker As New BackgroundWorker()
            AddHandler oBackgroundWorker.DoWork, AddressOf UpdateDoWork
            AddHandler oBackgroundWorker.RunWorkerCompleted, AddressOf UpdateRunWorkerCompleted
            oBackgroundWorker.RunWorkerAsync()
            Exit Sub

        End If
        Dim cHash As String
        Try
            cHash = oClientSoap.GetHashVersion(WSLTAdminUpdates.UpdateseProductos.SOLROLIA, cFileNameDownload.ToUpper.Replace("SOLROLIA_", "").Replace("_", ".").Replace(".EXE", ""))
        Finally
            Application.CerrarCliente(oClientSoap)
        End Try

        Dim oHash As System.Security.Cryptography.SHA1 = System.Security.Cryptography.SHA1.Create
        Dim bHaVerify = oUpdate.VerifyHash(oHash, cFileNameDownload, cHash)

        If bHaVerify = False Then
            Try
                MsgBox("Se encontro un error en el archivo de actualización del programa se volverá a descargar el actualizador.", MsgBoxStyle.Exclamation, "Aviso actualización")
                IO.File.Delete(mApplicartionDlg.pRuta & "Updates\" & cFileNameDownload)

                ' After the bad file is deleted the method calls itself, so the whole check starts
                ' over from the top.
                ComprobarUpdateAsync()
            Catch ex As Exception
                MsgBox("Se encontro un error en el archivo de actualización del programa y no se puedo eliminar automaticamente para realizar la descarga nuevamente.", MsgBoxStyle.Critical, "Error actualización")
            End Try

            Exit Sub
        End If


        If oUpdate.FileExistVersion(cFileNameDownload) = True Then
            Dim cRuta As String
            If MsgBox(My.Resources.resMainMsgBox3, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.resMainTitleMsgBox2) = MsgBoxResult.Yes Then
                cRuta = mApplicartionDlg.mApplication.Config.RutaUpdates & cFileNameDownload
                Try
                    Process.Start(cRuta)
                Catch ex As Exception
                    Call clsUtils.Logs(ex.Message, mApplicartionDlg.pRuta)

                End Try
                Me.Close()
            End If
        End If

    End Sub
    Private Sub UpdateDoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        ComprobarUpdate()
    End Sub

    Private Sub UpdateRunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)

    End Sub
    ''' <summary>
    ''' Asks oUpdate for an installer already downloaded for the running version. With none, it asks
    ''' the server and offers a download when element 4 of the reply is not empty. With one, it
    ''' checks the file's SHA1 hash against the server's value and then either flags a pending
    ''' update (WCF mode) or offers to run it. The SOAP client is closed in the Finally block on
    ''' every path.
    ''' </summary>
    Private Sub ComprobarUpdate()

        Dim cVersion As String = System.Reflection.Assembly.GetEntryAssembly.GetName.Version.ToString()

        Dim cUrlServer As String = mApplicartionDlg.pServiceRutaUpdates


        Dim oBindingSoap As New System.ServiceModel.BasicHttpBinding
        oBindingSoap.Security.Mode = ServiceModel.BasicHttpSecurityMode.Transport

        Dim oEndpoint As New System.ServiceModel.EndpointAddress(cUrlServer)
        Dim oClientSoap As New WSLTAdminUpdates.UpdatesClient(oBindingSoap, oEndpoint)
        Try
            Dim oUpdate = mApplicartionDlg.mApplication.newUpdates()
            Dim cFileNameDownload = oUpdate.ComprobateDownloadedUpdate(cVersion)
            If cFileNameDownload = "" Then
                Dim aNewVersion As String() = oClientSoap.ComprobarUpdate(WSLTAdminUpdates.UpdateseProductos.SOLROLIA, cVersion)
                If aNewVersion(4) <> "" Then 'Si hay nueva versión

                    If MsgBox(My.Resources.resMainMsgBox2, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.resMainTitleMsgBox2) = MsgBoxResult.Yes Then
                        ' Disables WinForms cross-thread checks process-wide before the download
                        ' form is shown, since this method also runs from the BackgroundWorker
                        ' started by ComprobarUpdateAsync.
                        CheckForIllegalCrossThreadCalls = False
                        ' The download form receives the whole server reply and is shown modeless,
                        ' owned by this form.
                        Dim oQuery As New frmDescargaUpdate(aNewVersion)
                        oQuery.pApplication = mApplicartionDlg.mApplication
                        oQuery.Show(Me)
                    End If
                End If
            Else
                Dim cHash As String
                cHash = oClientSoap.GetHashVersion(WSLTAdminUpdates.UpdateseProductos.SOLROLIA, cFileNameDownload.ToUpper.Replace("SOLROLIA_", "").Replace("_", ".").Replace(".EXE", ""))

                Dim oHash As System.Security.Cryptography.SHA1 = System.Security.Cryptography.SHA1.Create
                Dim bHaVerify = oUpdate.VerifyHash(oHash, cFileNameDownload, cHash)
                If bHaVerify = False Then
                    Try
                        MsgBox("Se encontro un error en el archivo de actualización del programa se volverá a descargar el actualizador.", MsgBoxStyle.Exclamation, "Aviso actualización")
                        IO.File.Delete(mApplicartionDlg.pRuta & "Updates\" & cFileNameDownload)

                        ' Recursive restart after deleting the file that failed verification; if
                        ' the delete throws, the error message is shown and no retry happens.
                        ComprobarUpdate()
                    Catch ex As Exception
                        MsgBox("Se encontro un error en el archivo de actualización del programa y no se puedo eliminar automaticamente para realizar la descarga nuevamente.", MsgBoxStyle.Critical, "Error actualización")
                    End Try

                    Exit Sub
                End If


                If oUpdate.FileExistVersion(cFileNameDownload) = True Then
                    ' A WCF server does not prompt; it only records that an update is pending for
                    ' the application object to act on.
                    If mApplicartionDlg.pWcfServer Then
                        mApplicartionDlg.pPendienteActualizar = True

                    Else
                        If MsgBox(My.Resources.resMainMsgBox3, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.resMainTitleMsgBox2) = MsgBoxResult.Yes Then
                            Dim cRuta As String

                            cRuta = mApplicartionDlg.mApplication.Config.RutaUpdates & cFileNameDownload
                            Try
                                Process.Start(cRuta)
                            Catch ex As Exception
                                Call clsUtils.Logs(ex.Message, mApplicartionDlg.pRuta)

                            End Try
                            ' The installer is started and this form closes even if starting the
                            ' process failed, since that error is only logged.
                            Me.Close()
                            Exit Sub
                        End If
                    End If
                Else
                    ' No installer file for this version exists, so any pending-update flag is
                    ' cleared.
                    mApplicartionDlg.pPendienteActualizar = False
                End If
            End If
        Finally
            Application.CerrarCliente(oClientSoap)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the embedded start form matched to the tab page bounds; mfrmInicio is Nothing in WCF
    ''' mode and before Load.
    ''' </summary>
    Private Sub tbPageInicio_Resize(sender As Object, e As EventArgs) Handles tbPageInicio.Resize

        If Not mfrmInicio Is Nothing Then
            mfrmInicio.MoveForm(tbPageInicio.Left, tbPageInicio.Top, tbPageInicio.Width, tbPageInicio.Height)
        End If
    End Sub

    Private Sub tbPageDocumentos_TextChanged(sender As Object, e As EventArgs) Handles tbPageDocumentos.TextChanged
        ' Setting the caption to "SolroLia" stops the blinking; any other caption starts it again.
        If tbControl.TabPages(1).Text = "SolroLia" Then
            oTimer1.Enabled = False
        Else
            oTimer1.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Each tick swaps the caption colour between white and black. DoEvents and Refresh force the
    ''' repaint now instead of waiting for the next paint pass.
    ''' </summary>
    Private Sub oTimer1_Tick(sender As Object, e As EventArgs) Handles oTimer1.Tick
        If tbControl.ColorTextoPestañaDisabled = Color.White Then
            tbControl.ColorTextoPestañaDisabled = Color.Black
        Else
            tbControl.ColorTextoPestañaDisabled = Color.White
        End If
        System.Windows.Forms.Application.DoEvents()
        tbControl.Refresh()


    End Sub

    Private Sub tbControl_Click(sender As Object, e As EventArgs) Handles tbControl.Click

    End Sub

    Private Sub tbControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tbControl.SelectedIndexChanged

        ' Focuses the embedded documents form when its tab becomes active.
        If tbControl.SelectedIndex = 1 Then
            tbControl.TabPages(1).Controls(0).Focus()
        End If

        ' "SolroLia" is five characters, so only a longer caption is reset. In this form Tag becomes
        ' "Activado" only at load, when no document was given.
        If tbControl.SelectedIndex = 1 AndAlso tbControl.TabPages(1).Text.Length > 5 AndAlso tbControl.Tag = "Activado" Then
            tbControl.Tag = "Desactivado"
            tbControl.TabPages(1).Text = "SolroLia"
            tbControl.ColorTextoPestañaDisabled = Color.Black

        End If

    End Sub

    ''' <summary>
    ''' Handler kept for tab selection; it does not cancel or change anything.
    ''' </summary>
    Private Sub LTTab_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles tbControl.Selecting

    End Sub

    Private Sub lnkAcercade_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkAcercade.LinkClicked
        Dim fAboutBox As New frmAcercade()
        fAboutBox.pApplicationDlg = mApplicartionDlg
        fAboutBox.pApplication = mApplicartionDlg.mApplication


        fAboutBox.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Hides the loading form held by the application object once this window is first shown;
    ''' errors are ignored.
    ''' </summary>
    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Me.Text = "SOLROLIA"
            mApplicartionDlg.m_ofrmLoad.Hide()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reads ProductName from the local machine registry. On Windows 10 it opens the
    ''' language-specific default-program route through the shell; on any other product it runs
    ''' Predeterminate. A missing key or value throws and ends in the catch, which logs and shows
    ''' the error message.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        Try
            Dim version As OperatingSystem = System.Environment.OSVersion

            Dim key As Microsoft.Win32.RegistryKey

            key = Microsoft.Win32.Registry.LocalMachine
            Dim subkey As Microsoft.Win32.RegistryKey
            Dim cReg As String
            subkey = key.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion")
            cReg = subkey.GetValue("ProductName")

            If CStr(cReg).StartsWith("Windows 10") Then

                If mApplicartionDlg.pCredenciales.pIdioma = "es-ES" Then
                    Diagnostics.Process.Start(mApplicartionDlg.m_cRutaPredeterminar)
                Else
                    Diagnostics.Process.Start(mApplicartionDlg.m_cRutaPredeterminarEN)
                End If

                Exit Sub

            Else
                Call Predeterminate()

            End If

            Exit Sub
        Catch ex As Exception

            Call clsUtils.Logs(ex.Message, mApplicartionDlg.pRuta)
            MsgBox(My.Resources.resMainMsgBox4, MsgBoxStyle.Critical, My.Resources.resTitlePredeterminar)

            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Gets a one-use key for the current client from the clients SOAP service. A service error is
    ''' logged and leaves the key empty, which leads to the error message instead of opening the
    ''' page.
    ''' </summary>
    Private Sub lnkCursos_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkCursos.LinkClicked
        Dim cUrlClientes As String = mApplicartionDlg.pServiceRutaClientes


        Dim oBindingSoap As New System.ServiceModel.BasicHttpBinding
        oBindingSoap.Security.Mode = ServiceModel.BasicHttpSecurityMode.Transport

        Dim oEndpoint As New System.ServiceModel.EndpointAddress(cUrlClientes)
        Dim oClientSoap As WSLTAdminCliente.IClientes
        oClientSoap = New WSLTAdminCliente.ClientesClient(oBindingSoap, oEndpoint)
        Dim sKey As String = ""
        Try
            sKey = oClientSoap.IrACursos(mApplicartionDlg.pCredenciales.pIdCliente)
        Catch ex As Exception
            Call clsUtils.Logs(ex.Message, mApplicartionDlg.pRuta)
        Finally
            Application.CerrarCliente(DirectCast(oClientSoap, System.ServiceModel.ICommunicationObject))
        End Try
        If sKey <> "" Then
            Dim cLang As String = ""
            Try
                cLang = mApplicartionDlg.pCredenciales.pIdioma
            Catch ex As Exception
                cLang = "es-ES"
            End Try
            ' The language is cut to its first two letters when longer, e.g. "es-ES" gives "es"
            ' and "pt" stays "pt".
            Process.Start(mApplicartionDlg.m_cRutaIrACursos & "?key=" & sKey & "&LANG=" & IIf(cLang.Length > 2, cLang.Substring(0, 2), cLang))
        Else
            MsgBox(My.Resources.resMainMsgBox5, vbCritical, My.Resources.resTitleAviso)

        End If
        Exit Sub



    End Sub

    ''' <summary>
    ''' After confirmation, starts LTPred.exe from the application folder with the quoted path of
    ''' SolroLia.exe as its argument, using the "runas" verb so Windows asks for elevation. The
    ''' runas verb only works with UseShellExecute True.
    ''' </summary>
    Private Sub Predeterminate()
        Try


            If MsgBox(My.Resources.resMainMsgBox6, MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Resources.resTitlePredeterminar) = MsgBoxResult.Yes Then

                Dim parametros As String = """" & My.Application.Info.DirectoryPath & "\" & "SolroLia.exe" & """"
                Dim programa As String = My.Application.Info.DirectoryPath & "\" & "LTPred.exe"

                Dim start As New ProcessStartInfo
                start.UseShellExecute = True
                start.WorkingDirectory = Environment.CurrentDirectory
                start.FileName = programa
                start.Arguments = parametros

                start.Verb = "runas" ' Indicamos que deseamos ejecutar el proceso como administrador

                ' If the user refuses elevation Process.Start throws, and the exception is
                ' swallowed here without logging.
                Try
                    Dim prog As Process = Process.Start(start)


                Catch ex As Exception
                    ' El usuario NO ha aceptado permitir la ejecución con permisos de administrador
                    ' o bien el proceso solicitado no se ha podido ejecutar por algún motivo
                End Try
            End If

            Exit Sub
        Catch ex As Exception

            Call clsUtils.Logs(ex.Message, mApplicartionDlg.pRuta)
            Exit Sub
        End Try


    End Sub

    Private Sub pbSpain_Click(sender As Object, e As EventArgs) Handles pbSpain.Click
        Call CambiaIdioma("es-ES")
    End Sub

    Private Sub pbEnglish_Click(sender As Object, e As EventArgs) Handles pbEnglish.Click
        Call CambiaIdioma("en-GB")
    End Sub

    Private Sub pbAleman_Click(sender As Object, e As EventArgs) Handles pbAleman.Click
        Call CambiaIdioma("de-DE")
    End Sub

    Private Sub pbFrance_Click(sender As Object, e As EventArgs) Handles pbFrance.Click
        Call CambiaIdioma("fr-FR")
    End Sub

    Private Sub pbCatalan_Click(sender As Object, e As EventArgs) Handles pbCatalan.Click
        Call CambiaIdioma("ca-ES")
    End Sub

    Private Sub pbPortugal_Click(sender As Object, e As EventArgs) Handles pbPortugal.Click
        Call CambiaIdioma("pt")
    End Sub

    Private Sub pbItaly_Click(sender As Object, e As EventArgs) Handles pbItaly.Click

        Call CambiaIdioma("it")

    End Sub
    ''' <summary>
    ''' The new language is saved into the credentials before asking about a restart, so it takes
    ''' effect on the next start even if the user answers No. The config file name depends on WCF
    ''' mode, and the XML is written as UTF-8 into Config.Ruta.
    ''' </summary>
    Private Sub CambiaIdioma(cIdioma As String)


        mApplicartionDlg.pCredenciales.pIdioma = cIdioma

        Dim cXml As String = mApplicartionDlg.pCredenciales.Serializer()
        Dim File As String = ""

        If mApplicartionDlg.pWcfServer Then
            File = "ConfigService.xml"
        Else
            File = "Config.xml"
        End If
        IO.File.WriteAllBytes(mApplicartionDlg.mApplication.Config.Ruta & File, (New System.Text.UTF8Encoding(True)).GetBytes(cXml))

        If MsgBox(My.Resources.resMainMsgBox7, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Dim bClose As Boolean = True
            ResetApp(bClose) 'Siempre hará la misma pregunta de guardar.
            ' Restart happens only when ResetApp left bClose True, that is, the document was saved
            ' or already saved.
            If bClose Then
                System.Windows.Forms.Application.Restart()
            End If
        End If

    End Sub

    ''' <summary>
    ''' The window style is changed before the handle is created: the bits of that value are cleared
    ''' from the style returned by the base form.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.Style = cp.Style And Not 12582912
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Buttons of the in-form pMsgBox panel; the caller reads bResultMsgBox after the panel hides.
    ''' </summary>
    Private Sub btnSi_Click(sender As Object, e As EventArgs) Handles btnSi.Click
        Me.bResultMsgBox = True
        Me.pMsgBox.Visible = False
    End Sub

    Private Sub btnNo_Click(sender As Object, e As EventArgs) Handles btnNo.Click
        Me.bResultMsgBox = False
        Me.pMsgBox.Visible = False
    End Sub


End Class
