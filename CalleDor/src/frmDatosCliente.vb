' Shows a client's data read-only or collects it for a new registration, then registers the client
' through the clients web service. The load handler chooses the mode: when credentials were
' supplied it fills and locks the fields, otherwise it clears them and enables the register
' button. Registering runs local validation, then an email check on the service, and only then the
' registration call; on success it copies the email and password into the parent splash form's
' login boxes. The pSeguir flag tells the caller whether the form was closed by accepting or
' registering rather than by the close button.
Imports System.Text.RegularExpressions
Imports ellaLia
Public Class frmDatosCliente

#Region "Variables"
    Private mApplication As ellaLia.Application
    ''' <summary>
    ''' Read by the caller through pSeguir after the form closes; the close handler sets it to
    ''' False, while accepting and a successful registration set it to True.
    ''' </summary>
    Private m_bSeguir As Boolean = True
    Private mclsCredenciales As ellaLia.clsCredenciales
    Private m_oParent As frmSplash = Nothing
#End Region

#Region "Propiedades"
    ''' <summary>
    ''' The parent must be set before the form runs a service call, because both service methods
    ''' read the endpoint address and the language from it.
    ''' </summary>
    Public Property pParent() As frmSplash
        Get
            Return m_oParent
        End Get
        Set(ByVal value As frmSplash)
            m_oParent = value
            ' Reads value.mApplicationDlg without a null check, so assigning Nothing throws; it
            ' also replaces any Application set earlier through pApplication.
            mApplication = value.mApplicationDlg.mApplication
        End Set
    End Property
    Public ReadOnly Property pSeguir() As Boolean
        Get
            Return m_bSeguir
        End Get
    End Property
    Public Property pApplication() As ellaLia.Application
        Get
            Return mApplication
        End Get
        Set(ByVal value As ellaLia.Application)
            mApplication = value
        End Set
    End Property
    Public Property pCredenciales() As ellaLia.clsCredenciales
        Get
            Return mclsCredenciales
        End Get
        Set(ByVal value As ellaLia.clsCredenciales)
            mclsCredenciales = value
        End Set
    End Property

#End Region

