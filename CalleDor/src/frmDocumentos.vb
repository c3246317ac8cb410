Imports ellaLia
Imports Patagames.Pdf.Net
''' <summary>
''' Documents tab: the open PDF (working copy in pRutaFicheroTemporal), its page thumbnails and
''' its open, save and save-as routines. frmMain hosts it with TopLevel False.
''' </summary>
Public Class frmDocumentos

    ''' <summary>
    ''' Only FicheroPrincipal sets this in this class, and every open and save passes True, so it is
    ''' still True after each successful open or save.
    ''' </summary>
    Public m_bGuardado As Boolean = True
    ''' <summary>
    ''' Replaced by each AbrirDocumento call; its pRutaFicheroTemporal becomes this form's working
    ''' copy.
    ''' </summary>
    Public mclsPdfViewer As clsPdfViewer
    Private mApplicationDlg As Application
    Private mApplication As ellaLia.Application
    Private mParent As frmMain
    ''' <summary>
    ''' The same instance handles every save in GuardarEn.
    ''' </summary>
    Private m_oclsSolroLiaSharp As New SOLROLIASharp
    Private m_cRutaFicheroTemporal As String = ""
    Private m_cRutaFicheroPrincipal As String = ""

    ''' <summary>
    ''' mApplication is taken from the dialog application, not passed in separately. Without
    ''' oParent, Load opens nothing.
    ''' </summary>
    Public Sub New(ByVal oApplicationDlg As Application, Optional ByVal oParent As frmMain = Nothing)
        InitializeComponent()
        mApplicationDlg = oApplicationDlg
        mApplication = oApplicationDlg.mApplication
        mParent = oParent
    End Sub

    Public Property pRutaFicheroTemporal As String
        Get
            Return m_cRutaFicheroTemporal
        End Get
        Set(value As String)
            m_cRutaFicheroTemporal = value
        End Set
    End Property

    ''' <summary>Original or last saved file; "" for a new unsaved document.</summary>
    Public Property pRutaFicheroPrincipal As String
        Get
            Return m_cRutaFicheroPrincipal
        End Get
        Set(value As String)
            m_cRutaFicheroPrincipal = value
        End Set
    End Property

    Public ReadOnly Property pCredenciales As clsCredenciales
        Get
            Return mApplicationDlg.pCredenciales
        End Get
    End Property

    ''' <summary>A new temporary PDF path on every call.</summary>
    Public ReadOnly Property ScanToTemp As String
        Get
            ' RutaTemp is joined with no separator, so it must end in one. The "N" format gives 32
            ' hex digits with no hyphens, so repeated calls do not reuse a name.
            Return mApplication.Config.RutaTemp & "Scan_" & Guid.NewGuid.ToString("N") & ".pdf"
        End Get
    End Property

    Private Sub frmDocumentos_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The host's pOpenDoc is opened once, when the tab loads; "" opens nothing.
        If mParent IsNot Nothing AndAlso mParent.pOpenDoc <> "" Then
            AbrirDocumento(mParent.pOpenDoc)
        End If
    End Sub

    Private Sub frmDocumentos_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The viewer lets go of the document before the form closes.
        PdfViewer1.CloseDocument()
    End Sub

    Private Sub btoAbrir_Click(sender As Object, e As EventArgs) Handles btoAbrir.Click
        If opImg.ShowDialog(Me) = DialogResult.OK Then
            AbrirDocumento(opImg.FileName)
        End If
    End Sub

    Private Sub btoGuardar_Click(sender As Object, e As EventArgs) Handles btoGuardar.Click
        Guardar(clsLTSavePDF.eQuality.Standard, False)
    End Sub

    Private Sub btoGuardarComo_Click(sender As Object, e As EventArgs) Handles btoGuardarComo.Click
        GuardarComo(clsLTSavePDF.eQuality.Standard, True, False, clsLTSavePDF.eTypePdf.Normal)
    End Sub

    ''' <summary>Opens cRuta through the viewer helper (which works on a temporary copy) and shows its pages.</summary>
    Public Sub AbrirDocumento(ByVal cRuta As String)
        ' The loading panel covers the work below, and the Finally block removes it even when
        ' opening fails. Failures are shown to the user rather than passed to the caller.
        Ocupado(My.Resources.resTitleCargando)
        Try
            ' A Word file is swapped for its converted PDF here, so everything below,
            ' FicheroPrincipal included, uses the PDF in RutaTemp as the document's file.
            cRuta = PdfDeWord(cRuta)
            ' The previous document is closed before the viewer gets the new one.
            PdfViewer1.CloseDocument()
            mclsPdfViewer = mApplication.newPdfViewer(mApplication, cRuta)
            ' Saves read from this working copy, not from cRuta.
            pRutaFicheroTemporal = mclsPdfViewer.pRutaFicheroTemporal
            PdfViewer1.Document = mclsPdfViewer.OpenDocument
            PdfViewer1.ViewMode = Patagames.Pdf.Net.Controls.WinForms.ViewModes.Vertical
            ' True with -1 throws away the old thumbnails and builds one for every page of the new
            ' document.
            LoadPages(True, -1)
            ' The signature option is shown only when the working copy has at least one signature.
            OpFirma.Visible = New clsSigner().SingCounter(pRutaFicheroTemporal) > 0
            FicheroPrincipal(cRuta, True)
        Catch ex As Exception
            InformarError(ex)
        Finally
            Libre()
        End Try
    End Sub

    ''' <summary>Rebuilds the thumbnails of the open document: all pages for nPage -1, else only page nPage (1-based).</summary>
    Public Sub LoadPages(ByVal bReset As Boolean, ByVal nPage As Integer)
        If bReset Then
            ' ToList takes a snapshot, because disposing a control removes it from
            ' oPanelPaginas.Controls while the loop runs.
            For Each oCtrl As Control In oPanelPaginas.Controls.Cast(Of Control).ToList()
                oCtrl.Dispose()
            Next
        End If
        Dim oDoc As PdfDocument = PdfViewer1.Document
        For i As Integer = 1 To oDoc.Pages.Count
            ' With nPage 3, only i = 3 gets past this line.
            If nPage <> -1 AndAlso i <> nPage Then Continue For
            Dim oPage As PdfPage = oDoc.Pages(i - 1)
            Dim oImg As Bitmap
            ' Thumbnails are 150 px wide, and their height keeps the page's aspect ratio. For a
            ' 595 x 842 page: 150 * 842 / 595 = 212.27, which CInt rounds to 212.
            Using oBmp As New PdfBitmap(150, CInt(150 * oPage.Height / oPage.Width), True)
                oPage.Render(oBmp, New Rectangle(0, 0, oBmp.Image.Width, oBmp.Image.Height), Patagames.Pdf.Enums.PageRotate.Normal, Patagames.Pdf.Enums.RenderFlags.FPDF_LCD_TEXT)
                ' The image is copied into a Bitmap the form owns before the PdfBitmap is
                ' disposed.
                oImg = New Bitmap(oBmp.Image)
            End Using
            ' Thumbnail i sits at index i - 1. One that exists is refreshed and a missing one is
            ' added, so the panel must hold only thumbnails in page order.
            If i <= oPanelPaginas.Controls.Count Then
                CType(oPanelPaginas.Controls(i - 1), UCPageThumb).RefreshImg(oImg, 115)
            Else
                Dim oThumb As New UCPageThumb(oImg, i, 115, My.Resources.resPage & " " & i.ToString)
                AddHandler oThumb.ClickPage, AddressOf Thumb_ClickPage
                oPanelPaginas.Controls.Add(oThumb)
            End If
        Next
    End Sub

    Private Sub Thumb_ClickPage(ByVal sender As Object)
        ' Each thumbnail is switched off first, so only the clicked one stays active.
        For Each oThumb As UCPageThumb In oPanelPaginas.Controls
            oThumb.Desactiva()
        Next
        CType(sender, UCPageThumb).Activa()
        ' Page is 1-based, while CurrentIndex is 0-based.
        PdfViewer1.CurrentIndex = CType(sender, UCPageThumb).Page - 1
    End Sub

    ''' <summary>Saves the working copy in place; a document never saved goes through Save As.</summary>
    Public Sub Guardar(ByVal mQuality As clsLTSavePDF.eQuality, ByVal bX As Boolean)
        ' An empty principal path means the document has never been saved, so a file name has to
        ' be asked for.
        If pRutaFicheroPrincipal = "" Then
            GuardarComo(mQuality, True, False, clsLTSavePDF.eTypePdf.Normal)
        Else
            GuardarEn(pRutaFicheroPrincipal, mQuality, clsLTSavePDF.eTypePdf.Normal)
        End If
    End Sub

    ''' <summary>With bPreguntar the file name is asked for; otherwise sfdGuardar.FileName is used.</summary>
    Public Sub GuardarComo(ByVal mQuality As clsLTSavePDF.eQuality, ByVal bPreguntar As Boolean, ByVal bX As Boolean, ByVal mTypePDF As clsLTSavePDF.eTypePdf)
        If bPreguntar Then
            ' The dialog suggests the current file name, which is empty for a new document.
            ' Cancelling returns without saving.
            sfdGuardar.FileName = IO.Path.GetFileName(pRutaFicheroPrincipal)
            If sfdGuardar.ShowDialog(Me) <> DialogResult.OK Then Return
        End If
        ' Without the dialog, whatever name sfdGuardar last held is used.
        GuardarEn(sfdGuardar.FileName, mQuality, mTypePDF)
    End Sub

    Private Sub GuardarEn(ByVal cRuta As String, ByVal mQuality As clsLTSavePDF.eQuality, ByVal mTypePDF As clsLTSavePDF.eTypePdf)
        Ocupado(My.Resources.resTitleGuardar)
        Try
            ' The working copy is written to cRuta, along with the user's first name and surnames.
            ' There is no Catch, so a failure reaches the caller once Finally has hidden the
            ' panel.
            m_oclsSolroLiaSharp.SaveFile(pRutaFicheroTemporal, cRuta, mQuality, pCredenciales.pNombre & " " & pCredenciales.pApellidos, mTypePDF)
            ' After a successful save, cRuta becomes the document's file, so the next Guardar
            ' writes there without asking.
            FicheroPrincipal(cRuta, True)
        Finally
            Libre()
        End Try
    End Sub

    ''' <summary>cRuta ("" for none) becomes the document's file: named in the tab, offered by the open dialog.</summary>
    Private Sub FicheroPrincipal(ByVal cRuta As String, ByVal bGuardado As Boolean)
        pRutaFicheroPrincipal = cRuta
        ' The open dialog then starts from this file.
        opImg.FileName = cRuta
        lblFicheroEdicion.Text = IO.Path.GetFileName(cRuta)
        m_bGuardado = bGuardado
    End Sub

    ''' <summary>
    ''' WCF mode: files the document under record nId, in the host's suggested folder
    ''' (pSugerirRuta), with the name asked by frmPedirNombreFichero, which lists the folder.
    ''' </summary>
    Public Sub AsociaDocumento(ByVal nId As Long, ByVal eTipo As Application.eTipoAsociacion)
        Dim frm = mApplicationDlg.newfrmPedirNombreFichero(mApplicationDlg, nId, mApplicationDlg.pSugerirRuta, IO.Path.GetFileName(pRutaFicheroPrincipal))
        frm.ShowDialog()
        ' A Nothing name means the dialog was cancelled and nothing is saved. Otherwise, through
        ' GuardarEn, the filed path becomes the document's file.
        If frm.pNombreFichero IsNot Nothing Then GuardarEn(IO.Path.Combine(mApplicationDlg.pSugerirRuta, frm.pNombreFichero), clsLTSavePDF.eQuality.Standard, clsLTSavePDF.eTypePdf.Normal)
    End Sub

    Public Sub Ocupado(Optional ByVal cMsg As String = "")
        ' Integer division centres the panel. For a width of 800 and a panel of 300, X = 250.
        oPanelLoading.Location = New Point((Me.Width - oPanelLoading.Width) \ 2, (Me.Height - oPanelLoading.Height) \ 2)
        lblOcupado.Text = cMsg
        pbMitaNo.Progreso = 0
        oPanelLoading.Visible = True
        oPanelLoading.BringToFront()
        ' DoEvents lets the panel paint before the blocking work that follows on the UI thread.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Public Sub Libre()
        oPanelLoading.Visible = False
        pbProgreso.Progreso = 0
        ' The panel's hidden state is drawn before control goes back to the caller.
        System.Windows.Forms.Application.DoEvents()
    End Sub

End Class
