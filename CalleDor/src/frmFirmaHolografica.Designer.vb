<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFirmaHolografica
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFirmaHolografica))
        Me.bkCancel = New System.Windows.Forms.Button
        Me.bkOK = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.LtTitleBar1 = New LanbeDor.LTTitleBar
        Me.btoResetFirma = New System.Windows.Forms.Button
        Me.oPanelColor = New System.Windows.Forms.Panel
        Me.btoColorTransparent = New System.Windows.Forms.Button
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bkCancel
        '
        resources.ApplyResources(Me.bkCancel, "bkCancel")
        Me.bkCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.bkCancel.ForeColor = System.Drawing.Color.White
        Me.bkCancel.Name = "bkCancel"
        Me.bkCancel.UseVisualStyleBackColor = False
        '
        'bkOK
        '
        resources.ApplyResources(Me.bkOK, "bkOK")
        Me.bkOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.bkOK.ForeColor = System.Drawing.Color.White
        Me.bkOK.Name = "bkOK"
        Me.bkOK.UseVisualStyleBackColor = False
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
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
        Me.LtTitleBar1.Titulo = "Firma Holográfica"
        '
        'btoResetFirma
        '
        resources.ApplyResources(Me.btoResetFirma, "btoResetFirma")
        Me.btoResetFirma.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoResetFirma.ForeColor = System.Drawing.Color.White
        Me.btoResetFirma.Name = "btoResetFirma"
        Me.btoResetFirma.UseVisualStyleBackColor = False
        '
        'oPanelColor
        '
        resources.ApplyResources(Me.oPanelColor, "oPanelColor")
        Me.oPanelColor.BackColor = System.Drawing.Color.White
        Me.oPanelColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.oPanelColor.Name = "oPanelColor"
        '
        'btoColorTransparent
        '
        resources.ApplyResources(Me.btoColorTransparent, "btoColorTransparent")
        Me.btoColorTransparent.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoColorTransparent.ForeColor = System.Drawing.Color.White
        Me.btoColorTransparent.Name = "btoColorTransparent"
        Me.btoColorTransparent.UseVisualStyleBackColor = False
        '
        'frmFirmaHolografica
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.oPanelColor)
        Me.Controls.Add(Me.btoColorTransparent)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.bkCancel)
        Me.Controls.Add(Me.btoResetFirma)
        Me.Controls.Add(Me.bkOK)
        Me.Controls.Add(Me.LtTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmFirmaHolografica"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents bkCancel As System.Windows.Forms.Button
    Private WithEvents bkOK As System.Windows.Forms.Button
    Friend WithEvents LtTitleBar1 As LanbeDor.LTTitleBar
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Private WithEvents btoResetFirma As System.Windows.Forms.Button
    Friend WithEvents oPanelColor As System.Windows.Forms.Panel
    Private WithEvents btoColorTransparent As System.Windows.Forms.Button
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog

End Class
