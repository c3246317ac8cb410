<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LTBox
    Inherits System.Windows.Forms.UserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LTBox))
        Me.PanPrincipal = New System.Windows.Forms.Panel()
        Me.LTTextbox = New LanbeDor.LTTextbox()
        Me.LTButton = New System.Windows.Forms.Button()
        Me.LTLabel = New System.Windows.Forms.Label()
        Me.PanPrincipal.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanPrincipal
        '
        Me.PanPrincipal.BackColor = System.Drawing.Color.Transparent
        Me.PanPrincipal.Controls.Add(Me.LTTextbox)
        Me.PanPrincipal.Controls.Add(Me.LTButton)
        Me.PanPrincipal.Controls.Add(Me.LTLabel)
        resources.ApplyResources(Me.PanPrincipal, "PanPrincipal")
        Me.PanPrincipal.Name = "PanPrincipal"
        '
        'LTTextbox
        '
        resources.ApplyResources(Me.LTTextbox, "LTTextbox")
        Me.LTTextbox.BorderColor = System.Drawing.Color.Black
        Me.LTTextbox.Name = "LTTextbox"
        '
        'LTButton
        '
        Me.LTButton.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.LTButton, "LTButton")
        Me.LTButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LTButton.FlatAppearance.BorderSize = 0
        Me.LTButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.LTButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.LTButton.Name = "LTButton"
        Me.LTButton.UseVisualStyleBackColor = False
        '
        'LTLabel
        '
        resources.ApplyResources(Me.LTLabel, "LTLabel")
        Me.LTLabel.Name = "LTLabel"
        '
        'LTBox
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.PanPrincipal)
        Me.MinimumSize = New System.Drawing.Size(0, 20)
        Me.Name = "LTBox"
        Me.PanPrincipal.ResumeLayout(False)
        Me.PanPrincipal.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanPrincipal As System.Windows.Forms.Panel
    Friend WithEvents LTTextbox As LanbeDor.LTTextbox
    Private WithEvents LTButton As System.Windows.Forms.Button
    Friend WithEvents LTLabel As System.Windows.Forms.Label

End Class
