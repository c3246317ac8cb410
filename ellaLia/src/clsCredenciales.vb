<Serializable()> _
Public Class clsCredenciales

    <NonSerialized()> Private m_nIdCliente As Integer
    <NonSerialized()> Private m_bAvisoWord As Boolean
    <NonSerialized()> Private m_cApellidos As String
    <NonSerialized()> Private m_cNombre As String
    <NonSerialized()> Private m_cLogin As String
    <NonSerialized()> Private m_cPass As String
        <NonSerialized()> Private m_cCode As String
    <NonSerialized()> Private m_cTipoCliente As String
    <NonSerialized()> Private m_dFechaAlta As Date
    <NonSerialized()> Private m_cTelefono As String
    Private m_cTelefono2 As String
    <NonSerialized()> Private m_cMovil As String
    <NonSerialized()> Private m_cFax As String
    <NonSerialized()> Private m_cDomicilio As String
    <NonSerialized()> Private m_cPoblacion As String
    <NonSerialized()> Private m_cProvincia As String
    <NonSerialized()> Private m_cCP As String
    <NonSerialized()> Private m_cEmail As String
        <NonSerialized()> Private m_nOpEscaner As Integer = 1
        <NonSerialized()> Private m_nOpVisor As Integer = 0
        <NonSerialized()> Private m_bRecibirInformacion As Boolean = True
        <NonSerialized()> Private m_nOpZoom As String = ""

        <NonSerialized()> Private m_cIdioma As String
    <NonSerialized()> Private m_cRutaSellos As String

    Public Property pIdCliente As Integer
        Get
            Return m_nIdCliente
        End Get
        Set(value As Integer)
            m_nIdCliente = value
        End Set
    End Property

    Public Property pAvisoWord As Boolean
        Get
            Return m_bAvisoWord
        End Get
        Set(value As Boolean)
            m_bAvisoWord = value
        End Set
    End Property

    Public Property pApellidos As String
        Get
            Return m_cApellidos
        End Get
        Set(ByVal value As String)
            m_cApellidos = value
        End Set
    End Property

    Public Property pNombre As String
        Get
            Return m_cNombre
        End Get
        Set(ByVal value As String)
            m_cNombre = value
        End Set
    End Property

    Public Property pLogin As String
        Get
            Return m_cLogin
        End Get
        Set(ByVal value As String)
            m_cLogin = value
        End Set
    End Property

    Public Property pPassword As String
        Get
            Return m_cPass
        End Get
        Set(ByVal value As String)
            m_cPass = value
        End Set
    End Property

        Public Property pCode As String
        Get
            Return m_cCode
        End Get
        Set(ByVal value As String)
            m_cCode = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property pTipoCliente As String
        Get
            Return m_cTipoCliente
        End Get
        Set(ByVal value As String)
            m_cTipoCliente = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property pFechaAlta As Date
        Get
            Return m_dFechaAlta
        End Get
        Set(ByVal value As Date)
            m_dFechaAlta = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property pTelefono As String
        Get
            Return m_cTelefono
        End Get
        Set(ByVal value As String)
            m_cTelefono = value
        End Set
    End Property
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property pTelefono2 As String
        Get
            Return m_cTelefono2
        End Get
        Set(ByVal value As String)
            m_cTelefono2 = value
        End Set
    End Property
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property pMovil As String
        Get
            Return m_cMovil
        End Get
        Set(ByVal value As String)
            m_cMovil = value
        End Set
    End Property
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property pFax As String
        Get
            Return m_cFax
        End Get
        Set(ByVal value As String)
            m_cFax = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Property pDomicilio As String
        Get
            Return m_cDomicilio
        End Get
        Set(ByVal value As String)
            m_cDomicilio = value
        End Set
    End Property
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property pPoblacion As String
        Get
            Return m_cPoblacion
        End Get
        Set(ByVal value As String)
            m_cPoblacion = value
        End Set
    End Property
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property pProvincia As String
        Get
            Return m_cProvincia
        End Get
        Set(ByVal value As String)
            m_cProvincia = value
        End Set
    End Property
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property pCP As String
        Get
            Return m_cCP
        End Get
        Set(ByVal value As String)
            m_cCP = value
        End Set
    End Property
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property pEmail As String
        Get
            Return m_cEmail
        End Get
        Set(ByVal value As String)
            m_cEmail = value
        End Set
    End Property
        Public Property pOpEscaner As Integer
            Get
                Return m_nOpEscaner
            End Get
            Set(value As Integer)
                m_nOpEscaner = value
            End Set
        End Property
        Public Property pOpVisor As Integer
            Get
                Return m_nOpVisor
            End Get
            Set(value As Integer)
                m_nOpVisor = value
            End Set
        End Property
        ''' <summary>
        ''' The Boolean field is exposed as an Integer: True reads as -1 and False as 0, and any
        ''' nonzero value sets True.
        ''' </summary>
        Public Property pRecibirInformacion As Integer
            Get
                Return m_bRecibirInformacion
            End Get
            Set(value As Integer)
                m_bRecibirInformacion = value
            End Set
        End Property
        Public Property pOpZoom As String
            Get
                Return m_nOpZoom
            End Get
            Set(ByVal value As String)
                m_nOpZoom = value
            End Set
        End Property
    Public Property pIdioma As String
        Get
            Return m_cIdioma
        End Get
        Set(ByVal value As String)
            m_cIdioma = value
        End Set
    End Property

    Public Property pRutaSellos As String
        Get
            Return m_cRutaSellos
        End Get
        Set(ByVal value As String)
            m_cRutaSellos = value
        End Set
    End Property
    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(ByVal oDSCliente As DataSet)
        Dim oDR As DataRow

        ' Only the first row of the first table is read, so an empty result throws here.
        oDR = oDSCliente.Tables(0).Rows(0)

        Me.pIdCliente = Integer.Parse(oDR("ID_CLIENTE").ToString())

        Me.pTipoCliente = oDR("TIPO").ToString()
        Try
            ' The time part is dropped from the date. If parsing
            ' fails, the date is left as Date's default value.
            Me.pFechaAlta = CDate(oDR("FECHA_ALTA").ToString()).Date
        Catch ex As Exception
            Me.pFechaAlta = Nothing
        End Try

        Me.pApellidos = oDR("APELLIDOS").ToString()
        Me.pNombre = oDR("NOMBRE").ToString()
        Me.pTelefono = oDR("TELEFONO1").ToString()
        Me.pTelefono2 = oDR("TELEFONO2").ToString()
        Me.pMovil = oDR("MOVIL").ToString()
        Me.pFax = oDR("FAX").ToString()
        Me.pLogin = oDR("LOGIN").ToString()


            Dim oEncrypt As New TorlaRia.clsEncrypt("ENCRYPTION_KEY_PLACEHOLDER")
            ' pPassword holds the encrypted form, not the stored text.
            Me.pPassword = oEncrypt.EncriptaKey(oDR("CONTRASENA").ToString())



            Me.pDomicilio = oDR("DOMICILIO").ToString()
        Me.pProvincia = oDR("PROVINCIA").ToString()
        Me.pPoblacion = oDR("POBLACION").ToString()
        Me.pCP = oDR("CP").ToString()
            Me.pEmail = oDR("EMAIL").ToString()

            Me.pRecibirInformacion = CInt(oDR("ACTUALIZACIONES"))
            ' Every load issues a fresh code with 5 attempts.
            Me.pCode = GeneraCode(5)
            oDR = Nothing
    End Sub

    ''' <summary>
    ''' Builds the plain code as ddMMyyyy date, 5-digit random, attempts count, 5-digit random, "\",
    ''' then a checksum, and returns it encrypted. With randoms 12345 and 54321 and 5 attempts, the
    ''' part before "\" is the date followed by "12345554321". GetCode relies on the fixed 8+5+5
    ''' digit widths.
    ''' </summary>
    Public Function GeneraCode(ByVal nIntentos As Integer) As String
        Dim nLong As Integer
        Dim cSerial As String

        Dim [cDate] As String = Now.ToString("ddMMyyyy")

        Dim cFormato As String = "00000.##"
        ' NumeroAleatorio excludes nMax, so the values run from 10000 to 99998 and always format
        ' to exactly five digits.
        Dim nRan1 As Long = NumeroAleatorio(10000, 99999)
        Dim nRan2 As Long = NumeroAleatorio(10000, 99999)


        ' The checksum is the sum of the date read as a number, both randoms and the attempts,
        ' modulo 2017, so it always falls in 0 to 2016.
        nLong = CInt((CLng([cDate]) + nRan1 + nIntentos + nRan2) Mod 2017)

            Dim oEncrypt As New TorlaRia.clsEncrypt("ENCRYPTION_KEY_PLACEHOLDER")
            cSerial = [cDate] + nRan1.ToString(cFormato) + CStr(nIntentos) + nRan2.ToString(cFormato) + "\" + CStr(nLong)
            Return oEncrypt.EncriptaKey(cSerial)
        End Function

        ''' <summary>
        ''' Returns a value from nMin up to nMax - 1. nMax must exceed nMin: if they are equal, the
        ''' division by zero throws, and if nMax is lower, CUInt overflows.
        ''' </summary>
        Private Shared Function NumeroAleatorio(ByVal nMin As Integer, ByVal nMax As Integer) As Integer
            Dim nRango As UInteger = CUInt(nMax - nMin)
            ' Largest multiple of nRango that fits in a UInteger. Rejecting draws at or above it
            ' keeps the modulo result uniform.
            Dim nLimite As UInteger = (UInteger.MaxValue \ nRango) * nRango
            Dim aBytes(3) As Byte
            Dim nValor As UInteger
            Using oRng As New System.Security.Cryptography.RNGCryptoServiceProvider()
                Do
                    oRng.GetBytes(aBytes)
                    nValor = BitConverter.ToUInt32(aBytes, 0)
                Loop While nValor >= nLimite
            End Using
            Return nMin + CInt(nValor Mod nRango)
        End Function

        ''' <summary>
        ''' Returns the remaining attempts while the code is valid and less than 7 days old,
        ''' otherwise 0. An attempts count of 0 also yields 0. A code without "\" or shorter than 18
        ''' characters throws instead of returning 0.
        ''' </summary>
        Public Function GetCode() As Integer
            Dim aCodes As Array
            Dim cDateCode As String
            Dim dDateCode As Date
            Dim cRan1 As String
            Dim nIntentos As Integer
            Dim cRan2 As String


            aCodes = Split((New TorlaRia.clsEncrypt("ENCRYPTION_KEY_PLACEHOLDER")).DesencriptaKey(Me.pCode), "\")

            cDateCode = aCodes(0).Substring(0, 8)
            dDateCode = New Date(cDateCode.Substring(4, 4), cDateCode.Substring(2, 2), cDateCode.Substring(0, 2))
            cRan1 = aCodes(0).Substring(8, 5)
            ' The attempts digits are whatever lies between the first 13 and the last 5
            ' characters, so counts of any length parse.
            nIntentos = Integer.Parse(aCodes(0).Substring(13, aCodes(0).ToString.Length - 18))
            cRan2 = aCodes(0).Substring(aCodes(0).ToString.Length - 5, 5)

            If aCodes(1).ToString() = Integer.Parse((CLng(cDateCode) + CLng(cRan1) + nIntentos + CLng(cRan2)) Mod 2017).ToString() Then 'Codigo válido
                ' The issue date has no time part, so the 7 days run from midnight of the issue
                ' day.
                If Now < dDateCode.AddDays(7) Then 'Todavía no han expirado los 7 días
                    Return nIntentos
                Else
                    Return 0
                End If
            Else
                Return 0 'Código inválido
            End If


        End Function

        Public Function Serializer() As String
            Dim oMemoryStream As New System.IO.MemoryStream
            Dim oSerializer As New System.Xml.Serialization.XmlSerializer(Me.GetType())
            oSerializer.Serialize(oMemoryStream, Me)
            ' The stream must be rewound before reading, or ReadToEnd returns nothing.
            oMemoryStream.Position = 0
            Dim sr As New System.IO.StreamReader(oMemoryStream)
            Dim cDatos As String = sr.ReadToEnd()
            oMemoryStream.Close()
            Return cDatos
        End Function

        Public Shared Function Deserializer(ByVal cClsSello As String) As clsCredenciales
            Dim oCred As New clsCredenciales
            Dim oMemoryStream As New System.IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(cClsSello))
            Dim oSerializer As New System.Xml.Serialization.XmlSerializer(oCred.GetType)
            oCred = CType(oSerializer.Deserialize(oMemoryStream), clsCredenciales)
            oMemoryStream.Close()
            Return oCred
        End Function

    End Class
