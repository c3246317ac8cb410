<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelloObjTexto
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelloObjTexto))
        Me.LtTitleBar1 = New LanbeDor.LTTitleBar()
        Me.opFile = New System.Windows.Forms.OpenFileDialog()
        Me.lblTipoTexto = New System.Windows.Forms.Label()
        Me.bkCancel = New System.Windows.Forms.Button()
        Me.bkOK = New System.Windows.Forms.Button()
        Me.cbTipoobj = New System.Windows.Forms.ComboBox()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.btoFuente = New System.Windows.Forms.Button()
        Me.lblPreview = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btoColor = New System.Windows.Forms.Button()
        Me.txtTexto = New System.Windows.Forms.TextBox()
        Me.lblTexto = New System.Windows.Forms.Label()
        Me.SuspendLayout()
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
        Me.LtTitleBar1.Titulo = "Configuración campo texto"
        '
        'opFile
        '
        resources.ApplyResources(Me.opFile, "opFile")
        '
        'lblTipoTexto
        '
        resources.ApplyResources(Me.lblTipoTexto, "lblTipoTexto")
        Me.lblTipoTexto.Name = "lblTipoTexto"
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
        'cbTipoobj
        '
        Me.cbTipoobj.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTipoobj.FormattingEnabled = True
        Me.cbTipoobj.Items.AddRange(New Object() {resources.GetString("cbTipoobj.Items"), resources.GetString("cbTipoobj.Items1"), resources.GetString("cbTipoobj.Items2")})
        resources.ApplyResources(Me.cbTipoobj, "cbTipoobj")
        Me.cbTipoobj.Name = "cbTipoobj"
        '
        'btoFuente
        '
        resources.ApplyResources(Me.btoFuente, "btoFuente")
        Me.btoFuente.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoFuente.ForeColor = System.Drawing.Color.White
        Me.btoFuente.Name = "btoFuente"
        Me.btoFuente.UseVisualStyleBackColor = False
        '
        'lblPreview
        '
        Me.lblPreview.BackColor = System.Drawing.Color.White
        Me.lblPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblPreview, "lblPreview")
        Me.lblPreview.Name = "lblPreview"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btoColor
        '
        resources.ApplyResources(Me.btoColor, "btoColor")
        Me.btoColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoColor.ForeColor = System.Drawing.Color.White
        Me.btoColor.Name = "btoColor"
        Me.btoColor.UseVisualStyleBackColor = False
        '
        'txtTexto
        '
        resources.ApplyResources(Me.txtTexto, "txtTexto")
        Me.txtTexto.Name = "txtTexto"
        '
        'lblTexto
        '
        resources.ApplyResources(Me.lblTexto, "lblTexto")
        Me.lblTexto.Name = "lblTexto"
        '
        'frmSelloObjTexto
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.lblTexto)
        Me.Controls.Add(Me.txtTexto)
        Me.Controls.Add(Me.btoColor)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblPreview)
        Me.Controls.Add(Me.btoFuente)
        Me.Controls.Add(Me.cbTipoobj)
        Me.Controls.Add(Me.lblTipoTexto)
        Me.Controls.Add(Me.bkCancel)
        Me.Controls.Add(Me.bkOK)
        Me.Controls.Add(Me.LtTitleBar1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSelloObjTexto"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LtTitleBar1 As LanbeDor.LTTitleBar
    Friend WithEvents opFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblTipoTexto As System.Windows.Forms.Label
    Private WithEvents bkCancel As System.Windows.Forms.Button
    Private WithEvents bkOK As System.Windows.Forms.Button
    Friend WithEvents cbTipoobj As System.Windows.Forms.ComboBox
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Private WithEvents btoFuente As System.Windows.Forms.Button
    Friend WithEvents lblPreview As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents btoColor As System.Windows.Forms.Button
    Friend WithEvents txtTexto As System.Windows.Forms.TextBox
    Friend WithEvents lblTexto As System.Windows.Forms.Label
End Class
