<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSeparaPDFsAuto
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSeparaPDFsAuto))
        Me.bkCancel = New System.Windows.Forms.Button()
        Me.bkOK = New System.Windows.Forms.Button()
        Me.rbAutomatico = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LtTitleBar1 = New LanbeDor.LTTitleBar()
        Me.rbAutomaticoMb = New System.Windows.Forms.RadioButton()
        Me.txtMb = New LanbeDor.LTBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblTotalMbArchivo = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblTotalPaginas = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.txtNPag = New LanbeDor.LTBox()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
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
        'rbAutomatico
        '
        resources.ApplyResources(Me.rbAutomatico, "rbAutomatico")
        Me.rbAutomatico.Checked = True
        Me.rbAutomatico.Name = "rbAutomatico"
        Me.rbAutomatico.TabStop = True
        Me.rbAutomatico.UseVisualStyleBackColor = True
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
        'LtTitleBar1
        '
        Me.LtTitleBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.LtTitleBar1.BotonCerrar = True
        Me.LtTitleBar1.BotonMaximizar = False
        Me.LtTitleBar1.BotonMinimizar = False
        resources.ApplyResources(Me.LtTitleBar1, "LtTitleBar1")
        Me.LtTitleBar1.Icono = Nothing
        Me.LtTitleBar1.Name = "LtTitleBar1"
        Me.LtTitleBar1.Titulo = "Separar PDFs"
        '
        'rbAutomaticoMb
        '
        resources.ApplyResources(Me.rbAutomaticoMb, "rbAutomaticoMb")
        Me.rbAutomaticoMb.Name = "rbAutomaticoMb"
        Me.rbAutomaticoMb.UseVisualStyleBackColor = True
        '
        'txtMb
        '
        Me.txtMb.AdaptaCCC = False
        Me.txtMb.AutoSalto = False
        Me.txtMb.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.txtMb.BackColor = System.Drawing.Color.Transparent
        Me.txtMb.botonEnabled = False
        Me.txtMb.botonTexto = ""
        Me.txtMb.botonVisible = False
        Me.txtMb.ButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtMb.Caracteres = CType(4, Short)
        Me.txtMb.CeroVisible = False
        Me.txtMb.Decimales = CType(2, Short)
        resources.ApplyResources(Me.txtMb, "txtMb")
        Me.txtMb.Field = ""
        Me.txtMb.Formato = ""
        Me.txtMb.Imagen = Nothing
        Me.txtMb.ImagenLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.txtMb.LabelAutoSize = True
        Me.txtMb.LabelWidth = 150
        Me.txtMb.LongMin = 0
        Me.txtMb.Mayusculas = False
        Me.txtMb.Multilinea = False
        Me.txtMb.Name = "txtMb"
        Me.txtMb.Negativos = False
        Me.txtMb.PasswordChar = ""
        Me.txtMb.SoloLectura = False
        Me.txtMb.TexboxSelectionStart = 0
        Me.txtMb.TextBoxAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtMb.TextBoxBackColor = System.Drawing.Color.White
        Me.txtMb.TextBoxBorderColor = System.Drawing.Color.Black
        Me.txtMb.TextBoxBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMb.TextBoxDisableColor = System.Drawing.Color.White
        Me.txtMb.TextBoxForeColor = System.Drawing.Color.Black
        Me.txtMb.TextBoxSelectionLength = 0
        Me.txtMb.TipoDato = LanbeDor.LTBox.enumTipoDato.TipoNumeric
        Me.txtMb.ValDef = "1,00"
        Me.txtMb.ValMax = ""
        Me.txtMb.ValMin = "1"
        Me.txtMb.Value = CType(5, Double)
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'lblTotalMbArchivo
        '
        resources.ApplyResources(Me.lblTotalMbArchivo, "lblTotalMbArchivo")
        Me.lblTotalMbArchivo.Name = "lblTotalMbArchivo"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.lblTotalPaginas)
        Me.Panel1.Controls.Add(Me.lblTotalMbArchivo)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'lblTotalPaginas
        '
        resources.ApplyResources(Me.lblTotalPaginas, "lblTotalPaginas")
        Me.lblTotalPaginas.Name = "lblTotalPaginas"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.txtNPag)
        Me.Panel2.Controls.Add(Me.txtMb)
        Me.Panel2.Controls.Add(Me.rbAutomatico)
        Me.Panel2.Controls.Add(Me.rbAutomaticoMb)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'txtNPag
        '
        Me.txtNPag.AdaptaCCC = False
        Me.txtNPag.AutoSalto = False
        Me.txtNPag.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.txtNPag.BackColor = System.Drawing.Color.Transparent
        Me.txtNPag.botonEnabled = False
        Me.txtNPag.botonTexto = ""
        Me.txtNPag.botonVisible = False
        Me.txtNPag.ButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtNPag.Caracteres = CType(4, Short)
        Me.txtNPag.CeroVisible = False
        Me.txtNPag.Decimales = CType(2, Short)
        Me.txtNPag.Field = ""
        Me.txtNPag.Formato = ""
        Me.txtNPag.Imagen = Nothing
        Me.txtNPag.ImagenLayout = System.Windows.Forms.ImageLayout.Stretch
        resources.ApplyResources(Me.txtNPag, "txtNPag")
        Me.txtNPag.LabelAutoSize = True
        Me.txtNPag.LabelWidth = 150
        Me.txtNPag.LongMin = 0
        Me.txtNPag.Mayusculas = False
        Me.txtNPag.Multilinea = False
        Me.txtNPag.Name = "txtNPag"
        Me.txtNPag.Negativos = False
        Me.txtNPag.PasswordChar = ""
        Me.txtNPag.SoloLectura = False
        Me.txtNPag.TexboxSelectionStart = 0
        Me.txtNPag.TextBoxAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtNPag.TextBoxBackColor = System.Drawing.Color.White
        Me.txtNPag.TextBoxBorderColor = System.Drawing.Color.Black
        Me.txtNPag.TextBoxBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNPag.TextBoxDisableColor = System.Drawing.Color.White
        Me.txtNPag.TextBoxForeColor = System.Drawing.Color.Black
        Me.txtNPag.TextBoxSelectionLength = 0
        Me.txtNPag.TipoDato = LanbeDor.LTBox.enumTipoDato.TipoNumeric
        Me.txtNPag.ValDef = "1,00"
        Me.txtNPag.ValMax = ""
        Me.txtNPag.ValMin = "1"
        Me.txtNPag.Value = CType(5, Double)
        '
        'frmSeparaPDFsAuto
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bkCancel)
        Me.Controls.Add(Me.bkOK)
        Me.Controls.Add(Me.LtTitleBar1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSeparaPDFsAuto"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents bkCancel As System.Windows.Forms.Button
    Private WithEvents bkOK As System.Windows.Forms.Button
    Friend WithEvents LtTitleBar1 As LanbeDor.LTTitleBar
    Friend WithEvents rbAutomatico As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rbAutomaticoMb As System.Windows.Forms.RadioButton
    Friend WithEvents txtMb As LanbeDor.LTBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblTotalMbArchivo As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblTotalPaginas As System.Windows.Forms.Label
    Friend WithEvents txtNPag As LanbeDor.LTBox
End Class
