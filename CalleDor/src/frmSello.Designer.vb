<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSello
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSello))
        Me.bkCancel = New System.Windows.Forms.Button()
        Me.bkOK = New System.Windows.Forms.Button()
        Me.opFile = New System.Windows.Forms.OpenFileDialog()
        Me.lblPreview = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.oPicContenedor = New System.Windows.Forms.PictureBox()
        Me.lbObjetos = New System.Windows.Forms.ListBox()
        Me.cbMisSellos = New System.Windows.Forms.ComboBox()
        Me.lblSellos = New System.Windows.Forms.Label()
        Me.lblObj = New System.Windows.Forms.Label()
        Me.btoNuevo = New System.Windows.Forms.Button()
        Me.btoQuitar = New System.Windows.Forms.Button()
        Me.btoSave = New System.Windows.Forms.Button()
        Me.btoAddSello = New System.Windows.Forms.Button()
        Me.btoRemoveSello = New System.Windows.Forms.Button()
        Me.ckTransparencia = New System.Windows.Forms.CheckBox()
        Me.btoColorTransparent = New System.Windows.Forms.Button()
        Me.oPanelColor = New System.Windows.Forms.Panel()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.LtTitleBar1 = New LanbeDor.LTTitleBar()
        Me.chkPredeterminado = New System.Windows.Forms.CheckBox()
        Me.tbAncho = New System.Windows.Forms.TrackBar()
        Me.tbAlto = New System.Windows.Forms.TrackBar()
        Me.btoSeleccionarCarpeta = New System.Windows.Forms.Button()
        Me.txtRutaSellos = New LanbeDor.LTBox()
        Me.lblLinea = New System.Windows.Forms.Label()
        Me.fbdRutaSellos = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel1.SuspendLayout()
        CType(Me.oPicContenedor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAncho, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbAlto, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'opFile
        '
        resources.ApplyResources(Me.opFile, "opFile")
        '
        'lblPreview
        '
        resources.ApplyResources(Me.lblPreview, "lblPreview")
        Me.lblPreview.Name = "lblPreview"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackColor = System.Drawing.Color.LightGray
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.oPicContenedor)
        Me.Panel1.Name = "Panel1"
        '
        'oPicContenedor
        '
        Me.oPicContenedor.BackColor = System.Drawing.Color.White
        Me.oPicContenedor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.oPicContenedor, "oPicContenedor")
        Me.oPicContenedor.Name = "oPicContenedor"
        Me.oPicContenedor.TabStop = False
        '
        'lbObjetos
        '
        resources.ApplyResources(Me.lbObjetos, "lbObjetos")
        Me.lbObjetos.FormattingEnabled = True
        Me.lbObjetos.Name = "lbObjetos"
        '
        'cbMisSellos
        '
        Me.cbMisSellos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMisSellos.FormattingEnabled = True
        Me.cbMisSellos.Items.AddRange(New Object() {resources.GetString("cbMisSellos.Items")})
        resources.ApplyResources(Me.cbMisSellos, "cbMisSellos")
        Me.cbMisSellos.Name = "cbMisSellos"
        '
        'lblSellos
        '
        resources.ApplyResources(Me.lblSellos, "lblSellos")
        Me.lblSellos.Name = "lblSellos"
        '
        'lblObj
        '
        resources.ApplyResources(Me.lblObj, "lblObj")
        Me.lblObj.Name = "lblObj"
        '
        'btoNuevo
        '
        resources.ApplyResources(Me.btoNuevo, "btoNuevo")
        Me.btoNuevo.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoNuevo.ForeColor = System.Drawing.Color.White
        Me.btoNuevo.Name = "btoNuevo"
        Me.btoNuevo.UseVisualStyleBackColor = False
        '
        'btoQuitar
        '
        resources.ApplyResources(Me.btoQuitar, "btoQuitar")
        Me.btoQuitar.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoQuitar.ForeColor = System.Drawing.Color.White
        Me.btoQuitar.Name = "btoQuitar"
        Me.btoQuitar.UseVisualStyleBackColor = False
        '
        'btoSave
        '
        resources.ApplyResources(Me.btoSave, "btoSave")
        Me.btoSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoSave.ForeColor = System.Drawing.Color.White
        Me.btoSave.Name = "btoSave"
        Me.btoSave.UseVisualStyleBackColor = False
        '
        'btoAddSello
        '
        resources.ApplyResources(Me.btoAddSello, "btoAddSello")
        Me.btoAddSello.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoAddSello.ForeColor = System.Drawing.Color.White
        Me.btoAddSello.Name = "btoAddSello"
        Me.btoAddSello.UseVisualStyleBackColor = False
        '
        'btoRemoveSello
        '
        resources.ApplyResources(Me.btoRemoveSello, "btoRemoveSello")
        Me.btoRemoveSello.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoRemoveSello.ForeColor = System.Drawing.Color.White
        Me.btoRemoveSello.Name = "btoRemoveSello"
        Me.btoRemoveSello.UseVisualStyleBackColor = False
        '
        'ckTransparencia
        '
        resources.ApplyResources(Me.ckTransparencia, "ckTransparencia")
        Me.ckTransparencia.Name = "ckTransparencia"
        Me.ckTransparencia.UseVisualStyleBackColor = True
        '
        'btoColorTransparent
        '
        resources.ApplyResources(Me.btoColorTransparent, "btoColorTransparent")
        Me.btoColorTransparent.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoColorTransparent.ForeColor = System.Drawing.Color.White
        Me.btoColorTransparent.Name = "btoColorTransparent"
        Me.btoColorTransparent.UseVisualStyleBackColor = False
        '
        'oPanelColor
        '
        resources.ApplyResources(Me.oPanelColor, "oPanelColor")
        Me.oPanelColor.BackColor = System.Drawing.Color.White
        Me.oPanelColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.oPanelColor.Name = "oPanelColor"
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
        Me.LtTitleBar1.Titulo = "Configuración de sello"
        '
        'chkPredeterminado
        '
        resources.ApplyResources(Me.chkPredeterminado, "chkPredeterminado")
        Me.chkPredeterminado.Name = "chkPredeterminado"
        Me.chkPredeterminado.UseVisualStyleBackColor = True
        '
        'tbAncho
        '
        resources.ApplyResources(Me.tbAncho, "tbAncho")
        Me.tbAncho.LargeChange = 10
        Me.tbAncho.Maximum = 200
        Me.tbAncho.Minimum = 1
        Me.tbAncho.Name = "tbAncho"
        Me.tbAncho.SmallChange = 5
        Me.tbAncho.TickFrequency = 20
        Me.tbAncho.Value = 200
        '
        'tbAlto
        '
        resources.ApplyResources(Me.tbAlto, "tbAlto")
        Me.tbAlto.LargeChange = 10
        Me.tbAlto.Maximum = -1
        Me.tbAlto.Minimum = -200
        Me.tbAlto.Name = "tbAlto"
        Me.tbAlto.SmallChange = 5
        Me.tbAlto.TickFrequency = 20
        Me.tbAlto.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.tbAlto.Value = -200
        '
        'btoSeleccionarCarpeta
        '
        resources.ApplyResources(Me.btoSeleccionarCarpeta, "btoSeleccionarCarpeta")
        Me.btoSeleccionarCarpeta.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoSeleccionarCarpeta.ForeColor = System.Drawing.Color.White
        Me.btoSeleccionarCarpeta.Name = "btoSeleccionarCarpeta"
        Me.btoSeleccionarCarpeta.UseVisualStyleBackColor = False
        '
        'txtRutaSellos
        '
        Me.txtRutaSellos.AdaptaCCC = False
        Me.txtRutaSellos.AutoSalto = False
        Me.txtRutaSellos.BackColor = System.Drawing.Color.Transparent
        Me.txtRutaSellos.botonEnabled = False
        Me.txtRutaSellos.botonTexto = ""
        Me.txtRutaSellos.botonVisible = False
        Me.txtRutaSellos.ButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtRutaSellos.Caracteres = 0
        Me.txtRutaSellos.CeroVisible = False
        Me.txtRutaSellos.Decimales = 0
        Me.txtRutaSellos.Field = ""
        Me.txtRutaSellos.Formato = ""
        Me.txtRutaSellos.Imagen = Nothing
        Me.txtRutaSellos.ImagenLayout = System.Windows.Forms.ImageLayout.Stretch
        resources.ApplyResources(Me.txtRutaSellos, "txtRutaSellos")
        Me.txtRutaSellos.LabelAutoSize = False
        Me.txtRutaSellos.LabelWidth = 95
        Me.txtRutaSellos.LongMin = 0
        Me.txtRutaSellos.Mayusculas = False
        Me.txtRutaSellos.Multilinea = False
        Me.txtRutaSellos.Name = "txtRutaSellos"
        Me.txtRutaSellos.Negativos = False
        Me.txtRutaSellos.PasswordChar = ""
        Me.txtRutaSellos.SoloLectura = True
        Me.txtRutaSellos.TexboxSelectionStart = 0
        Me.txtRutaSellos.TextBoxAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtRutaSellos.TextBoxBackColor = System.Drawing.Color.White
        Me.txtRutaSellos.TextBoxBorderColor = System.Drawing.Color.Black
        Me.txtRutaSellos.TextBoxBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRutaSellos.TextBoxDisableColor = System.Drawing.Color.White
        Me.txtRutaSellos.TextBoxForeColor = System.Drawing.Color.Black
        Me.txtRutaSellos.TextBoxSelectionLength = 0
        Me.txtRutaSellos.TipoDato = LanbeDor.LTBox.enumTipoDato.Texto
        Me.txtRutaSellos.ValDef = ""
        Me.txtRutaSellos.ValMax = ""
        Me.txtRutaSellos.ValMin = ""
        Me.txtRutaSellos.Value = ""
        '
        'lblLinea
        '
        resources.ApplyResources(Me.lblLinea, "lblLinea")
        Me.lblLinea.ForeColor = System.Drawing.SystemColors.AppWorkspace
        Me.lblLinea.Name = "lblLinea"
        '
        'frmSello
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.txtRutaSellos)
        Me.Controls.Add(Me.btoSeleccionarCarpeta)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblPreview)
        Me.Controls.Add(Me.tbAlto)
        Me.Controls.Add(Me.tbAncho)
        Me.Controls.Add(Me.chkPredeterminado)
        Me.Controls.Add(Me.oPanelColor)
        Me.Controls.Add(Me.btoColorTransparent)
        Me.Controls.Add(Me.ckTransparencia)
        Me.Controls.Add(Me.btoRemoveSello)
        Me.Controls.Add(Me.btoAddSello)
        Me.Controls.Add(Me.btoSave)
        Me.Controls.Add(Me.btoQuitar)
        Me.Controls.Add(Me.btoNuevo)
        Me.Controls.Add(Me.lblObj)
        Me.Controls.Add(Me.lblSellos)
        Me.Controls.Add(Me.cbMisSellos)
        Me.Controls.Add(Me.lbObjetos)
        Me.Controls.Add(Me.bkCancel)
        Me.Controls.Add(Me.bkOK)
        Me.Controls.Add(Me.LtTitleBar1)
        Me.Controls.Add(Me.lblLinea)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSello"
        Me.Panel1.ResumeLayout(False)
        CType(Me.oPicContenedor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAncho, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbAlto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents bkCancel As Button
    Private WithEvents bkOK As Button
    Friend WithEvents LtTitleBar1 As LanbeDor.LTTitleBar
    Friend WithEvents opFile As OpenFileDialog
    Friend WithEvents lblPreview As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lbObjetos As ListBox
    Friend WithEvents cbMisSellos As ComboBox
    Friend WithEvents lblSellos As Label
    Friend WithEvents lblObj As Label
    Friend WithEvents oPicContenedor As PictureBox
    Private WithEvents btoNuevo As Button
    Private WithEvents btoQuitar As Button
    Private WithEvents btoSave As Button
    Private WithEvents btoAddSello As Button
    Private WithEvents btoRemoveSello As Button
    Friend WithEvents ckTransparencia As CheckBox
    Private WithEvents btoColorTransparent As Button
    Friend WithEvents oPanelColor As Panel
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents chkPredeterminado As CheckBox
    Friend WithEvents tbAncho As TrackBar
    Friend WithEvents tbAlto As TrackBar
    Private WithEvents btoSeleccionarCarpeta As Button
    Friend WithEvents txtRutaSellos As LanbeDor.LTBox
    Friend WithEvents lblLinea As Label
    Friend WithEvents fbdRutaSellos As FolderBrowserDialog
End Class
