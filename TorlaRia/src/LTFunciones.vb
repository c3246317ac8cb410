Imports System.Text.RegularExpressions

Public Module LTFunciones
    ''' <summary>
    ''' Times strPalabra occurs in strTexto, ignoring case; with bPalabraCompleta only as a whole word.
    ''' </summary>
    Public Function ContarPalabras(strTexto As String, strPalabra As String, bPalabraCompleta As Boolean) As Integer
        Dim strPatron As String = Regex.Escape(strPalabra)
        If bPalabraCompleta Then strPatron = "\b" & strPatron & "\b"
        Return Regex.Matches(strTexto, strPatron, RegexOptions.IgnoreCase).Count
    End Function

    ''' <summary>
    ''' A 20-digit account number as "EEEE OOOO DD NNNNNNNNNN"; any other value is returned unchanged.
    ''' </summary>
    Public Function FormateaCCC(strCCC As String) As String
        Dim strDigitos As String = strCCC.Replace(" ", "").Replace("-", "")
        If Not Regex.IsMatch(strDigitos, "^\d{20}$") Then Return strCCC
        Return strDigitos.Substring(0, 4) & " " & strDigitos.Substring(4, 4) & " " & strDigitos.Substring(8, 2) & " " & strDigitos.Substring(10)
    End Function

    ''' <summary>
    ''' An IBAN in upper case and blocks of four, as LTBox shows it. Shorter than four characters: unchanged.
    ''' </summary>
    Public Function FormateaIBAN(IBAN As Object) As String
        If IBAN Is Nothing OrElse IBAN Is DBNull.Value Then Return ""
        Dim strIBAN As String = CStr(IBAN)
        If strIBAN.Length < 4 Then Return strIBAN
        Return Regex.Replace(strIBAN.Replace(" ", "").ToUpper, "(.{4})(?!$)", "$1 ")
    End Function
End Module
