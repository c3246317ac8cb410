<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDocumentos
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDocumentos))
        Me.pnlHerramientas = New System.Windows.Forms.Panel()
        Me.btoAbrir = New System.Windows.Forms.Button()
        Me.btoGuardar = New System.Windows.Forms.Button()
        Me.btoGuardarComo = New System.Windows.Forms.Button()
        Me.OpFirma = New System.Windows.Forms.Button()
        Me.lblFicheroEdicion = New System.Windows.Forms.Label()
        Me.oPanelPaginas = New System.Windows.Forms.FlowLayoutPanel()
        Me.PdfViewer1 = New Patagames.Pdf.Net.Controls.WinForms.PdfViewer()
        Me.pnlEstado = New System.Windows.Forms.Panel()
        Me.pbProgreso = New LanbeDor.LTProgressBar()
        Me.oPanelLoading = New System.Windows.Forms.Panel()
        Me.lblOcupado = New System.Windows.Forms.Label()
        Me.pbMitaNo = New LanbeDor.LTProgressBar()
        Me.opImg = New System.Windows.Forms.OpenFileDialog()
        Me.sfdGuardar = New System.Windows.Forms.SaveFileDialog()
        Me.mnuDocumentos = New System.Windows.Forms.MenuStrip()
        Me.mnuUnir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSeparar = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSepararPaginas = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSepararAuto = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSellos = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInsertarSello = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSelloPredeterminado = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGestionarSellos = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFirmar = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEscanear = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEscanearNuevo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEscanearAnadir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpcionesOCR = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuIdiomasOCR = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlHerramientas.SuspendLayout()
        Me.mnuDocumentos.SuspendLayout()
        Me.pnlEstado.SuspendLayout()
        Me.oPanelLoading.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHerramientas
        '
        Me.pnlHerramientas.Controls.Add(Me.btoAbrir)
        Me.pnlHerramientas.Controls.Add(Me.btoGuardar)
        Me.pnlHerramientas.Controls.Add(Me.btoGuardarComo)
        Me.pnlHerramientas.Controls.Add(Me.OpFirma)
        Me.pnlHerramientas.Controls.Add(Me.lblFicheroEdicion)
        resources.ApplyResources(Me.pnlHerramientas, "pnlHerramientas")
        Me.pnlHerramientas.Name = "pnlHerramientas"
        '
        'btoAbrir
        '
        resources.ApplyResources(Me.btoAbrir, "btoAbrir")
        Me.btoAbrir.Name = "btoAbrir"
        '
        'btoGuardar
        '
        resources.ApplyResources(Me.btoGuardar, "btoGuardar")
        Me.btoGuardar.Name = "btoGuardar"
        '
        'btoGuardarComo
        '
        resources.ApplyResources(Me.btoGuardarComo, "btoGuardarComo")
        Me.btoGuardarComo.Name = "btoGuardarComo"
        '
        'OpFirma
        '
        resources.ApplyResources(Me.OpFirma, "OpFirma")
        Me.OpFirma.Name = "OpFirma"
        '
        'lblFicheroEdicion
        '
        resources.ApplyResources(Me.lblFicheroEdicion, "lblFicheroEdicion")
        Me.lblFicheroEdicion.Name = "lblFicheroEdicion"
        '
        'oPanelPaginas
        '
        resources.ApplyResources(Me.oPanelPaginas, "oPanelPaginas")
        Me.oPanelPaginas.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.oPanelPaginas.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.oPanelPaginas.WrapContents = False
        Me.oPanelPaginas.Name = "oPanelPaginas"
        '
        'PdfViewer1
        '
        resources.ApplyResources(Me.PdfViewer1, "PdfViewer1")
        Me.PdfViewer1.Name = "PdfViewer1"
        '
        'pnlEstado
        '
        Me.pnlEstado.Controls.Add(Me.pbProgreso)
        resources.ApplyResources(Me.pnlEstado, "pnlEstado")
        Me.pnlEstado.Name = "pnlEstado"
        '
        'pbProgreso
        '
        Me.pbProgreso.ColorFondo = System.Drawing.Color.LightGray
        resources.ApplyResources(Me.pbProgreso, "pbProgreso")
        Me.pbProgreso.Name = "pbProgreso"
        Me.pbProgreso.Progreso = 0R
        '
        'oPanelLoading
        '
        Me.oPanelLoading.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.oPanelLoading.Controls.Add(Me.lblOcupado)
        Me.oPanelLoading.Controls.Add(Me.pbMitaNo)
        resources.ApplyResources(Me.oPanelLoading, "oPanelLoading")
        Me.oPanelLoading.Name = "oPanelLoading"
        '
        'lblOcupado
        '
        Me.lblOcupado.ForeColor = System.Drawing.Color.White
        resources.ApplyResources(Me.lblOcupado, "lblOcupado")
        Me.lblOcupado.Name = "lblOcupado"
        '
        'pbMitaNo
        '
        Me.pbMitaNo.ColorFondo = System.Drawing.Color.LightGray
        resources.ApplyResources(Me.pbMitaNo, "pbMitaNo")
        Me.pbMitaNo.Name = "pbMitaNo"
        Me.pbMitaNo.Progreso = 0R
        '
        'opImg
        '
        resources.ApplyResources(Me.opImg, "opImg")
        '
        'sfdGuardar
        '
        resources.ApplyResources(Me.sfdGuardar, "sfdGuardar")
        '
        'mnuDocumentos
        '
        Me.mnuDocumentos.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUnir, Me.mnuSeparar, Me.mnuSellos, Me.mnuFirmar, Me.mnuEscanear})
        resources.ApplyResources(Me.mnuDocumentos, "mnuDocumentos")
        Me.mnuDocumentos.Name = "mnuDocumentos"
        Me.mnuSeparar.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSepararPaginas, Me.mnuSepararAuto})
        Me.mnuSellos.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuInsertarSello, Me.mnuSelloPredeterminado, Me.mnuGestionarSellos})
        Me.mnuEscanear.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEscanearNuevo, Me.mnuEscanearAnadir, Me.mnuOpcionesOCR, Me.mnuIdiomasOCR})
        resources.ApplyResources(Me.mnuUnir, "mnuUnir")
        Me.mnuUnir.Name = "mnuUnir"
        resources.ApplyResources(Me.mnuSeparar, "mnuSeparar")
        Me.mnuSeparar.Name = "mnuSeparar"
        resources.ApplyResources(Me.mnuSepararPaginas, "mnuSepararPaginas")
        Me.mnuSepararPaginas.Name = "mnuSepararPaginas"
        resources.ApplyResources(Me.mnuSepararAuto, "mnuSepararAuto")
        Me.mnuSepararAuto.Name = "mnuSepararAuto"
        resources.ApplyResources(Me.mnuSellos, "mnuSellos")
        Me.mnuSellos.Name = "mnuSellos"
        resources.ApplyResources(Me.mnuInsertarSello, "mnuInsertarSello")
        Me.mnuInsertarSello.Name = "mnuInsertarSello"
        resources.ApplyResources(Me.mnuSelloPredeterminado, "mnuSelloPredeterminado")
        Me.mnuSelloPredeterminado.Name = "mnuSelloPredeterminado"
        resources.ApplyResources(Me.mnuGestionarSellos, "mnuGestionarSellos")
        Me.mnuGestionarSellos.Name = "mnuGestionarSellos"
        resources.ApplyResources(Me.mnuFirmar, "mnuFirmar")
        Me.mnuFirmar.Name = "mnuFirmar"
        resources.ApplyResources(Me.mnuEscanear, "mnuEscanear")
        Me.mnuEscanear.Name = "mnuEscanear"
        resources.ApplyResources(Me.mnuEscanearNuevo, "mnuEscanearNuevo")
        Me.mnuEscanearNuevo.Name = "mnuEscanearNuevo"
        resources.ApplyResources(Me.mnuEscanearAnadir, "mnuEscanearAnadir")
        Me.mnuEscanearAnadir.Name = "mnuEscanearAnadir"
        resources.ApplyResources(Me.mnuOpcionesOCR, "mnuOpcionesOCR")
        Me.mnuOpcionesOCR.Name = "mnuOpcionesOCR"
        resources.ApplyResources(Me.mnuIdiomasOCR, "mnuIdiomasOCR")
        Me.mnuIdiomasOCR.Name = "mnuIdiomasOCR"
        '
        'frmDocumentos
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.oPanelLoading)
        Me.Controls.Add(Me.PdfViewer1)
        Me.Controls.Add(Me.oPanelPaginas)
        Me.Controls.Add(Me.pnlEstado)
        Me.Controls.Add(Me.pnlHerramientas)
        Me.Controls.Add(Me.mnuDocumentos)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmDocumentos"
        Me.pnlHerramientas.ResumeLayout(False)
        Me.pnlEstado.ResumeLayout(False)
        Me.oPanelLoading.ResumeLayout(False)
        Me.mnuDocumentos.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlHerramientas As Panel
    Friend WithEvents btoAbrir As Button
    Friend WithEvents btoGuardar As Button
    Friend WithEvents btoGuardarComo As Button
    Friend WithEvents OpFirma As Button
    Friend WithEvents lblFicheroEdicion As Label
    Friend WithEvents oPanelPaginas As FlowLayoutPanel
    Friend WithEvents PdfViewer1 As Patagames.Pdf.Net.Controls.WinForms.PdfViewer
    Friend WithEvents pnlEstado As Panel
    Friend WithEvents pbProgreso As LanbeDor.LTProgressBar
    Friend WithEvents oPanelLoading As Panel
    Friend WithEvents lblOcupado As Label
    Friend WithEvents pbMitaNo As LanbeDor.LTProgressBar
    Friend WithEvents opImg As OpenFileDialog
    Friend WithEvents sfdGuardar As SaveFileDialog
    Friend WithEvents mnuDocumentos As MenuStrip
    Friend WithEvents mnuUnir As ToolStripMenuItem
    Friend WithEvents mnuSeparar As ToolStripMenuItem
    Friend WithEvents mnuSepararPaginas As ToolStripMenuItem
    Friend WithEvents mnuSepararAuto As ToolStripMenuItem
    Friend WithEvents mnuSellos As ToolStripMenuItem
    Friend WithEvents mnuInsertarSello As ToolStripMenuItem
    Friend WithEvents mnuSelloPredeterminado As ToolStripMenuItem
    Friend WithEvents mnuGestionarSellos As ToolStripMenuItem
    Friend WithEvents mnuFirmar As ToolStripMenuItem
    Friend WithEvents mnuEscanear As ToolStripMenuItem
    Friend WithEvents mnuEscanearNuevo As ToolStripMenuItem
    Friend WithEvents mnuEscanearAnadir As ToolStripMenuItem
    Friend WithEvents mnuOpcionesOCR As ToolStripMenuItem
    Friend WithEvents mnuIdiomasOCR As ToolStripMenuItem
End Class
