<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLangs
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLangs))
        Me.label1 = New System.Windows.Forms.Label()
        Me.bkCancel = New System.Windows.Forms.Button()
        Me.cbLanguages = New System.Windows.Forms.CheckedListBox()
        Me.bkOK = New System.Windows.Forms.Button()
        Me.LtTitleBar1 = New LanbeDor.LTTitleBar()
        Me.SuspendLayout()
        '
        'label1
        '
        resources.ApplyResources(Me.label1, "label1")
        Me.label1.Name = "label1"
        '
        'bkCancel
        '
        Me.bkCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        resources.ApplyResources(Me.bkCancel, "bkCancel")
        Me.bkCancel.ForeColor = System.Drawing.Color.White
        Me.bkCancel.Name = "bkCancel"
        Me.bkCancel.UseVisualStyleBackColor = False
        '
        'cbLanguages
        '
        Me.cbLanguages.CheckOnClick = True
        Me.cbLanguages.FormattingEnabled = True
        resources.ApplyResources(Me.cbLanguages, "cbLanguages")
        Me.cbLanguages.Name = "cbLanguages"
        Me.cbLanguages.Sorted = True
        '
        'bkOK
        '
        Me.bkOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        resources.ApplyResources(Me.bkOK, "bkOK")
        Me.bkOK.ForeColor = System.Drawing.Color.White
        Me.bkOK.Name = "bkOK"
        Me.bkOK.UseVisualStyleBackColor = False
        '
        'LtTitleBar1
        '
        Me.LtTitleBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.LtTitleBar1.BotonCerrar = True
        Me.LtTitleBar1.BotonMaximizar = False
        Me.LtTitleBar1.BotonMinimizar = False
        resources.ApplyResources(Me.LtTitleBar1, "LtTitleBar1")
        Me.LtTitleBar1.Icono = Nothing
        Me.LtTitleBar1.Name = "LtTitleBar1"
        Me.LtTitleBar1.Titulo = "Idiomas"
        '
        'frmLangs
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.bkCancel)
        Me.Controls.Add(Me.cbLanguages)
        Me.Controls.Add(Me.bkOK)
        Me.Controls.Add(Me.LtTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmLangs"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents bkCancel As System.Windows.Forms.Button
    Private WithEvents cbLanguages As System.Windows.Forms.CheckedListBox
    Private WithEvents bkOK As System.Windows.Forms.Button
    Friend WithEvents LtTitleBar1 As LanbeDor.LTTitleBar
End Class
