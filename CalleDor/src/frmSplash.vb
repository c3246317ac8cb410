Imports System.IO

Public Class frmSplash
    Public mApplicationDlg As Application = Nothing
    Public mApplication As ellaLia.Application = Nothing
    ''' <summary>
    ''' Only the close button sets this; every other path that closes the form leaves it False.
    ''' </summary>
    Public mClose As Boolean = False

    Sub New(ByVal oApplication As Application)
        ' Llamada necesaria para el Diseñador.
        InitializeComponent()
        mApplicationDlg = oApplication
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
    End Sub

    Private Sub btoClose_Click(sender As Object, e As EventArgs) Handles btoClose.Click
        mClose = True
        Me.Close()
    End Sub

    Private Sub btoAceptar_Click(sender As Object, e As EventArgs) Handles btoAceptar.Click

        If txtUsuario.Text <> "" And txtContraseña.Text <> "" Then
            Try

                'comprobamos el acceso
                Dim ServiceUrls As String = mApplicationDlg.pServiceRutaClientes
                Dim oBinding As New System.ServiceModel.BasicHttpBinding()
                oBinding.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport
                Dim WSValidClient As WSLTAdminCliente.IClientes = New WSLTAdminCliente.ClientesClient(oBinding, New System.ServiceModel.EndpointAddress(ServiceUrls))

                Dim cCredencial As String = ""
                Dim ds As DataSet = Nothing

                ' Any text containing "@" is validated as an email; everything else is normalised
                ' by FormateaUsuario and validated as a client id.
                If txtUsuario.Text.Contains("@") Then
                    cCredencial = txtUsuario.Text
                    ds = WSValidClient.ComprobarUsuario(cCredencial, txtContraseña.Text, WSLTAdminCliente.ClienteseTypeValidation.Email)
                Else
                    cCredencial = FormateaUsuario(txtUsuario.Text)
                    ds = WSValidClient.ComprobarUsuario(cCredencial, txtContraseña.Text, WSLTAdminCliente.ClienteseTypeValidation.IdCliente)
                End If

                ' A null DataSet means the credentials were not accepted. The code below reads
                ' ID_CLIENTE from the first row of the first table, so a non-null answer has to
                ' carry at least one row.
                If Not ds Is Nothing Then

                    ''comprobamos que el cliente posea accesp al producto
                    Dim vServiceUrlp As String = mApplicationDlg.pServiceRutaProductos
                    Dim oBindingP As New System.ServiceModel.BasicHttpBinding()
                    oBindingP.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport
                    Dim WSAdmProducto As WSLTAdminProductos.IProductos = New WSLTAdminProductos.ProductosClient(oBindingP, New System.ServiceModel.EndpointAddress(vServiceUrlp))

                    Dim cKey As String = New TorlaRia.clsLic2("LICENSE_KEY_PLACEHOLDER").GeneraKEY("SolroLia", 1, TorlaRia.clsLic2.EnumDummy.SysaTro_PDF_SOLROLIA)
                    Dim cValid As String = WSAdmProducto.ComprobarAccesoProducto(ds.Tables(0).Rows(0)("ID_CLIENTE"), 15, cKey)
                    ellaLia.clsUtils.Logs(cValid, mApplicationDlg.pRuta)
                    ' An empty answer is the only success value. A reply containing the exact
                    ' Spanish text tested below triggers an attempt to add the product, and any
                    ' other text is shown as a warning.
                    If cValid = "" Then

                        'se carga le cliente , y se facilitan sus datos
                        Dim oCliente As New ellaLia.clsCredenciales(ds)
                        Dim xml = oCliente.Serializer
                        Dim cNamefile As String = ""
                        ' The file name is chosen the same way as in the load handler, which reads
                        ' this file back on the next start.
                        If mApplicationDlg.pWcfServer Then
                            cNamefile = "ConfigService.xml"
                        Else
                            cNamefile = "Config.xml"
                        End If

                        ' mApplication is created in frmSplash_Load, so this path depends on the
                        ' load handler having built it.
                        File.WriteAllBytes(mApplication.Config.Ruta & cNamefile, New System.Text.UTF8Encoding(True).GetBytes(xml))

                        mApplicationDlg.pCredenciales = oCliente

                        ' A culture name that cannot be applied falls back to
                        ' ConfigLangInstall.txt and then to "es-ES".
                        Try
                            My.Application.ChangeUICulture(oCliente.pIdioma)
                        Catch ex As Exception
                            Try
                                'miramos si es muy nuevo , y hay instalado un idioma determinado
                                If File.Exists(mApplicationDlg.mApplication.Config.Ruta & "ConfigLangInstall.txt") Then
                                    Dim cRuta As String = mApplicationDlg.mApplication.Config.Ruta & "ConfigLangInstall.txt"
                                    Dim sr As StreamReader = New StreamReader(cRuta)
                                    Dim cLang As String = sr.ReadToEnd()
                                    sr.Close()
                                    My.Application.ChangeUICulture(cLang)
                                Else
                                    My.Application.ChangeUICulture("es-ES")
                                End If
                            Catch ex2 As Exception
                                'lo mostramos por defecto en español
                                My.Application.ChangeUICulture("es-ES")

                            End Try

                        End Try

                        Me.Close()

                    ElseIf cValid.Contains("No se encontro el producto asociado") Then

                        'comprobamos si hay licencias disponibles para dar de alta
                        If WSAdmProducto.InsertarSolroLia(ds.Tables(0).Rows(0)("ID_CLIENTE")) Then

                            ' After InsertarSolroLia succeeds, the access check is repeated with the
                            ' same key, and only an empty answer saves the credentials. Unlike the
                            ' first branch, this path does not change the UI culture.
                            If WSAdmProducto.ComprobarAccesoProducto(ds.Tables(0).Rows(0)("ID_CLIENTE"), 15, cKey) = "" Then

                                Dim oCliente As New ellaLia.clsCredenciales(ds)
                                Dim xml = oCliente.Serializer
                                Dim cNamefile As String = ""
                                If mApplicationDlg.pWcfServer Then
                                    cNamefile = "ConfigService.xml"
                                Else
                                    cNamefile = "Config.xml"
                                End If

                                File.WriteAllBytes(mApplication.Config.Ruta & cNamefile, New System.Text.UTF8Encoding(True).GetBytes(xml))

                                mApplicationDlg.pCredenciales = oCliente


                                Me.Close()

                            Else
                                MsgBox(My.Resources.resSplashMsgBox2, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Resources.resTitleError)
                                ' The message was already shown, so the ExcepcionAvisoLencia catch
                                ' only logs and the form stays open for another attempt.
                                Throw New ExcepcionAvisoLencia(My.Resources.resTitleError & ": " & My.Resources.resSplashMsgBox2)

                            End If


                        Else
                            MsgBox(My.Resources.resSplashMsgBox3, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Resources.resTitleError)
                            Throw New ExcepcionAvisoLencia(My.Resources.resTitleError & ": " & My.Resources.resSplashMsgBox3)

                        End If

                    Else
                        MsgBox(cValid, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Resources.resTitleAviso)
                        Throw New ExcepcionAvisoLencia(cValid)

                    End If

                Else
                    ' Yes opens registration modally with this form as parent, with the login
                    ' panel showing behind it.
                    Dim resp = MsgBox(My.Resources.resSplashMsgBox4, MsgBoxStyle.Question Or MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, My.Resources.resTitleAviso)
                    If resp = MsgBoxResult.Yes Then
                        oPanelInicio.Visible = False
                        oPanelLogin.Visible = True
                        Dim Registro As New frmDatosCliente()
                        Registro.pCredenciales = Nothing : Registro.pParent = Me : Registro.ShowDialog(Me)
                    End If


                End If

            Catch ex As ExcepcionAvisoLencia
                'no hay licencia se ha producido un aviso
                ellaLia.clsUtils.Logs("Excepcion Licencia", mApplicationDlg.pRuta)

            Catch ex As Exception
                ellaLia.clsUtils.Logs(ex.Message, mApplicationDlg.pRuta)
                ellaLia.clsUtils.Logs(ex.StackTrace.ToString, mApplicationDlg.pRuta)
                ' Errors whose message mentions SOAP get the generic resource message instead of
                ' the raw text.
                If ex.Message.Contains("SOAP") = True Then
                    ellaLia.clsUtils.Logs(ex.Message, mApplicationDlg.pRuta)
                    MsgBox(My.Resources.resSplashMsgBox5, MsgBoxStyle.Critical, My.Resources.resTitleError)
                Else
                    ellaLia.clsUtils.Logs(ex.StackTrace.ToString, mApplicationDlg.pRuta)
                    MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.resTitleError)
                End If


            End Try

        Else
            MsgBox(My.Resources.resSplashMsgBox6, MsgBoxStyle.Critical, My.Resources.resTitleError)
        End If

    End Sub

    Private Function FormateaUsuario(username As String)

        Dim usuario As String = username

        If IsNumeric(usuario) Then
            ' Numeric ids are padded to six digits after "LT", e.g. "123" becomes "LT000123". More
            ' than six digits makes the StrDup count negative, which raises an exception that
            ' lands in the caller's generic catch.
            usuario = "LT" & StrDup(6 - Len(usuario), "0") & usuario
            Return usuario

        ElseIf Microsoft.VisualBasic.Left(UCase(usuario), 2) = "LT" And Len(usuario) < 8 Then

            Dim cNumCliente As String = Mid(usuario, 3)
            usuario = "LT" & StrDup(6 - Len(cNumCliente), "0") & cNumCliente
            Return usuario

        ElseIf Microsoft.VisualBasic.Left(usuario, 2) = "lt" Or Microsoft.VisualBasic.Left(usuario, 2) = "Lt" Or Microsoft.VisualBasic.Left(usuario, 2) = "lT" Then

            usuario = "LT" & Mid(usuario, 3)
            Return usuario

        Else
            Return usuario
        End If


    End Function

    Private Sub frmSplash_Load(sender As Object, e As EventArgs) Handles Me.Load

        'existe el registro?
        Dim cRuta As String = mApplicationDlg.pRuta
        Dim bOnline As Boolean = True

        Try
            ' Every failure in this handler, including licence refusals and
            ' ExceptionConexionRequerida, ends in the catch at the bottom, which shows the message
            ' without closing the form.
            mApplication = New ellaLia.Application(cRuta, mApplicationDlg.pWcfServer)

            'no hay registro
            If Not mApplication.Config.ExistRegistro Then

                Me.Show()
                Me.txtUsuario.Focus()


            Else

                'comrpobamos el codigo de acceso 
                'si ha cambiado algo en el registro el archivo ha sido modificado

                Dim cNamefile As String = ""
                If mApplicationDlg.pWcfServer Then
                    cNamefile = "ConfigService.xml"
                Else
                    cNamefile = "Config.xml"
                End If

                Dim dLastModify As Date
                Try
                    dLastModify = New System.IO.FileInfo(mApplication.Config.Ruta & cNamefile).LastWriteTimeUtc
                Catch ex As Exception
                    ' If the timestamp cannot be read, the file is treated as just written, which
                    ' keeps the check skipped while the code is above 1.
                    dLastModify = Now
                End Try


                Dim xml As String = ""
                Dim sr As StreamReader = New StreamReader(mApplication.Config.Ruta & cNamefile)
                xml = sr.ReadToEnd()
                sr.Close()

                Dim oCredencial As ellaLia.clsCredenciales = ellaLia.clsCredenciales.Deserializer(xml)

                'validamos el cliente , se puede copiar por asi decirlo , entonces se comprueba cada 24 horas para ver si esta vigente su licencia,
                'tb asi nos aseguramos de que no borren la licencia , la anulen o ......
                Dim cTextoResponse As String = ""
                ' In WCF server mode no online check runs. bOnline stays True and cTextoResponse
                ' stays empty, so the code is reset from 20 on every start.
                If Not mApplicationDlg.pWcfServer Then
                    Dim vServiceUrlp As String = mApplicationDlg.pServiceRutaProductos
                    Dim oBindingP As New System.ServiceModel.BasicHttpBinding()
                    oBindingP.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport
                    Dim WSAdmProducto As WSLTAdminProductos.IProductos = New WSLTAdminProductos.ProductosClient(oBindingP, New System.ServiceModel.EndpointAddress(vServiceUrlp))

                    Try

                        Dim iCode As Integer = oCredencial.GetCode

                        'la comproabcion del servidor esta activa , en caso contrario los permisos quedan bloqueados y no accesibles
                        If DateDiff(DateInterval.Hour, dLastModify, Now) < 24 AndAlso iCode > 1 Then Throw New Exception

                        Dim cKey As String = New TorlaRia.clsLic2("LICENSE_KEY_PLACEHOLDER").GeneraKEY("SolroLia", 1, TorlaRia.clsLic2.EnumDummy.SysaTro_PDF_SOLROLIA)
                        cTextoResponse = WSAdmProducto.ComprobarAccesoProducto(oCredencial.pIdCliente, 15, cKey)
                        bOnline = True

                        If cTextoResponse.ToLower.Contains("licencia") Then Throw New ExcepcionAvisoLencia(cTextoResponse)

                    Catch ex As ExcepcionAvisoLencia
                        ' Rethrown so the generic catch below does not turn a licence refusal into
                        ' offline mode. The outer handler shows its text and the form is not
                        ' closed.
                        Throw

                    Catch ex As Exception
                        bOnline = False
                    End Try
                End If

                'miramos si esta almacenado un idioma en la configuracion , porque es nuevo y no esta en nadie el idioma
                If oCredencial.pIdioma = Nothing Then

                    Try
                        'miramos si es muy nuevo , y hay instalado un idioma determinado
                        If File.Exists(mApplicationDlg.mApplication.Config.Ruta & "ConfigLangInstall.txt") Then
                            Dim cRutaL As String = mApplicationDlg.mApplication.Config.Ruta & "ConfigLangInstall.txt"
                            Dim sr2 As StreamReader = New StreamReader(cRutaL)
                            Dim cLang As String = sr2.ReadToEnd()
                            sr2.Close()
                            oCredencial.pIdioma = cLang

                        Else
                            oCredencial.pIdioma = "es-ES"

                        End If
                    Catch ex2 As Exception
                        'lo mostramos por defecto en español
                        oCredencial.pIdioma = "es-ES"

                    End Try
                End If

                If Not bOnline Then

                    'hacemos que el dia de expiracion sea ayer a la misma hora
                    Dim iCode As Integer = oCredencial.GetCode
                    ' Each offline start rebuilds the code from one less than its current value.
                    ' For example, a code of 3 is stored as 2, and once GetCode is 0 or less the
                    ' start is refused with ExceptionConexionRequerida.
                    oCredencial.pCode = oCredencial.GeneraCode(iCode - 1)

                    'vacio significa algun argumento vacio que indica que puede anclarse a la compilacion
                    'los ejecutables con el codigo 20 no se conectan

                    If oCredencial.pIdioma = "" Then oCredencial.pIdioma = "es-ES"

                    Dim xml2 = oCredencial.Serializer
                    File.WriteAllBytes(mApplication.Config.Ruta & cNamefile, New System.Text.UTF8Encoding(True).GetBytes(xml2))
                Else
                    ' An empty server answer means access is granted and resets the code from 20.
                    ' Any other answer that got past the "licencia" test rebuilds it from 0.
                    If cTextoResponse = "" Then
                        oCredencial.pCode = oCredencial.GeneraCode(20)
                    Else
                        oCredencial.pCode = oCredencial.GeneraCode(0)

                    End If

                    Dim xml2 = oCredencial.Serializer
                    File.WriteAllBytes(mApplication.Config.Ruta & cNamefile, New System.Text.UTF8Encoding(True).GetBytes(xml2))

                End If

                'si es 0 entonces ya no puede comprobar la llave eso significa que ya ha pasdo varios dias y requiere comprobacion con el servidor
                If oCredencial.GetCode <= 0 Then Throw New ExceptionConexionRequerida

                'hay acceso y se mantiene el acceso por que esta al dia
                mApplicationDlg.pCredenciales = oCredencial
                ' pIdioma was filled in above if missing, so ConfigLangInstall.txt only decides
                ' the language when the stored credentials carry none.
                My.Application.ChangeUICulture(oCredencial.pIdioma)
                ' Closing from Load ends the dialog before any input is taken.
                Me.Close()

            End If

        Catch ex As Exception
            ellaLia.clsUtils.Logs(ex.Message, mApplicationDlg.pRuta)
            MsgBox(ex.Message.ToString, MsgBoxStyle.Exclamation, My.Resources.resTitleSeProdujoError)
        End Try


    End Sub

    Private Sub lnkInicioSession_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkInicioSession.LinkClicked
        oPanelInicio.Visible = False
        oPanelRecordar.Visible = False
        oPanelLogin.Visible = True
    End Sub

    Private Sub lblRegistro_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblRegistro.LinkClicked
        oPanelInicio.Visible = False
        oPanelRecordar.Visible = False
        oPanelLogin.Visible = True

        Dim Registro As New frmDatosCliente()
        Registro.pCredenciales = Nothing : Registro.pParent = Me : Registro.ShowDialog(Me)
    End Sub

    Private Sub LinkRecordar_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkRecordar.LinkClicked, lnkRecordar.LinkClicked
        oPanelInicio.Visible = False
        oPanelLogin.Visible = False
        oPanelRecordar.Visible = True
    End Sub


    Private Sub btoRecordar_Click(sender As Object, e As EventArgs) Handles btoRecordar.Click
        Try
            Dim ServiceUrls As String = mApplicationDlg.pServiceRutaClientes
            Dim oBinding As New System.ServiceModel.BasicHttpBinding()
            oBinding.Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport
            Dim WSValidClient As WSLTAdminCliente.IClientes = New WSLTAdminCliente.ClientesClient(oBinding, New System.ServiceModel.EndpointAddress(ServiceUrls))

            Dim Response = WSValidClient.RecordarPassword(txtEmailRecordar.Text, mApplicationDlg.pLangSelected.ToString)

            ' The answer is classified by looking for the localised error or warning title
            ' followed by a colon. Anything else counts as success and copies the email into the
            ' user box.
            If Response.Contains(My.Resources.resTitleError & ":") Then
                MsgBox(Response, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Resources.resTitleError)

            ElseIf Response.Contains(My.Resources.resTitleAviso & ":") Then
                MsgBox(Response, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Resources.resTitleAviso)

            Else
                MsgBox(Response, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Resources.resTitleInformacion)
                txtUsuario.Text = txtEmailRecordar.Text
                oPanelInicio.Visible = False
                oPanelRecordar.Visible = False
                oPanelLogin.Visible = True
            End If


        Catch ex As Exception
            ellaLia.clsUtils.Logs(ex.Message, mApplicationDlg.pRuta)
            MsgBox(My.Resources.resSplashMsgBox1, MsgBoxStyle.Critical, My.Resources.resTitleError)

        End Try

    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        oPanelInicio.Visible = True
        oPanelRecordar.Visible = False
        oPanelLogin.Visible = False
    End Sub

    Private Sub pbSpain_Click(sender As Object, e As EventArgs) Handles pbSpain.Click
        CambiaIdioma("es-ES")
    End Sub

    Private Sub pbEnglish_Click(sender As Object, e As EventArgs) Handles pbEnglish.Click
        CambiaIdioma("en-GB")
    End Sub

    Private Sub pbAleman_Click(sender As Object, e As EventArgs) Handles pbAleman.Click
        CambiaIdioma("de-DE")
    End Sub

    Private Sub pbFrance_Click(sender As Object, e As EventArgs) Handles pbFrance.Click
        CambiaIdioma("fr-FR")
    End Sub

    Private Sub pbCatalan_Click(sender As Object, e As EventArgs) Handles pbCatalan.Click
        CambiaIdioma("ca-ES")
    End Sub

    Private Sub pbPortugal_Click(sender As Object, e As EventArgs) Handles pbPortugal.Click
        CambiaIdioma("pt")
    End Sub

    Private Sub pbItaly_Click(sender As Object, e As EventArgs) Handles pbItaly.Click
        CambiaIdioma("it")
    End Sub

    ''' <summary>
    ''' The choice is only written to ConfigLangInstall.txt. At load it is read only when the stored
    ''' credentials have no language, and at login only after the stored culture fails. Nothing
    ''' changes in this session unless the user accepts the restart.
    ''' </summary>
    Private Sub CambiaIdioma(ByVal cIdioma As String)

        'cambiamos el idioma y en el proximo acceso leera el idioma 
        System.IO.File.WriteAllText(mApplication.Config.Ruta & "ConfigLangInstall.txt", cIdioma)

        Dim rc = MsgBox(My.Resources.resMainMsgBox7, MsgBoxStyle.Question + MsgBoxStyle.YesNo)
        If rc = MsgBoxResult.Yes Then
            System.Windows.Forms.Application.Restart()
        End If

    End Sub

    ''' <summary>
    ''' Signals a licence problem whose message is shown separately; btoAceptar only logs it, while
    ''' the load handler shows its text.
    ''' </summary>
    Public Class ExcepcionAvisoLencia
        Inherits Exception

        '/ <summary>
        '/ Constructor por defecto de la excepción
        '/ </summary>
        Public Sub New()
            MyBase.New("")
        End Sub

        '/ <summary>
        '/ Constructor con un mensaje de error
        '/ </summary>
        '/ <param name = "mensaje"> Mensaje de error </ param>
        Public Sub New(ByVal mensaje As [String])
            MyBase.New(mensaje)
        End Sub

        '/ <summary>
        '/ Constructor con un mensaje de error y una excepción interna
        '/ </summary>
        '/ <param name = "mensaje"> Mensaje de error </ param>
        '/ <param name = "inner"> Excepción interior </ param>
        Public Sub New(ByVal mensaje As [String], ByVal inner As Exception)
            MyBase.New(mensaje, inner)
        End Sub

        '/ <summary>
        '/ Constructor con información de serialización
        '/ </summary>
        '/ <param name = "info"> Información de serializacón </ param>
        '/ <param name = "context"> Contexto de streaming </ param>
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Thrown by the load handler when the stored code is 0 or less. The default message is fixed
    ''' Spanish text, not a resource.
    ''' </summary>
    Public Class ExceptionConexionRequerida
        Inherits Exception

        '/ <summary>
        '/ Constructor por defecto de la excepción
        '/ </summary>
        Public Sub New()
            MyBase.New("Este programa requiere de una conexión con internet para su uso.")
        End Sub

        '/ <summary>
        '/ Constructor con un mensaje de error
        '/ </summary>
        '/ <param name = "mensaje"> Mensaje de error </ param>
        Public Sub New(ByVal mensaje As [String])
            MyBase.New(mensaje)
        End Sub

        '/ <summary>
        '/ Constructor con un mensaje de error y una excepción interna
        '/ </summary>
        '/ <param name = "mensaje"> Mensaje de error </ param>
        '/ <param name = "inner"> Excepción interior </ param>
        Public Sub New(ByVal mensaje As [String], ByVal inner As Exception)
            MyBase.New(mensaje, inner)
        End Sub

        '/ <summary>
        '/ Constructor con información de serialización
        '/ </summary>
        '/ <param name = "info"> Información de serializacón </ param>
        '/ <param name = "context"> Contexto de streaming </ param>
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class


End Class
