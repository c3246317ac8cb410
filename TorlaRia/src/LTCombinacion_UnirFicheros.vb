Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports System.IO
Imports DocumentFormat.OpenXml

Partial Public Class LTCombinacion
#Region "Unir ficheros juntos"
    ''' <summary>
    ''' Inserts streamOrigen into streamDestino as an AltChunk, after the paragraph whose text held
    ''' cEtiqueta (that text removed) or, with no marker, at the end of the body. Both streams must hold .docx
    ''' packages; streamDestino is returned after Close has written the package into it.
    ''' </summary>
    Public Shared Function UnirFicheros(streamOrigen As MemoryStream, streamDestino As MemoryStream, Optional ByVal ficheroDestino As String = "", Optional ByVal cEtiqueta As String = "") As MemoryStream
        ' Recuperamos el documento, y lo abrimos
        Dim Documento As DocumentFormat.OpenXml.Packaging.WordprocessingDocument = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(streamDestino, True)
        ' Objeto Párrafo que utilizaremos para guardar el punto de inserción del nuevo documento
        Dim oPunto As Object = New DocumentFormat.OpenXml.Wordprocessing.Paragraph,
            oAltChunk As DocumentFormat.OpenXml.Wordprocessing.AltChunk = New DocumentFormat.OpenXml.Wordprocessing.AltChunk
        ' Obtenemos el número de Altchunks del documento
        Dim nContar As Integer = Documento.MainDocumentPart.Document.Descendants(Of AltChunk).Count()
        ' Obtenemos la última linea del documento
        If cEtiqueta <> "" Then
            Dim reg As New System.Text.RegularExpressions.Regex(cEtiqueta)
            For Each oText As Object In Documento.MainDocumentPart.Document.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.Text)()
                Try
                    ' Plain substring match, so the marker must lie inside one Text element; if
                    ' none matches, oPunto stays the unattached Paragraph, the insert below throws
                    ' and is swallowed, and no AltChunk is placed.
                    If oText.Text.Contains(cEtiqueta) Then
                        oPunto = oText
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next
        Else
            oPunto = Documento.MainDocumentPart.Document.Body
        End If
        ' Creamos la parte del documento que servirá de soporte al Documento Origen
        Dim oAltformatImportPart As DocumentFormat.OpenXml.Packaging.AlternativeFormatImportPart
        oAltformatImportPart = Documento.MainDocumentPart.AddAlternativeFormatImportPart(AlternativeFormatImportPartType.WordprocessingML)
        ' Agregamos a nuestra nueva parte el documento origen
        streamOrigen.Seek(0, SeekOrigin.Begin)
        ' Rewinding first makes FeedData copy the whole source even if the caller just wrote it.
        oAltformatImportPart.FeedData(streamOrigen)
        ' Creamos el nuevo AltChunk
        oAltChunk = New AltChunk
        oAltChunk.Id = Documento.MainDocumentPart.GetIdOfPart(oAltformatImportPart)
        ' Agregamos el nuevo altchunk al final del anterior
        Try
            If cEtiqueta <> "" Then
                ' The chunk goes after the paragraph containing the marker; only that Text is
                ' removed, so other text in the paragraph stays.
                oPunto.Parent.Parent.InsertAfterSelf(oAltChunk)
                oPunto.Remove()
            ElseIf TypeOf oPunto.LastChild Is SectionProperties Then
                oPunto.LastChild.InsertBeforeSelf(oAltChunk)
            Else
                oPunto.AppendChild(oAltChunk)
            End If
        Catch ex As Exception
        End Try
        ' Grabamos el trabajo
        Documento.MainDocumentPart.Document.Save()
        Documento.Package.Flush()
        Documento.Close()
        Return streamDestino
    End Function
    ''' <summary>
    ''' Merges the body of oStreamOrigen into oStreamDestino by editing the raw main-part XML, with
    ''' cSeparator written between them.
    ''' </summary>
    Private Function UneDocumentosOpenXML(ByVal oStreamDestino As Stream, ByVal oStreamOrigen As Stream, ByVal cSeparator As String) As Stream
        ' Recuperamos el documento, y lo abrimos
        Dim Documento As WordprocessingDocument = WordprocessingDocument.Open(oStreamDestino, True)
        ' Ponemos el documento en paquete formato PACKAGE
        Documento.ChangeDocumentType(DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
        ' Segundo documento (origen)
        Dim Documento2 As WordprocessingDocument = WordprocessingDocument.Open(oStreamOrigen, True)
        ' Ponemos el documento en paquete formato PACKAGE
        Documento2.ChangeDocumentType(DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
        ' Both records come from one template, so the source body ends with the same section
        ' properties. The destination's are dropped, and the joined body ends with one copy.
        If TypeOf Documento.MainDocumentPart.Document.Body.LastChild Is SectionProperties Then Documento.MainDocumentPart.Document.Body.LastChild.Remove()
        ' Introducimos el separador
        Documento.MainDocumentPart.Document.Body.InsertAfter(New Paragraph(New Run(New Text("##SEPARADOR##"))), Documento.MainDocumentPart.Document.Body.LastChild)
        ' Introduce una cadena especial que luego sustituiremos por el contenido de un fichero que no ha dado problemas
        Documento.MainDocumentPart.Document.Body.InsertAfter(New Text("##REMPLAZO##"), Documento.MainDocumentPart.Document.Body.LastChild)
        ' Montamos el paquete OpenXML
        Documento.MainDocumentPart.Document.Save()
        Dim texto As String = ""
        Using lector As New StreamReader(Documento.MainDocumentPart.GetStream())
            texto = lector.ReadToEnd()
        End Using
        'close the package
        Documento.Close()
        Dim text2 As String = ""
        Using lector As New StreamReader(Documento2.MainDocumentPart.GetStream())
            text2 = lector.ReadToEnd()
        End Using
        'close the package
        Documento2.Close()
        ' Montamos la cadena final
        Dim cFin As String = ""
        Dim cInterior As String = ""
        Dim nPosm1 As Integer = text2.IndexOf("<w:body>")
        Dim nPosm1F As Integer = text2.IndexOf("</w:body>") ' Nos interesa el principio de la ultima tag </w:body>
        ' Cambiamos el separador , por que hay que respetar los saltos de linea de los ficheros unidos
        texto = texto.Replace("##SEPARADOR##", cSeparator)
        ' Takes exactly the text between the tags: with <w:body> at 100 and </w:body> at 500,
        ' start is 108 and length 392.
        cInterior = text2.Substring(nPosm1 + "<w:body>".Length, nPosm1F - nPosm1 - "</w:body>".Length + 1)
        ' Reemplazamos la cadena especial por el texto de la segunda cadena
        cFin = texto.Replace("<w:t>##REMPLAZO##</w:t>", cInterior)
        'Reescribimos la nueva cadena en el documento original
        Documento = WordprocessingDocument.Open(oStreamDestino, True)
        ' FileMode.Create truncates the part, so cFin replaces its whole content.
        Using escritor As New StreamWriter(Documento.MainDocumentPart.GetStream(FileMode.Create))
            escritor.Write(cFin)
        End Using
        Documento.MainDocumentPart.Document.Save()
        Documento.Close()
        Return oStreamDestino
    End Function
#End Region
End Class
