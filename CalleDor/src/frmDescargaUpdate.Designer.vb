<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDescargaUpdate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDescargaUpdate))
        Me.btoCancelar = New System.Windows.Forms.Button()
        Me.LtTitleBar1 = New LanbeDor.LTTitleBar()
        Me.pbPorcentaje = New LanbeDor.LTProgressBar()
        Me.lblInfoDescarga = New System.Windows.Forms.Label()
        Me.lblPorcentaje = New System.Windows.Forms.Label()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btoCancelar
        '
        resources.ApplyResources(Me.btoCancelar, "btoCancelar")
        Me.btoCancelar.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoCancelar.ForeColor = System.Drawing.Color.White
        Me.btoCancelar.Name = "btoCancelar"
        Me.btoCancelar.UseVisualStyleBackColor = False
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
        Me.LtTitleBar1.Titulo = "Descarga de actualización"
        '
        'pbPorcentaje
        '
        Me.pbPorcentaje.BackColor = System.Drawing.Color.LightGray
        Me.pbPorcentaje.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbPorcentaje.ColorFondo = System.Drawing.Color.LightGray
        resources.ApplyResources(Me.pbPorcentaje, "pbPorcentaje")
        Me.pbPorcentaje.Name = "pbPorcentaje"
        Me.pbPorcentaje.Progreso = 0R
        '
        'lblInfoDescarga
        '
        resources.ApplyResources(Me.lblInfoDescarga, "lblInfoDescarga")
        Me.lblInfoDescarga.Name = "lblInfoDescarga"
        '
        'lblPorcentaje
        '
        Me.lblPorcentaje.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblPorcentaje, "lblPorcentaje")
        Me.lblPorcentaje.Name = "lblPorcentaje"
        '
        'lblTotal
        '
        resources.ApplyResources(Me.lblTotal, "lblTotal")
        Me.lblTotal.Name = "lblTotal"
        '
        'frmDescargaUpdate
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.lblTotal)
        Me.Controls.Add(Me.lblPorcentaje)
        Me.Controls.Add(Me.lblInfoDescarga)
        Me.Controls.Add(Me.pbPorcentaje)
        Me.Controls.Add(Me.btoCancelar)
        Me.Controls.Add(Me.LtTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmDescargaUpdate"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LtTitleBar1 As LanbeDor.LTTitleBar
    Private WithEvents btoCancelar As System.Windows.Forms.Button
    Friend WithEvents pbPorcentaje As LanbeDor.LTProgressBar
    Friend WithEvents lblInfoDescarga As System.Windows.Forms.Label
    Friend WithEvents lblPorcentaje As System.Windows.Forms.Label
    Friend WithEvents lblTotal As System.Windows.Forms.Label
End Class
