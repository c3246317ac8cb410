''' <summary>Builds small .docx packages in memory for the tests.</summary>
Module Docx
    ''' <summary>
    ''' The package is written into ms when doc is disposed, and ms is returned still open, with its
    ''' position left wherever the write ended.
    ''' </summary>
    Public Function Crear(ParamArray parrafos() As W.Paragraph) As MemoryStream
        Dim ms As New MemoryStream()
        Using doc As WordprocessingDocument = WordprocessingDocument.Create(ms, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
            doc.AddMainDocumentPart().Document = New W.Document(New W.Body(parrafos))
        End Using
        Return ms
    End Function

    ''' <summary>Gives the document a default header holding the paragraphs.</summary>
    Public Function ConCabecera(doc As MemoryStream, ParamArray cabecera() As W.Paragraph) As MemoryStream
        ' The same stream is edited in place and returned, so calls can be nested, as in
        ' ConCabecera(Crear(...), ...).
        Using d As WordprocessingDocument = WordprocessingDocument.Open(doc, True)
            Dim h = d.MainDocumentPart.AddNewPart(Of HeaderPart)()
            h.Header = New W.Header(cabecera)
            ' The header part alone is not used. This sectPr appended at the end of the body links
            ' it as the default header through its relationship id.
            d.MainDocumentPart.Document.Body.Append(New W.SectionProperties(New W.HeaderReference() With {.Type = W.HeaderFooterValues.Default, .Id = d.MainDocumentPart.GetIdOfPart(h)}))
        End Using
        Return doc
    End Function

    Public Function Parrafo(texto As String) As W.Paragraph
        ' Preserve keeps leading and trailing spaces of the text when the XML is read back.
        Return New W.Paragraph(New W.Run(New W.Text(texto) With {.Space = DocumentFormat.OpenXml.SpaceProcessingModeValues.Preserve}))
    End Function

    Public Function Texto(doc As Stream) As String
        ' Callers pass streams that were just written, so the stream is rewound before opening.
        doc.Position = 0
        Using d As WordprocessingDocument = WordprocessingDocument.Open(doc, False)
            ' Paragraph texts are joined with "|". An empty paragraph adds an empty segment, which
            ' shows up as "||".
            Return String.Join("|", d.MainDocumentPart.Document.Body.Elements(Of W.Paragraph).Select(Function(p) p.InnerText))
        End Using
    End Function
End Module
