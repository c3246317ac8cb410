Imports System.Reflection

' A borderless form with an LTTitleBar on top, as 003's forms host LanbeDor's controls, and the
' user's keys, focus changes and answers to message boxes as the tests give them.
Friend Class frmHost
    Inherits Form
    Public WithEvents LtTitleBar1 As New LanbeDor.LTTitleBar With {.Dock = DockStyle.Top, .Titulo = "SolroLia", .BackColor = Color.FromArgb(109, 170, 190)}
    Public Eventos As New List(Of String)

    Public Sub New(ParamArray Controles As Control())
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.Manual
        Bounds = New Rectangle(100, 100, 500, 300)
        Dim y As Integer = 40
        For Each c In Controles
            c.Location = New Point(10, y)
            y += c.Height + 5
            Controls.Add(c)
        Next
        Controls.Add(LtTitleBar1)
        Show()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub LtTitleBar1_btnCerrar(sender As Object, e As EventArgs) Handles LtTitleBar1.btnCerrar
        Eventos.Add("btnCerrar")
    End Sub

    Private Sub LtTitleBar1_btnMinimizar(sender As Object, e As EventArgs) Handles LtTitleBar1.btnMinimizar
        Eventos.Add("btnMinimizar")
    End Sub
End Class

Friend Module Usuario
    Public Sub Llama(c As Control, Metodo As String, e As EventArgs)
        c.GetType().GetMethod(Metodo, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    ''' <summary>Types each character as a key press: what the KeyPress handlers let through is inserted at the caret.</summary>
    Public Sub Teclea(tb As TextBox, Texto As String)
        For Each c As Char In Texto
            Dim e As New KeyPressEventArgs(c)
            Llama(tb, "OnKeyPress", e)
            If Not e.Handled AndAlso e.KeyChar <> ChrW(0) Then tb.SelectedText = e.KeyChar
        Next
    End Sub

    Public Function Caja(box As LanbeDor.LTBox) As TextBox
        Return box.Controls("PanPrincipal").Controls("LTTextbox")
    End Function

    ''' <summary>Runs Accion and answers every modal dialog it opens with Responde; returns the dialogs' captions.</summary>
    Public Function ConDialogos(Accion As Action, Responde As Action(Of Form)) As List(Of String)
        Dim Captions As New List(Of String)
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).ToList()
                                       If f.Modal AndAlso f.Visible AndAlso f.DialogResult = DialogResult.None Then
                                           Captions.Add(f.Text)
                                           Responde(f)
                                       End If
                                   Next
                               End Sub
            t.Start()
            Accion()
        End Using
        Return Captions
    End Function
End Module
