<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUnirPDFs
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUnirPDFs))
        Me.bkCancel = New System.Windows.Forms.Button()
        Me.bkOK = New System.Windows.Forms.Button()
        Me.LtTitleBar1 = New LanbeDor.LTTitleBar()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.lstPDFs = New System.Windows.Forms.ListBox()
        Me.btoAnadir = New System.Windows.Forms.Button()
        Me.btoQuitar = New System.Windows.Forms.Button()
        Me.btoSubir = New System.Windows.Forms.Button()
        Me.btoBajar = New System.Windows.Forms.Button()
        Me.opFile = New System.Windows.Forms.OpenFileDialog()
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
        'LtTitleBar1
        '
        Me.LtTitleBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.LtTitleBar1.BotonCerrar = True
        Me.LtTitleBar1.BotonMaximizar = False
        Me.LtTitleBar1.BotonMinimizar = False
        resources.ApplyResources(Me.LtTitleBar1, "LtTitleBar1")
        Me.LtTitleBar1.Icono = Nothing
        Me.LtTitleBar1.Name = "LtTitleBar1"
        Me.LtTitleBar1.Titulo = "Formar PDF con los Pdfs..."
        '
        'lblInfo
        '
        resources.ApplyResources(Me.lblInfo, "lblInfo")
        Me.lblInfo.Name = "lblInfo"
        '
        'lstPDFs
        '
        Me.lstPDFs.FormattingEnabled = True
        resources.ApplyResources(Me.lstPDFs, "lstPDFs")
        Me.lstPDFs.Name = "lstPDFs"
        '
        'btoAnadir
        '
        resources.ApplyResources(Me.btoAnadir, "btoAnadir")
        Me.btoAnadir.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoAnadir.ForeColor = System.Drawing.Color.White
        Me.btoAnadir.Name = "btoAnadir"
        Me.btoAnadir.UseVisualStyleBackColor = False
        '
        'btoQuitar
        '
        resources.ApplyResources(Me.btoQuitar, "btoQuitar")
        Me.btoQuitar.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoQuitar.ForeColor = System.Drawing.Color.White
        Me.btoQuitar.Name = "btoQuitar"
        Me.btoQuitar.UseVisualStyleBackColor = False
        '
        'btoSubir
        '
        resources.ApplyResources(Me.btoSubir, "btoSubir")
        Me.btoSubir.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoSubir.ForeColor = System.Drawing.Color.White
        Me.btoSubir.Name = "btoSubir"
        Me.btoSubir.UseVisualStyleBackColor = False
        '
        'btoBajar
        '
        resources.ApplyResources(Me.btoBajar, "btoBajar")
        Me.btoBajar.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoBajar.ForeColor = System.Drawing.Color.White
        Me.btoBajar.Name = "btoBajar"
        Me.btoBajar.UseVisualStyleBackColor = False
        '
        'opFile
        '
        resources.ApplyResources(Me.opFile, "opFile")
        '
        'frmUnirPDFs
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.btoBajar)
        Me.Controls.Add(Me.btoSubir)
        Me.Controls.Add(Me.btoQuitar)
        Me.Controls.Add(Me.btoAnadir)
        Me.Controls.Add(Me.lstPDFs)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.bkCancel)
        Me.Controls.Add(Me.bkOK)
        Me.Controls.Add(Me.LtTitleBar1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmUnirPDFs"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents bkCancel As Button
    Private WithEvents bkOK As Button
    Friend WithEvents LtTitleBar1 As LanbeDor.LTTitleBar
    Friend WithEvents lblInfo As Label
    Friend WithEvents lstPDFs As ListBox
    Private WithEvents btoAnadir As Button
    Private WithEvents btoQuitar As Button
    Private WithEvents btoSubir As Button
    Private WithEvents btoBajar As Button
    Friend WithEvents opFile As OpenFileDialog
End Class
