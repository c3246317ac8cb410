Imports ellaLia
Public Class frmCalendario
    ''' <summary>
    ''' Holds the date picked with OK. If the form closes any other way it keeps the default Date
    ''' value, so a caller reading pFecha gets that default when nothing was chosen.
    ''' </summary>
    Private m_oDateSelected As Date
    Private mApplicationDlg As Application
    Public Property pApplicationDlg() As Application
        Get
            Return mApplicationDlg
        End Get
        Set(value As Application)
            mApplicationDlg = value
        End Set
    End Property

    Public ReadOnly Property pFecha() As Date
        Get
            Return m_oDateSelected
        End Get
    End Property

    Public Sub New(oApplicationDlg As Application)
        InitializeComponent()
        mApplicationDlg = oApplicationDlg
    End Sub

    Private Sub bkCancel_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Private Sub bkOK_Click(sender As Object, e As EventArgs) Handles bkOK.Click
        ' Only the start of the calendar selection is kept, so a multi-day selection gives its
        ' first day.
        m_oDateSelected = dtpCalendario.SelectionStart
        Me.Close()
    End Sub

    Private Sub frmCalendario_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Inicializar títulos
        LtTitleBar1.Titulo = My.Resources.resTitleCalendario
        dtpCalendario.SelectionStart = Now()
    End Sub

    Private Sub LtTitleBar1_btnCerrar(sender As Object, e As System.EventArgs) Handles LtTitleBar1.btnCerrar
        Close()
    End Sub

    Private Sub frmCalendario_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' The form is sized from the calendar control plus fixed margins, measured after it is
        ' shown so the control's final size is known.
        Me.Width = dtpCalendario.Width + 52
        Me.Height = dtpCalendario.Height + 83
    End Sub

End Class
