''' <summary>
''' One template and its merged results. Plantilla is a String (Text, HTML), a Word document
''' (Doc) or a MemoryStream holding a .docx/.dotx (OpenXML).
''' </summary>
Public Class LTDocCombinacion
    Public Enum enumTiposDocumento
        Text
        HTML
        Doc
        OpenXML
    End Enum
    Public Enum enumTipoSeparador
        Salto
        Separador
    End Enum

    Public TipoDocumento As enumTiposDocumento
    Public Plantilla As Object
    Public DocCombinados As New List(Of Object)
    Public Errores As New List(Of String)
    Public CamposCombinacionEnBlanco As Boolean = False
    Public MostrarErroresEnDocumento As Boolean = False
    Public TipoSeparador As enumTipoSeparador = enumTipoSeparador.Salto
    Public Separador As String = ""

    Public Sub New()
    End Sub
    Public Sub New(p_TipoDocumento As enumTiposDocumento, p_Plantilla As Object)
        TipoDocumento = p_TipoDocumento
        Plantilla = p_Plantilla
    End Sub

    ''' <summary>
    ''' The errors as markup of the document type: whole w:p paragraphs for OpenXML, one p for
    ''' HTML, one line each for text.
    ''' </summary>
    Public Function GetErrores() As String
        Dim sb As New System.Text.StringBuilder
        For Each strError As String In Errores
            Select Case TipoDocumento
                Case enumTiposDocumento.OpenXML
                    sb.Append("<w:p><w:r><w:rPr><w:color w:val=""FF0000""/></w:rPr><w:t xml:space=""preserve"">" & Security.SecurityElement.Escape(strError) & "</w:t></w:r></w:p>")
                Case enumTiposDocumento.HTML
                    sb.Append("<p style=""color:red"">" & Security.SecurityElement.Escape(strError) & "</p>")
                Case Else
                    sb.Append(strError & vbNewLine)
            End Select
        Next
        Return sb.ToString
    End Function
End Class
