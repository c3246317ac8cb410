' Presents a dialog that shows one thumbnail per page of a PDF already open in the parent
' frmDocumentos. The user ticks pages by clicking them or by typing a list such as 1,3-5 into
' txtPaginas, and OK stores the ticked page numbers for the caller to read through
' pListPagesSepartate, pSeguir and pManual. The constructor builds the thumbnails from the
' parent's own thumbnail images while driving the parent's progress bars. Clicking a thumbnail
' renders that page from the parent's temporary PDF into a floating PictureBox held in
' oPictureZoom, which a click on it or Escape removes again.
Option Explicit On
Imports System.IO
Imports Patagames.Pdf.Net

Public Class frmSeparaPDFs
    Private WithEvents oUCPage As UCPageThumb = Nothing
    Private mApplication As ellaLia.Application
    ''' <summary>
    ''' Starts True; only the cancel button and the title-bar close set it False, so a caller
    ''' reading it after the dialog closes can tell OK from cancel.
    ''' </summary>
    Private m_bSeguir As Boolean = True
    Public ReadOnly Property pSeguir() As Boolean
        Get
            Return m_bSeguir
        End Get
    End Property

    Public Property pApplication As ellaLia.Application
        Set(value As ellaLia.Application)
            mApplication = value
        End Set
        Get
            Return mApplication
        End Get
    End Property
    Private m_oListThread As List(Of System.Threading.Thread)
    Private m_oclsSolroLiaSharp As ellaLia.SOLROLIASharp
    Private m_oTempSource As String = ""
    ''' <summary>
    ''' Empty until OK is pressed, and then replaced by a new list, so a reference taken earlier
    ''' keeps the old contents.
    ''' </summary>
    Private m_oListPagesSepartate As List(Of Integer) = New List(Of Integer)
    Public ReadOnly Property pListPagesSepartate() As List(Of Integer)
        Get
            Return m_oListPagesSepartate
        End Get
    End Property
    ''' <summary>
    ''' Both mode flags are rewritten only in bkOK_Click, which sets manual True and automatic
    ''' False.
    ''' </summary>
    Private m_bManual As Boolean = True
    Public ReadOnly Property pManual() As Boolean
        Get
            Return m_bManual
        End Get
    End Property
    Private m_bAutomatico As Boolean = False
    Public ReadOnly Property pAutomatico() As Boolean
        Get
            Return m_bAutomatico
        End Get
    End Property
    Private m_nTotalPages As Integer = 0
    Private m_oParent As frmDocumentos
    Private oPictureZoom As PictureBox
    ''' <summary>
    ''' Zoom-out cursor built on the first hover and reused for every later zoom picture.
    ''' </summary>
    Private m_oCursorZoomOut As Cursor = Nothing
    Public Sub New(ByVal oApplication As ellaLia.Application,
                    ByVal oSourcePdf As String, ByVal mclsSolroLiaSharp As ellaLia.SOLROLIASharp, ByVal mParent As frmDocumentos, ByVal nTotalPages As Integer)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Me.m_oParent = mParent

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Me.mApplication = oApplication
        Me.m_oclsSolroLiaSharp = mclsSolroLiaSharp
        m_oTempSource = ellaLia.clsUtils.CopyToTemp(Me.mApplication, oSourcePdf)
        oPanelPaginas.Controls.Clear()
        m_nTotalPages = nTotalPages
        ' Percentage each page adds to the progress bars; with 4 pages mValue is 25 and the bars
        ' read 25, 50, 75 and 100.
        Dim mValue As Decimal = CDec(100 / m_nTotalPages)
        Dim i As Integer = 1
        m_oParent.pbMitaNo.Progreso = 0
        System.Windows.Forms.Application.DoEvents()
        ' The loop counts the parent's thumbnails rather than nTotalPages, and i is the 1-based
        ' page number; GeneraPaginas reads the parent's thumbnail at i - 1.
        For j = 0 To mParent.oPanelPaginas.Controls.Count - 1
            GeneraPaginas(mParent, i, mValue)
            i += 1
            ' If a progress assignment throws, both bars jump to 100 and the loop carries on with
            ' the next page.
            Try
                m_oParent.pbMitaNo.Progreso += CDbl(mValue)
                m_oParent.pbProgreso.Progreso = m_oParent.pbMitaNo.Progreso

            Catch ex As Exception
                m_oParent.pbMitaNo.Progreso = 100
                m_oParent.pbProgreso.Progreso = 100
            End Try
            System.Windows.Forms.Application.DoEvents()
        Next
        ' Forces both bars to 100 whatever the running total reached, since the loop count and
        ' nTotalPages need not agree.
        m_oParent.pbMitaNo.Progreso = 100
        m_oParent.pbProgreso.Progreso = 100
        System.Windows.Forms.Application.DoEvents()

        lblTotalPaginas.Text = mParent.oPanelPaginas.Controls.Count.ToString
        ' Size of the parent's temporary file in megabytes; 3,145,728 bytes gives 3 and the label
        ' shows 3.00 MB.
        Dim FileSize As Double = New FileInfo(mParent.pRutaFicheroTemporal).Length / 1024 / 1024
        lblTotalMbArchivo.Text = Format(FileSize, "###,###,##0.00") & " MB"

    End Sub
    ''' <summary>
    ''' Adds the thumbnail for page j, reusing the image of the parent's thumbnail at index j - 1
    ''' and captioned with the page resource text plus the number; each gets its own zoom-in cursor
    ''' and routes image clicks to oUCPage_ClickImage.
    ''' </summary>
    Private Sub GeneraPaginas(ByVal mParent As frmDocumentos, ByRef j As Integer, ByVal nValue As Decimal)
        Dim oUCPage As UCPageThumb = Nothing
        oUCPage = New UCPageThumb(CType(mParent.oPanelPaginas.Controls(j - 1), UCPageThumb).picImg.Image,
                                      j, 115, My.Resources.resPage & " " & j.ToString)
        oUCPage.Dock = DockStyle.Top
        Dim bMap As Bitmap = My.Resources.zoom_in
        oUCPage.picImg.Cursor = New Cursor(bMap.GetHicon)
        oPanelPaginas.Controls.Add(oUCPage)
        AddHandler oUCPage.ClickImage, AddressOf oUCPage_ClickImage
    End Sub

    ''' <summary>
    ''' Opens the parent's temporary PDF again on each click and renders page nPage (1-based, hence
    ''' nPage - 1) at one pixel per page unit. It scales the render with clsUtils.GetSize, using the
    ''' form height less 20 for both bounds, and shows it centred on the click. Any failure, such as
    ''' a page outside the document, is swallowed and no zoom appears.
    ''' </summary>
    Private Sub oUCPage_ClickImage(nPage As Integer, oSize As System.Drawing.Size)

        Try

            Dim mHeigthForm As Integer = Me.Height - 20
            Dim oPDFDocument As PdfDocument = PdfDocument.Load(Me.m_oParent.pRutaFicheroTemporal)
            Dim oPDFPage As PdfPage = Nothing
            Dim oRect As Rectangle = New Rectangle
            ' Reused while a zoom is showing; oPictureZoom_Click disposes it and sets it to
            ' Nothing, so the next click builds a fresh one.
            If oPictureZoom Is Nothing Then
                oPictureZoom = New PictureBox
            End If
            oPictureZoom.SizeMode = PictureBoxSizeMode.StretchImage
            oPictureZoom.BackColor = Color.White
            oPictureZoom.BorderStyle = BorderStyle.FixedSingle

            oPDFPage = oPDFDocument.Pages(nPage - 1)

            Dim myPdfBitmap As New PdfBitmap(CInt(oPDFPage.Width), CInt(oPDFPage.Height), True)
            oRect = New Rectangle(New Point(0, 0), New Size(CInt(oPDFPage.Width), CInt(oPDFPage.Height)))

            oPDFPage.Render(myPdfBitmap, oRect, Patagames.Pdf.Enums.PageRotate.Normal, Patagames.Pdf.Enums.RenderFlags.FPDF_LCD_TEXT)

            Dim oSize2 As Size = ellaLia.clsUtils.GetSize(mHeigthForm, mHeigthForm, myPdfBitmap.Image)
            Dim myCallback As Image.GetThumbnailImageAbort = New Image.GetThumbnailImageAbort(AddressOf Me.ThumbnailCallback)
            ' The previous image is kept until the new one is assigned and then disposed, so
            ' repeated zooms do not hold every rendered page.
            Dim oOldImage As Image = oPictureZoom.Image
            oPictureZoom.Image = myPdfBitmap.Image.GetThumbnailImage(oSize2.Width, oSize2.Height, myCallback, System.IntPtr.Zero)
            If oOldImage IsNot Nothing Then
                oOldImage.Dispose()
            End If
            oPictureZoom.Width = oPictureZoom.Image.Width
            oPictureZoom.Height = oPictureZoom.Image.Height

            oRect = Nothing
            myPdfBitmap.Image.Dispose()
            myPdfBitmap.Dispose()
            myPdfBitmap = Nothing
            oPDFPage.Dispose()
            oPDFPage = Nothing
            oPDFDocument.Dispose()

            'Si la pulsación se produce si el texto de la dirección se sale por los lados. Lo colocamos centrado respecto a lo pulsado
            Dim LocationParent As Point = Me.PointToScreen(Me.Location)
            ' Both points pass through the same PointToScreen offset, so the differences below are
            ' the mouse position minus the form's Location; subtracting half the picture size
            ' centres it on the click.
            Dim oPuntoClick As Point = Me.PointToScreen(MousePosition)
            Dim oLocation As New Point
            Dim oLeft As Integer
            oLeft = CInt(oPuntoClick.X - LocationParent.X - (oPictureZoom.Width / 2))
            Dim oTop As Integer
            oTop = CInt(oPuntoClick.Y - LocationParent.Y - (oPictureZoom.Height / 2))

            ' Clamps the picture to the form's left and top edges at 0.
            If (oLeft) < 0 Then
                oLeft = 0
            End If
            ' When centring would push the right edge past the form, LocationParent.X cancels out
            ' and the picture sits 10 pixels in from the right: with a form 800 wide and a picture
            ' 500 wide, oLeft becomes 290. The bottom edge follows the same rule with heights.
            If LocationParent.X + Me.Width < (oPuntoClick.X + (oPictureZoom.Width / 2)) Then
                oLeft = LocationParent.X + Me.Width - (oPictureZoom.Width + LocationParent.X) - 10
            End If

            If (oTop) < 0 Then
                oTop = 0
            End If
            If LocationParent.Y + Me.Height < (oPuntoClick.Y + (oPictureZoom.Height / 2)) Then
                oTop = LocationParent.Y + Me.Height - (oPictureZoom.Height + LocationParent.Y) - 10
            End If
            oLocation = New Point(oLeft, oTop)
            oPictureZoom.Location = oLocation
            AddHandler oPictureZoom.Click, AddressOf oPictureZoom_Click
            AddHandler oPictureZoom.MouseHover, AddressOf oPictureZoom_MouseHover
            AddHandler oPictureZoom.MouseLeave, AddressOf oPictureZoom_MouseLeave
            Me.Controls.Add(oPictureZoom)
            oPictureZoom.BringToFront()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Forwards released keys to ProcessCmdKey with an empty Message so that Escape also closes the
    ''' zoom on key-up; Escape can therefore reach oPictureZoom_Click twice.
    ''' </summary>
    Private Sub frmDocumentos_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Dim oMsg As New System.Windows.Forms.Message
        Me.ProcessCmdKey(oMsg, e.KeyData)
    End Sub
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Escape
                oPictureZoom_Click(Nothing, New EventArgs())
        End Select
        ' Returns the base result so Escape still gets its normal form handling after the zoom is
        ' closed.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    Private Sub oPictureZoom_MouseHover(sender As Object, e As EventArgs)
        Try
            If m_oCursorZoomOut Is Nothing Then
                Dim bMap As Bitmap = My.Resources.zoom_out
                m_oCursorZoomOut = New Cursor(bMap.GetHicon)
            End If
            oPictureZoom.Cursor = m_oCursorZoomOut
        Catch ex4 As Exception

        End Try
    End Sub
    Private Sub oPictureZoom_MouseLeave(sender As Object, e As EventArgs)
        Try
            oPictureZoom.Cursor = Cursors.Default
        Catch ex4 As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removes and disposes the zoom picture; when no zoom is showing, as on a second Escape,
    ''' Dispose on Nothing throws and the empty Catch absorbs it.
    ''' </summary>
    Private Sub oPictureZoom_Click(sender As Object, e As EventArgs)
        Try
            Me.Controls.Remove(oPictureZoom)
            oPictureZoom.Dispose()
            oPictureZoom = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Passed to GetThumbnailImage; returning False means the scaling is never cancelled.
    ''' </summary>
    Public Function ThumbnailCallback() As Boolean
        Return False
    End Function
    Private Sub frmSeparaPDFs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LtTitleBar1.Titulo = My.Resources.resTitleSepararPDFs
    End Sub
    Private Sub frmSeparaPDFs_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Runs once the dialog is visible, after the constructor has finished the thumbnails and
        ' progress bars.
        Me.m_oParent.Libre()
    End Sub

    ''' <summary>
    ''' Ticks every thumbnail whose Page equals nPage and leaves the others as they are; a number
    ''' with no thumbnail changes nothing.
    ''' </summary>
    Private Sub SeleccionaPagina(nPage As Integer)
        For Each oUCPage As UCPageThumb In oPanelPaginas.Controls
            If oUCPage.Page = nPage Then
                oUCPage.chkPage.Checked = True
            End If
        Next

    End Sub
#Region "BOTONES"
    Private Sub bkCancel_Click(sender As Object, e As EventArgs) Handles bkCancel.Click
        Me.m_bSeguir = False
        Me.Close()
    End Sub
    Private Sub bkOK_Click(sender As Object, e As EventArgs) Handles bkOK.Click
        ' A single-page document cannot be split, so OK only warns and keeps the dialog open.
        If CInt(lblTotalPaginas.Text) > 1 Then
            Me.m_bManual = True
            Me.m_bAutomatico = False
            Dim mList As List(Of Integer) = New List(Of Integer)
            ' Pages are collected in the panel's control order, not sorted.
            For Each oUCPage As UCPageThumb In oPanelPaginas.Controls
                If oUCPage.chkPage.Checked Then
                    mList.Add(oUCPage.Page)
                End If
            Next
            m_oListPagesSepartate = mList
            Me.m_bSeguir = True
            Me.Close()
        Else
            MsgBox(My.Resources.resSepararPDFsMsgBox1, MsgBoxStyle.Exclamation, My.Resources.resTitleAviso)
        End If
    End Sub

    Private Sub LtTitleBar1_btnCerrar(ByVal sender As Object, ByVal e As System.EventArgs) Handles LtTitleBar1.btnCerrar
        Me.m_bSeguir = False
        Me.Close()      'Se modifico para que cerrara el formulario por defecto ya que no se podía utilizar la X para cerrar el formulario
    End Sub

    ''' <summary>
    ''' The typed list is applied only when the text box loses focus.
    ''' </summary>
    Private Sub txtPaginas_LostFocus(sender As Object, e As EventArgs) Handles txtPaginas.LostFocus
        SeleccionaPaginas()
    End Sub
    ''' <summary>
    ''' Parses comma-separated page numbers and ranges and ticks those pages: with 6 pages, "5,1-3"
    ''' fills the array as 1,2,3,5,0,0, sorting gives 0,0,1,2,3,5, and dropping the zeros of unused
    ''' slots leaves 1,2,3,5. A range without an end, such as "4-", runs to the last page. Empty
    ''' text leaves the ticks unchanged.
    ''' </summary>
    Private Sub SeleccionaPaginas()
        Try
            Dim oArray() As String
            Dim oArrayPag() As Integer = New Integer() {}
            ' One slot per page; if the expanded list is longer than the page count, the write
            ' past the end throws, the Catch ends the method, and the pages cleared by
            ' QuitarSeleccionados stay unticked.
            ReDim oArrayPag(oPanelPaginas.Controls.Count - 1)
            Dim oListPag As List(Of Integer) = New List(Of Integer)
            If txtPaginas.Text <> "" Then
                '//Primero quitamos las que se hayan seleccionado:
                QuitarSeleccionados()
                oArray = Split(txtPaginas.Text, ",")
                ' This string sort is lexicographic; the order that matters comes from the integer
                ' sort below.
                Array.Sort(oArray)
                Dim j = 0
                For i = 0 To oArray.Count - 1
                    If oArray(i).Contains("-") Then
                        Dim oInicio As Integer = CInt(Split(oArray(i), "-")(0))
                        Dim oFin As Integer = CInt(0)
                        Try
                            oFin = CInt(Split(oArray(i), "-")(1))
                        Catch ex As Exception
                            oFin = oPanelPaginas.Controls.Count
                        End Try
                        For iPag As Integer = oInicio To oFin
                            oArrayPag(j) = iPag
                            j += 1
                        Next
                    Else
                        oArrayPag(j) = Integer.Parse(oArray(i))
                        j += 1
                    End If
                Next

                Array.Sort(Of Integer)(oArrayPag)
                For i = 0 To oArrayPag.Length - 1
                    If oArrayPag(i) <> 0 Then
                        oListPag.Add(oArrayPag(i))
                    End If
                Next

            End If
            For i = 0 To oListPag.Count - 1
                SeleccionaPagina(oListPag(i))
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub QuitarSeleccionados()
        For Each oUCPage As UCPageThumb In oPanelPaginas.Controls
            oUCPage.chkPage.Checked = False
        Next

    End Sub
    ''' <summary>
    ''' Lets through only Delete, Backspace, comma, minus, numeric-pad minus and unmodified top-row
    ''' or numeric-pad digits. Every other key, including Shift plus a digit because KeyData carries
    ''' the modifier bits, has its key press suppressed.
    ''' </summary>
    Private Sub txtPaginas_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPaginas.KeyDown
        e.SuppressKeyPress = True
        If e.KeyCode = Keys.Delete Then
            e.SuppressKeyPress = False
            Exit Sub
        End If
        If e.KeyCode = Keys.Back Then
            e.SuppressKeyPress = False
            Exit Sub
        End If
        If e.KeyCode = Keys.Oemcomma Then ', y -
            e.SuppressKeyPress = False
            Exit Sub
        End If
        If e.KeyCode = Keys.OemMinus Then
            e.SuppressKeyPress = False
            Exit Sub
        End If
        If e.KeyCode = Keys.Subtract Then
            e.SuppressKeyPress = False
            Exit Sub
        End If
        Select Case e.KeyData
            Case Keys.D0, Keys.D1, Keys.D2, Keys.D2, Keys.D3, Keys.D4, _
                Keys.D5, Keys.D6, Keys.D7, Keys.D8, Keys.D9
                e.SuppressKeyPress = False
            Case Keys.NumPad0, Keys.NumPad1, Keys.NumPad2, Keys.NumPad3, Keys.NumPad4, Keys.NumPad5, Keys.NumPad6, Keys.NumPad7, Keys.NumPad8, Keys.NumPad9
                e.SuppressKeyPress = False
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Re-enables both the typed page list and the thumbnail panel.
    ''' </summary>
    Private Sub rbManual_CheckedChanged(sender As Object, e As EventArgs)
        txtPaginas.Enabled = True
        oPanelPaginas.Enabled = True
    End Sub
#End Region 'BOTONES

End Class
