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
        Me.pnlHerramientas.SuspendLayout()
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
        'frmDocumentos
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.oPanelLoading)
        Me.Controls.Add(Me.PdfViewer1)
        Me.Controls.Add(Me.oPanelPaginas)
        Me.Controls.Add(Me.pnlEstado)
        Me.Controls.Add(Me.pnlHerramientas)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmDocumentos"
        Me.pnlHerramientas.ResumeLayout(False)
        Me.pnlEstado.ResumeLayout(False)
        Me.oPanelLoading.ResumeLayout(False)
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
End Class
