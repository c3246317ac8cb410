''' <summary>
''' Builds a license key from a name, a numeric seed, a product type and two properties of the
''' current machine: its name and the serial of the system drive as returned by
''' LTGlobal.GetSerialHD. The constructor accepts only one exact code and throws
''' ExcepcionCodeIncorrecto for any other, so GeneraKEY can be reached only through an instance made
''' with that code. KeyBaseNew maps each product type to a base string, and GeneraKEY turns each
''' character of that base, mixed with the other inputs, into one character of KEYSTRING.
''' </summary>
Public Class clsLic2

    Private Const KEYSTRING As String = "SYSATROSTANPLUSPROFADVASQL123456789"
    Private Const CCODE = "123PelmeNixSysaTroKey456"

    Public Sub New(p_Code As String)

        MyBase.New()

        If p_Code <> CCODE Then
            Throw New ExcepcionCodeIncorrecto
        End If
    End Sub

    Public Class ExcepcionCodeIncorrecto : Inherits System.Exception
        Public Sub New()
            MyBase.New("El Code utilizado en clsLic2 es incorrecto.")
        End Sub
        Public Sub New(ByVal mensaje As String)
            MyBase.New(mensaje)
        End Sub
        Public Sub New(ByVal mensaje As String, ByVal inner As System.Exception)
            MyBase.New(mensaje, inner)
        End Sub
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

    Public Enum EnumDummy
        SysaTro_Standard_STD = 1
        SysaTro_Standard_Plus_STP = 2
        SysaTro_Professional_PRO = 3
        SysaTro_Advanced_ADV = 4
        SysaTro_Advanced_SQL_ADS = 5
        SysaTro_PDF_SOLROLIA = 6
    End Enum
    Public Function GeneraKEY(strNombre As String, semilla As Long, p_Tipo As clsLic2.EnumDummy) As String
        Dim nnnn As String = "001-000001"
        Dim i As Integer, lngAcum As Long, carac As Integer
        Dim cBuff As String = ""
        Dim strKey As String = ""
        Dim strHDserial As String
        ' A type not listed in KeyBaseNew gives an empty base, so both loops are skipped and an
        ' empty key is returned.
        Dim strNombreKey As String = KeyBaseNew(p_Tipo)
        Dim strPcName As String = Environment.MachineName.ToString
        strHDserial = LTGlobal.GetSerialHD(Environment.SystemDirectory.Remove(2))

        ' Val of "-" is 0, so the digits of nnnn add 2; for example, seed 32005 gives 5 + 2 = 7.
        lngAcum = semilla Mod 32000
        For i = 1 To Len(nnnn)
            lngAcum = lngAcum + Val(Mid$(nnnn, i, 1))
        Next
        For i = 1 To Len(strNombreKey)
            carac = CInt(Asc(Mid$(strNombreKey, i, 1))) + lngAcum + Len(strNombre)
            ' Name, PC name and serial contribute only at positions they reach, so shorter inputs
            ' affect only the first characters.
            If i <= Len(strNombre) Then carac = carac + Asc(Mid$(strNombre, i, 1))
            If i <= Len(strPcName) Then carac = carac + Asc(Mid$(strPcName, i, 1))
            If i <= Len(strHDserial) Then carac = carac + Asc(Mid$(strHDserial, i, 1))
            ' Mod binds tighter than +, so the index is 1 to 35 within KEYSTRING; for example, a
            ' sum of 100 gives 100 mod 35 + 1 = 31.
            carac = carac Mod Len(KEYSTRING) + 1
            cBuff = cBuff & Mid$(KEYSTRING, carac, 1)
        Next

        ' Output is groups of four characters, each preceded by a space, so a 12-character base
        ' gives " XXXX XXXX XXXX". With integer division, a 13-character base also gives three
        ' groups and its last character is not used.
        For i = 1 To Len(strNombreKey) \ 4
            strKey = strKey & " " & CStr(Mid$(cBuff, ((i * 4) - 3), 4))
        Next i

        Return strKey
    End Function


    Private Function KeyBaseNew(p_Tipo As clsLic2.EnumDummy) As String
        Dim s As String = ""
        Select Case p_Tipo
            Case clsLic2.EnumDummy.SysaTro_Standard_STD
                s = "STANLEXTSTAN"
            Case clsLic2.EnumDummy.SysaTro_Standard_Plus_STP
                s = "PLUSLEXTPLUS"
            Case clsLic2.EnumDummy.SysaTro_Professional_PRO
                s = "PROFLEXTPROF"
            Case clsLic2.EnumDummy.SysaTro_Advanced_ADV
                s = "ADVALEXTADVA"
            Case clsLic2.EnumDummy.SysaTro_Advanced_SQL_ADS
                s = "ASQLLEXTASQL"
            Case clsLic2.EnumDummy.SysaTro_PDF_SOLROLIA
                s = "HERRLTFTPHERR"
        End Select
        Return s
    End Function


End Class
