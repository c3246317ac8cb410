<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDatosCliente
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDatosCliente))
        Me.bkOK = New System.Windows.Forms.Button()
        Me.lblTipo = New System.Windows.Forms.Label()
        Me.cbTipo = New System.Windows.Forms.ComboBox()
        Me.btoRegistrar = New System.Windows.Forms.Button()
        Me.LinkPolitica = New System.Windows.Forms.LinkLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkNoRecibir = New System.Windows.Forms.CheckBox()
        Me.txtRePass = New LanbeDor.LTBox()
        Me.txtPass = New LanbeDor.LTBox()
        Me.txtEmail = New LanbeDor.LTBox()
        Me.txtCP = New LanbeDor.LTBox()
        Me.txtPoblacion = New LanbeDor.LTBox()
        Me.txtProvincia = New LanbeDor.LTBox()
        Me.txtDomicilio = New LanbeDor.LTBox()
        Me.txtMovil = New LanbeDor.LTBox()
        Me.txtFax = New LanbeDor.LTBox()
        Me.txtTelefono2 = New LanbeDor.LTBox()
        Me.txtTelefono1 = New LanbeDor.LTBox()
        Me.txtNombre = New LanbeDor.LTBox()
        Me.txtApellidos = New LanbeDor.LTBox()
        Me.txtFechaAlta = New LanbeDor.LTBox()
        Me.LtTitleBar1 = New LanbeDor.LTTitleBar()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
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
        'lblTipo
        '
        resources.ApplyResources(Me.lblTipo, "lblTipo")
        Me.lblTipo.Name = "lblTipo"
        '
        'cbTipo
        '
        Me.cbTipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTipo.FormattingEnabled = True
        resources.ApplyResources(Me.cbTipo, "cbTipo")
        Me.cbTipo.Name = "cbTipo"
        '
        'btoRegistrar
        '
        resources.ApplyResources(Me.btoRegistrar, "btoRegistrar")
        Me.btoRegistrar.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoRegistrar.ForeColor = System.Drawing.Color.White
        Me.btoRegistrar.Name = "btoRegistrar"
        Me.btoRegistrar.UseVisualStyleBackColor = False
        '
        'LinkPolitica
        '
        resources.ApplyResources(Me.LinkPolitica, "LinkPolitica")
        Me.LinkPolitica.Name = "LinkPolitica"
        Me.LinkPolitica.TabStop = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'chkNoRecibir
        '
        resources.ApplyResources(Me.chkNoRecibir, "chkNoRecibir")
        Me.chkNoRecibir.Name = "chkNoRecibir"
        Me.chkNoRecibir.UseVisualStyleBackColor = True
        '
        'txtRePass
        '
        Me.txtRePass.AdaptaCCC = False
        Me.txtRePass.AutoSalto = False
        Me.txtRePass.BackColor = System.Drawing.Color.Transparent
        Me.txtRePass.botonEnabled = False
        Me.txtRePass.botonTexto = ""
        Me.txtRePass.botonVisible = False
        Me.txtRePass.ButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtRePass.Caracteres = 0
        Me.txtRePass.CeroVisible = False
        Me.txtRePass.Decimales = 0
        Me.txtRePass.Field = ""
        Me.txtRePass.Formato = ""
        Me.txtRePass.Imagen = Nothing
        Me.txtRePass.ImagenLayout = System.Windows.Forms.ImageLayout.Stretch
        resources.ApplyResources(Me.txtRePass, "txtRePass")
        Me.txtRePass.LabelAutoSize = False
        Me.txtRePass.LabelWidth = 112
        Me.txtRePass.LongMin = 0
        Me.txtRePass.Mayusculas = False
        Me.txtRePass.Multilinea = False
        Me.txtRePass.Name = "txtRePass"
        Me.txtRePass.Negativos = False
        Me.txtRePass.PasswordChar = "*"
        Me.txtRePass.SoloLectura = True
        Me.txtRePass.TexboxSelectionStart = 0
        Me.txtRePass.TextBoxAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtRePass.TextBoxBackColor = System.Drawing.Color.White
        Me.txtRePass.TextBoxBorderColor = System.Drawing.Color.Black
        Me.txtRePass.TextBoxBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRePass.TextBoxDisableColor = System.Drawing.Color.White
        Me.txtRePass.TextBoxForeColor = System.Drawing.Color.Black
        Me.txtRePass.TextBoxSelectionLength = 0
        Me.txtRePass.TipoDato = LanbeDor.LTBox.enumTipoDato.Texto
        Me.txtRePass.ValDef = ""
        Me.txtRePass.ValMax = ""
        Me.txtRePass.ValMin = ""
        Me.txtRePass.Value = ""
        '
        'txtPass
        '
        Me.txtPass.AdaptaCCC = False
        Me.txtPass.AutoSalto = False
        Me.txtPass.BackColor = System.Drawing.Color.Transparent
        Me.txtPass.botonEnabled = False
        Me.txtPass.botonTexto = ""
        Me.txtPass.botonVisible = False
        Me.txtPass.ButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtPass.Caracteres = 0
        Me.txtPass.CeroVisible = False
        Me.txtPass.Decimales = 0
        Me.txtPass.Field = ""
        Me.txtPass.Formato = ""
        Me.txtPass.Imagen = Nothing
        Me.txtPass.ImagenLayout = System.Windows.Forms.ImageLayout.Stretch
        resources.ApplyResources(Me.txtPass, "txtPass")
        Me.txtPass.LabelAutoSize = False
        Me.txtPass.LabelWidth = 112
        Me.txtPass.LongMin = 0
        Me.txtPass.Mayusculas = False
        Me.txtPass.Multilinea = False
        Me.txtPass.Name = "txtPass"
        Me.txtPass.Negativos = False
        Me.txtPass.PasswordChar = "*"
        Me.txtPass.SoloLectura = True
        Me.txtPass.TexboxSelectionStart = 0
        Me.txtPass.TextBoxAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtPass.TextBoxBackColor = System.Drawing.Color.White
        Me.txtPass.TextBoxBorderColor = System.Drawing.Color.Black
        Me.txtPass.TextBoxBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPass.TextBoxDisableColor = System.Drawing.Color.White
        Me.txtPass.TextBoxForeColor = System.Drawing.Color.Black
        Me.txtPass.TextBoxSelectionLength = 0
        Me.txtPass.TipoDato = LanbeDor.LTBox.enumTipoDato.Texto
        Me.txtPass.ValDef = ""
        Me.txtPass.ValMax = ""
        Me.txtPass.ValMin = ""
        Me.txtPass.Value = ""
        '
        'txtEmail
        '
        Me.txtEmail.AdaptaCCC = False
        Me.txtEmail.AutoSalto = False
        Me.txtEmail.BackColor = System.Drawing.Color.Transparent
        Me.txtEmail.botonEnabled = False
        Me.txtEmail.botonTexto = ""
        Me.txtEmail.botonVisible = False
        Me.txtEmail.ButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtEmail.Caracteres = 0
        Me.txtEmail.CeroVisible = False
        Me.txtEmail.Decimales = 0
        Me.txtEmail.Field = ""
        Me.txtEmail.Formato = ""
        Me.txtEmail.Imagen = Nothing
        Me.txtEmail.ImagenLayout = System.Windows.Forms.ImageLayout.Stretch
        resources.ApplyResources(Me.txtEmail, "txtEmail")
        Me.txtEmail.LabelAutoSize = False
        Me.txtEmail.LabelWidth = 112
        Me.txtEmail.LongMin = 0
        Me.txtEmail.Mayusculas = False
        Me.txtEmail.Multilinea = False
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Negativos = False
        Me.txtEmail.PasswordChar = ""
        Me.txtEmail.SoloLectura = True
        Me.txtEmail.TexboxSelectionStart = 0
        Me.txtEmail.TextBoxAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtEmail.TextBoxBackColor = System.Drawing.Color.White
        Me.txtEmail.TextBoxBorderColor = System.Drawing.Color.Black
        Me.txtEmail.TextBoxBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEmail.TextBoxDisableColor = System.Drawing.Color.White
        Me.txtEmail.TextBoxForeColor = System.Drawing.Color.Black
        Me.txtEmail.TextBoxSelectionLength = 0
        Me.txtEmail.TipoDato = LanbeDor.LTBox.enumTipoDato.Texto
        Me.txtEmail.ValDef = ""
        Me.txtEmail.ValMax = ""
        Me.txtEmail.ValMin = ""
        Me.txtEmail.Value = ""
        '
        'txtCP
        '
        Me.txtCP.AdaptaCCC = False
        Me.txtCP.AutoSalto = False
        Me.txtCP.BackColor = System.Drawing.Color.Transparent
        Me.txtCP.botonEnabled = False
        Me.txtCP.botonTexto = ""
        Me.txtCP.botonVisible = False
        Me.txtCP.ButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtCP.Caracteres = 5
        Me.txtCP.CeroVisible = False
        Me.txtCP.Decimales = 0
        Me.txtCP.Field = ""
        Me.txtCP.Formato = ""
        Me.txtCP.Imagen = Nothing
        Me.txtCP.ImagenLayout = System.Windows.Forms.ImageLayout.Stretch
        resources.ApplyResources(Me.txtCP, "txtCP")
        Me.txtCP.LabelAutoSize = False
        Me.txtCP.LabelWidth = 50
        Me.txtCP.LongMin = 0
        Me.txtCP.Mayusculas = False
        Me.txtCP.Multilinea = False
        Me.txtCP.Name = "txtCP"
        Me.txtCP.Negativos = False
        Me.txtCP.PasswordChar = ""
        Me.txtCP.SoloLectura = True
        Me.txtCP.TexboxSelectionStart = 0
        Me.txtCP.TextBoxAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtCP.TextBoxBackColor = System.Drawing.Color.White
        Me.txtCP.TextBoxBorderColor = System.Drawing.Color.Black
        Me.txtCP.TextBoxBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCP.TextBoxDisableColor = System.Drawing.Color.White
        Me.txtCP.TextBoxForeColor = System.Drawing.Color.Black
        Me.txtCP.TextBoxSelectionLength = 0
        Me.txtCP.TipoDato = LanbeDor.LTBox.enumTipoDato.Entero
        Me.txtCP.ValDef = ""
        Me.txtCP.ValMax = ""
        Me.txtCP.ValMin = ""
        Me.txtCP.Value = CType(0, Long)
        '
        'txtPoblacion
        '
        Me.txtPoblacion.AdaptaCCC = False
        Me.txtPoblacion.AutoSalto = False
        Me.txtPoblacion.BackColor = System.Drawing.Color.Transparent
        Me.txtPoblacion.botonEnabled = False
        Me.txtPoblacion.botonTexto = ""
        Me.txtPoblacion.botonVisible = False
        Me.txtPoblacion.ButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtPoblacion.Caracteres = 0
        Me.txtPoblacion.CeroVisible = False
        Me.txtPoblacion.Decimales = 0
        Me.txtPoblacion.Field = ""
        Me.txtPoblacion.Formato = ""
        Me.txtPoblacion.Imagen = Nothing
        Me.txtPoblacion.ImagenLayout = System.Windows.Forms.ImageLayout.Stretch
        resources.ApplyResources(Me.txtPoblacion, "txtPoblacion")
        Me.txtPoblacion.LabelAutoSize = False
        Me.txtPoblacion.LabelWidth = 112
        Me.txtPoblacion.LongMin = 0
        Me.txtPoblacion.Mayusculas = False
        Me.txtPoblacion.Multilinea = False
        Me.txtPoblacion.Name = "txtPoblacion"
        Me.txtPoblacion.Negativos = False
        Me.txtPoblacion.PasswordChar = ""
        Me.txtPoblacion.SoloLectura = True
        Me.txtPoblacion.TexboxSelectionStart = 0
        Me.txtPoblacion.TextBoxAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtPoblacion.TextBoxBackColor = System.Drawing.Color.White
        Me.txtPoblacion.TextBoxBorderColor = System.Drawing.Color.Black
        Me.txtPoblacion.TextBoxBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPoblacion.TextBoxDisableColor = System.Drawing.Color.White
        Me.txtPoblacion.TextBoxForeColor = System.Drawing.Color.Black
        Me.txtPoblacion.TextBoxSelectionLength = 0
        Me.txtPoblacion.TipoDato = LanbeDor.LTBox.enumTipoDato.Texto
        Me.txtPoblacion.ValDef = ""
        Me.txtPoblacion.ValMax = ""
        Me.txtPoblacion.ValMin = ""
        Me.txtPoblacion.Value = ""
        '
        'txtProvincia
        '
        Me.txtProvincia.AdaptaCCC = False
        Me.txtProvincia.AutoSalto = False
        Me.txtProvincia.BackColor = System.Drawing.Color.Transparent
        Me.txtProvincia.botonEnabled = False
        Me.txtProvincia.botonTexto = ""
        Me.txtProvincia.botonVisible = False
        Me.txtProvincia.ButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtProvincia.Caracteres = 0
        Me.txtProvincia.CeroVisible = False
        Me.txtProvincia.Decimales = 0
        Me.txtProvincia.Field = ""
        Me.txtProvincia.Formato = ""
        Me.txtProvincia.Imagen = Nothing
        Me.txtProvincia.ImagenLayout = System.Windows.Forms.ImageLayout.Stretch
        resources.ApplyResources(Me.txtProvincia, "txtProvincia")
        Me.txtProvincia.LabelAutoSize = False
        Me.txtProvincia.LabelWidth = 112
        Me.txtProvincia.LongMin = 0
        Me.txtProvincia.Mayusculas = False
        Me.txtProvincia.Multilinea = False
        Me.txtProvincia.Name = "txtProvincia"
        Me.txtProvincia.Negativos = False
        Me.txtProvincia.PasswordChar = ""
        Me.txtProvincia.SoloLectura = True
        Me.txtProvincia.TexboxSelectionStart = 0
        Me.txtProvincia.TextBoxAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtProvincia.TextBoxBackColor = System.Drawing.Color.White
        Me.txtProvincia.TextBoxBorderColor = System.Drawing.Color.Black
        Me.txtProvincia.TextBoxBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProvincia.TextBoxDisableColor = System.Drawing.Color.White
        Me.txtProvincia.TextBoxForeColor = System.Drawing.Color.Black
        Me.txtProvincia.TextBoxSelectionLength = 0
        Me.txtProvincia.TipoDato = LanbeDor.LTBox.enumTipoDato.Texto
        Me.txtProvincia.ValDef = ""
        Me.txtProvincia.ValMax = ""
        Me.txtProvincia.ValMin = ""
        Me.txtProvincia.Value = ""
        '
        'txtDomicilio
        '
        Me.txtDomicilio.AdaptaCCC = False
        Me.txtDomicilio.AutoSalto = False
        Me.txtDomicilio.BackColor = System.Drawing.Color.Transparent
        Me.txtDomicilio.botonEnabled = False
        Me.txtDomicilio.botonTexto = ""
        Me.txtDomicilio.botonVisible = False
        Me.txtDomicilio.ButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtDomicilio.Caracteres = 0
        Me.txtDomicilio.CeroVisible = False
        Me.txtDomicilio.Decimales = 0
        Me.txtDomicilio.Field = ""
        Me.txtDomicilio.Formato = ""
        Me.txtDomicilio.Imagen = Nothing
        Me.txtDomicilio.ImagenLayout = System.Windows.Forms.ImageLayout.Stretch
        resources.ApplyResources(Me.txtDomicilio, "txtDomicilio")
        Me.txtDomicilio.LabelAutoSize = False
        Me.txtDomicilio.LabelWidth = 112
        Me.txtDomicilio.LongMin = 0
        Me.txtDomicilio.Mayusculas = False
        Me.txtDomicilio.Multilinea = False
        Me.txtDomicilio.Name = "txtDomicilio"
        Me.txtDomicilio.Negativos = False
        Me.txtDomicilio.PasswordChar = ""
        Me.txtDomicilio.SoloLectura = True
        Me.txtDomicilio.TexboxSelectionStart = 0
        Me.txtDomicilio.TextBoxAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtDomicilio.TextBoxBackColor = System.Drawing.Color.White
        Me.txtDomicilio.TextBoxBorderColor = System.Drawing.Color.Black
        Me.txtDomicilio.TextBoxBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDomicilio.TextBoxDisableColor = System.Drawing.Color.White
        Me.txtDomicilio.TextBoxForeColor = System.Drawing.Color.Black
        Me.txtDomicilio.TextBoxSelectionLength = 0
        Me.txtDomicilio.TipoDato = LanbeDor.LTBox.enumTipoDato.Texto
        Me.txtDomicilio.ValDef = ""
        Me.txtDomicilio.ValMax = ""
        Me.txtDomicilio.ValMin = ""
        Me.txtDomicilio.Value = ""
        '
        'txtMovil
        '
        Me.txtMovil.AdaptaCCC = False
        Me.txtMovil.AutoSalto = False
        Me.txtMovil.BackColor = System.Drawing.Color.Transparent
        Me.txtMovil.botonEnabled = False
        Me.txtMovil.botonTexto = ""
        Me.txtMovil.botonVisible = False
        Me.txtMovil.ButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtMovil.Caracteres = 9
        Me.txtMovil.CeroVisible = False
        Me.txtMovil.Decimales = 0
        Me.txtMovil.Field = ""
        Me.txtMovil.Formato = ""
        Me.txtMovil.Imagen = Nothing
        Me.txtMovil.ImagenLayout = System.Windows.Forms.ImageLayout.Stretch
        resources.ApplyResources(Me.txtMovil, "txtMovil")
        Me.txtMovil.LabelAutoSize = False
        Me.txtMovil.LabelWidth = 112
        Me.txtMovil.LongMin = 0
        Me.txtMovil.Mayusculas = False
        Me.txtMovil.Multilinea = False
        Me.txtMovil.Name = "txtMovil"
        Me.txtMovil.Negativos = False
        Me.txtMovil.PasswordChar = ""
        Me.txtMovil.SoloLectura = True
        Me.txtMovil.TexboxSelectionStart = 0
        Me.txtMovil.TextBoxAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtMovil.TextBoxBackColor = System.Drawing.Color.White
        Me.txtMovil.TextBoxBorderColor = System.Drawing.Color.Black
        Me.txtMovil.TextBoxBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMovil.TextBoxDisableColor = System.Drawing.Color.White
        Me.txtMovil.TextBoxForeColor = System.Drawing.Color.Black
        Me.txtMovil.TextBoxSelectionLength = 0
        Me.txtMovil.TipoDato = LanbeDor.LTBox.enumTipoDato.Entero
        Me.txtMovil.ValDef = ""
        Me.txtMovil.ValMax = ""
        Me.txtMovil.ValMin = ""
        Me.txtMovil.Value = CType(0, Long)
        '
        'txtFax
        '
        Me.txtFax.AdaptaCCC = False
        Me.txtFax.AutoSalto = False
        Me.txtFax.BackColor = System.Drawing.Color.Transparent
        Me.txtFax.botonEnabled = False
        Me.txtFax.botonTexto = ""
        Me.txtFax.botonVisible = False
        Me.txtFax.ButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtFax.Caracteres = 0
        Me.txtFax.CeroVisible = False
        Me.txtFax.Decimales = 0
        Me.txtFax.Field = ""
        Me.txtFax.Formato = ""
        Me.txtFax.Imagen = Nothing
        Me.txtFax.ImagenLayout = System.Windows.Forms.ImageLayout.Stretch
        resources.ApplyResources(Me.txtFax, "txtFax")
        Me.txtFax.LabelAutoSize = False
        Me.txtFax.LabelWidth = 112
        Me.txtFax.LongMin = 0
        Me.txtFax.Mayusculas = False
        Me.txtFax.Multilinea = False
        Me.txtFax.Name = "txtFax"
        Me.txtFax.Negativos = False
        Me.txtFax.PasswordChar = ""
        Me.txtFax.SoloLectura = True
        Me.txtFax.TexboxSelectionStart = 0
        Me.txtFax.TextBoxAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtFax.TextBoxBackColor = System.Drawing.Color.White
        Me.txtFax.TextBoxBorderColor = System.Drawing.Color.Black
        Me.txtFax.TextBoxBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFax.TextBoxDisableColor = System.Drawing.Color.White
        Me.txtFax.TextBoxForeColor = System.Drawing.Color.Black
        Me.txtFax.TextBoxSelectionLength = 0
        Me.txtFax.TipoDato = LanbeDor.LTBox.enumTipoDato.Texto
        Me.txtFax.ValDef = ""
        Me.txtFax.ValMax = ""
        Me.txtFax.ValMin = ""
        Me.txtFax.Value = ""
        '
        'txtTelefono2
        '
        Me.txtTelefono2.AdaptaCCC = False
        Me.txtTelefono2.AutoSalto = False
        Me.txtTelefono2.BackColor = System.Drawing.Color.Transparent
        Me.txtTelefono2.botonEnabled = False
        Me.txtTelefono2.botonTexto = ""
        Me.txtTelefono2.botonVisible = False
        Me.txtTelefono2.ButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtTelefono2.Caracteres = 9
        Me.txtTelefono2.CeroVisible = False
        Me.txtTelefono2.Decimales = 0
        Me.txtTelefono2.Field = ""
        Me.txtTelefono2.Formato = ""
        Me.txtTelefono2.Imagen = Nothing
        Me.txtTelefono2.ImagenLayout = System.Windows.Forms.ImageLayout.Stretch
        resources.ApplyResources(Me.txtTelefono2, "txtTelefono2")
        Me.txtTelefono2.LabelAutoSize = False
        Me.txtTelefono2.LabelWidth = 0
        Me.txtTelefono2.LongMin = 0
        Me.txtTelefono2.Mayusculas = False
        Me.txtTelefono2.Multilinea = False
        Me.txtTelefono2.Name = "txtTelefono2"
        Me.txtTelefono2.Negativos = False
        Me.txtTelefono2.PasswordChar = ""
        Me.txtTelefono2.SoloLectura = True
        Me.txtTelefono2.TexboxSelectionStart = 0
        Me.txtTelefono2.TextBoxAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtTelefono2.TextBoxBackColor = System.Drawing.Color.White
        Me.txtTelefono2.TextBoxBorderColor = System.Drawing.Color.Black
        Me.txtTelefono2.TextBoxBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTelefono2.TextBoxDisableColor = System.Drawing.Color.White
        Me.txtTelefono2.TextBoxForeColor = System.Drawing.Color.Black
        Me.txtTelefono2.TextBoxSelectionLength = 0
        Me.txtTelefono2.TipoDato = LanbeDor.LTBox.enumTipoDato.Entero
        Me.txtTelefono2.ValDef = ""
        Me.txtTelefono2.ValMax = ""
        Me.txtTelefono2.ValMin = ""
        Me.txtTelefono2.Value = CType(0, Long)
        '
        'txtTelefono1
        '
        Me.txtTelefono1.AdaptaCCC = False
        Me.txtTelefono1.AutoSalto = False
        Me.txtTelefono1.BackColor = System.Drawing.Color.Transparent
        Me.txtTelefono1.botonEnabled = False
        Me.txtTelefono1.botonTexto = ""
        Me.txtTelefono1.botonVisible = False
        Me.txtTelefono1.ButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtTelefono1.Caracteres = 9
        Me.txtTelefono1.CeroVisible = False
        Me.txtTelefono1.Decimales = 0
        Me.txtTelefono1.Field = ""
        Me.txtTelefono1.Formato = ""
        Me.txtTelefono1.Imagen = Nothing
        Me.txtTelefono1.ImagenLayout = System.Windows.Forms.ImageLayout.Stretch
        resources.ApplyResources(Me.txtTelefono1, "txtTelefono1")
        Me.txtTelefono1.LabelAutoSize = False
        Me.txtTelefono1.LabelWidth = 112
        Me.txtTelefono1.LongMin = 0
        Me.txtTelefono1.Mayusculas = False
        Me.txtTelefono1.Multilinea = False
        Me.txtTelefono1.Name = "txtTelefono1"
        Me.txtTelefono1.Negativos = False
        Me.txtTelefono1.PasswordChar = ""
        Me.txtTelefono1.SoloLectura = True
        Me.txtTelefono1.TexboxSelectionStart = 0
        Me.txtTelefono1.TextBoxAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtTelefono1.TextBoxBackColor = System.Drawing.Color.White
        Me.txtTelefono1.TextBoxBorderColor = System.Drawing.Color.Black
        Me.txtTelefono1.TextBoxBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTelefono1.TextBoxDisableColor = System.Drawing.Color.White
        Me.txtTelefono1.TextBoxForeColor = System.Drawing.Color.Black
        Me.txtTelefono1.TextBoxSelectionLength = 0
        Me.txtTelefono1.TipoDato = LanbeDor.LTBox.enumTipoDato.Entero
        Me.txtTelefono1.ValDef = ""
        Me.txtTelefono1.ValMax = ""
        Me.txtTelefono1.ValMin = ""
        Me.txtTelefono1.Value = CType(0, Long)
        '
        'txtNombre
        '
        Me.txtNombre.AdaptaCCC = False
        Me.txtNombre.AutoSalto = False
        Me.txtNombre.BackColor = System.Drawing.Color.Transparent
        Me.txtNombre.botonEnabled = False
        Me.txtNombre.botonTexto = ""
        Me.txtNombre.botonVisible = False
        Me.txtNombre.ButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtNombre.Caracteres = 0
        Me.txtNombre.CeroVisible = False
        Me.txtNombre.Decimales = 0
        Me.txtNombre.Field = ""
        Me.txtNombre.Formato = ""
        Me.txtNombre.Imagen = Nothing
        Me.txtNombre.ImagenLayout = System.Windows.Forms.ImageLayout.Stretch
        resources.ApplyResources(Me.txtNombre, "txtNombre")
        Me.txtNombre.LabelAutoSize = False
        Me.txtNombre.LabelWidth = 112
        Me.txtNombre.LongMin = 0
        Me.txtNombre.Mayusculas = False
        Me.txtNombre.Multilinea = False
        Me.txtNombre.Name = "txtNombre"
        Me.txtNombre.Negativos = False
        Me.txtNombre.PasswordChar = ""
        Me.txtNombre.SoloLectura = True
        Me.txtNombre.TexboxSelectionStart = 0
        Me.txtNombre.TextBoxAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtNombre.TextBoxBackColor = System.Drawing.Color.White
        Me.txtNombre.TextBoxBorderColor = System.Drawing.Color.Black
        Me.txtNombre.TextBoxBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNombre.TextBoxDisableColor = System.Drawing.Color.White
        Me.txtNombre.TextBoxForeColor = System.Drawing.Color.Black
        Me.txtNombre.TextBoxSelectionLength = 0
        Me.txtNombre.TipoDato = LanbeDor.LTBox.enumTipoDato.Texto
        Me.txtNombre.ValDef = ""
        Me.txtNombre.ValMax = ""
        Me.txtNombre.ValMin = ""
        Me.txtNombre.Value = ""
        '
        'txtApellidos
        '
        Me.txtApellidos.AdaptaCCC = False
        Me.txtApellidos.AutoSalto = False
        Me.txtApellidos.BackColor = System.Drawing.Color.Transparent
        Me.txtApellidos.botonEnabled = False
        Me.txtApellidos.botonTexto = ""
        Me.txtApellidos.botonVisible = False
        Me.txtApellidos.ButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtApellidos.Caracteres = 0
        Me.txtApellidos.CeroVisible = False
        Me.txtApellidos.Decimales = 0
        Me.txtApellidos.Field = ""
        Me.txtApellidos.Formato = ""
        Me.txtApellidos.Imagen = Nothing
        Me.txtApellidos.ImagenLayout = System.Windows.Forms.ImageLayout.Stretch
        resources.ApplyResources(Me.txtApellidos, "txtApellidos")
        Me.txtApellidos.LabelAutoSize = False
        Me.txtApellidos.LabelWidth = 112
        Me.txtApellidos.LongMin = 0
        Me.txtApellidos.Mayusculas = False
        Me.txtApellidos.Multilinea = False
        Me.txtApellidos.Name = "txtApellidos"
        Me.txtApellidos.Negativos = False
        Me.txtApellidos.PasswordChar = ""
        Me.txtApellidos.SoloLectura = True
        Me.txtApellidos.TexboxSelectionStart = 0
        Me.txtApellidos.TextBoxAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtApellidos.TextBoxBackColor = System.Drawing.Color.White
        Me.txtApellidos.TextBoxBorderColor = System.Drawing.Color.Black
        Me.txtApellidos.TextBoxBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtApellidos.TextBoxDisableColor = System.Drawing.Color.White
        Me.txtApellidos.TextBoxForeColor = System.Drawing.Color.Black
        Me.txtApellidos.TextBoxSelectionLength = 0
        Me.txtApellidos.TipoDato = LanbeDor.LTBox.enumTipoDato.Texto
        Me.txtApellidos.ValDef = ""
        Me.txtApellidos.ValMax = ""
        Me.txtApellidos.ValMin = ""
        Me.txtApellidos.Value = ""
        '
        'txtFechaAlta
        '
        Me.txtFechaAlta.AdaptaCCC = False
        Me.txtFechaAlta.AutoSalto = False
        Me.txtFechaAlta.BackColor = System.Drawing.Color.Transparent
        Me.txtFechaAlta.botonEnabled = False
        Me.txtFechaAlta.botonTexto = ""
        Me.txtFechaAlta.botonVisible = False
        Me.txtFechaAlta.ButtonFlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtFechaAlta.Caracteres = 0
        Me.txtFechaAlta.CeroVisible = False
        Me.txtFechaAlta.Decimales = 0
        Me.txtFechaAlta.Field = ""
        Me.txtFechaAlta.Formato = ""
        Me.txtFechaAlta.Imagen = Nothing
        Me.txtFechaAlta.ImagenLayout = System.Windows.Forms.ImageLayout.Stretch
        resources.ApplyResources(Me.txtFechaAlta, "txtFechaAlta")
        Me.txtFechaAlta.LabelAutoSize = False
        Me.txtFechaAlta.LabelWidth = 112
        Me.txtFechaAlta.LongMin = 0
        Me.txtFechaAlta.Mayusculas = False
        Me.txtFechaAlta.Multilinea = False
        Me.txtFechaAlta.Name = "txtFechaAlta"
        Me.txtFechaAlta.Negativos = False
        Me.txtFechaAlta.PasswordChar = ""
        Me.txtFechaAlta.SoloLectura = True
        Me.txtFechaAlta.TexboxSelectionStart = 0
        Me.txtFechaAlta.TextBoxAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.txtFechaAlta.TextBoxBackColor = System.Drawing.Color.White
        Me.txtFechaAlta.TextBoxBorderColor = System.Drawing.Color.Black
        Me.txtFechaAlta.TextBoxBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFechaAlta.TextBoxDisableColor = System.Drawing.Color.White
        Me.txtFechaAlta.TextBoxForeColor = System.Drawing.Color.Black
        Me.txtFechaAlta.TextBoxSelectionLength = 0
        Me.txtFechaAlta.TipoDato = LanbeDor.LTBox.enumTipoDato.Fecha
        Me.txtFechaAlta.ValDef = ""
        Me.txtFechaAlta.ValMax = ""
        Me.txtFechaAlta.ValMin = ""
        Me.txtFechaAlta.Value = resources.GetObject("txtFechaAlta.Value")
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
        Me.LtTitleBar1.Titulo = "Datos de registro"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'frmDatosCliente
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.chkNoRecibir)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LinkPolitica)
        Me.Controls.Add(Me.btoRegistrar)
        Me.Controls.Add(Me.lblTipo)
        Me.Controls.Add(Me.cbTipo)
        Me.Controls.Add(Me.txtRePass)
        Me.Controls.Add(Me.txtPass)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.txtCP)
        Me.Controls.Add(Me.txtPoblacion)
        Me.Controls.Add(Me.txtProvincia)
        Me.Controls.Add(Me.txtDomicilio)
        Me.Controls.Add(Me.txtMovil)
        Me.Controls.Add(Me.txtFax)
        Me.Controls.Add(Me.txtTelefono2)
        Me.Controls.Add(Me.txtTelefono1)
        Me.Controls.Add(Me.txtNombre)
        Me.Controls.Add(Me.txtApellidos)
        Me.Controls.Add(Me.txtFechaAlta)
        Me.Controls.Add(Me.bkOK)
        Me.Controls.Add(Me.LtTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmDatosCliente"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents bkOK As System.Windows.Forms.Button
    Friend WithEvents LtTitleBar1 As LanbeDor.LTTitleBar
    Friend WithEvents txtFechaAlta As LanbeDor.LTBox
    Friend WithEvents txtApellidos As LanbeDor.LTBox
    Friend WithEvents txtNombre As LanbeDor.LTBox
    Friend WithEvents txtTelefono1 As LanbeDor.LTBox
    Friend WithEvents txtTelefono2 As LanbeDor.LTBox
    Friend WithEvents txtFax As LanbeDor.LTBox
    Friend WithEvents txtMovil As LanbeDor.LTBox
    Friend WithEvents txtDomicilio As LanbeDor.LTBox
    Friend WithEvents txtProvincia As LanbeDor.LTBox
    Friend WithEvents txtPoblacion As LanbeDor.LTBox
    Friend WithEvents txtCP As LanbeDor.LTBox
    Friend WithEvents txtEmail As LanbeDor.LTBox
    Friend WithEvents txtRePass As LanbeDor.LTBox
    Friend WithEvents txtPass As LanbeDor.LTBox
    Friend WithEvents lblTipo As System.Windows.Forms.Label
    Friend WithEvents cbTipo As System.Windows.Forms.ComboBox
    Private WithEvents btoRegistrar As System.Windows.Forms.Button
    Friend WithEvents LinkPolitica As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkNoRecibir As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
