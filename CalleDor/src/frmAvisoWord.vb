Imports System.Windows.Forms
Imports ellaLia

Public Class frmAvisoWord

#Region " Propiedades publicas "
    '//Apuntador a para acceder al nucleo de la DLL
    Public Property pApplication() As ellaLia.Application
        Get
            pApplication = mApplication
        End Get
        Set(ByVal value As ellaLia.Application)
            mApplication = value
        End Set
    End Property
    Dim mApplication As ellaLia.Application

    ' Apuntador para acceder a la configuración del resto de componentes
    Public Property pApplicationDlg() As Application
        Get
            pApplicationDlg = mApplicationDlg
        End Get
        Set(ByVal value As Application)
            mApplicationDlg = value
        End Set
    End Property
    Dim mApplicationDlg As Application
#End Region

    Private Sub bkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' The dialog always closes; the flag is only written when the box is checked. pApplication and
    ''' pApplicationDlg must both be set beforehand.
    ''' </summary>
    Private Sub bkOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bkOK.Click

        ' aviso WORD se guarda en el archivo de credenciales
        If chkNoMostrar.Checked Then
            Dim sDatosXML As String = ""
            Dim sRuta_XML As String = ""

            ' determinar el archivo de configuración correcto
            If mApplicationDlg.pWcfServer Then
                ' asignar fichero XML para modo WCF
                sRuta_XML = "ConfigService.xml"
            Else
                ' asignar fichero XML para modo TCP
                sRuta_XML = "Config.xml"
            End If

            ' Abrir archivo XML
            Dim objStreamXML As New System.IO.StreamReader(mApplication.Config.Ruta & sRuta_XML)
            sDatosXML = objStreamXML.ReadToEnd
            ' The reader is closed here so the same file can be overwritten below.
            objStreamXML.Close()

            ' The whole file is deserialized, flagged and serialized back, so the write replaces
            ' the entire file.
            Dim pConfig As clsCredenciales = clsCredenciales.Deserializer(sDatosXML)
            pConfig.pAvisoWord = True
            Dim xmlMsg As String = pConfig.Serializer
            ' Config.Ruta is joined to the file name with no separator, so it must end in one.
            System.IO.File.WriteAllBytes(mApplication.Config.Ruta & sRuta_XML, (New System.Text.UTF8Encoding(True)).GetBytes(xmlMsg))

        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' These resource texts replace the designer's fixed title.
    ''' </summary>
    Private Sub frmAvisoWord_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' textos multi-idioma
        LtTitleBar1.Titulo = My.Resources.resTitleAviso
        chkNoMostrar.Text = My.Resources.resNoVolverAMostrar

        rbAvisoWord.Text = My.Resources.resAvisoWord
    End Sub

    Private Sub LtTitleBar1_btnCerrar(ByVal sender As Object, ByVal e As System.EventArgs) Handles LtTitleBar1.btnCerrar
        Me.Close()
    End Sub
End Class