#Region "Funciones"
    Private Sub bkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_bSeguir = False
        Me.Close()
    End Sub
    Private Sub LtTitleBar1_btnCerrar(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LtTitleBar1.btnCerrar
        m_bSeguir = False
        Me.Close()
    End Sub
    Private Sub frmDatosCliente_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LtTitleBar1.Titulo = My.Resources.Resources.resTitleDatosCliente
        CargaTipos()
        ' Credentials supplied by the caller mean an existing client, so the form only displays
        ' them; without credentials it opens as an empty registration form.
        If mclsCredenciales IsNot Nothing Then
            ActivaRegistro(False)
            CargaDatos()
        Else
            ActivaRegistro(True)
        End If
    End Sub
    ''' <summary>
    ''' Each item pairs an index, the one-letter client type code that RegistroCliente sends to the
    ''' service, and a localized display text; index 0 is selected by default.
    ''' </summary>
    Private Sub CargaTipos()
        cbTipo.Items.Clear()
        cbTipo.Items.Add(New miItem2(0, "A", My.Resources.Resources.resDatosClienteTipoAbogado))
        cbTipo.Items.Add(New miItem2(1, "S", My.Resources.Resources.resDatosClienteTipoAsesoria))
        cbTipo.Items.Add(New miItem2(2, "C", My.Resources.Resources.resDatosClienteTipoColegio))
        cbTipo.Items.Add(New miItem2(3, "O", My.Resources.Resources.resDatosClienteTipoOtro))
        cbTipo.Items.Add(New miItem2(4, "P", My.Resources.Resources.resDatosClienteTipoProcurador))
        cbTipo.SelectedIndex = 0
    End Sub
    Private Sub CargaDatos()
        ' A Date that was never assigned equals 01/01/0001, so that value is shown as an empty box
        ' instead of a meaningless date.
        If mclsCredenciales.pFechaAlta.Day <> 1 OrElse mclsCredenciales.pFechaAlta.Month <> 1 OrElse mclsCredenciales.pFechaAlta.Year <> 1 Then
            txtFechaAlta.Text = mclsCredenciales.pFechaAlta.ToString("dd/MM/yyyy")
        Else
            txtFechaAlta.Text = ""
        End If
        txtApellidos.Text = mclsCredenciales.pApellidos
        txtNombre.Text = mclsCredenciales.pNombre
        txtTelefono1.Text = mclsCredenciales.pTelefono
        txtTelefono2.Text = mclsCredenciales.pTelefono2
        txtMovil.Text = mclsCredenciales.pMovil
        txtFax.Text = mclsCredenciales.pFax
        cbTipo.SelectedValue = mclsCredenciales.pTipoCliente
        txtDomicilio.Text = mclsCredenciales.pDomicilio
        txtPoblacion.Text = mclsCredenciales.pPoblacion
        txtProvincia.Text = mclsCredenciales.pProvincia
        txtCP.Text = mclsCredenciales.pCP
        txtEmail.Text = mclsCredenciales.pEmail
        ' The stored flag means "receive information" while the checkbox means "do not receive",
        ' so the value is inverted here and inverted back in RegistroCliente.
        chkNoRecibir.Checked = Not CBool(mclsCredenciales.pRecibirInformacion)

    End Sub
    ''' <summary>
    ''' True prepares a blank, editable registration form; False switches to view mode with the same
    ''' controls read-only. ActivaControles receives the inverse because its parameter means "make
    ''' read-only".
    ''' </summary>
    Private Sub ActivaRegistro(ByVal bActivar As Boolean)
        If bActivar Then
            btoRegistrar.Visible = True
            bkOK.Visible = False
            ActivaControles(Not bActivar)
            ' This text is parsed back with the same format when registering, so it must keep
            ' this format.
            txtFechaAlta.Text = Now.ToString("dd/MM/yyyy")
            txtApellidos.Text = ""
            txtNombre.Text = ""
            txtTelefono1.Text = ""
            txtTelefono2.Text = ""
            txtMovil.Text = ""
            txtFax.Text = ""
            cbTipo.SelectedIndex = 0
            txtDomicilio.Text = ""
            txtPoblacion.Text = ""
            txtProvincia.Text = ""
            txtCP.Text = ""
            txtPass.Text = ""
            txtRePass.Text = ""
            txtEmail.Text = ""
            chkNoRecibir.Checked = False
        Else
            btoRegistrar.Visible = False
            bkOK.Visible = True
            ActivaControles(Not bActivar)

        End If
    End Sub
    ''' <summary>
    ''' bActivar True locks every input: text boxes become read-only and the combo and checkbox are
    ''' disabled.
    ''' </summary>
    Private Sub ActivaControles(ByVal bActivar As Boolean)
        txtApellidos.SoloLectura = bActivar
        txtNombre.SoloLectura = bActivar
        txtTelefono1.SoloLectura = bActivar
        txtTelefono2.SoloLectura = bActivar
        txtMovil.SoloLectura = bActivar
        txtFax.SoloLectura = bActivar
        cbTipo.Enabled = Not bActivar
        txtDomicilio.SoloLectura = bActivar
        txtPoblacion.SoloLectura = bActivar
        txtProvincia.SoloLectura = bActivar
        txtCP.SoloLectura = bActivar
        txtPass.SoloLectura = bActivar
        txtRePass.SoloLectura = bActivar
        txtEmail.SoloLectura = bActivar
        chkNoRecibir.Enabled = Not bActivar
    End Sub
    Private Sub bkOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bkOK.Click
        m_bSeguir = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' The steps run in order so that the service is contacted only after local validation passes,
    ''' and registration only when the email check returns False.
    ''' </summary>
    Private Sub btoRegistrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoRegistrar.Click
        Try
            If ComprobarDatos() Then
                If Not ComprobarEmail(txtEmail.Text) Then
                    ' The registration date comes back from the text box written by
                    ' ActivaRegistro; the "/" in the pattern is the current culture's date
                    ' separator, matching how ToString wrote it.
                    If RegistroCliente(CType(cbTipo.SelectedItem, miItem2).Value, Date.ParseExact(txtFechaAlta.Text, "dd/MM/yyyy", System.Globalization.CultureInfo.CurrentCulture), txtApellidos.Text, txtNombre.Text, txtEmail.Text, txtDomicilio.Text, txtCP.Text, txtProvincia.Text, txtPoblacion.Text,
                                                  txtTelefono1.Text, txtTelefono2.Text, txtFax.Text, txtMovil.Text, txtPass.Text, chkNoRecibir.Checked) Then
                        MsgBox(My.Resources.Resources.resDatosClienteMsgBox2, MsgBoxStyle.Information, My.Resources.Resources.resDatosClienteMsgBox2Title)
                        ' Copying the new email and password into the parent's login boxes lets
                        ' the user sign in straight away after the form closes.
                        pParent.txtUsuario.Text = txtEmail.Text
                        pParent.txtContraseña.Text = txtPass.Text
                        m_bSeguir = True

                        Me.Close()

                    Else
                        MsgBox(My.Resources.Resources.resDatosClienteMsgBox1, MsgBoxStyle.Exclamation, My.Resources.Resources.resTitleAviso)
                    End If
                Else
                    MsgBox(My.Resources.Resources.resDatosClienteMsgBox3, MsgBoxStyle.Exclamation, My.Resources.Resources.resDatosClienteMsgBox3Title)
                End If
            End If
        Catch ex As Exception
            ellaLia.clsUtils.Logs(ex.Message, mApplication.Config.Ruta)
            MsgBox(My.Resources.Resources.resDatosClienteMsgBox4, MsgBoxStyle.Exclamation, My.Resources.Resources.resTitleInformacion)
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, showing its message and focusing
    ''' the offending control. Email must be present and well formed, surname, name and first phone
    ''' must be present, the phone must have at least 9 characters, and the password at least 8 and
    ''' equal to the repeat.
    ''' </summary>
    Private Function ComprobarDatos() As Boolean
        If txtEmail.Text <> "" Then
            If Not IsValidEmail(txtEmail.Text) Then
                MsgBox(My.Resources.Resources.resDatosClienteMsgBox5, MsgBoxStyle.Exclamation, My.Resources.Resources.resTitleAviso)
                txtEmail.Focus()
                Return False
            End If
        Else
            MsgBox(My.Resources.Resources.resDatosClienteMsgBox6, MsgBoxStyle.Exclamation, My.Resources.Resources.resTitleAviso)
            txtEmail.Focus()
            Return False
        End If
        If txtApellidos.Text = "" Then
            MsgBox(My.Resources.Resources.resDatosClienteMsgBox7, MsgBoxStyle.Exclamation, My.Resources.Resources.resTitleAviso)
            txtApellidos.Focus()
            Return False
        End If
        If txtNombre.Text = "" Then
            MsgBox(My.Resources.Resources.resDatosClienteMsgBox8, MsgBoxStyle.Exclamation, My.Resources.Resources.resTitleAviso)
            txtNombre.Focus()
            Return False
        End If
        If txtTelefono1.Text = "" Then
            MsgBox(My.Resources.Resources.resDatosClienteMsgBox9, MsgBoxStyle.Exclamation, My.Resources.Resources.resTitleAviso)
            txtTelefono1.Focus()
            Return False
        End If
        If txtTelefono1.Text.Length < 9 Then
            MsgBox(My.Resources.Resources.resDatosClienteMsgBox10, MsgBoxStyle.Exclamation, My.Resources.Resources.resTitleAviso)
            txtTelefono1.Focus()
            Return False
        End If
        If txtPass.Text = "" Then
            MsgBox(My.Resources.Resources.resDatosClienteMsgBox11, MsgBoxStyle.Exclamation, My.Resources.Resources.resTitleAviso)
            txtPass.Focus()
            Return False
        End If
        If txtPass.Text.Length < 8 Then
            MsgBox(My.Resources.Resources.resDatosClienteMsgBox12, MsgBoxStyle.Exclamation, My.Resources.Resources.resTitleAviso)
            txtPass.Focus()
            Return False
        End If
        If txtRePass.Text = "" Then
            MsgBox(My.Resources.Resources.resDatosClienteMsgBox13, MsgBoxStyle.Exclamation, My.Resources.Resources.resTitleAviso)
            txtRePass.Focus()
            Return False
        End If
        ' On a mismatch focus goes to the first password box, not the repeat box.
        If txtRePass.Text <> txtPass.Text Then
            MsgBox(My.Resources.Resources.resDatosClienteMsgBox14, MsgBoxStyle.Exclamation, My.Resources.Resources.resTitleAviso)
            txtPass.Focus()
            Return False
        End If
        Return True
    End Function
    Public Shared Function IsValidEmail(ByVal email As String) As Boolean
        If email = [String].Empty Then
            Return False
        Else
            Dim pattern As String = "^[\w._%-]+@[\w.-]+\.[a-zA-Z]{2,4}$"
            Dim rg As New Regex(pattern)
            ' A failed Match has an empty Captures collection, so the count is 0 exactly when the
            ' pattern did not match.
            Return rg.Match(email).Captures.Count <> 0
        End If
    End Function
    ''' <summary>
    ''' Asks the clients service about the address and returns its answer unchanged. The caller
    ''' treats False as permission to register and True as a reason to stop with a warning.
    ''' </summary>
    Private Function ComprobarEmail(ByVal cEmail As String) As Boolean
        Dim oClient As WSLTAdminCliente.ClientesClient = Nothing
        Try
            Dim cRuta As String = m_oParent.mApplicationDlg.pServiceRutaClientes
            ' The binding uses Transport security mode, so the endpoint read from the parent must
            ' be an HTTPS address.
            oClient = New WSLTAdminCliente.ClientesClient(New System.ServiceModel.BasicHttpBinding With {.Security = New System.ServiceModel.BasicHttpSecurity With {.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport}}, _
                                                    New System.ServiceModel.EndpointAddress(cRuta))
            Return oClient.ComprobarEmail(cEmail)
        Catch exc As Exception
            clsUtils.Logs(exc.Message, mApplication.Config.Ruta)
            ' Logs and rethrows, so the caller's handler also logs the same failure and shows its
            ' generic error message.
            Throw
        Finally
            ' Runs on every path, including when the client constructor threw and oClient is still
            ' Nothing.
            Application.CerrarCliente(oClient)
        End Try


    End Function
    ''' <summary>
    ''' Sends every field, plus the parent's selected language, to the service and returns its
    ''' result. A service False or any exception both give False, so the caller cannot tell a
    ''' rejection from a failure.
    ''' </summary>
    Public Function RegistroCliente(ByVal cTipoCliente As String, ByVal oFechaAlta As Date, ByVal cApellidos As String, ByVal cNombre As String,
                                    ByVal cEmail As String, ByVal cDomicilio As String, ByVal cCP As String, ByVal cProvincia As String, ByVal cPoblacion As String,
                                    ByVal cTelefono1 As String, ByVal cTelefono2 As String, ByVal cFax As String, ByVal cMovil As String, ByVal cContrasena As String,
                                    ByVal bNoRecibirInfo As Boolean) As Boolean
        Dim oClient As WSLTAdminCliente.ClientesClient = Nothing
        Try
            Dim cRuta As String = m_oParent.mApplicationDlg.pServiceRutaClientes
            oClient = New WSLTAdminCliente.ClientesClient(New System.ServiceModel.BasicHttpBinding With {.Security = New System.ServiceModel.BasicHttpSecurity With {.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport}}, _
                                                     New System.ServiceModel.EndpointAddress(cRuta))
            ' bNoRecibirInfo is negated so the service receives a "receive information" value, the
            ' same sense as pRecibirInformacion shown in CargaDatos.
            If oClient.GuardaClienteSolroLia(cTipoCliente, oFechaAlta, cApellidos, cNombre, cEmail, cDomicilio, cCP, cProvincia, cPoblacion, cTelefono1, cTelefono2, cFax, cMovil, cContrasena, Not bNoRecibirInfo, m_oParent.mApplicationDlg.pLangSelected.ToString) Then
                Return True
            End If
        Catch exc As Exception
            clsUtils.Logs(exc.Message, mApplication.Config.Ruta)
            Return False
        Finally
            Application.CerrarCliente(oClient)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Opens the data policy form modally over this one.
    ''' </summary>
    Private Sub LinkPolitica_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkPolitica.LinkClicked
        Dim oFrm As New frmPoliticaDatos()
        oFrm.ShowDialog(Me)
    End Sub
End Class
