' Shows one page image in a picture box with a check box below it, and reports clicks, check
' clicks, hover and leave to the container as events. Both constructors store the page number and
' call RefreshImg, which sizes the picture box, grows the control around it and moves the check
' box under the image. Activa and Desactiva switch the border to mark the current page. Disposing
' the control also disposes the image it was given, so the image passes into this control's
' ownership.
Imports ellaLia

Public Class UCPageThumb

    Event ClickPage(ByVal sender As Object)
    Event CheckedPage(ByVal sender As Object)
    Event FinishLoad(ByVal sender As Object)
    ''' <summary>
    ''' ClickImage and this event send the page number and the picture box's current size instead of
    ''' a sender, so handlers can place a preview without reading the control.
    ''' </summary>
    Event MouseHover(ByVal nPage As Integer, ByVal oSize As Size)
    Event MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
    Event ClickImage(ByVal nPage As Integer, ByVal oSize As Size)

    Public ReadOnly Property Page() As Integer
        Get
            Return m_nPage
        End Get
    End Property
    ''' <summary>
    ''' Set only by the constructors and returned by Page; it stays 0 unless a constructor supplies
    ''' another value.
    ''' </summary>
    Private m_nPage As Integer = 0

    Public Sub New(ByVal m_oImg As System.Drawing.Image, ByVal nPage As Integer, ByVal nMaxWidth As Integer, ByVal cText As String)
        ' Required by the Windows Form Designer
        InitializeComponent()
        m_nPage = nPage
        RefreshImg(m_oImg, nMaxWidth)
        ' The check box goes 10 pixels below the image: a height of 120 gives Y 130. The sum is
        ' turned into text for Integer.Parse and parsed back, which keeps the same number.
        chkPage.Location = New Point(chkPage.Location.X, Integer.Parse(picImg.Height + 10))
        chkPage.Text = cText
        ' Processes pending window messages so the control can paint before the constructor
        ' returns. The other constructor does not do this.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    'Creamos un usercontrol con la imagen
    Public Sub New(ByVal nPage As Integer, ByVal nMaxWidth As Integer, ByVal cText As String, ByVal oimg As System.Drawing.Image)
        ' Required by the Windows Form Designer
        InitializeComponent()
        m_nPage = nPage
        ' For nMaxWidth 150 this presets the box to 150 by 120. RefreshImg then sets the final
        ' size from GetSize.
        picImg.Size = New System.Drawing.Size(nMaxWidth, nMaxWidth - 30)
        RefreshImg(oimg, nMaxWidth)
        chkPage.Location = New Point(chkPage.Location.X, Integer.Parse(picImg.Height + 10))
        chkPage.Text = cText

    End Sub

    ''' <summary>
    ''' Funcion que nos refresca la imagen y nos ajusta el tamaño
    ''' </summary>
    ''' <param name="oImg">Nueva imagen al que le queremos ajustar el tamaño </param>
    ''' <param name="nMaxWidth">Altura máxima</param>
    ''' <remarks></remarks>
    Public Sub RefreshImg(ByVal oImg As System.Drawing.Image, ByVal nMaxWidth As Integer)
        ' GetSize receives nMaxWidth as both of its first two arguments, along with the image. The
        ' size it returns decides the thumbnail's dimensions.
        Dim oSize As Size = ellaLia.clsUtils.GetSize(nMaxWidth, nMaxWidth, oImg)
        picImg.Image = oImg
        ' With StretchImage the image fills exactly the computed size, so its proportions on
        ' screen follow what GetSize returned.
        picImg.SizeMode = PictureBoxSizeMode.StretchImage
        picImg.Size = oSize
        ' The control is 20 pixels wider and 30 pixels taller than the image. An image of 100 by
        ' 80 gives a control of 120 by 110, with the check box at Y 90.
        Me.Width = picImg.Width + 20
        Me.Height = picImg.Height + 30
        chkPage.Location = New Point(chkPage.Location.X, Integer.Parse(picImg.Height + 10))
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Matches the shape of the Image.GetThumbnailImageAbort delegate. Returning False tells
    ''' GetThumbnailImage not to stop early.
    ''' </summary>
    Public Function ThumbnailCallback() As Boolean
        Return False
    End Function

    Public Sub MontarPagina()
        RaiseEvent FinishLoad(Me)
    End Sub

    ''' <summary>
    ''' ClickPage handlers run before ClickImage handlers, because the events are raised in that
    ''' order.
    ''' </summary>
    Private Sub picImg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picImg.Click
        RaiseEvent ClickPage(Me)
        RaiseEvent ClickImage(m_nPage, picImg.Size)
    End Sub

    Private Sub UCPage_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The image is disposed here, so a caller must not keep using an image it handed to this
        ' control. Clearing the reference stops the picture box from painting a disposed image.
        If picImg.Image IsNot Nothing Then picImg.Image.Dispose()
        picImg.Image = Nothing
    End Sub

    Private Sub chkPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPage.Click
        RaiseEvent CheckedPage(Me)
    End Sub

    Public Sub Activa()
        picImg.BorderStyle = BorderStyle.Fixed3D
    End Sub

    Public Sub Desactiva()
        picImg.BorderStyle = BorderStyle.None
    End Sub

    Private Sub picImg_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles picImg.MouseHover
        RaiseEvent MouseHover(m_nPage, picImg.Size)
    End Sub

    Private Sub picImg_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picImg.MouseLeave
        ' Forwards the picture box as sender, not this control.
        RaiseEvent MouseLeave(sender, e)
    End Sub

End Class
