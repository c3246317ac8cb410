Imports System.IO
Imports System.Text
Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' Stamp model: a background picture and text labels drawn on a late-bound container. The container
''' must expose Controls, Image, Width, Height, ClientRectangle and DrawToBitmap, as a PictureBox
''' does. Only the model is written to XML; the container is not.
''' </summary>
<Serializable(), XmlRoot("clsSello"), XmlInclude(GetType(clsObjTexto))>
Public Class clsSello
    Public m_cNameSello As String = ""
    ''' <summary>
    ''' XmlSerializer ignores private fields. pContainer carries XmlIgnore for the same reason.
    ''' </summary>
    <NonSerialized()> Private m_oContainer As Object
    <XmlArray("CollectionText"), XmlArrayItem("clsObjTextoObj")>
    Public m_oCollectionText As List(Of clsObjTexto)
    Public m_oImage As clsImagen
    Public m_bTransparent As Boolean = False
    Public m_nColor As Integer = 0

    Public m_nSelloWidth As Integer = 200
    Public m_nSelloHeight As Integer = 200

    ''' <summary>
    ''' Read-only, so XmlSerializer skips it; the name is stored through m_cNameSello.
    ''' </summary>
    Public ReadOnly Property pNameSello As String
        Get
            Return m_cNameSello
        End Get
    End Property
    Public Property pTransparent As Boolean
        Set(value As Boolean)
            m_bTransparent = value
        End Set
        Get
            Return m_bTransparent
        End Get
    End Property
    Public Property pColor As Integer
        Set(value As Integer)
            m_nColor = value
        End Set
        Get
            Return m_nColor
        End Get
    End Property
    <XmlIgnore()>
    Public Property pContainer As Object
        Set(value As Object)
            m_oContainer = value
        End Set
        Get
            Return m_oContainer
        End Get
    End Property
    Public Property pWidthSello As Integer
        Get
            Return m_nSelloWidth
        End Get
        Set(value As Integer)
            m_nSelloWidth = value
        End Set
    End Property

    Public Property pHeightSello As Integer
        Get
            Return m_nSelloHeight
        End Get
        Set(value As Integer)
            m_nSelloHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Required by XmlSerializer. It leaves m_oCollectionText as Nothing.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(ByVal cNameSello As String, bTransparent As Boolean, ByVal nColor As Integer, oContainer As Object, ByVal nSelloWidth As Integer, ByVal nSelloHeight As Integer)
        m_cNameSello = cNameSello
        m_bTransparent = bTransparent
        m_nColor = nColor
        m_oCollectionText = New List(Of clsObjTexto)
        m_oContainer = oContainer

        m_nSelloWidth = nSelloWidth
        m_nSelloHeight = nSelloHeight
    End Sub
    Public Sub New(ByVal cNameSello As String, bTransparent As Boolean, ByVal nColor As Integer, oContainer As Object, oCollectionText As List(Of clsObjTexto), ByVal oImage As clsImagen, ByVal nSelloWidth As Integer, ByVal nSelloHeight As Integer)
        m_cNameSello = cNameSello
        m_bTransparent = bTransparent
        m_nColor = nColor
        m_oContainer = oContainer
        m_oCollectionText = oCollectionText
        m_oImage = oImage
        m_nSelloWidth = nSelloWidth
        m_nSelloHeight = nSelloHeight
    End Sub

    Public Sub ImageAdd(ByVal cPdfFile As String, Optional ByVal x As Integer = 0, Optional ByVal y As Integer = 0)
        m_oImage = New clsImagen("PicImage", cPdfFile, x, y)
        ' The image must be resized before its PictureBox is built, because the box takes its size
        ' from pSize.
        ResizeImage()
        ImageAdd(m_oImage)
        AddHandler m_oImage.ChangePoint, AddressOf Change
        AddHandler m_oImage.ChangeSize, AddressOf Change
        CreaImageFondo()
    End Sub
    Public Sub ImageAdd(ByVal oByteImage As Byte(), Optional ByVal x As Integer = 0, Optional ByVal y As Integer = 0)
        m_oImage = New clsImagen("PicImage", oByteImage, x, y)
        ResizeImage()
        ImageAdd(m_oImage)
        AddHandler m_oImage.ChangePoint, AddressOf Change
        AddHandler m_oImage.ChangeSize, AddressOf Change
        CreaImageFondo()
    End Sub

    Private Sub ImageAdd(ByVal oclsImage As clsImagen)
        Try
            Dim oBmp As New Bitmap(oclsImage.GetImage, oclsImage.GetImage.Width, oclsImage.GetImage.Height)
            Dim picImage As New PictureBox
            picImage.Name = "PicImage"
            picImage.SizeMode = PictureBoxSizeMode.StretchImage
            picImage.Image = oBmp
            picImage.Width = oclsImage.pSize.Width
            picImage.Height = oclsImage.pSize.Height
            picImage.Location = oclsImage.pPoint
            m_oContainer.Controls.Add(picImage)
            ' The picture stays behind the labels, which call BringToFront.
            picImage.SendToBack()
        Catch ex As Exception
            ' The error is only reported; m_oImage stays set even though no PictureBox was added.
            MsgBox(My.Resources.resclsSelloMsgBox1, MsgBoxStyle.Exclamation)    'Se ha producido un error para añadir la imagen.
        End Try
    End Sub
    Private Sub Change(sender As Object, e As EventArgs)
        CreaImageFondo()
    End Sub

    Public Sub ImageDelete()
        Dim oPic As PictureBox
        ' Find(...)(0) throws if no control has this name. It also requires m_oImage to be set.
        oPic = m_oContainer.Controls.Find(m_oImage.pName, True)(0)
        m_oContainer.Controls.Remove(oPic)
        m_oImage = Nothing
        CreaImageFondo()
    End Sub
    Public Sub ChangePosition(ByVal x As Integer, ByVal y As Integer)
        m_oImage.pPoint = New Point(x, y)
    End Sub
    Public Function GetImage() As clsImagen
        Return m_oImage
    End Function
    Public Sub CreaImageFondo()
        ' Clears the old background first so DrawToBitmap captures only the child controls, not
        ' the previous snapshot.
        Dim oOldFondo As Object = m_oContainer.Image
        m_oContainer.Image = Nothing
        If oOldFondo IsNot Nothing Then oOldFondo.Dispose()
        Dim bm As New Bitmap(CInt(m_oContainer.Width), CInt(m_oContainer.Height))
        m_oContainer.DrawToBitmap(bm, m_oContainer.ClientRectangle)
        m_oContainer.Image = bm
    End Sub
    Public Sub ResizeImage()
        Dim nWidth As Single = m_oImage.pSize.Width
        Dim nHeight As Single = m_oImage.pSize.Height
        Dim Porcentaje As Single = 0
        ' Images that already fit in both directions keep their size.
        If nWidth > m_oContainer.Width Or nHeight > m_oContainer.Height Then
            If (m_oContainer.Width - 10) / nWidth < (m_oContainer.Height - 10) / nHeight Then
                Porcentaje = ((m_oContainer.Width - 10) * 100) / nWidth
            Else
                Porcentaje = ((m_oContainer.Height - 10) * 100) / nHeight
            End If
            ' Scales both sides by the same percentage, chosen from the side that needs the larger
            ' reduction so that side fits the container minus 10 pixels. Dividing by 0.99 then adds about 1%.
            ' Example: a 400x300 image in a 200-wide container gives 47.5%, so 400*0.475/0.99 ≈
            ' 192 and 300*0.475/0.99 ≈ 144.
            m_oImage.pSize = New Size((nWidth * Porcentaje / 100) / 0.99, (nHeight * Porcentaje / 100) / 0.99)
        End If
    End Sub

    Public Sub TextAdd(ByVal cName As String, ByVal eType As clsObjTexto.eTypeObjText, Optional ByVal cText As String = "", Optional ByVal oFont As Font = Nothing, Optional ByVal oColor As Color = Nothing, Optional ByVal x As Integer = 0, Optional ByVal y As Integer = 0)
        ' If oColor is omitted it is Color.Empty, and the text is black, as frmSelloObjTexto's new texts are.
        Dim oclsObjText As New clsObjTexto(cName, eType, cText, oFont, If(oColor.IsEmpty, Color.Black, oColor).ToArgb, x, y)
        m_oCollectionText.Add(oclsObjText)
        AddHandler oclsObjText.ChangePoint, AddressOf ChangeText
        TextAdd(oclsObjText)
    End Sub
    Private Sub ChangeText(sender As Object, e As EventArgs)

    End Sub
    Private Sub TextAdd(ByVal oclsObjText As clsObjTexto)
        Dim oLbl As New Label
        oLbl.Name = oclsObjText.pName
        oLbl.AutoSize = True
        Dim nLeft As Short = oclsObjText.pPoint.X
        Dim nTop As Short = oclsObjText.pPoint.Y
        oLbl.Text = oclsObjText.pText
        oLbl.Font = oclsObjText.pFont.FontValue
        oLbl.ForeColor = Color.FromArgb(oclsObjText.pColor)
        oLbl.Location = oclsObjText.pPoint
        oLbl.BackColor = Color.Transparent
        m_oContainer.Controls.Add(oLbl)
        oLbl.BringToFront()
    End Sub
    Public Sub TextDelete(nIndex As Integer)
        Dim oLabel As Label

        ' nIndex must be valid. The control is removed before the list entry, because the control
        ' is found by the entry's name.
        oLabel = m_oContainer.Controls.Find(m_oCollectionText(nIndex).pName, True)(0)
        m_oContainer.Controls.Remove(oLabel)
        m_oCollectionText.RemoveAt(nIndex)
        CreaImageFondo()
    End Sub
    ''' <summary>
    ''' An out-of-range index returns Nothing instead of throwing.
    ''' </summary>
    Public Function GetText(nIndex) As clsObjTexto
        Dim ot As clsObjTexto
        Try
            ot = m_oCollectionText(nIndex)
        Catch ex As Exception
            ot = Nothing
        End Try
        Return ot
    End Function
    ''' <summary>
    ''' Returns the first label with this name, or Nothing if none matches.
    ''' </summary>
    Public Function GetText(oLabelName As String) As clsObjTexto
        Dim ot As clsObjTexto = Nothing
        Try
            For x As Integer = 0 To m_oCollectionText.Count - 1
                If m_oCollectionText(x).pName = oLabelName Then
                    ot = m_oCollectionText(x)
                    Exit For
                End If
            Next
        Catch ex As Exception
            ot = Nothing
        End Try

        Return ot
    End Function
    Public Sub Load()
        Dim oLbl As Label
        ' Rebuilds everything from the model. m_oCollectionText must not be Nothing, and any
        ' controls not held in the model are lost.
        For i As Integer = m_oContainer.Controls.Count - 1 To 0 Step -1
            Dim oCtrl As Control = m_oContainer.Controls(i)
            Dim oImg As Image = If(TypeOf oCtrl Is PictureBox, CType(oCtrl, PictureBox).Image, Nothing)
            oCtrl.Dispose()
            If oImg IsNot Nothing Then oImg.Dispose()
        Next
        m_oContainer.Controls.Clear()
        If m_oImage IsNot Nothing Then
            Dim oBmp As New Bitmap(m_oImage.GetImage, m_oImage.GetImage.Width, m_oImage.GetImage.Height)
            Dim picImage As New PictureBox
            picImage.Name = m_oImage.pName
            picImage.SizeMode = PictureBoxSizeMode.StretchImage
            picImage.Image = oBmp
            picImage.Width = m_oImage.pSize.Width
            picImage.Height = m_oImage.pSize.Height
            picImage.Location = m_oImage.pPoint
            m_oContainer.Controls.Add(picImage)
        End If
        For x As Integer = 0 To m_oCollectionText.Count - 1
            oLbl = New Label
            Dim oObjText As clsObjTexto = GetText(x)
            oLbl.Name = oObjText.pName
            Dim nLeft As Short = oObjText.pPoint.X
            Dim nTop As Short = oObjText.pPoint.Y
            oLbl.Text = oObjText.pText
            oLbl.Font = oObjText.pFont.FontValue
            oLbl.ForeColor = Color.FromArgb(oObjText.pColor)
            oLbl.Location = oObjText.pPoint
            oLbl.BackColor = Color.Transparent
            m_oContainer.Controls.Add(oLbl)
            oLbl.BringToFront()
        Next
    End Sub
    Public Function GetThumbnailSello(nWidth As Integer, nHeight As Integer) As Bitmap
        Dim newHeight As Integer
        Dim newWidth As Integer
        Dim conversion As Integer
        conversion = 10
        ' Example: a 150x100 thumbnail is drawn on a 1500x1000 canvas, then reduced.
        newWidth = nWidth * conversion
        newHeight = nHeight * conversion

        Dim bmp = New Bitmap(newWidth, newHeight)
        Using g = Graphics.FromImage(bmp)

            If pTransparent = True Then
                g.Clear(Color.FromArgb(pColor))
            Else
                g.Clear(Color.Transparent)
            End If
            If m_oImage IsNot Nothing Then
                Dim oImage As Bitmap
                Try
                    ' Pre-scaling the picture tenfold can fail for large images. The fallback uses
                    ' the original size, and DrawImage stretches either bitmap into the same
                    ' scaled rectangle.
                    oImage = New Bitmap(m_oImage.GetImage, m_oImage.GetImage.Width * conversion, m_oImage.GetImage.Height * conversion)
                Catch ex As Exception
                    oImage = New Bitmap(m_oImage.GetImage, m_oImage.GetImage.Width, m_oImage.GetImage.Height)
                End Try

                g.DrawImage(oImage, New System.Drawing.Rectangle(m_oImage.pPoint.X * conversion, m_oImage.pPoint.Y * conversion, m_oImage.pSize.Width * conversion, m_oImage.pSize.Height * conversion))
                oImage.Dispose()
            End If
            For x As Integer = 0 To m_oCollectionText.Count - 1
                Dim oObjText As clsObjTexto = GetText(x)
                ' Font size and position are multiplied by the same factor as the canvas, so text
                ' keeps its place relative to the picture after reduction.
                Using oFont As New Font(oObjText.pFont.FontValue.FontFamily, oObjText.pFont.FontValue.Size * conversion, oObjText.pFont.FontValue.Style, oObjText.pFont.FontValue.Unit), oBrush As New SolidBrush(Color.FromArgb(oObjText.pColor))
                    g.DrawString(oObjText.pText, oFont, oBrush, New PointF(oObjText.pPoint.X * conversion, oObjText.pPoint.Y * conversion))
                End Using
            Next

        End Using
        ' GetThumbnailImage requires an abort callback; ThumAbort always returns False, so it
        ' never cancels.
        Dim oThumb As Image = bmp.GetThumbnailImage(nWidth, nHeight, New Image.GetThumbnailImageAbort(AddressOf ThumAbort), IntPtr.Zero)
        bmp.Dispose()
        Return oThumb

    End Function
    Private Function ThumAbort() As Boolean
        Return False
    End Function

    Public Function GetThumbnailSello(ByVal Control As Control) As Bitmap
        Return GetThumbnailSello(Control.Width, Control.Height)
    End Function

    ''' <summary>
    ''' The stream is read back with UTF-8 detection, which matches the UTF8.GetBytes used in
    ''' Deserializer.
    ''' </summary>
    Public Function Serializer() As String
        Dim tw As New MemoryStream()
        Dim xs As New XmlSerializer(Me.GetType)
        xs.Serialize(tw, Me)
        tw.Position = 0
        Dim strreader As New StreamReader(tw)
        Dim cClsSello As String = strreader.ReadToEnd()
        tw.Close()
        Return cClsSello
    End Function
    Shared Function Deserializer(ByVal cClsSello As String) As clsSello
        Dim oFields As clsSello = New clsSello
        Dim memStream As MemoryStream = New MemoryStream(System.Text.Encoding.UTF8.GetBytes(cClsSello))
        Dim formatter As New System.Xml.Serialization.XmlSerializer(oFields.GetType())
        ' The result has no container. pContainer must be set before Load, ImageAdd or
        ' CreaImageFondo.
        oFields = formatter.Deserialize(memStream)
        memStream.Close()
        Return oFields
    End Function

End Class
Public Class SerializableFont
    <XmlIgnore()> Private m_oFont As Font = New Font("Arial", 10)
    <XmlIgnore()> Public Property FontValue As Font
        Get
            Return m_oFont
        End Get
        Set(ByVal value As Font)
            m_oFont = value
        End Set
    End Property

    ' XmlSerializer Compatible Font Attribute
    <XmlElement("FontValue")>
    Public Property SerializeFontAttribute As String
        Get
            ' Fonts round-trip through the Font TypeConverter string, for example "Arial, 10pt". A
            ' failed conversion yields Nothing.
            Return FontXmlConverter.ConvertToString(Me.FontValue)
        End Get
        Set(ByVal value As String)
            Me.FontValue = FontXmlConverter.ConvertToFont(value)
        End Set
    End Property

    Public Sub New()
        ' For XmlSerializer. FontValue stays Nothing until SerializeFontAttribute is set,
        ' replacing the Arial 10 default.
        FontValue = Nothing
    End Sub

    Public Sub New(ByVal ofont As Font)
        FontValue = ofont
    End Sub

    ' Extracts the inner font value
    Public Function Font(ByVal serializeableFont As SerializableFont)
        If serializeableFont Is Nothing Then
            Return Nothing
        End If
        Return serializeableFont.FontValue
    End Function

    ' Constructs a new SerializableFont from a font
    Public Function ToSerializableFont(ByVal ofont As Font)
        Return New SerializableFont(ofont)
    End Function
End Class

Public Class FontXmlConverter
    Public Shared Function ConvertToString(ByVal ofont As Font)
        ' Can fail if the font is not suitable for serialization.
        Try
            If ofont IsNot Nothing Then
                Dim fontConverter = TypeDescriptor.GetConverter(GetType(Font))

                Return fontConverter.ConvertToString(ofont)
            End If

            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Any parse failure returns Nothing, so callers reading FontValue must allow for it.
    ''' </summary>
    Public Shared Function ConvertToFont(ByVal fontString As String) As Font
        Try
            Dim fontConverter = TypeDescriptor.GetConverter(GetType(Font))

            Return fontConverter.ConvertFromString(fontString)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
