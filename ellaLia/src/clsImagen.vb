Imports System.IO

''' <summary>
''' The background picture of a stamp (clsSello); its bytes are written to XML with it.
''' </summary>
<Serializable()>
Public Class clsImagen
    Public Event ChangePoint(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ChangeSize(ByVal sender As Object, ByVal e As EventArgs)

    Private m_oPoint As Point
    Private m_oSize As Size
    Public Property pName As String = ""
    Public Property pByteArray As Byte()

    Public Property pPoint As Point
        Get
            Return m_oPoint
        End Get
        Set(ByVal value As Point)
            m_oPoint = value
            RaiseEvent ChangePoint(Me, EventArgs.Empty)
        End Set
    End Property

    Public Property pSize As Size
        Get
            Return m_oSize
        End Get
        Set(ByVal value As Size)
            m_oSize = value
            RaiseEvent ChangeSize(Me, EventArgs.Empty)
        End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reads an image file (PNG, JPEG, ...).
    ''' </summary>
    Public Sub New(ByVal cName As String, ByVal cFile As String, ByVal x As Integer, ByVal y As Integer)
        Me.New(cName, File.ReadAllBytes(cFile), x, y)
    End Sub

    ''' <summary>
    ''' pSize starts as the image's own size in pixels.
    ''' </summary>
    Public Sub New(ByVal cName As String, ByVal oBytes As Byte(), ByVal x As Integer, ByVal y As Integer)
        pName = cName
        pByteArray = oBytes
        Using oImagen = GetImage()
            m_oSize = oImagen.Size
        End Using
        m_oPoint = New Point(x, y)
    End Sub

    Public Function GetImage() As Image
        Return Image.FromStream(New MemoryStream(pByteArray))
    End Function
End Class
