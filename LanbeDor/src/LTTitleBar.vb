' Caption strip of the program's borderless forms: icon, title and close/maximize/minimize buttons.
' Dragging the strip moves the form that holds it.
Public Class LTTitleBar
    Inherits UserControl

    ''' <summary>
    ''' The bar only raises close and minimize, so the handler decides what they do. Maximize, by
    ''' contrast, changes the parent form directly.
    ''' </summary>
    Public Event btnCerrar(ByVal sender As Object, ByVal e As EventArgs)
    Public Event btnMinimizar(ByVal sender As Object, ByVal e As EventArgs)

    Private WithEvents lblTitulo As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft, .ForeColor = Color.White, .BackColor = Color.Transparent}
    Private picIcono As New PictureBox With {.Dock = DockStyle.Left, .Width = 24, .SizeMode = PictureBoxSizeMode.CenterImage, .Visible = False}
    ''' <summary>
    ''' NuevoBoton builds each button as the field is initialised, before New adds them to the bar.
    ''' </summary>
    Private WithEvents bCerrar As Button = NuevoBoton("X")
    Private WithEvents bMaximizar As Button = NuevoBoton("□")
    Private WithEvents bMinimizar As Button = NuevoBoton("_")
    ''' <summary>
    ''' These flags mirror the visibility of each button.
    ''' </summary>
    Private mCerrar, mMaximizar, mMinimizar As Boolean
    Private mInicio As Point

    Public Sub New()
        Me.Size = New Size(300, 28)
        ' Docking runs from the last control added: icon left, then close, maximize, minimize from the right.
        Me.Controls.AddRange(New Control() {lblTitulo, bMinimizar, bMaximizar, bCerrar, picIcono})
        ' Each setter stores its flag and shows its button, so all three buttons start visible.
        BotonCerrar = True
        BotonMaximizar = True
        BotonMinimizar = True
    End Sub

    Private Shared Function NuevoBoton(ByVal Texto As String) As Button
        ' The buttons are docked right, flat and borderless. With TabStop off, keyboard focus
        ' skips them.
        Dim b As New Button With {.Text = Texto, .Dock = DockStyle.Right, .Width = 30, .FlatStyle = FlatStyle.Flat, .ForeColor = Color.White, .BackColor = Color.Transparent, .TabStop = False}
        b.FlatAppearance.BorderSize = 0
        Return b
    End Function

    Public Property Titulo As String
        Get
            Return lblTitulo.Text
        End Get
        Set(value As String)
            lblTitulo.Text = value
        End Set
    End Property

    Public Property Icono As Image
        Get
            Return picIcono.Image
        End Get
        Set(value As Image)
            picIcono.Image = value
            ' With no image, the icon box is hidden and the title takes its place.
            picIcono.Visible = value IsNot Nothing
        End Set
    End Property

    Public Property BotonCerrar As Boolean
        Get
            Return mCerrar
        End Get
        Set(value As Boolean)
            mCerrar = value
            bCerrar.Visible = value
        End Set
    End Property

    Public Property BotonMaximizar As Boolean
        Get
            Return mMaximizar
        End Get
        Set(value As Boolean)
            mMaximizar = value
            bMaximizar.Visible = value
        End Set
    End Property

    Public Property BotonMinimizar As Boolean
        Get
            Return mMinimizar
        End Get
        Set(value As Boolean)
            mMinimizar = value
            bMinimizar.Visible = value
        End Set
    End Property

    Private Sub bCerrar_Click(sender As Object, e As EventArgs) Handles bCerrar.Click
        RaiseEvent btnCerrar(Me, e)
    End Sub

    Private Sub bMinimizar_Click(sender As Object, e As EventArgs) Handles bMinimizar.Click
        RaiseEvent btnMinimizar(Me, e)
    End Sub

    Private Sub bMaximizar_Click(sender As Object, e As EventArgs) Handles bMaximizar.Click
        ' Nothing happens when the bar is not on a form.
        If ParentForm Is Nothing Then Exit Sub
        ' A maximized form goes back to Normal. Any other state, Minimized included, becomes
        ' Maximized.
        ParentForm.WindowState = If(ParentForm.WindowState = FormWindowState.Maximized, FormWindowState.Normal, FormWindowState.Maximized)
    End Sub

    Private Sub Barra_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown, lblTitulo.MouseDown
        ' The press point is stored in the coordinates of the control that was pressed: the bar
        ' itself or the label that fills it. The moves that follow come from that same control.
        mInicio = e.Location
    End Sub

    Private Sub Barra_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove, lblTitulo.MouseMove
        ' The strip moves with the form, so the pointer's offset from where it was pressed is the move.
        If e.Button = MouseButtons.Left AndAlso ParentForm IsNot Nothing AndAlso ParentForm.WindowState = FormWindowState.Normal Then
            ' Pressed at (40,10) and dragged to (55,12), the form moves 15 px right and 2 px down.
            ' A maximized or minimized form is not moved.
            ParentForm.Location = New Point(ParentForm.Left + e.X - mInicio.X, ParentForm.Top + e.Y - mInicio.Y)
        End If
    End Sub
End Class
