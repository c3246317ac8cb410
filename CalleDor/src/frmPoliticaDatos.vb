' Shows the data policy dialog, setting its title from resources on load. The OK button and the
' title bar's close event both simply close it. pApplication is only stored here.
Imports LanbeDor

Public Class frmPoliticaDatos

    Private mApplication As ellaLia.Application

    Public Property pApplication() As ellaLia.Application
        Get
            pApplication = mApplication
        End Get
        Set(ByVal value As ellaLia.Application)
            mApplication = value
        End Set
    End Property

    Private Sub bkCancel_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

    Private Sub bkOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bkOK.Click
        Me.Close()
    End Sub

    Private Sub frmPoliticaDatos_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The title bar text comes from the resource string, so it follows the resource culture.
        LtTitleBar1.Titulo = My.Resources.resTitlePoliticaDatos
    End Sub

    Private Sub LtTitleBar1_btnCerrar(ByVal sender As Object, ByVal e As EventArgs) Handles LtTitleBar1.btnCerrar
        Me.Close()
    End Sub
End Class
