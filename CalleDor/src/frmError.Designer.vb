Imports System.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmError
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmError))
        Me.bkOK = New System.Windows.Forms.Button
        Me.LtTitleBar1 = New LanbeDor.LTTitleBar
        Me.btoCancelar = New System.Windows.Forms.Button
        Me.lblMsgError = New System.Windows.Forms.Label
        Me.txtObservaciones = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblErrorActual = New System.Windows.Forms.Label
        Me.txtError = New System.Windows.Forms.TextBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bkOK
        '
        resources.ApplyResources(Me.bkOK, "bkOK")
        Me.bkOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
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
        Me.LtTitleBar1.Titulo = "Control de errores"
        '
        'btoCancelar
        '
        resources.ApplyResources(Me.btoCancelar, "btoCancelar")
        Me.btoCancelar.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoCancelar.ForeColor = System.Drawing.Color.White
        Me.btoCancelar.Name = "btoCancelar"
        Me.btoCancelar.UseVisualStyleBackColor = False
        '
        'lblMsgError
        '
        resources.ApplyResources(Me.lblMsgError, "lblMsgError")
        Me.lblMsgError.Name = "lblMsgError"
        '
        'txtObservaciones
        '
        resources.ApplyResources(Me.txtObservaciones, "txtObservaciones")
        Me.txtObservaciones.Name = "txtObservaciones"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'lblErrorActual
        '
        resources.ApplyResources(Me.lblErrorActual, "lblErrorActual")
        Me.lblErrorActual.Name = "lblErrorActual"
        '
        'txtError
        '
        resources.ApplyResources(Me.txtError, "txtError")
        Me.txtError.BackColor = System.Drawing.SystemColors.Control
        Me.txtError.Name = "txtError"
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Image = My.Resources.error128
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'frmError
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.txtError)
        Me.Controls.Add(Me.lblErrorActual)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtObservaciones)
        Me.Controls.Add(Me.lblMsgError)
        Me.Controls.Add(Me.btoCancelar)
        Me.Controls.Add(Me.bkOK)
        Me.Controls.Add(Me.LtTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmError"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents bkOK As System.Windows.Forms.Button
    Friend WithEvents LtTitleBar1 As LanbeDor.LTTitleBar
    Private WithEvents btoCancelar As System.Windows.Forms.Button
    Friend WithEvents lblMsgError As System.Windows.Forms.Label
    Friend WithEvents txtObservaciones As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblErrorActual As System.Windows.Forms.Label
    Friend WithEvents txtError As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

End Class
