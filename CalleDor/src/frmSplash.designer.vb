<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSplash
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSplash))
        Me.btoAceptar = New System.Windows.Forms.Button()
        Me.lblContraseña = New System.Windows.Forms.Label()
        Me.lblUsuario = New System.Windows.Forms.Label()
        Me.lnkRecordar = New System.Windows.Forms.LinkLabel()
        Me.oPanelLogin = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtContraseña = New LanbeDor.LTTextbox()
        Me.txtUsuario = New LanbeDor.LTTextbox()
        Me.oPanelInicio = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lblRegistro = New System.Windows.Forms.LinkLabel()
        Me.LinkRecordar = New System.Windows.Forms.LinkLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lnkInicioSession = New System.Windows.Forms.LinkLabel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.oPanelRecordar = New System.Windows.Forms.Panel()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtEmailRecordar = New LanbeDor.LTTextbox()
        Me.btoRecordar = New System.Windows.Forms.Button()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.oPicFondo = New System.Windows.Forms.PictureBox()
        Me.btoClose = New System.Windows.Forms.Button()
        Me.pbFrance = New System.Windows.Forms.PictureBox()
        Me.pbAleman = New System.Windows.Forms.PictureBox()
        Me.pbCatalan = New System.Windows.Forms.PictureBox()
        Me.pbEnglish = New System.Windows.Forms.PictureBox()
        Me.pbSpain = New System.Windows.Forms.PictureBox()
        Me.pbItaly = New System.Windows.Forms.PictureBox()
        Me.pbPortugal = New System.Windows.Forms.PictureBox()
        Me.oPanelLogin.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.oPanelInicio.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.oPanelRecordar.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel6.SuspendLayout()
        CType(Me.oPicFondo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.oPicFondo.SuspendLayout()
        CType(Me.pbFrance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbAleman, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbCatalan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbEnglish, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbSpain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbItaly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbPortugal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btoAceptar
        '
        Me.btoAceptar.BackColor = System.Drawing.SystemColors.ControlLight
        resources.ApplyResources(Me.btoAceptar, "btoAceptar")
        Me.btoAceptar.Name = "btoAceptar"
        Me.btoAceptar.UseVisualStyleBackColor = False
        '
        'lblContraseña
        '
        resources.ApplyResources(Me.lblContraseña, "lblContraseña")
        Me.lblContraseña.BackColor = System.Drawing.Color.Transparent
        Me.lblContraseña.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblContraseña.ForeColor = System.Drawing.Color.Black
        Me.lblContraseña.Name = "lblContraseña"
        '
        'lblUsuario
        '
        resources.ApplyResources(Me.lblUsuario, "lblUsuario")
        Me.lblUsuario.BackColor = System.Drawing.Color.Transparent
        Me.lblUsuario.ForeColor = System.Drawing.Color.Black
        Me.lblUsuario.Name = "lblUsuario"
        '
        'lnkRecordar
        '
        Me.lnkRecordar.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lnkRecordar, "lnkRecordar")
        Me.lnkRecordar.Name = "lnkRecordar"
        Me.lnkRecordar.TabStop = True
        '
        'oPanelLogin
        '
        Me.oPanelLogin.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.oPanelLogin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.oPanelLogin.Controls.Add(Me.Panel2)
        Me.oPanelLogin.Controls.Add(Me.lnkRecordar)
        Me.oPanelLogin.Controls.Add(Me.txtContraseña)
        Me.oPanelLogin.Controls.Add(Me.lblUsuario)
        Me.oPanelLogin.Controls.Add(Me.txtUsuario)
        Me.oPanelLogin.Controls.Add(Me.btoAceptar)
        Me.oPanelLogin.Controls.Add(Me.lblContraseña)
        resources.ApplyResources(Me.oPanelLogin, "oPanelLogin")
        Me.oPanelLogin.Name = "oPanelLogin"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.PictureBox2)
        Me.Panel2.Controls.Add(Me.Label4)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.SysaTroPDF
        resources.ApplyResources(Me.PictureBox2, "PictureBox2")
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabStop = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Name = "Label4"
        '
        'txtContraseña
        '
        resources.ApplyResources(Me.txtContraseña, "txtContraseña")
        Me.txtContraseña.Name = "txtContraseña"
        Me.txtContraseña.UseSystemPasswordChar = True
        '
        'txtUsuario
        '
        resources.ApplyResources(Me.txtUsuario, "txtUsuario")
        Me.txtUsuario.Name = "txtUsuario"
        '
        'oPanelInicio
        '
        Me.oPanelInicio.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.oPanelInicio.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.oPanelInicio.Controls.Add(Me.Panel3)
        Me.oPanelInicio.Controls.Add(Me.PictureBox1)
        Me.oPanelInicio.Controls.Add(Me.Panel1)
        Me.oPanelInicio.Controls.Add(Me.lblInfo)
        resources.ApplyResources(Me.oPanelInicio, "oPanelInicio")
        Me.oPanelInicio.Name = "oPanelInicio"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.lblRegistro)
        Me.Panel3.Controls.Add(Me.LinkRecordar)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.Label5)
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Controls.Add(Me.lnkInicioSession)
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'lblRegistro
        '
        resources.ApplyResources(Me.lblRegistro, "lblRegistro")
        Me.lblRegistro.Name = "lblRegistro"
        Me.lblRegistro.TabStop = True
        '
        'LinkRecordar
        '
        resources.ApplyResources(Me.LinkRecordar, "LinkRecordar")
        Me.LinkRecordar.Name = "LinkRecordar"
        Me.LinkRecordar.TabStop = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Name = "Label1"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Name = "Label5"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Name = "Label2"
        '
        'lnkInicioSession
        '
        resources.ApplyResources(Me.lnkInicioSession, "lnkInicioSession")
        Me.lnkInicioSession.Name = "lnkInicioSession"
        Me.lnkInicioSession.TabStop = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.SysaTroPDF
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Name = "Label3"
        '
        'lblInfo
        '
        Me.lblInfo.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblInfo, "lblInfo")
        Me.lblInfo.ForeColor = System.Drawing.Color.Black
        Me.lblInfo.Name = "lblInfo"
        '
        'oPanelRecordar
        '
        Me.oPanelRecordar.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.oPanelRecordar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.oPanelRecordar.Controls.Add(Me.LinkLabel1)
        Me.oPanelRecordar.Controls.Add(Me.Label7)
        Me.oPanelRecordar.Controls.Add(Me.Label6)
        Me.oPanelRecordar.Controls.Add(Me.txtEmailRecordar)
        Me.oPanelRecordar.Controls.Add(Me.btoRecordar)
        Me.oPanelRecordar.Controls.Add(Me.PictureBox3)
        Me.oPanelRecordar.Controls.Add(Me.Panel6)
        resources.ApplyResources(Me.oPanelRecordar, "oPanelRecordar")
        Me.oPanelRecordar.Name = "oPanelRecordar"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.LinkLabel1, "LinkLabel1")
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.TabStop = True
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Name = "Label7"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Name = "Label6"
        '
        'txtEmailRecordar
        '
        resources.ApplyResources(Me.txtEmailRecordar, "txtEmailRecordar")
        Me.txtEmailRecordar.Name = "txtEmailRecordar"
        '
        'btoRecordar
        '
        Me.btoRecordar.BackColor = System.Drawing.SystemColors.ControlLight
        resources.ApplyResources(Me.btoRecordar, "btoRecordar")
        Me.btoRecordar.Name = "btoRecordar"
        Me.btoRecordar.UseVisualStyleBackColor = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.SysaTroPDF
        resources.ApplyResources(Me.PictureBox3, "PictureBox3")
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.TabStop = False
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.White
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Controls.Add(Me.Label9)
        resources.ApplyResources(Me.Panel6, "Panel6")
        Me.Panel6.Name = "Panel6"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Name = "Label9"
        '
        'oPicFondo
        '
        Me.oPicFondo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.oPicFondo.Controls.Add(Me.btoClose)
        resources.ApplyResources(Me.oPicFondo, "oPicFondo")
        Me.oPicFondo.Image = My.Resources.Resources.login1
        Me.oPicFondo.Name = "oPicFondo"
        Me.oPicFondo.TabStop = False
        '
        'btoClose
        '
        Me.btoClose.BackColor = System.Drawing.Color.Transparent
        Me.btoClose.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.btoClose, "btoClose")
        Me.btoClose.Image = My.Resources.Resources.Closeico
        Me.btoClose.Name = "btoClose"
        Me.btoClose.UseVisualStyleBackColor = False
        '
        'pbFrance
        '
        resources.ApplyResources(Me.pbFrance, "pbFrance")
        Me.pbFrance.BackColor = System.Drawing.Color.Transparent
        Me.pbFrance.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbFrance.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbFrance.Image = My.Resources.Resources.fr
        Me.pbFrance.Name = "pbFrance"
        Me.pbFrance.TabStop = False
        '
        'pbAleman
        '
        resources.ApplyResources(Me.pbAleman, "pbAleman")
        Me.pbAleman.BackColor = System.Drawing.Color.Transparent
        Me.pbAleman.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbAleman.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbAleman.Image = My.Resources.Resources.de
        Me.pbAleman.Name = "pbAleman"
        Me.pbAleman.TabStop = False
        '
        'pbCatalan
        '
        resources.ApplyResources(Me.pbCatalan, "pbCatalan")
        Me.pbCatalan.BackColor = System.Drawing.Color.Transparent
        Me.pbCatalan.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbCatalan.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbCatalan.Image = My.Resources.Resources.ca
        Me.pbCatalan.Name = "pbCatalan"
        Me.pbCatalan.TabStop = False
        '
        'pbEnglish
        '
        resources.ApplyResources(Me.pbEnglish, "pbEnglish")
        Me.pbEnglish.BackColor = System.Drawing.Color.Transparent
        Me.pbEnglish.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbEnglish.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbEnglish.Image = My.Resources.Resources.gb
        Me.pbEnglish.Name = "pbEnglish"
        Me.pbEnglish.TabStop = False
        '
        'pbSpain
        '
        resources.ApplyResources(Me.pbSpain, "pbSpain")
        Me.pbSpain.BackColor = System.Drawing.Color.Transparent
        Me.pbSpain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbSpain.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbSpain.Image = My.Resources.Resources.es
        Me.pbSpain.Name = "pbSpain"
        Me.pbSpain.TabStop = False
        '
        'pbItaly
        '
        resources.ApplyResources(Me.pbItaly, "pbItaly")
        Me.pbItaly.BackColor = System.Drawing.Color.Transparent
        Me.pbItaly.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbItaly.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbItaly.Image = My.Resources.Resources.it
        Me.pbItaly.Name = "pbItaly"
        Me.pbItaly.TabStop = False
        '
        'pbPortugal
        '
        resources.ApplyResources(Me.pbPortugal, "pbPortugal")
        Me.pbPortugal.BackColor = System.Drawing.Color.Transparent
        Me.pbPortugal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbPortugal.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pbPortugal.Image = My.Resources.Resources.pt
        Me.pbPortugal.Name = "pbPortugal"
        Me.pbPortugal.TabStop = False
        '
        'frmSplash
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.pbItaly)
        Me.Controls.Add(Me.pbPortugal)
        Me.Controls.Add(Me.pbFrance)
        Me.Controls.Add(Me.pbAleman)
        Me.Controls.Add(Me.pbCatalan)
        Me.Controls.Add(Me.pbEnglish)
        Me.Controls.Add(Me.pbSpain)
        Me.Controls.Add(Me.oPanelInicio)
        Me.Controls.Add(Me.oPanelRecordar)
        Me.Controls.Add(Me.oPanelLogin)
        Me.Controls.Add(Me.oPicFondo)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSplash"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.oPanelLogin.ResumeLayout(False)
        Me.oPanelLogin.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.oPanelInicio.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.oPanelRecordar.ResumeLayout(False)
        Me.oPanelRecordar.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        CType(Me.oPicFondo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.oPicFondo.ResumeLayout(False)
        CType(Me.pbFrance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbAleman, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbCatalan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbEnglish, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbSpain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbItaly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbPortugal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents oPicFondo As System.Windows.Forms.PictureBox
    Friend WithEvents txtContraseña As LanbeDor.LTTextbox
    Friend WithEvents txtUsuario As LanbeDor.LTTextbox
    Friend WithEvents lblContraseña As System.Windows.Forms.Label
    Friend WithEvents lblUsuario As System.Windows.Forms.Label
    Friend WithEvents lnkRecordar As System.Windows.Forms.LinkLabel
    Friend WithEvents btoClose As System.Windows.Forms.Button
    Friend WithEvents btoAceptar As System.Windows.Forms.Button
    Friend WithEvents oPanelLogin As System.Windows.Forms.Panel
    Friend WithEvents oPanelInicio As System.Windows.Forms.Panel
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblRegistro As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkInicioSession As System.Windows.Forms.LinkLabel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LinkRecordar As System.Windows.Forms.LinkLabel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents oPanelRecordar As System.Windows.Forms.Panel
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtEmailRecordar As LanbeDor.LTTextbox
    Friend WithEvents btoRecordar As System.Windows.Forms.Button
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents pbFrance As System.Windows.Forms.PictureBox
    Friend WithEvents pbAleman As System.Windows.Forms.PictureBox
    Friend WithEvents pbCatalan As System.Windows.Forms.PictureBox
    Friend WithEvents pbEnglish As System.Windows.Forms.PictureBox
    Friend WithEvents pbSpain As System.Windows.Forms.PictureBox
    Friend WithEvents pbItaly As System.Windows.Forms.PictureBox
    Friend WithEvents pbPortugal As System.Windows.Forms.PictureBox
End Class
