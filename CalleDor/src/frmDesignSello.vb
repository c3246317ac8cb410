''' <summary>
''' Lets the user place a stamp image on a page preview and reports where it landed. The constructor
''' shrinks the page image to a fixed-size thumbnail and adds a PictureBox holding the stamp, scaled
''' by the same ratio and centred on it. Dragging with the left button moves the stamp, and
''' releasing the button stores its preview position in pX and pY. OK rescales that position to the
''' document size passed in and leaves pSeguir True, while Cancel or the title bar's close button
''' set it False.
''' </summary>
Public Class frmDesignSello

    Private mApplication As ellaLia.Application
    Private m_nDocWidth As Integer = 0
    Private m_nDocHeight As Integer = 0
    Private nMaxWidth As Integer = 0
    Private nMaxHeight As Integer = 0
    Private m_bSeguir As Boolean = True
    Private oPicSello As New PictureBox
    Dim m_nX As Long = 0
    Dim m_nY As Long = 0

    Public ReadOnly Property pSeguir() As Boolean
        Get
            pSeguir = m_bSeguir
        End Get
    End Property

    Public Property pApplication() As ellaLia.Application
        Get
            pApplication = mApplication
        End Get
        Set(ByVal rhs As ellaLia.Application)
            mApplication = rhs
        End Set
    End Property

    Public Property pX() As Long
        Get
            pX = m_nX
        End Get
        Set(ByVal rhs As Long)
            m_nX = rhs
        End Set
    End Property

    Public Property pY() As Long
        Get
            pY = m_nY
        End Get
        Set(ByVal rhs As Long)
            m_nY = rhs
        End Set
    End Property

    Public Sub New(ByVal oImgPDF As System.Drawing.Image, ByVal oImgSello As System.Drawing.Image, ByVal nDocWidth As Integer, ByVal nDocHeight As Integer)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        m_nDocWidth = nDocWidth
        m_nDocHeight = nDocHeight
        ' Portrait pages get a 400x500 preview and all others 400x282; the form height changes to
        ' fit the preview.
        If oImgPDF.Width < oImgPDF.Height Then
            nMaxWidth = 400
            nMaxHeight = 500
            Me.Height = 582
        Else
            nMaxWidth = 400
            nMaxHeight = 282
            Me.Height = 364
        End If

        Dim oImgDest As System.Drawing.Image
        ' The thumbnail is stretched to exactly nMaxWidth by nMaxHeight, so the page's aspect
        ' ratio is not kept.
        oImgDest = oImgPDF.GetThumbnailImage(nMaxWidth, nMaxHeight, _
                                             New System.Drawing.Image.GetThumbnailImageAbort(AddressOf Me.ThumAbort), _
                                             IntPtr.Zero)
        PictureBox1.Image = oImgDest

        ' Because the stamp is a child of PictureBox1, its Left and Top are relative to the
        ' preview, and its transparent background lets the page show through.
        PictureBox1.Controls.Add(oPicSello)

        oPicSello.Image = oImgSello
        oPicSello.SizeMode = PictureBoxSizeMode.StretchImage
        oPicSello.BackColor = Color.Transparent
        ' The stamp uses the same ratio as the page shrink: a 200-pixel-wide stamp on an
        ' 800-pixel-wide page becomes 400*200/800 = 100 pixels.
        oPicSello.Width = CInt((nMaxWidth * oImgSello.Width) / oImgPDF.Width)
        oPicSello.Height = CInt((nMaxHeight * oImgSello.Height) / oImgPDF.Height)
        oPicSello.Left = CInt((PictureBox1.Width / 2) - (oPicSello.Width / 2))
        oPicSello.Top = CInt((PictureBox1.Height / 2) - (oPicSello.Height / 2))
        pX = oPicSello.Left
        pY = oPicSello.Top
        AddHandler oPicSello.MouseMove, AddressOf oPicSello_MouseMove
        AddHandler oPicSello.MouseUp, AddressOf oPicSello_MouseUp
        AddHandler oPicSello.MouseDown, AddressOf oPicSello_MouseDown

    End Sub

    Private Function ThumAbort() As Boolean
        Return False
    End Function

    Private Sub bkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bkCancel.Click
        m_bSeguir = False
        Me.Close()
    End Sub

    Private Sub bkOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bkOK.Click
        ' Maps preview coordinates to document units: pX 100 with document width 600 gives
        ' 600*100/400 = 150. If the stamp was never dragged, its centred start position is
        ' converted.
        pX = CLng((m_nDocWidth * pX) / nMaxWidth)
        pY = CLng((m_nDocHeight * pY) / nMaxHeight)
        m_bSeguir = True
        Me.Close()
    End Sub

    Private Sub LtTitleBar1_btnCerrar(ByVal sender As Object, ByVal e As System.EventArgs) Handles LtTitleBar1.btnCerrar
        m_bSeguir = False
        Me.Close()
    End Sub

    Private Off As Point
    Private Sub oPicSello_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' MousePosition is in screen coordinates. Keeping its offset from the stamp's corner lets
        ' MouseMove shift the stamp without it jumping to the cursor.
        Off.X = CInt(MousePosition.X - sender.Left)
        Off.Y = CInt(MousePosition.Y - sender.Top)

    End Sub

    Private Sub oPicSello_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            sender.Left = MousePosition.X - Off.X
            sender.Top = MousePosition.Y - Off.Y
        End If

    End Sub

    Private Sub oPicSello_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            pX = CLng(sender.Left)
            pY = CLng(sender.Top)
        End If

    End Sub

    Private Sub frmDesignSello_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LtTitleBar1.Titulo = My.Resources.resTitleDesignSello
    End Sub
End Class
