''' <summary>
''' About dialog: on load it sets the title bar caption and fills the rbAcercade text box with the
''' program version, then the client id and client name read from the credentials of the
''' pApplicationDlg object, then a fixed resource text. The OK button and the title bar's close
''' button both just close it.
''' </summary>
Public Class frmAcercade
    '
    Private mApplication As ellaLia.Application
    Private mApplicationDlg As Application

    Public Property pApplication() As ellaLia.Application
        Get
            pApplication = mApplication
        End Get
        Set(ByVal value As ellaLia.Application)
            mApplication = value
        End Set
    End Property

    Public Property pApplicationDlg() As Application
        Get
            pApplicationDlg = mApplicationDlg
        End Get
        Set(ByVal value As Application)
            mApplicationDlg = value
        End Set
    End Property

    Private Sub bkCancel_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

    Private Sub bkOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bkOK.Click

        Me.Close()
    End Sub

    Private Sub frmAcercade_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim oversion As String

        LtTitleBar1.Titulo = My.Resources.resTitleAcercaDe

        ' If returns the entry assembly when there is one and otherwise the executing assembly;
        ' Version.ToString gives all four parts, such as 1.2.0.0.
        oversion = If(System.Reflection.Assembly.GetEntryAssembly, System.Reflection.Assembly.GetExecutingAssembly).GetName.Version.ToString

        Dim oIdCliente As String
        Dim oCliente As String

        ' pApplicationDlg and its pCredenciales must be set before the form loads, or this line
        ' throws.
        oIdCliente = mApplicationDlg.pCredenciales.pIdCliente
        ' Shown as surname first, then a comma and a space, then the first name.
        oCliente = mApplicationDlg.pCredenciales.pApellidos & ", " & mApplicationDlg.pCredenciales.pNombre

        ' Lines are appended in a fixed order: version, client id, client name, a blank line, then
        ' the about text. This first assignment replaces any text the box already held.
        rbAcercade.Text = My.Resources.resSolroLiaVersion & ": " & oversion.ToString
        rbAcercade.Text += vbNewLine
        rbAcercade.Text += My.Resources.resIdCliente & ": " & oIdCliente.ToString
        Me.rbAcercade.Text += vbNewLine
        rbAcercade.Text += My.Resources.resCliente & ": " & oCliente.ToString
        Me.rbAcercade.Text += vbNewLine & vbNewLine

        Me.rbAcercade.Text += My.Resources.resAcercaDeTexto

    End Sub

    Private Sub LtTitleBar1_btnCerrar(ByVal sender As Object, ByVal e As EventArgs) Handles LtTitleBar1.btnCerrar
        Me.Close()
    End Sub
End Class
