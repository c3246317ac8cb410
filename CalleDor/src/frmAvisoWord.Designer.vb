<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAvisoWord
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAvisoWord))
        Me.bkOK = New System.Windows.Forms.Button()
        Me.LtTitleBar1 = New LanbeDor.LTTitleBar()
        Me.rbAvisoWord = New System.Windows.Forms.RichTextBox()
        Me.chkNoMostrar = New System.Windows.Forms.CheckBox()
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
        Me.LtTitleBar1.Titulo = "Aviso"
        '
        'rbAvisoWord
        '
        Me.rbAvisoWord.AcceptsTab = True
        resources.ApplyResources(Me.rbAvisoWord, "rbAvisoWord")
        Me.rbAvisoWord.BackColor = System.Drawing.SystemColors.Control
        Me.rbAvisoWord.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rbAvisoWord.Name = "rbAvisoWord"
        Me.rbAvisoWord.ReadOnly = True
        Me.rbAvisoWord.ShowSelectionMargin = True
        '
        'chkNoMostrar
        '
        resources.ApplyResources(Me.chkNoMostrar, "chkNoMostrar")
        Me.chkNoMostrar.Name = "chkNoMostrar"
        Me.chkNoMostrar.UseVisualStyleBackColor = True
        '
        'frmAvisoWord
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.chkNoMostrar)
        Me.Controls.Add(Me.rbAvisoWord)
        Me.Controls.Add(Me.bkOK)
        Me.Controls.Add(Me.LtTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmAvisoWord"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents bkOK As System.Windows.Forms.Button
    Friend WithEvents LtTitleBar1 As LanbeDor.LTTitleBar
    Friend WithEvents rbAvisoWord As System.Windows.Forms.RichTextBox
    Friend WithEvents chkNoMostrar As System.Windows.Forms.CheckBox
End Class
