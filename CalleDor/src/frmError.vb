' Shows an error message in a dialog and lets the user send it to support together with their own
' observations. The constructor stores the application object and the message, and the Load
' handler copies the message into the read-only error box. Sending builds one mail body from both
' texts, attaches the credentials and the log file path, confirms with a message box and closes
' the form. Cancel and the title-bar close button just close the form without sending.
Imports System.Windows.Forms
Imports ellaLia.clsError
Imports ellaLia.Application
Imports ellaLia.clsUtils
Public Class frmError

#Region "Declaraciones"
    Dim mApplicationDlg As Application
    Dim m_cMensaje As String = ""
#End Region

#Region "Propiedades"
    Public Property pApplicationDlg() As Application
        Get
            pApplicationDlg = mApplicationDlg
        End Get
        Set(ByVal Value As Application)
            mApplicationDlg = Value
        End Set
    End Property
    Public Property pMensajeError() As String
        Get
            pMensajeError = m_cMensaje
        End Get
        Set(ByVal Value As String)
            m_cMensaje = Value
        End Set
    End Property
#End Region

#Region "INICIO-DLG CONTROL DE ERRORES"
    ''' <summary>
    ''' Both values must be set here because Load reads pMensajeError and the send handler reads the
    ''' credentials and path from pApplicationDlg.
    ''' </summary>
    Sub New(ByVal mApplication As Application, ByVal cMensajeError As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        pApplicationDlg = mApplication
        pMensajeError = cMensajeError
    End Sub
    Private Sub bkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoCancelar.Click
        Me.Close()
    End Sub

    Private Sub bkEnviarinforme_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bkOK.Click
        ' The body is the error text, a blank line, then the localized observations label and
        ' whatever the user typed. The client id is converted to text, login and name are joined
        ' with a comma, and pRuta is joined directly with logs.txt with no separator added.
        Call ellaLia.clsUtils.EnvioMailSoporte(Me.pMensajeError & vbNewLine & vbNewLine & My.Resources.resErrorObservaciones & ": " & Me.txtObservaciones.Text, CStr(pApplicationDlg.pCredenciales.pIdCliente), pApplicationDlg.pCredenciales.pLogin & ", " & pApplicationDlg.pCredenciales.pNombre, pApplicationDlg.pRuta & "logs.txt")
        ' The confirmation appears once the send call has returned, and the form closes only after
        ' the user dismisses it.
        MsgBox(My.Resources.resErrorMsgBox1, MsgBoxStyle.Information, My.Resources.resTitleControlErrores)
        Me.Close()
    End Sub

    Private Sub LtTitleBar1_btnCerrar(ByVal sender As Object, ByVal e As System.EventArgs) Handles LtTitleBar1.btnCerrar
        Me.Close()
    End Sub

    Private Sub frmError_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.LtTitleBar1.Titulo = My.Resources.resTitleControlErrores
        Me.txtError.Text = Me.pMensajeError
    End Sub

#End Region

End Class
