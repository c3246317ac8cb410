' Flat progress bar: Progreso (0-100) filled in ForeColor over ColorFondo.
Public Class LTProgressBar
    Inherits UserControl

    Private mProgreso As Double
    Private mColorFondo As Color = Color.LightGray

    Public Sub New()
        ' Double buffering stops flicker, since each setter repaints the whole bar.
        Me.DoubleBuffered = True
        Me.ForeColor = Color.FromArgb(109, 170, 190)
        Me.Size = New Size(200, 20)
    End Sub

    Public Property Progreso As Double
        Get
            Return mProgreso
        End Get
        Set(value As Double)
            mProgreso = value
            ' Every change repaints at once.
            Invalidate()
        End Set
    End Property

    Public Property ColorFondo As Color
        Get
            Return mColorFondo
        End Get
        Set(value As Color)
            mColorFondo = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        e.Graphics.Clear(mColorFondo)
        Using b As New SolidBrush(ForeColor)
            ' The filled width is proportional to Progreso. For a width of 200 and Progreso 37.5,
            ' that is 200 * 37.5 / 100 = 75 px.
            e.Graphics.FillRectangle(b, 0, 0, CInt(ClientSize.Width * mProgreso / 100), ClientSize.Height)
        End Using
        MyBase.OnPaint(e)
    End Sub
End Class
