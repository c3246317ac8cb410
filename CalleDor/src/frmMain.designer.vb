Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.tbControl = New LanbeDor.LTTabControl(Me.components)
        Me.tbPageInicio = New System.Windows.Forms.TabPage()
        Me.tbPageDocumentos = New System.Windows.Forms.TabPage()
        Me.pMsgBox = New System.Windows.Forms.Panel()
        Me.LtTitleBarMsgBox = New LanbeDor.LTTitleBar()
        Me.btnNo = New System.Windows.Forms.Button()
        Me.btnSi = New System.Windows.Forms.Button()
        Me.lblMensaje = New System.Windows.Forms.Label()
        Me.LtTitleBar1 = New LanbeDor.LTTitleBar()
        Me.oTimer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lnkAcercade = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.lnkCursos = New System.Windows.Forms.LinkLabel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pbItaly = New System.Windows.Forms.PictureBox()
        Me.pbPortugal = New System.Windows.Forms.PictureBox()
        Me.pbFrance = New System.Windows.Forms.PictureBox()
        Me.pbAleman = New System.Windows.Forms.PictureBox()
        Me.pbCatalan = New System.Windows.Forms.PictureBox()
        Me.pbEnglish = New System.Windows.Forms.PictureBox()
        Me.pbSpain = New System.Windows.Forms.PictureBox()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.tbControl.SuspendLayout()
        Me.pMsgBox.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.pbItaly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbPortugal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbFrance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbAleman, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbCatalan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbEnglish, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbSpain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbControl
        '
        Me.tbControl.AlineacionTexto = System.Drawing.StringAlignment.Center
        Me.tbControl.ColorPestañaBoton = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.tbControl.ColorPestañaDisabled = System.Drawing.Color.Silver
        Me.tbControl.ColorTextoPestañaDisabled = System.Drawing.Color.Black
        Me.tbControl.Controls.Add(Me.tbPageInicio)
        Me.tbControl.Controls.Add(Me.tbPageDocumentos)
        Me.tbControl.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.tbControl, "tbControl")
        Me.tbControl.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tbControl.FillTabs = False
        Me.tbControl.FuenteDisabled = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbControl.Name = "tbControl"
        Me.tbControl.SelectedIndex = 0
        Me.tbControl.Tag = "Activo"
        '
        'tbPageInicio
        '
        Me.tbPageInicio.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        resources.ApplyResources(Me.tbPageInicio, "tbPageInicio")
        Me.tbPageInicio.Name = "tbPageInicio"
        '
        'tbPageDocumentos
        '
        Me.tbPageDocumentos.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        resources.ApplyResources(Me.tbPageDocumentos, "tbPageDocumentos")
        Me.tbPageDocumentos.Name = "tbPageDocumentos"
        '
        'pMsgBox
        '
        Me.pMsgBox.BackColor = System.Drawing.SystemColors.Control
        Me.pMsgBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pMsgBox.Controls.Add(Me.LtTitleBarMsgBox)
        Me.pMsgBox.Controls.Add(Me.btnNo)
        Me.pMsgBox.Controls.Add(Me.btnSi)
        Me.pMsgBox.Controls.Add(Me.lblMensaje)
        resources.ApplyResources(Me.pMsgBox, "pMsgBox")
        Me.pMsgBox.Name = "pMsgBox"
        '
        'LtTitleBarMsgBox
        '
        Me.LtTitleBarMsgBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.LtTitleBarMsgBox.BotonCerrar = False
        Me.LtTitleBarMsgBox.BotonMaximizar = False
        Me.LtTitleBarMsgBox.BotonMinimizar = False
        resources.ApplyResources(Me.LtTitleBarMsgBox, "LtTitleBarMsgBox")
        Me.LtTitleBarMsgBox.Icono = Nothing
        Me.LtTitleBarMsgBox.Name = "LtTitleBarMsgBox"
        Me.LtTitleBarMsgBox.Titulo = "SolroLia"
        '
        'btnNo
        '
        resources.ApplyResources(Me.btnNo, "btnNo")
        Me.btnNo.Name = "btnNo"
        Me.btnNo.UseVisualStyleBackColor = True
        '
        'btnSi
        '
        resources.ApplyResources(Me.btnSi, "btnSi")
        Me.btnSi.Name = "btnSi"
        Me.btnSi.UseVisualStyleBackColor = True
        '
        'lblMensaje
        '
        resources.ApplyResources(Me.lblMensaje, "lblMensaje")
        Me.lblMensaje.Name = "lblMensaje"
        '
        'LtTitleBar1
        '
        Me.LtTitleBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.LtTitleBar1.BotonCerrar = True
        Me.LtTitleBar1.BotonMaximizar = True
        Me.LtTitleBar1.BotonMinimizar = True
        resources.ApplyResources(Me.LtTitleBar1, "LtTitleBar1")
        Me.LtTitleBar1.Icono = Nothing
        Me.LtTitleBar1.Name = "LtTitleBar1"
        Me.LtTitleBar1.Titulo = "SolroLia"
        '
        'oTimer1
        '
        Me.oTimer1.Interval = 600
        '
        'lnkAcercade
        '
        resources.ApplyResources(Me.lnkAcercade, "lnkAcercade")
        Me.lnkAcercade.LinkColor = System.Drawing.Color.Black
        Me.lnkAcercade.Name = "lnkAcercade"
        Me.lnkAcercade.TabStop = True
        '
        'LinkLabel1
        '
        resources.ApplyResources(Me.LinkLabel1, "LinkLabel1")
        Me.LinkLabel1.LinkColor = System.Drawing.Color.Black
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.TabStop = True
        '
        'lnkCursos
        '
        resources.ApplyResources(Me.lnkCursos, "lnkCursos")
        Me.lnkCursos.LinkColor = System.Drawing.Color.Black
        Me.lnkCursos.Name = "lnkCursos"
        Me.lnkCursos.TabStop = True
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.pbItaly)
        Me.Panel1.Controls.Add(Me.pbPortugal)
        Me.Panel1.Controls.Add(Me.pbFrance)
        Me.Panel1.Controls.Add(Me.pbAleman)
        Me.Panel1.Controls.Add(Me.pbCatalan)
        Me.Panel1.Controls.Add(Me.pbEnglish)
        Me.Panel1.Controls.Add(Me.pbSpain)
        Me.Panel1.Name = "Panel1"
        '
        'pbItaly
        '
        Me.pbItaly.BackColor = System.Drawing.Color.Transparent
        Me.pbItaly.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbItaly.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbItaly.Image = My.Resources.it
        resources.ApplyResources(Me.pbItaly, "pbItaly")
        Me.pbItaly.Name = "pbItaly"
        Me.pbItaly.TabStop = False
        '
        'pbPortugal
        '
        Me.pbPortugal.BackColor = System.Drawing.Color.Transparent
        Me.pbPortugal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbPortugal.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbPortugal.Image = My.Resources.pt
        resources.ApplyResources(Me.pbPortugal, "pbPortugal")
        Me.pbPortugal.Name = "pbPortugal"
        Me.pbPortugal.TabStop = False
        '
        'pbFrance
        '
        Me.pbFrance.BackColor = System.Drawing.Color.Transparent
        Me.pbFrance.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbFrance.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbFrance.Image = My.Resources.fr
        resources.ApplyResources(Me.pbFrance, "pbFrance")
        Me.pbFrance.Name = "pbFrance"
        Me.pbFrance.TabStop = False
        '
        'pbAleman
        '
        Me.pbAleman.BackColor = System.Drawing.Color.Transparent
        Me.pbAleman.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbAleman.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbAleman.Image = My.Resources.de
        resources.ApplyResources(Me.pbAleman, "pbAleman")
        Me.pbAleman.Name = "pbAleman"
        Me.pbAleman.TabStop = False
        '
        'pbCatalan
        '
        Me.pbCatalan.BackColor = System.Drawing.Color.Transparent
        Me.pbCatalan.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbCatalan.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbCatalan.Image = My.Resources.ca
        resources.ApplyResources(Me.pbCatalan, "pbCatalan")
        Me.pbCatalan.Name = "pbCatalan"
        Me.pbCatalan.TabStop = False
        '
        'pbEnglish
        '
        Me.pbEnglish.BackColor = System.Drawing.Color.Transparent
        Me.pbEnglish.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbEnglish.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbEnglish.Image = My.Resources.gb
        resources.ApplyResources(Me.pbEnglish, "pbEnglish")
        Me.pbEnglish.Name = "pbEnglish"
        Me.pbEnglish.TabStop = False
        '
        'pbSpain
        '
        Me.pbSpain.BackColor = System.Drawing.Color.Transparent
        Me.pbSpain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbSpain.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbSpain.Image = My.Resources.es
        resources.ApplyResources(Me.pbSpain, "pbSpain")
        Me.pbSpain.Name = "pbSpain"
        Me.pbSpain.TabStop = False
        '
        'frmMain
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.pMsgBox)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lnkCursos)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.lnkAcercade)
        Me.Controls.Add(Me.tbControl)
        Me.Controls.Add(Me.LtTitleBar1)
        Me.DoubleBuffered = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.tbControl.ResumeLayout(False)
        Me.pMsgBox.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.pbItaly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbPortugal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbFrance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbAleman, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbCatalan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbEnglish, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbSpain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LtTitleBar1 As LanbeDor.LTTitleBar
    Friend WithEvents tbControl As LanbeDor.LTTabControl
    Friend WithEvents tbPageDocumentos As System.Windows.Forms.TabPage
    Friend WithEvents oTimer1 As System.Windows.Forms.Timer
    Friend WithEvents lnkAcercade As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkCursos As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pbItaly As System.Windows.Forms.PictureBox
    Friend WithEvents pbPortugal As System.Windows.Forms.PictureBox
    Friend WithEvents pbFrance As System.Windows.Forms.PictureBox
    Friend WithEvents pbAleman As System.Windows.Forms.PictureBox
    Friend WithEvents pbCatalan As System.Windows.Forms.PictureBox
    Friend WithEvents pbEnglish As System.Windows.Forms.PictureBox
    Friend WithEvents pbSpain As System.Windows.Forms.PictureBox
    Friend WithEvents tbPageInicio As System.Windows.Forms.TabPage
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents pMsgBox As System.Windows.Forms.Panel
    Friend WithEvents btnNo As System.Windows.Forms.Button
    Friend WithEvents btnSi As System.Windows.Forms.Button
    Friend WithEvents LtTitleBarMsgBox As LanbeDor.LTTitleBar
    Friend WithEvents lblMensaje As System.Windows.Forms.Label

End Class
