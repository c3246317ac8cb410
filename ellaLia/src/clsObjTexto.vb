Imports System.Xml.Serialization

''' <summary>
''' A text label of a stamp (clsSello), written to XML with it.
''' </summary>
<Serializable()>
Public Class clsObjTexto
    ''' <summary>
    ''' Texto and Texto_plano are the same kind (frmSello and frmSelloObjTexto each use one name); the XML writes Texto.
    ''' </summary>
    Public Enum eTypeObjText
        Texto = 0
        <XmlIgnore()> Texto_plano = 0
        Fecha_corta = 1
        Fecha_larga = 2
    End Enum

    Public Event ChangePoint(ByVal sender As Object, ByVal e As EventArgs)

    Private m_oPoint As Point
    Public Property pName As String = ""
    Public Property pText As String = ""
    Public Property pFont As SerializableFont
    Public Property pColor As Integer
    Public Property pTypeObjText As eTypeObjText

    Public Property pPoint As Point
        Get
            Return m_oPoint
        End Get
        Set(ByVal value As Point)
            m_oPoint = value
            RaiseEvent ChangePoint(Me, EventArgs.Empty)
        End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' oFont Nothing gives Arial 10; nColor is ARGB.
    ''' </summary>
    Public Sub New(ByVal cName As String, ByVal eType As eTypeObjText, ByVal cText As String, ByVal oFont As Font, ByVal nColor As Integer, ByVal x As Integer, ByVal y As Integer)
        pName = cName
        pTypeObjText = eType
        pText = cText
        pFont = New SerializableFont(If(oFont, New Font("Arial", 10)))
        pColor = nColor
        m_oPoint = New Point(x, y)
    End Sub
End Class
