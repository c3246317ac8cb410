' Captures a handwritten signature by letting the user drag the left mouse button over a picture
' box. Each mouse move draws a short line from the last recorded point to the current one onto a
' bitmap through the shared Graphics g and the pen m_oPen. On Load, ResetFirma replaces the
' constructor's screen Graphics with one bound to a new transparent bitmap and exposes that bitmap
' through pImage. The caller reads pSeguir after the form closes. OK leaves it True and keeps the
' drawing. Cancel sets it False and clears pImage. The close button sets it False but leaves
' pImage as it is.
Option Explicit On 

Imports ellaLia.Application
Imports ellaLia.clsUtils
Imports System.Drawing.Imaging

Public Class frmFirmaHolografica

#Region "Declaraciones"
    Dim mApplication As ellaLia.Application
    ''' <summary>
    ''' Starts True, so the form reports "continue" unless Cancel or the close button sets it to
    ''' False.
    ''' </summary>
    Dim m_bSeguir As Boolean = True
    ''' <summary>
    ''' Holds the start and end of the segment being drawn. A start of zero means no stroke is in
    ''' progress.
    ''' </summary>
    Private lin As Linea
    Private m_oPen As Pen
    Private g As Graphics
    Private image As Bitmap
    Private m_oColor As Color = Color.Black
    Private m_oWidth As Integer = 2
#End Region

#Region "declara clase privada"
    Private Structure Linea
        Dim Xini As Integer
        Dim Yini As Integer
        Dim Xfin As Integer
        Dim Yfin As Integer
    End Structure
#End Region

#Region "Propiedades"
    Public Property pApplication() As ellaLia.Application
        Get
            pApplication = mApplication
        End Get
        Set(ByVal Value As ellaLia.Application)
            mApplication = Value
        End Set
    End Property
    Public ReadOnly Property pSeguir() As Boolean
        Get
            pSeguir = m_bSeguir
        End Get
    End Property
    Private m_oImage As System.Drawing.Image
    Public Property pImage() As System.Drawing.Image
        Get
            pImage = m_oImage
        End Get
        Set(ByVal Value As System.Drawing.Image)
            m_oImage = Value
        End Set
    End Property
#End Region

#Region "Funciones"
    Private Function ThumAbort() As Boolean
        ThumAbort = False
    End Function
#End Region

#Region "INICIO-DLG FIRMA-ONTROL EVENTOS MOUSE"
    Private Sub bkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bkCancel.Click
        m_oImage = Nothing
        m_bSeguir = False
        Me.Close()
    End Sub

    Private Sub bkOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bkOK.Click
        m_bSeguir = True
        Me.Close()
    End Sub

    Private Sub LtTitleBar1_btnCerrar(ByVal sender As Object, ByVal e As System.EventArgs) Handles LtTitleBar1.btnCerrar
        m_bSeguir = False
        Me.Close()
    End Sub

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Drawing happens on the control surface only until Load calls ResetFirma, which disposes
        ' this Graphics and binds g to a bitmap.
        g = PictureBox1.CreateGraphics()
    End Sub

    Private Sub Dibujar()
        g.DrawLine(m_oPen, lin.Xini, lin.Yini, lin.Xfin, lin.Yfin)
    End Sub

    Private Sub ControlForma_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Zero works as the "no start yet" marker, so a point exactly on x = 0 or y = 0 is
            ' treated as a new start.
            If lin.Xini = 0 Then lin.Xini = e.X
            If lin.Yini = 0 Then lin.Yini = e.Y
            lin.Xfin = e.X
            lin.Yfin = e.Y
            Dibujar()
            ' The current point becomes the start of the next segment, so consecutive moves join
            ' into one continuous stroke.
            lin.Xini = e.X
            lin.Yini = e.Y
            ' Repaints the picture box so that lines drawn into the bitmap become visible.
            Me.PictureBox1.Refresh()
        End If
    End Sub

    Private Sub ControlForma_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        If lin.Xini = 0 Then lin.Xini = e.X
        If lin.Yini = 0 Then lin.Yini = e.Y
        lin.Xfin = e.X
        lin.Yfin = e.Y
        Dibujar()
        ' Clearing the start ends the stroke, so the next press does not draw a line back to this
        ' release point.
        lin.Xini = 0
        lin.Yini = 0
    End Sub

    Public Sub clear()
        ' Fills whatever g is currently bound to with white. After Load, that is the signature
        ' bitmap.
        g.Clear(Color.White)
    End Sub

    Private Sub btnResetFirma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoResetFirma.Click
        ResetFirma()
    End Sub

    ''' <summary>
    ''' Creates the new pen, bitmap and Graphics before disposing the old bitmap. This way the
    ''' picture box never refers to a disposed image. The bitmap takes the picture box's current
    ''' size.
    ''' </summary>
    Private Sub ResetFirma()
        Dim oldImage As Bitmap = image
        If g IsNot Nothing Then g.Dispose()
        If m_oPen IsNot Nothing Then m_oPen.Dispose()
        m_oPen = New Pen(m_oColor, m_oWidth)
        image = New Bitmap(Me.PictureBox1.Width, Me.PictureBox1.Height)
        g = Graphics.FromImage(image)
        g.Clear(Color.Transparent)
        m_oImage = image
        Me.PictureBox1.Image = image
        If oldImage IsNot Nothing Then oldImage.Dispose()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.LtTitleBar1.Titulo = My.Resources.resTitleFirmaHolografica
        ResetFirma()
        Me.oPanelColor.BackColor = m_oColor
    End Sub


    Private Sub btoColorTransparent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoColorTransparent.Click
        ColorDialog1.Color = m_oColor
        ' The result of the dialog is not checked. If the user cancels, Color keeps the value
        ' assigned just above, so the color is unchanged.
        ColorDialog1.ShowDialog(Me)
        m_oColor = ColorDialog1.Color
        ' A fully transparent white from the dialog is replaced by opaque white, so strokes still
        ' paint.
        If m_oColor = Color.FromArgb(0, 255, 255, 255) Then m_oColor = Color.White
        Me.oPanelColor.BackColor = m_oColor
        ' Only the pen is rebuilt. Lines already drawn keep their color, and the width stays at
        ' m_oWidth.
        m_oPen = New Pen(m_oColor, m_oWidth)
    End Sub
#End Region

End Class
