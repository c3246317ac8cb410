<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectorCertificados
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectorCertificados))
        Me.bkCancel = New System.Windows.Forms.Button()
        Me.bkOK = New System.Windows.Forms.Button()
        Me.label1 = New System.Windows.Forms.Label()
        Me.cbCertificados = New System.Windows.Forms.ComboBox()
        Me.LtTitleBar1 = New LanbeDor.LTTitleBar()
        Me.lblHash = New System.Windows.Forms.Label()
        Me.cbHash = New System.Windows.Forms.ComboBox()
        Me.btoRecarga = New System.Windows.Forms.Button()
        Me.chkAllowPdf = New System.Windows.Forms.CheckBox()
        Me.chkFirmaVisible = New System.Windows.Forms.CheckBox()
        Me.btoPosicionFirma = New System.Windows.Forms.Button()
        Me.cbPosicionFirma = New System.Windows.Forms.ComboBox()
        Me.rbFirmaManual = New System.Windows.Forms.RadioButton()
        Me.rbSemiAutomatica = New System.Windows.Forms.RadioButton()
        Me.btoFirmaHolografica = New System.Windows.Forms.Button()
        Me.btoImagenFirma = New System.Windows.Forms.Button()
        Me.opFile = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'bkCancel
        '
        Me.bkCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        resources.ApplyResources(Me.bkCancel, "bkCancel")
        Me.bkCancel.ForeColor = System.Drawing.Color.White
        Me.bkCancel.Name = "bkCancel"
        Me.bkCancel.UseVisualStyleBackColor = False
        '
        'bkOK
        '
        Me.bkOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        resources.ApplyResources(Me.bkOK, "bkOK")
        Me.bkOK.ForeColor = System.Drawing.Color.White
        Me.bkOK.Name = "bkOK"
        Me.bkOK.UseVisualStyleBackColor = False
        '
        'label1
        '
        resources.ApplyResources(Me.label1, "label1")
        Me.label1.Name = "label1"
        '
        'cbCertificados
        '
        resources.ApplyResources(Me.cbCertificados, "cbCertificados")
        Me.cbCertificados.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCertificados.FormattingEnabled = True
        Me.cbCertificados.Name = "cbCertificados"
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
        Me.LtTitleBar1.Titulo = "Lista de certificados"
        '
        'lblHash
        '
        resources.ApplyResources(Me.lblHash, "lblHash")
        Me.lblHash.Name = "lblHash"
        '
        'cbHash
        '
        Me.cbHash.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHash.FormattingEnabled = True
        Me.cbHash.Items.AddRange(New Object() {resources.GetString("cbHash.Items"), resources.GetString("cbHash.Items1"), resources.GetString("cbHash.Items2"), resources.GetString("cbHash.Items3")})
        resources.ApplyResources(Me.cbHash, "cbHash")
        Me.cbHash.Name = "cbHash"
        '
        'btoRecarga
        '
        Me.btoRecarga.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        resources.ApplyResources(Me.btoRecarga, "btoRecarga")
        Me.btoRecarga.ForeColor = System.Drawing.Color.White
        Me.btoRecarga.Name = "btoRecarga"
        Me.btoRecarga.UseVisualStyleBackColor = False
        '
        'chkAllowPdf
        '
        resources.ApplyResources(Me.chkAllowPdf, "chkAllowPdf")
        Me.chkAllowPdf.Name = "chkAllowPdf"
        Me.chkAllowPdf.UseVisualStyleBackColor = True
        '
        'chkFirmaVisible
        '
        resources.ApplyResources(Me.chkFirmaVisible, "chkFirmaVisible")
        Me.chkFirmaVisible.Checked = True
        Me.chkFirmaVisible.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFirmaVisible.Name = "chkFirmaVisible"
        Me.chkFirmaVisible.UseVisualStyleBackColor = True
        '
        'btoPosicionFirma
        '
        Me.btoPosicionFirma.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        resources.ApplyResources(Me.btoPosicionFirma, "btoPosicionFirma")
        Me.btoPosicionFirma.ForeColor = System.Drawing.Color.White
        Me.btoPosicionFirma.Name = "btoPosicionFirma"
        Me.btoPosicionFirma.UseVisualStyleBackColor = False
        '
        'cbPosicionFirma
        '
        Me.cbPosicionFirma.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPosicionFirma.FormattingEnabled = True
        Me.cbPosicionFirma.Items.AddRange(New Object() {resources.GetString("cbPosicionFirma.Items"), resources.GetString("cbPosicionFirma.Items1"), resources.GetString("cbPosicionFirma.Items2"), resources.GetString("cbPosicionFirma.Items3")})
        resources.ApplyResources(Me.cbPosicionFirma, "cbPosicionFirma")
        Me.cbPosicionFirma.Name = "cbPosicionFirma"
        '
        'rbFirmaManual
        '
        resources.ApplyResources(Me.rbFirmaManual, "rbFirmaManual")
        Me.rbFirmaManual.Name = "rbFirmaManual"
        Me.rbFirmaManual.UseVisualStyleBackColor = True
        '
        'rbSemiAutomatica
        '
        Me.rbSemiAutomatica.Checked = True
        resources.ApplyResources(Me.rbSemiAutomatica, "rbSemiAutomatica")
        Me.rbSemiAutomatica.Name = "rbSemiAutomatica"
        Me.rbSemiAutomatica.TabStop = True
        Me.rbSemiAutomatica.UseVisualStyleBackColor = True
        '
        'btoFirmaHolografica
        '
        Me.btoFirmaHolografica.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        resources.ApplyResources(Me.btoFirmaHolografica, "btoFirmaHolografica")
        Me.btoFirmaHolografica.ForeColor = System.Drawing.Color.White
        Me.btoFirmaHolografica.Name = "btoFirmaHolografica"
        Me.btoFirmaHolografica.UseVisualStyleBackColor = False
        '
        'btoImagenFirma
        '
        Me.btoImagenFirma.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        resources.ApplyResources(Me.btoImagenFirma, "btoImagenFirma")
        Me.btoImagenFirma.ForeColor = System.Drawing.Color.White
        Me.btoImagenFirma.Name = "btoImagenFirma"
        Me.btoImagenFirma.UseVisualStyleBackColor = False
        '
        'opFile
        '
        resources.ApplyResources(Me.opFile, "opFile")
        '
        'frmSelectorCertificados
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.btoImagenFirma)
        Me.Controls.Add(Me.btoFirmaHolografica)
        Me.Controls.Add(Me.rbSemiAutomatica)
        Me.Controls.Add(Me.rbFirmaManual)
        Me.Controls.Add(Me.cbPosicionFirma)
        Me.Controls.Add(Me.btoPosicionFirma)
        Me.Controls.Add(Me.chkFirmaVisible)
        Me.Controls.Add(Me.chkAllowPdf)
        Me.Controls.Add(Me.btoRecarga)
        Me.Controls.Add(Me.cbHash)
        Me.Controls.Add(Me.lblHash)
        Me.Controls.Add(Me.cbCertificados)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.bkCancel)
        Me.Controls.Add(Me.bkOK)
        Me.Controls.Add(Me.LtTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSelectorCertificados"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents bkCancel As System.Windows.Forms.Button
    Private WithEvents bkOK As System.Windows.Forms.Button
    Friend WithEvents LtTitleBar1 As LanbeDor.LTTitleBar
    Private WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents cbCertificados As System.Windows.Forms.ComboBox
    Friend WithEvents lblHash As System.Windows.Forms.Label
    Friend WithEvents cbHash As System.Windows.Forms.ComboBox
    Private WithEvents btoRecarga As System.Windows.Forms.Button
    Friend WithEvents chkAllowPdf As System.Windows.Forms.CheckBox
    Friend WithEvents chkFirmaVisible As System.Windows.Forms.CheckBox
    Private WithEvents btoPosicionFirma As System.Windows.Forms.Button
    Friend WithEvents cbPosicionFirma As System.Windows.Forms.ComboBox
    Friend WithEvents rbFirmaManual As System.Windows.Forms.RadioButton
    Friend WithEvents rbSemiAutomatica As System.Windows.Forms.RadioButton
    Private WithEvents btoFirmaHolografica As System.Windows.Forms.Button
    Private WithEvents btoImagenFirma As System.Windows.Forms.Button
    Friend WithEvents opFile As System.Windows.Forms.OpenFileDialog
End Class
