' A ComboBox that paints each item with the image at the same index in the assigned ImageList,
' followed by the item text; items with no matching image get text only. The DrawItem handler runs
' only when DrawMode is an owner-draw mode.
Imports System.Windows.Forms


Public Class LTComboBox
    Inherits ComboBox
    Private mImgCombo As ImageList = Nothing
    'Costruttori
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' Runs the parameterless constructor first, so styles are set before the control is
        ' registered with the container.
        MyClass.New()
        If (Not container Is Nothing) Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
    End Sub

    '' Proprietà Pubbliche
    Public Property ImgCombo() As ImageList
        Get
            Return mImgCombo
        End Get
        Set(ByVal value As ImageList)
            mImgCombo = value
        End Set
    End Property

    '' Metodo che definisce la presenza dell'immagine
    Private Sub LTComboBox_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles Me.DrawItem
        e.DrawBackground()
        ' Index is -1 when there is no item to paint, so only the background is drawn.
        If e.Index >= 0 Then
            ' For example, item 3 with only two images falls through to the text-only branch.
            If Me.ImgCombo IsNot Nothing AndAlso e.Index < Me.ImgCombo.Images.Count AndAlso Not IsNothing(Me.ImgCombo.Images(e.Index)) Then
                e.Graphics.DrawImage(Me.ImgCombo.Images(e.Index), New PointF(e.Bounds.Left, e.Bounds.Top))
                ' The text starts one pixel past the image width, so 16-pixel images put it at
                ' Left+17.
                e.Graphics.DrawString(Me.Items(e.Index).ToString, e.Font, Brushes.Black, New PointF(e.Bounds.Left + Me.ImgCombo.ImageSize.Width + 1, e.Bounds.Top))
            Else
                e.Graphics.DrawString(Me.Items(e.Index).ToString, e.Font, Brushes.Black, New PointF(1, e.Bounds.Top))
            End If
        End If
    End Sub
End Class
