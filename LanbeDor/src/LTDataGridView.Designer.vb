<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LTDataGridView
    Inherits System.Windows.Forms.UserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.PanScroll = New System.Windows.Forms.Panel()
        Me.LTVScrollBar = New System.Windows.Forms.VScrollBar()
        Me.btnPrincipio = New System.Windows.Forms.Button()
        Me.btnFin = New System.Windows.Forms.Button()
        Me.LTToolTipRegistro = New System.Windows.Forms.ToolTip(Me.components)
        Me.LTDataGrid = New System.Windows.Forms.DataGridView()
        Me.PanScroll.SuspendLayout()
        CType(Me.LTDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanScroll
        '
        Me.PanScroll.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PanScroll.Controls.Add(Me.LTVScrollBar)
        Me.PanScroll.Controls.Add(Me.btnPrincipio)
        Me.PanScroll.Controls.Add(Me.btnFin)
        Me.PanScroll.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanScroll.Location = New System.Drawing.Point(421, 0)
        Me.PanScroll.Name = "PanScroll"
        Me.PanScroll.Size = New System.Drawing.Size(17, 256)
        Me.PanScroll.TabIndex = 1
        '
        'LTVScrollBar
        '
        Me.LTVScrollBar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LTVScrollBar.Location = New System.Drawing.Point(0, 18)
        Me.LTVScrollBar.Minimum = 1
        Me.LTVScrollBar.Name = "LTVScrollBar"
        Me.LTVScrollBar.Size = New System.Drawing.Size(17, 220)
        Me.LTVScrollBar.TabIndex = 1
        Me.LTToolTipRegistro.SetToolTip(Me.LTVScrollBar, "Registro de ")
        Me.LTVScrollBar.Value = 1
        '
        'btnPrincipio
        '
        Me.btnPrincipio.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnPrincipio.BackgroundImage = My.Resources.Resources.FlechaPagAnt
        Me.btnPrincipio.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnPrincipio.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnPrincipio.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnPrincipio.FlatAppearance.BorderSize = 0
        Me.btnPrincipio.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPrincipio.Location = New System.Drawing.Point(0, 0)
        Me.btnPrincipio.Name = "btnPrincipio"
        Me.btnPrincipio.Size = New System.Drawing.Size(17, 18)
        Me.btnPrincipio.TabIndex = 2
        Me.btnPrincipio.TabStop = False
        Me.LTToolTipRegistro.SetToolTip(Me.btnPrincipio, "Ir a Primer Registro")
        Me.btnPrincipio.UseVisualStyleBackColor = False
        '
        'btnFin
        '
        Me.btnFin.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnFin.BackgroundImage = My.Resources.Resources.FlechaPagSig
        Me.btnFin.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnFin.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnFin.FlatAppearance.BorderSize = 0
        Me.btnFin.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFin.Location = New System.Drawing.Point(0, 238)
        Me.btnFin.Name = "btnFin"
        Me.btnFin.Size = New System.Drawing.Size(17, 18)
        Me.btnFin.TabIndex = 1
        Me.btnFin.TabStop = False
        Me.LTToolTipRegistro.SetToolTip(Me.btnFin, "Ir a Ultimo Registro")
        Me.btnFin.UseVisualStyleBackColor = False
        '
        'LTToolTipRegistro
        '
        Me.LTToolTipRegistro.AutoPopDelay = 15000
        Me.LTToolTipRegistro.BackColor = System.Drawing.Color.White
        Me.LTToolTipRegistro.InitialDelay = 400
        Me.LTToolTipRegistro.ReshowDelay = 100
        '
        'LTDataGrid
        '
        Me.LTDataGrid.AllowUserToAddRows = False
        Me.LTDataGrid.AllowUserToDeleteRows = False
        Me.LTDataGrid.AllowUserToOrderColumns = True
        Me.LTDataGrid.AllowUserToResizeRows = False
        Me.LTDataGrid.BackgroundColor = System.Drawing.Color.White
        Me.LTDataGrid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LTDataGrid.CausesValidation = False
        Me.LTDataGrid.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.SteelBlue
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(159, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(219, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LTDataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.LTDataGrid.ColumnHeadersHeight = 20
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(255, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.LTDataGrid.DefaultCellStyle = DataGridViewCellStyle2
        Me.LTDataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LTDataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.LTDataGrid.EnableHeadersVisualStyles = False
        Me.LTDataGrid.GridColor = System.Drawing.Color.SteelBlue
        Me.LTDataGrid.Location = New System.Drawing.Point(0, 0)
        Me.LTDataGrid.Name = "LTDataGrid"
        Me.LTDataGrid.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.DarkRed
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LTDataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.LTDataGrid.RowHeadersVisible = False
        Me.LTDataGrid.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.LTDataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.LTDataGrid.Size = New System.Drawing.Size(421, 256)
        Me.LTDataGrid.TabIndex = 0
        '
        'LTDataGridView
        '
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.LTDataGrid)
        Me.Controls.Add(Me.PanScroll)
        Me.DoubleBuffered = True
        Me.Name = "LTDataGridView"
        Me.Size = New System.Drawing.Size(438, 256)
        Me.PanScroll.ResumeLayout(False)
        CType(Me.LTDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanScroll As System.Windows.Forms.Panel
    Friend WithEvents LTVScrollBar As System.Windows.Forms.VScrollBar
    Friend WithEvents btnPrincipio As System.Windows.Forms.Button
    Friend WithEvents btnFin As System.Windows.Forms.Button
    Friend WithEvents LTToolTipRegistro As System.Windows.Forms.ToolTip
    Public WithEvents LTDataGrid As System.Windows.Forms.DataGridView

End Class
