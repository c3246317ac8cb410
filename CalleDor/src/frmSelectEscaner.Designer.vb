<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectEscaner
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectEscaner))
        Me.bkSetDefault = New System.Windows.Forms.Button()
        Me.label2 = New System.Windows.Forms.Label()
        Me.cbSrc = New System.Windows.Forms.ComboBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.cbScanners = New System.Windows.Forms.ComboBox()
        Me.cbNoUI = New System.Windows.Forms.CheckBox()
        Me.bkCancel = New System.Windows.Forms.Button()
        Me.bkScan = New System.Windows.Forms.Button()
        Me.oPanelLoading = New System.Windows.Forms.Panel()
        Me.lblOcupado = New System.Windows.Forms.Label()
        Me.rbEztwain = New System.Windows.Forms.RadioButton()
        Me.rbNicomsoft = New System.Windows.Forms.RadioButton()
        Me.btScannerSelector = New System.Windows.Forms.Button()
        Me.LtTitleBar1 = New LanbeDor.LTTitleBar()
        Me.chkOCR = New System.Windows.Forms.CheckBox()
        Me.oPanelLoading.SuspendLayout()
        Me.SuspendLayout()
        '
        'bkSetDefault
        '
        Me.bkSetDefault.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        resources.ApplyResources(Me.bkSetDefault, "bkSetDefault")
        Me.bkSetDefault.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.bkSetDefault.Name = "bkSetDefault"
        Me.bkSetDefault.UseVisualStyleBackColor = False
        '
        'label2
        '
        resources.ApplyResources(Me.label2, "label2")
        Me.label2.Name = "label2"
        '
        'cbSrc
        '
        Me.cbSrc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbSrc, "cbSrc")
        Me.cbSrc.FormattingEnabled = True
        Me.cbSrc.Items.AddRange(New Object() {resources.GetString("cbSrc.Items"), resources.GetString("cbSrc.Items1"), resources.GetString("cbSrc.Items2")})
        Me.cbSrc.Name = "cbSrc"
        '
        'label1
        '
        resources.ApplyResources(Me.label1, "label1")
        Me.label1.Name = "label1"
        '
        'cbScanners
        '
        Me.cbScanners.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbScanners.FormattingEnabled = True
        resources.ApplyResources(Me.cbScanners, "cbScanners")
        Me.cbScanners.Name = "cbScanners"
        '
        'cbNoUI
        '
        resources.ApplyResources(Me.cbNoUI, "cbNoUI")
        Me.cbNoUI.Name = "cbNoUI"
        Me.cbNoUI.UseVisualStyleBackColor = True
        '
        'bkCancel
        '
        Me.bkCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        resources.ApplyResources(Me.bkCancel, "bkCancel")
        Me.bkCancel.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.bkCancel.Name = "bkCancel"
        Me.bkCancel.UseVisualStyleBackColor = False
        '
        'bkScan
        '
        Me.bkScan.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        resources.ApplyResources(Me.bkScan, "bkScan")
        Me.bkScan.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.bkScan.Name = "bkScan"
        Me.bkScan.UseVisualStyleBackColor = False
        '
        'oPanelLoading
        '
        Me.oPanelLoading.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.oPanelLoading.Controls.Add(Me.lblOcupado)
        resources.ApplyResources(Me.oPanelLoading, "oPanelLoading")
        Me.oPanelLoading.Name = "oPanelLoading"
        '
        'lblOcupado
        '
        Me.lblOcupado.Cursor = System.Windows.Forms.Cursors.WaitCursor
        resources.ApplyResources(Me.lblOcupado, "lblOcupado")
        Me.lblOcupado.ForeColor = System.Drawing.Color.White
        Me.lblOcupado.Name = "lblOcupado"
        '
        'rbEztwain
        '
        resources.ApplyResources(Me.rbEztwain, "rbEztwain")
        Me.rbEztwain.Checked = True
        Me.rbEztwain.Name = "rbEztwain"
        Me.rbEztwain.TabStop = True
        Me.rbEztwain.UseVisualStyleBackColor = True
        '
        'rbNicomsoft
        '
        resources.ApplyResources(Me.rbNicomsoft, "rbNicomsoft")
        Me.rbNicomsoft.Name = "rbNicomsoft"
        Me.rbNicomsoft.UseVisualStyleBackColor = True
        '
        'btScannerSelector
        '
        Me.btScannerSelector.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        resources.ApplyResources(Me.btScannerSelector, "btScannerSelector")
        Me.btScannerSelector.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btScannerSelector.Name = "btScannerSelector"
        Me.btScannerSelector.UseVisualStyleBackColor = False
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
        Me.LtTitleBar1.Titulo = "Escáner"
        '
        'chkOCR
        '
        resources.ApplyResources(Me.chkOCR, "chkOCR")
        Me.chkOCR.Name = "chkOCR"
        Me.chkOCR.UseVisualStyleBackColor = True
        '
        'frmSelectEscaner
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.btScannerSelector)
        Me.Controls.Add(Me.rbNicomsoft)
        Me.Controls.Add(Me.rbEztwain)
        Me.Controls.Add(Me.oPanelLoading)
        Me.Controls.Add(Me.bkSetDefault)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.cbSrc)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.cbScanners)
        Me.Controls.Add(Me.chkOCR)
        Me.Controls.Add(Me.cbNoUI)
        Me.Controls.Add(Me.bkCancel)
        Me.Controls.Add(Me.bkScan)
        Me.Controls.Add(Me.LtTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSelectEscaner"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.oPanelLoading.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents bkSetDefault As System.Windows.Forms.Button
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents cbSrc As System.Windows.Forms.ComboBox
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents cbScanners As System.Windows.Forms.ComboBox
    Private WithEvents cbNoUI As System.Windows.Forms.CheckBox
    Private WithEvents bkCancel As System.Windows.Forms.Button
    Private WithEvents bkScan As System.Windows.Forms.Button
    Friend WithEvents LtTitleBar1 As LanbeDor.LTTitleBar
    Friend WithEvents oPanelLoading As System.Windows.Forms.Panel
    Friend WithEvents lblOcupado As System.Windows.Forms.Label
    Friend WithEvents rbEztwain As System.Windows.Forms.RadioButton
    Friend WithEvents rbNicomsoft As System.Windows.Forms.RadioButton
    Private WithEvents btScannerSelector As System.Windows.Forms.Button
    Private WithEvents chkOCR As System.Windows.Forms.CheckBox
End Class
