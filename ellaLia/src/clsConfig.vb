' Holds the program's settings: working folder paths, a WCF-server flag, the OCR language list and
' OCR option values. The constructor that takes a root path builds the folder tree under it. When
' the credentials XML exists, it reads the seal folder from that file and writes the file back,
' then seeds the seal XML templates and seal images from embedded resources. GuardaPropiedadesOCR
' writes the whole object to Config.dat under Ruta with XmlSerializer, and CargaPropiedadesOCR
' reads that file back and copies the option values into the current instance. InitLang fills the
' language list, which is saved and loaded through its public property.
Imports System.IO
Imports System.Text

''' <summary>
''' XmlInclude lets XmlSerializer write and read the miItem objects held in the untyped ArrayList
''' behind pLanguages.
''' </summary>
<Serializable()> _
<Xml.Serialization.XmlRoot("clsConfig")> _
<Xml.Serialization.XmlInclude(GetType(miItem))> _
Public Class clsConfig
    ''' <summary>
    ''' All paths stay empty when the parameterless constructor is used, as XmlSerializer does; the
    ''' two-argument constructor fills them, each ending in a backslash.
    ''' </summary>
    Private m_cRuta As String = ""
    Private m_cRutaTemp As String = ""
    Private m_cRutaSellos As String = ""
    Private m_cRutaUpdates As String = ""
    Private m_cRutaImgSellos As String = ""
    Private m_bWcfServer As Boolean = False
    ''' <summary>
    ''' NonSerialized only affects binary serialization; XmlSerializer still saves and loads the
    ''' list through the public pLanguages property.
    ''' </summary>
    <NonSerialized()> Private aLanguages As New ArrayList
    Public Property pLanguages() As ArrayList
        Get
            Return aLanguages
        End Get
        Set(ByVal Value As ArrayList)
            aLanguages = Value
        End Set
    End Property

    Public Property pWcfServer() As Boolean
        Get
            Return m_bWcfServer
        End Get
        Set(ByVal Value As Boolean)
            m_bWcfServer = Value
        End Set
    End Property

    Public Property Ruta() As String
        Get
            Return m_cRuta
        End Get
        Set(ByVal Value As String)
            m_cRuta = Value
        End Set
    End Property

    Public Property RutaTemp() As String
        Get
            Return m_cRutaTemp
        End Get
        Set(ByVal Value As String)
            m_cRutaTemp = Value
        End Set
    End Property

    Public Property RutaSellos() As String
        Get
            Return m_cRutaSellos
        End Get
        Set(ByVal Value As String)
            m_cRutaSellos = Value
        End Set
    End Property
    Public Property RutaUpdates() As String
        Get
            Return m_cRutaUpdates
        End Get
        Set(ByVal Value As String)
            m_cRutaUpdates = Value
        End Set
    End Property
    Public Property RutaImgSellos() As String
        Get
            Return m_cRutaImgSellos
        End Get
        Set(ByVal Value As String)
            m_cRutaImgSellos = Value
        End Set
    End Property
    ''' <summary>
    ''' Needed by XmlSerializer during deserialization; unlike the other constructor it creates no
    ''' folders and sets no paths.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' pRuta must already end with a backslash, because subfolders are joined by plain
    ''' concatenation: "D:\Datos\" gives "D:\Datos\Updates\" and "D:\Datos\Temp\".
    ''' </summary>
    Public Sub New(ByVal pRuta As String, pWcfServer As Boolean)
        m_cRuta = pRuta
        m_bWcfServer = pWcfServer
        If Not New DirectoryInfo(m_cRuta).Exists Then
            Directory.CreateDirectory(m_cRuta)
        End If
        m_cRutaUpdates = pRuta & "Updates\"
        If Not New DirectoryInfo(m_cRutaUpdates).Exists Then
            Directory.CreateDirectory(m_cRutaUpdates)
        End If
        m_cRutaTemp = pRuta & "Temp\"
        If Not New DirectoryInfo(m_cRutaTemp).Exists Then
            Directory.CreateDirectory(m_cRutaTemp)
        End If
        '
        If Not ExistRegistro() Then
            m_cRutaSellos = pRuta & "Sellos\"
        Else
            Dim sw As StreamReader
            Dim cXMLAnterior As String = ""
            Dim cNameXML As String = ""
            ' The file name chosen here must match the one in ExistRegistro, or the existence
            ' check and the read would look at different files.
            If pWcfServer Then
                cNameXML = "ConfigService.xml"
            Else
                cNameXML = "Config.xml"
            End If
            sw = New StreamReader(pRuta & cNameXML)
            cXMLAnterior = sw.ReadToEnd
            sw.Close()
            ' The seal folder is taken from the credentials XML, so a user-chosen location
            ' overrides the default under pRuta.
            Dim cfgAux As clsCredenciales = clsCredenciales.Deserializer(cXMLAnterior)
            Try
                m_cRutaSellos = cfgAux.pRutaSellos
                ' An empty path makes Substring throw (start index -1) and a missing one throws on
                ' Nothing; the Catch turns both into the default seal folder.
                If m_cRutaSellos.Substring(m_cRutaSellos.Length - 1, 1) <> "\" Then
                    m_cRutaSellos &= "\"
                End If
            Catch ex As Exception
                m_cRutaSellos = pRuta & "Sellos\"
                cfgAux.pRutaSellos = m_cRutaSellos
            End Try
            If m_cRutaSellos = "" Then
                m_cRutaSellos = pRuta & "Sellos\"
                cfgAux.pRutaSellos = m_cRutaSellos
            End If
            ' The file is rewritten even when nothing changed, so a defaulted seal path ends up
            ' stored for the next start.
            Dim cXMLSerialized As String = cfgAux.Serializer()
            File.WriteAllBytes(Ruta & cNameXML, New UTF8Encoding(True).GetBytes(cXMLSerialized))
        End If
        '
        If Not New DirectoryInfo(m_cRutaSellos).Exists Then
            Directory.CreateDirectory(m_cRutaSellos)
            File.WriteAllBytes(m_cRutaSellos & "Aceptado (negro).xml", New UTF8Encoding(True).GetBytes(My.Resources.AceptadoNegro))
            File.WriteAllBytes(m_cRutaSellos & "Aceptado (rojo).xml", New UTF8Encoding(True).GetBytes(My.Resources.AceptadoRojo))
            File.WriteAllBytes(m_cRutaSellos & "Notificado con fecha (negro).xml", New UTF8Encoding(True).GetBytes(My.Resources.NotificadoNegro))
            File.WriteAllBytes(m_cRutaSellos & "Notificado con fecha (rojo).xml", New UTF8Encoding(True).GetBytes(My.Resources.NotificadoRojo))
        Else
            If Not New FileInfo(m_cRutaSellos & "Aceptado (negro).xml").Exists Then
                File.WriteAllBytes(m_cRutaSellos & "Aceptado (negro).xml", New UTF8Encoding(True).GetBytes(My.Resources.AceptadoNegro))
            End If
            If Not New FileInfo(m_cRutaSellos & "Aceptado (rojo).xml").Exists Then
                File.WriteAllBytes(m_cRutaSellos & "Aceptado (rojo).xml", New UTF8Encoding(True).GetBytes(My.Resources.AceptadoRojo))
            End If
            If Not New FileInfo(m_cRutaSellos & "Notificado con fecha (negro).xml").Exists Then
                File.WriteAllBytes(m_cRutaSellos & "Notificado con fecha (negro).xml", New UTF8Encoding(True).GetBytes(My.Resources.NotificadoNegro))
            End If
            If Not New FileInfo(m_cRutaSellos & "Notificado con fecha (rojo).xml").Exists Then
                File.WriteAllBytes(m_cRutaSellos & "Notificado con fecha (rojo).xml", New UTF8Encoding(True).GetBytes(My.Resources.NotificadoRojo))
            End If

        End If
        ' Imagenes sellos
        m_cRutaImgSellos = pRuta & "Imagenes sellos\"
        ' Images are written only when the folder itself is absent; a single deleted image inside
        ' an existing folder is not restored.
        If Not New DirectoryInfo(m_cRutaImgSellos).Exists Then
            Directory.CreateDirectory(m_cRutaImgSellos)
            My.Resources.black1.Save(m_cRutaImgSellos + "black1.png")
            My.Resources.black2.Save(m_cRutaImgSellos + "black2.png")
            My.Resources.black3.Save(m_cRutaImgSellos + "black3.png")
            My.Resources.red1.Save(m_cRutaImgSellos + "red1.png")
            My.Resources.red2.Save(m_cRutaImgSellos + "red2.png")
            My.Resources.red3.Save(m_cRutaImgSellos + "red3.png")
            My.Resources.green1.Save(m_cRutaImgSellos + "green1.png")
            My.Resources.green2.Save(m_cRutaImgSellos + "green2.png")
            My.Resources.green3.Save(m_cRutaImgSellos + "green3.png")
            My.Resources.blue1.Save(m_cRutaImgSellos + "blue1.png")
            My.Resources.blue2.Save(m_cRutaImgSellos + "blue2.png")
            My.Resources.blue3.Save(m_cRutaImgSellos + "blue3.png")
        End If

    End Sub

    ''' <summary>
    ''' Clearing first means repeated calls rebuild the list rather than appending duplicates; any
    ''' list loaded by CargaPropiedadesOCR is replaced.
    ''' </summary>
    Public Sub InitLang()
        aLanguages.Clear()
        '
        Dim oItem As New miItem(eLanguage.Bulgarian, "0", "Bulgarian")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Catalan, "0", "Catalan")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Croatian, "0", "Croatian")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Czech, "0", "Czech")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Danish, "0", "Danish")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Dutch, "0", "Dutch")
        aLanguages.Add(oItem)

        ' The second argument is "1" only for English and Spanish; every other language gets "0".
        oItem = New miItem(eLanguage.English, "1", "English")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Estonian, "0", "Estonian")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Finnish, "0", "Finnish")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.French, "0", "French")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.German, "0", "German")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Hungarian, "0", "Hungarian")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Indonesian, "0", "Indonesian")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Italian, "0", "Italian")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Latvian, "0", "Latvian")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Lithuanian, "0", "Lithuanian")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Norwegian, "0", "Norwegian")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Polish, "0", "Polish")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Portuguese, "0", "Portuguese")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Romanian, "0", "Romanian")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Russian, "0", "Russian")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Slovak, "0", "Slovak")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Slovenian, "0", "Slovenian")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Spanish, "1", "Spanish")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Swedish, "0", "Swedish")
        aLanguages.Add(oItem)

        oItem = New miItem(eLanguage.Turkish, "0", "Turkish")
        aLanguages.Add(oItem)

    End Sub
    ''' <summary>
    ''' Values run 0 to 25 in alphabetical order, the same order InitLang adds its items.
    ''' </summary>
    Public Enum eLanguage
        Bulgarian = 0
        Catalan = 1
        Croatian = 2
        Czech = 3
        Danish = 4
        Dutch = 5
        English = 6
        Estonian = 7
        Finnish = 8
        French = 9
        German = 10
        Hungarian = 11
        Indonesian = 12
        Italian = 13
        Latvian = 14
        Lithuanian = 15
        Norwegian = 16
        Polish = 17
        Portuguese = 18
        Romanian = 19
        Russian = 20
        Slovak = 21
        Slovenian = 22
        Spanish = 23
        Swedish = 24
        Turkish = 25
    End Enum

    ''' <summary>
    ''' Used as an on/off flag for each OCR option below.
    ''' </summary>
    Public Enum eValues
        Desactivado = 0
        Activo = 1
    End Enum

    ''' <summary>
    ''' Defaults: every flag starts Activo except GrayMode, FastMode and BinTwice, which start
    ''' Desactivado.
    ''' </summary>
    Private m_eFindBarcodes As eValues = eValues.Activo
    Private m_eInversion As eValues = eValues.Activo
    Private m_eDetectInversion As eValues = eValues.Activo
    Private m_eSkewAngle As eValues = eValues.Activo
    Private m_eAutoRotate As eValues = eValues.Activo
    Private m_eNoiseFilter As eValues = eValues.Activo
    Private m_eRemoveLines As eValues = eValues.Activo
    Private m_eGrayMode As eValues = eValues.Desactivado
    Private m_eFastMode As eValues = eValues.Desactivado
    Private m_eBinTwice As eValues = eValues.Desactivado
    Private m_eCorrectMixed As eValues = eValues.Activo
    Private m_eUseDictionary As eValues = eValues.Activo
    Private m_eOneColumn As eValues = eValues.Activo

    Private m_cEnabledChars As String = ""
    Private m_cDisabledChars As String = ""
    ''' <summary>
    ''' Numeric options are kept as text, so whoever reads them must parse them; their defaults are
    ''' "255", "-1", "300", "1" and "1.0".
    ''' </summary>
    Private m_cSimpleThr As String = "255"
    Private m_cTextQual As String = "-1"
    Private m_cPdfDPI As String = "300"
    Private m_cAutoScale As String = "1"
    Private m_cScaleFactor As String = "1.0"

    Public Property FindBarcodes() As eValues
        Get
            Return m_eFindBarcodes
        End Get
        Set(ByVal Value As eValues)
            m_eFindBarcodes = Value
        End Set
    End Property
    Public Property Inversion() As eValues
        Get
            Return m_eInversion
        End Get
        Set(ByVal Value As eValues)
            m_eInversion = Value
        End Set
    End Property
    Public Property DetectInversion() As eValues
        Get
            Return m_eDetectInversion
        End Get
        Set(ByVal Value As eValues)
            m_eDetectInversion = Value
        End Set
    End Property
    Public Property SkewAngle() As eValues
        Get
            Return m_eSkewAngle
        End Get
        Set(ByVal Value As eValues)
            m_eSkewAngle = Value
        End Set
    End Property
    Public Property AutoRotate() As eValues
        Get
            Return m_eAutoRotate
        End Get
        Set(ByVal Value As eValues)
            m_eAutoRotate = Value
        End Set
    End Property
    Public Property NoiseFilter() As eValues
        Get
            Return m_eNoiseFilter
        End Get
        Set(ByVal Value As eValues)
            m_eNoiseFilter = Value
        End Set
    End Property
    Public Property RemoveLines() As eValues
        Get
            Return m_eRemoveLines
        End Get
        Set(ByVal Value As eValues)
            m_eRemoveLines = Value
        End Set
    End Property
    Public Property GrayMode() As eValues
        Get
            Return m_eGrayMode
        End Get
        Set(ByVal Value As eValues)
            m_eGrayMode = Value
        End Set
    End Property
    Public Property FastMode() As eValues
        Get
            Return m_eFastMode
        End Get
        Set(ByVal Value As eValues)
            m_eFastMode = Value
        End Set
    End Property
    Public Property BinTwice() As eValues
        Get
            Return m_eBinTwice
        End Get
        Set(ByVal Value As eValues)
            m_eBinTwice = Value
        End Set
    End Property
    Public Property CorrectMixed() As eValues
        Get
            Return m_eCorrectMixed
        End Get
        Set(ByVal Value As eValues)
            m_eCorrectMixed = Value
        End Set
    End Property
    Public Property UseDictionary() As eValues
        Get
            Return m_eUseDictionary
        End Get
        Set(ByVal Value As eValues)
            m_eUseDictionary = Value
        End Set
    End Property
    Public Property OneColumn() As eValues
        Get
            Return m_eOneColumn
        End Get
        Set(ByVal Value As eValues)
            m_eOneColumn = Value
        End Set
    End Property

    Public Property EnabledChars() As String
        Get
            Return m_cEnabledChars
        End Get
        Set(ByVal Value As String)
            m_cEnabledChars = Value
        End Set
    End Property
    Public Property DisabledChars() As String
        Get
            Return m_cDisabledChars
        End Get
        Set(ByVal Value As String)
            m_cDisabledChars = Value
        End Set
    End Property
    Public Property SimpleThr() As String
        Get
            Return m_cSimpleThr
        End Get
        Set(ByVal Value As String)
            m_cSimpleThr = Value
        End Set
    End Property
    Public Property TextQual() As String
        Get
            Return m_cTextQual
        End Get
        Set(ByVal Value As String)
            m_cTextQual = Value
        End Set
    End Property
    Public Property PdfDPI() As String
        Get
            Return m_cPdfDPI
        End Get
        Set(ByVal Value As String)
            m_cPdfDPI = Value
        End Set
    End Property
    Public Property AutoScale() As String
        Get
            Return m_cAutoScale
        End Get
        Set(ByVal Value As String)
            m_cAutoScale = Value
        End Set
    End Property
    Public Property ScaleFactor() As String
        Get
            Return m_cScaleFactor
        End Get
        Set(ByVal Value As String)
            m_cScaleFactor = Value
        End Set
    End Property

    ''' <summary>
    ''' The file must exist: the reader is opened before the Try, so a missing Config.dat throws to
    ''' the caller and Finally never runs for it.
    ''' </summary>
    Public Sub CargaPropiedadesOCR()
        Dim cRuta As String = Ruta & "Config.dat"
        Dim sw As StreamReader = New StreamReader(cRuta)
        Try
            ' Running the full constructor here creates the folders and can rewrite the
            ' credentials XML before the instance is replaced on the next line.
            Dim cfg As New clsConfig(Ruta, pWcfServer)
            Dim cfgSerial As New Xml.Serialization.XmlSerializer(Me.GetType())
            ' Deserialize builds a new object through the parameterless constructor and returns it
            ' as Object; the assignment converts it back to clsConfig.
            cfg = cfgSerial.Deserialize(sw)
            ' The path properties are not copied, so they keep their current values.
            m_eInversion = cfg.Inversion
            m_eFastMode = cfg.FastMode
            ' A file saved before the OCR engine listed the languages holds none, and the current list stays.
            If cfg.pLanguages.Count > 0 Then aLanguages = cfg.pLanguages
            ' Values are copied field by field into Me because an instance cannot replace itself,
            ' which keeps existing references to this object valid.
            m_eFindBarcodes = cfg.FindBarcodes
            m_eDetectInversion = cfg.DetectInversion
            m_eSkewAngle = cfg.SkewAngle
            m_eAutoRotate = cfg.AutoRotate
            m_eNoiseFilter = cfg.NoiseFilter
            m_eRemoveLines = cfg.RemoveLines
            m_eGrayMode = cfg.GrayMode
            m_eBinTwice = cfg.BinTwice
            m_eCorrectMixed = cfg.CorrectMixed
            m_eUseDictionary = cfg.UseDictionary
            m_eOneColumn = cfg.OneColumn
            m_cEnabledChars = cfg.EnabledChars
            m_cDisabledChars = cfg.DisabledChars
            m_cSimpleThr = cfg.SimpleThr
            m_cTextQual = cfg.TextQual
            m_cPdfDPI = cfg.PdfDPI
            m_cAutoScale = cfg.AutoScale
            m_cScaleFactor = cfg.ScaleFactor
            ' Only the local reference is dropped; the copied values stay in this instance.
            cfg = Nothing
        Catch ex As Exception
            ' Rethrowing keeps the original exception and stack trace for the caller while Finally
            ' still closes the reader.
            Throw
        Finally
            sw.Close()
        End Try

    End Sub
    '
    Public Sub GuardaPropiedadesOCR()
        ' Saving and loading share this file name, so a change here must also be made in
        ' CargaPropiedadesOCR.
        Dim cRuta As String = Ruta & "Config.dat"
        ' StreamWriter with only a path truncates any existing file, so each save replaces the
        ' previous settings completely.
        Dim sw As StreamWriter = New StreamWriter(cRuta)
        Try
            Dim cfg As New Xml.Serialization.XmlSerializer(Me.GetType())
            ' Every public read/write property is written, including the paths, the server flag
            ' and the language list, not only the OCR options.
            cfg.Serialize(sw, Me)
        Catch ex As Exception
            ' The exception goes to the caller, and Finally still closes the writer. After a
            ' failure the file can be left empty or partial.
            Throw
        Finally
            sw.Close()
        End Try
    End Sub
    '
    Public Function ExistRegistro() As Boolean
        Dim cNameXML As String = ""
        ' Same file-name choice as the constructor; Ruta must end with a backslash for the joined
        ' path to be valid.
        If pWcfServer Then
            cNameXML = "ConfigService.xml"
        Else
            cNameXML = "Config.xml"
        End If
        If File.Exists(Ruta & cNameXML) Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
