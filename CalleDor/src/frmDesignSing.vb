' Shows a thumbnail of a page image and lets the user drag a red rectangle over it with the left
' mouse button, then turns that rectangle into document coordinates. Mouse down anchors one corner
' and sets m_locked, mouse move updates the other corner and repaints, and mouse up normalizes,
' flips and scales the rectangle into the four corner properties. The buttons set pSeguir, so the
' caller should read it and the corners after the form closes.
Imports System.Drawing.Drawing2D

Public Class frmDesignSing
    Private m_pt1 As Point
    Private m_pt2 As Point
    Private m_rect As Rectangle
    ''' <summary>
    ''' True only between a left-button press and the matching release; Paint uses it to choose the
    ''' live drag rectangle over the last finished one.
    ''' </summary>
    Private m_locked As Boolean
    Private m_lineColor As Color = Color.Red
    Private mApplication As ellaLia.Application
    Private m_nDocWidth As Integer = 0
    Private m_nDocHeight As Integer = 0
    Private nMaxWidth As Integer = 0
    Private nMaxHeight As Integer = 0

    Public ReadOnly Property pSeguir() As Boolean
        Get
            Return m_bSeguir
        End Get
    End Property
    ''' <summary>
    ''' Starts True and is cleared only by the cancel button and the title-bar close handler.
    ''' </summary>
    Private m_bSeguir As Boolean = True

    Property pApplication() As ellaLia.Application
        Get
            pApplication = mApplication
        End Get
        Set(ByVal value As ellaLia.Application)
            mApplication = value
        End Set
    End Property
    Private m_bVertical As Boolean = True
    Private m_nLowerLeftX As Long = 0
    Public Property LowerLeftX() As Long
        Get
            LowerLeftX = m_nLowerLeftX
        End Get
        Set(ByVal value As Long)
            m_nLowerLeftX = value
        End Set
    End Property
    Private m_nLowerLeftY As Long = 0
    Public Property LowerLeftY() As Long
        Get
            LowerLeftY = m_nLowerLeftY
        End Get
        Set(ByVal value As Long)
            m_nLowerLeftY = value
        End Set
    End Property
    Private m_nUpperRightX As Long = 0
    Public Property UpperRightX() As Long
        Get
            UpperRightX = m_nUpperRightX
        End Get
        Set(ByVal value As Long)
            m_nUpperRightX = value
        End Set
    End Property
    Private m_nUpperRightY As Long = 0
    Public Property UpperRightY() As Long
        Get
            UpperRightY = m_nUpperRightY
        End Get
        Set(ByVal value As Long)
            m_nUpperRightY = value
        End Set
    End Property

    Sub New(ByVal oImgPDF As Image, ByVal nDocWidth As Integer, ByVal nDocHeight As Integer)
        InitializeComponent()
        m_nDocWidth = nDocWidth
        m_nDocHeight = nDocHeight
        Dim nWT As Integer = 0
        Dim nHT As Integer = 0

        ' Portrait images get a 400x500 thumbnail and landscape ones 400x282, whatever their exact
        ' aspect ratio, and the form height grows or shrinks to fit.
        If (oImgPDF.Width < oImgPDF.Height) Then
            nWT = 400
            nHT = 500
            Me.Height = 597
            m_bVertical = True
        Else
            nWT = 400
            nHT = 282
            Me.Height = 379
            m_bVertical = False
        End If

        ' GetThumbnailImage requires an abort callback; ThumAbort always returns False, so the
        ' thumbnail is never cancelled.
        Dim thumb As Image = oImgPDF.GetThumbnailImage(nWT, nHT, New Image.GetThumbnailImageAbort(AddressOf ThumAbort), IntPtr.Zero)
        Me.PictureBox1.Image = thumb
    End Sub

    Private Function ThumAbort() As Boolean
        Return False
    End Function

    Private Sub bkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bkCancel.Click
        m_bSeguir = False
        Me.Close()
    End Sub

    Private Sub bkOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bkOK.Click
        m_bSeguir = True
        Me.Close()

    End Sub
    Private Sub LtTitleBar1_btnCerrar(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LtTitleBar1.btnCerrar
        m_bSeguir = False
        Me.Close()
    End Sub
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        If (e.Button = System.Windows.Forms.MouseButtons.Left) Then        ' Start the rubber band effect.
            m_pt1 = New Point(e.X, e.Y)
            m_pt2 = m_pt1
            m_locked = True
        End If
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If (m_locked = True) Then
            m_pt2 = New Point(e.X, e.Y)
            Me.PictureBox1.Invalidate()
        End If
    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        If (m_locked = True) Then
            ' Example with a 400x500 picture box and a 612x792 document: dragging from (100,50) to
            ' (300,250) gives fLLX 100, fLLY 500-250=250, fURX 300, fURY 500-50=450, which scale
            ' to 153, 396, 459 and 712.8.
            m_rect = GetRectangle(m_pt1, New Point(e.X, e.Y))
            m_locked = False
            Dim fLLX As Double = m_rect.X
            Dim fLLY As Double = m_rect.Y + m_rect.Height
            Dim fURX As Double = fLLX + m_rect.Width
            Dim fURY As Double = m_rect.Y

            ' Screen Y grows downward from the top, while the stored coordinates measure up from
            ' the bottom edge, so both Y values are mirrored.
            fLLY = Me.PictureBox1.Height - fLLY
            fURY = Me.PictureBox1.Height - fURY

            fLLX = fLLX * m_nDocWidth / Me.PictureBox1.Width
            fLLY = fLLY * m_nDocHeight / Me.PictureBox1.Height

            fURX = fURX * m_nDocWidth / Me.PictureBox1.Width
            fURY = fURY * m_nDocHeight / Me.PictureBox1.Height

            ' The Double results are stored in Long properties, so each is rounded to the nearest
            ' whole number, with halves going to the even neighbour; 712.8 becomes 713.
            LowerLeftX = fLLX
            LowerLeftY = fLLY

            UpperRightX = fURX
            UpperRightY = fURY

        End If
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Dim g As Graphics = e.Graphics
        Using oPen As New Pen(m_lineColor)
            If (m_locked = True) Then
                g.DrawRectangle(oPen, GetRectangle(m_pt1, m_pt2))
            Else
                ' Before any drag m_rect is an empty rectangle at the origin.
                g.DrawRectangle(oPen, m_rect)
            End If
        End Using
    End Sub

    Private Function GetRectangle(ByVal pt1 As Point, ByVal pt2 As Point) As Rectangle
        ' Using Min for the corner and Abs for the size gives a positive width and height
        ' whichever way the user drags.
        GetRectangle = New System.Drawing.Rectangle(Math.Min(pt1.X, pt2.X), Math.Min(pt1.Y, pt2.Y), Math.Abs(pt2.X - pt1.X), Math.Abs(pt2.Y - pt1.Y))
    End Function
    Private Sub frmDesignSing_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LtTitleBar1.Titulo = My.Resources.Resources.resTitleDesignSign
    End Sub
End Class
