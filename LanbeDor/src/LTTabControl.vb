' Owner-drawn TabControl: the selected tab in ColorPestañaBoton, the others in ColorPestañaDisabled
' with their text in ColorTextoPestañaDisabled and FuenteDisabled; FillTabs spreads the tabs over the width.
Public Class LTTabControl
    Inherits TabControl

    Public Property AlineacionTexto As StringAlignment = StringAlignment.Center
    Public Property ColorPestañaBoton As Color = SystemColors.Control
    Public Property ColorPestañaDisabled As Color = Color.Silver
    Public Property ColorTextoPestañaDisabled As Color = Color.Black
    Public Property FuenteDisabled As Font = Control.DefaultFont
    Private mFillTabs As Boolean

    Public Sub New()
        MyBase.New()
        ' OwnerDrawFixed makes the control call OnDrawItem for each tab, so the colours below take
        ' effect.
        Me.DrawMode = TabDrawMode.OwnerDrawFixed
    End Sub

    ''' <summary>
    ''' This constructor is for the designer, which passes its component container.
    ''' </summary>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        Me.New()
        If container IsNot Nothing Then container.Add(Me)
    End Sub

    Public Property FillTabs As Boolean
        Get
            Return mFillTabs
        End Get
        Set(value As Boolean)
            mFillTabs = value
            ' Setting the property resizes the tabs at once, without waiting for a real resize.
            OnResize(EventArgs.Empty)
        End Set
    End Property

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        If mFillTabs AndAlso TabCount > 0 Then
            SizeMode = TabSizeMode.Fixed
            ' The width minus 4 px is split evenly. For a width of 404 and 4 tabs, each tab is 100
            ' px wide. Max keeps the width at least 1 when the control is very narrow.
            ItemSize = New Size(Math.Max(1, (Width - 4) \ TabCount), ItemSize.Height)
        End If
    End Sub

    Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
        Dim bSel As Boolean = (e.Index = SelectedIndex)
        Using Fondo As New SolidBrush(If(bSel, ColorPestañaBoton, ColorPestañaDisabled)),
              Texto As New SolidBrush(If(bSel, ForeColor, ColorTextoPestañaDisabled)),
              sf As New StringFormat With {.Alignment = AlineacionTexto, .LineAlignment = StringAlignment.Center}
            e.Graphics.FillRectangle(Fondo, e.Bounds)
            ' The selected tab uses the control's own Font and ForeColor, and the others use
            ' FuenteDisabled.
            e.Graphics.DrawString(TabPages(e.Index).Text, If(bSel, Font, FuenteDisabled), Texto, e.Bounds, sf)
        End Using
        MyBase.OnDrawItem(e)
    End Sub
End Class
