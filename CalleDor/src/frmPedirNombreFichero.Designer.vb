<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPedirNombreFichero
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPedirNombreFichero))
        Me.bkOK = New System.Windows.Forms.Button()
        Me.LtTitleBar1 = New LanbeDor.LTTitleBar()
        Me.btoCancelar = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.txtTexto = New System.Windows.Forms.TextBox()
        Me.lblNombreFichero = New System.Windows.Forms.Label()
        Me.lblRuta = New System.Windows.Forms.Label()
        Me.lvAttachment = New System.Windows.Forms.ListView()
        Me.Archivo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Modificacion = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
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
        Me.LtTitleBar1.Titulo = "Guardar como..."
        '
        'btoCancelar
        '
        resources.ApplyResources(Me.btoCancelar, "btoCancelar")
        Me.btoCancelar.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btoCancelar.ForeColor = System.Drawing.Color.White
        Me.btoCancelar.Name = "btoCancelar"
        Me.btoCancelar.UseVisualStyleBackColor = False
        '
        'txtTexto
        '
        resources.ApplyResources(Me.txtTexto, "txtTexto")
        Me.txtTexto.Name = "txtTexto"
        '
        'lblNombreFichero
        '
        resources.ApplyResources(Me.lblNombreFichero, "lblNombreFichero")
        Me.lblNombreFichero.Name = "lblNombreFichero"
        '
        'lblRuta
        '
        resources.ApplyResources(Me.lblRuta, "lblRuta")
        Me.lblRuta.Name = "lblRuta"
        '
        'lvAttachment
        '
        Me.lvAttachment.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvAttachment.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Archivo, Me.Modificacion})
        Me.lvAttachment.FullRowSelect = True
        Me.lvAttachment.GridLines = True
        resources.ApplyResources(Me.lvAttachment, "lvAttachment")
        Me.lvAttachment.MultiSelect = False
        Me.lvAttachment.Name = "lvAttachment"
        Me.lvAttachment.UseCompatibleStateImageBehavior = False
        Me.lvAttachment.View = System.Windows.Forms.View.Details
        '
        'Archivo
        '
        resources.ApplyResources(Me.Archivo, "Archivo")
        '
        'Modificacion
        '
        resources.ApplyResources(Me.Modificacion, "Modificacion")
        '
        'frmPedirNombreFichero
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.lvAttachment)
        Me.Controls.Add(Me.lblRuta)
        Me.Controls.Add(Me.lblNombreFichero)
        Me.Controls.Add(Me.txtTexto)
        Me.Controls.Add(Me.btoCancelar)
        Me.Controls.Add(Me.bkOK)
        Me.Controls.Add(Me.LtTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmPedirNombreFichero"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents bkOK As Button
    Friend WithEvents LtTitleBar1 As LanbeDor.LTTitleBar
    Private WithEvents btoCancelar As Button
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents txtTexto As TextBox
    Friend WithEvents lblNombreFichero As Label
    Friend WithEvents lblRuta As Label
    Friend WithEvents lvAttachment As ListView
    Friend WithEvents Archivo As ColumnHeader
    Friend WithEvents Modificacion As ColumnHeader
End Class
