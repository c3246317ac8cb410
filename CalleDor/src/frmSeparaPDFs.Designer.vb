<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSeparaPDFs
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSeparaPDFs))
        Me.bkCancel = New System.Windows.Forms.Button()
        Me.bkOK = New System.Windows.Forms.Button()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.oPanelPaginas = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblPaginas = New System.Windows.Forms.Label()
        Me.lblEjemplo = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblTotalPaginas = New System.Windows.Forms.Label()
        Me.txtPaginas = New LanbeDor.LTTextbox()
        Me.LtTitleBar1 = New LanbeDor.LTTitleBar()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblTotalMbArchivo = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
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
        'lblInfo
        '
        resources.ApplyResources(Me.lblInfo, "lblInfo")
        Me.lblInfo.Name = "lblInfo"
        '
        'oPanelPaginas
        '
        resources.ApplyResources(Me.oPanelPaginas, "oPanelPaginas")
        Me.oPanelPaginas.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.oPanelPaginas.Name = "oPanelPaginas"
        '
        'lblPaginas
        '
        resources.ApplyResources(Me.lblPaginas, "lblPaginas")
        Me.lblPaginas.Name = "lblPaginas"
        '
        'lblEjemplo
        '
        resources.ApplyResources(Me.lblEjemplo, "lblEjemplo")
        Me.lblEjemplo.Name = "lblEjemplo"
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
        'txtPaginas
        '
        resources.ApplyResources(Me.txtPaginas, "txtPaginas")
        Me.txtPaginas.Name = "txtPaginas"
        '
        'LtTitleBar1
        '
        Me.LtTitleBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.LtTitleBar1.BotonCerrar = True
        Me.LtTitleBar1.BotonMaximizar = True
        Me.LtTitleBar1.BotonMinimizar = False
        resources.ApplyResources(Me.LtTitleBar1, "LtTitleBar1")
        Me.LtTitleBar1.Icono = Nothing
        Me.LtTitleBar1.Name = "LtTitleBar1"
        Me.LtTitleBar1.Titulo = "Formar PDF con las páginas..."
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
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.lblTotalPaginas)
        Me.Panel1.Controls.Add(Me.lblTotalMbArchivo)
        Me.Panel1.Name = "Panel1"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'frmSeparaPDFs
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.txtPaginas)
        Me.Controls.Add(Me.lblPaginas)
        Me.Controls.Add(Me.oPanelPaginas)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.bkCancel)
        Me.Controls.Add(Me.bkOK)
        Me.Controls.Add(Me.LtTitleBar1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblEjemplo)
        Me.DoubleBuffered = True
        Me.Name = "frmSeparaPDFs"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents bkCancel As Button
    Private WithEvents bkOK As Button
    Friend WithEvents LtTitleBar1 As LanbeDor.LTTitleBar
    Friend WithEvents lblInfo As Label
    Friend WithEvents oPanelPaginas As FlowLayoutPanel
    Friend WithEvents lblPaginas As Label
    Friend WithEvents lblEjemplo As Label
    Friend WithEvents txtPaginas As LanbeDor.LTTextbox
    Friend WithEvents Label3 As Label
    Friend WithEvents lblTotalPaginas As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents lblTotalMbArchivo As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label1 As Label
End Class
