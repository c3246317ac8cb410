' Gives the line-break, tab and page-break text for each LTDocCombinacion document type, so merged
' content can be joined the same way whatever the output format. Text, Doc and unlisted types get
' plain control characters, while HTML and OpenXML get markup. The COM registration hooks add or
' remove a Programmable subkey under the class's CLSID in HKEY_CLASSES_ROOT.
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Security.Permissions

Public Class clsSeparadores
    Private Shared m_cSeparador As String = ""
    Public Shared ReadOnly Property Salto_Linea(ByVal eTipoDoc As LTDocCombinacion.enumTiposDocumento) As String
        Get
            Select Case eTipoDoc
                Case LTDocCombinacion.enumTiposDocumento.Text
                    Return vbNewLine
                Case LTDocCombinacion.enumTiposDocumento.HTML
                    Return "</br>"
                Case LTDocCombinacion.enumTiposDocumento.Doc
                    Return vbNewLine
                Case LTDocCombinacion.enumTiposDocumento.OpenXML
                    Return "<w:br/>"
                Case Else
                    Return vbNewLine
            End Select
        End Get
    End Property
    Public Shared ReadOnly Property Tabulador(ByVal eTipoDoc As LTDocCombinacion.enumTiposDocumento) As String
        Get
            Select Case eTipoDoc
                Case LTDocCombinacion.enumTiposDocumento.Text
                    Return vbTab
                Case LTDocCombinacion.enumTiposDocumento.HTML
                    Return "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;"
                Case LTDocCombinacion.enumTiposDocumento.Doc
                    Return vbTab
                Case LTDocCombinacion.enumTiposDocumento.OpenXML
                    ' The OpenXML tab is returned as a whole w:r element, while the line and page
                    ' breaks are bare w:br elements.
                    Return "<w:r><w:tab></w:tab></w:r>"

                Case Else
                    Return vbTab
            End Select
        End Get
    End Property
    Public Shared ReadOnly Property Salto_Pagina(ByVal eTipoDoc As LTDocCombinacion.enumTiposDocumento) As String
        Get
            Select Case eTipoDoc
                Case LTDocCombinacion.enumTiposDocumento.Text
                    Return vbNewLine
                Case LTDocCombinacion.enumTiposDocumento.HTML
                    Return "<p></p>"
                Case LTDocCombinacion.enumTiposDocumento.Doc
                    Return vbNewLine
                Case LTDocCombinacion.enumTiposDocumento.OpenXML
                    ' Text and Doc have no page-break form here, so a page break there is only a
                    ' new line.
                    Return "<w:br w:type='page'/>"

                Case Else
                    Return vbNewLine

            End Select
        End Get
    End Property

    <ComRegisterFunction()>
    Public Shared Sub RegisterFunction(ByVal type As Type)
        ' Runs during COM registration. The key is created and released at once, so only its
        ' existence matters.
        Using oKey As RegistryKey = Registry.ClassesRoot.CreateSubKey(GetSubKeyName(type))
        End Using
    End Sub 'RegisterFunction

    <ComUnregisterFunction()>
    Public Shared Sub UnregisterFunction(ByVal type As Type)
        ' Passing False means a missing key does not raise an error.
        Registry.ClassesRoot.DeleteSubKey(GetSubKeyName(type), False)
    End Sub 'UnregisterFunction

    Private Shared Function GetSubKeyName(ByVal type As Type) As String
        ' The GUID is upper-cased and wrapped in braces, the form used for CLSID subkeys.
        Return ("CLSID\{" + type.GUID.ToString().ToUpper() + "}\Programmable")
    End Function 'GetSubKeyName

End Class
