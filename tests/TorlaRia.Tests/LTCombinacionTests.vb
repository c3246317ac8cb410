Imports TorlaRia

Public Class LTCombinacionTests
    Private Const PLANTILLA As String = "«NOMBRE»;«IBAN»;«CCC»;«VACIO»;«NOEXISTE»;«LINEAS»[«CONCEPTO»]«/LINEAS»"

    ' Two rows: a normal field, IBAN and CCC formats, an empty field, a field missing from the
    ' set and an iterative block over two lines.
    Private Function Combinacion(doc As LTDocCombinacion) As LTCombinacion
        Dim oComb As New LTCombinacion(LTCombinacion.EnumTipoServidor.SQLServer, "")
        Dim dt As New DataTable()
        dt.Columns.Add("NOMBRE") : dt.Columns.Add("IBAN") : dt.Columns.Add("CCC") : dt.Columns.Add("VACIO")
        dt.Rows.Add("Ana & Cía", "es9121000418450200051332", "21000418450200051332", "")
        dt.Rows.Add("Luis", "ES7921000813610123456789", "2100-0813-61-0123456789", DBNull.Value)
        Dim lineas As New DataTable()
        lineas.Columns.Add("CONCEPTO")
        lineas.Rows.Add("uno") : lineas.Rows.Add("dos")
        oComb.DtCombinar = dt
        For Each c In {New LTCampoCombinacion("NOMBRE"), New LTCampoCombinacion("IBAN", "", "IBAN"), New LTCampoCombinacion("CCC", "", "CCC"),
                       New LTCampoCombinacion("VACIO"), New LTCampoCombinacion("CONCEPTO"),
                       New LTCampoCombinacion("LINEAS", "", "", LTCampoCombinacion.enumTipoCampo.Iterativo) With {.DTDatos = lineas}}
            oComb.CtosCamposCombinacion.Add(c)
        Next
        oComb.Documentos.Add(doc)
        oComb.Combinar()
        Return oComb
    End Function

    <Fact>
    Public Sub CombinaTextoUnResultadoPorRegistro()
        Dim doc As New LTDocCombinacion(LTDocCombinacion.enumTiposDocumento.Text, PLANTILLA)
        Combinacion(doc)
        Assert.Equal(2, doc.DocCombinados.Count)
        Assert.StartsWith("Ana & Cía;ES91 2100 0418 4502 0005 1332;2100 0418 45 0200051332;«VACIO»;NOEXISTE (ERR: ", doc.DocCombinados(0))
        Assert.EndsWith(";[uno][dos]", doc.DocCombinados(0))
        Assert.StartsWith("Luis;ES79 2100 0813 6101 2345 6789;2100 0813 61 0123456789;«VACIO»;", doc.DocCombinados(1))
        Assert.Equal(2, doc.Errores.Where(Function(e) e.StartsWith("NOEXISTE (ERR:")).Count)
    End Sub

    <Fact>
    Public Sub CombinaTextoUnidoConSeparador()
        Dim doc As New LTDocCombinacion(LTDocCombinacion.enumTiposDocumento.Text, "«NOMBRE»") With {
            .TipoSeparador = LTDocCombinacion.enumTipoSeparador.Separador, .Separador = clsSeparadores.Salto_Linea(LTDocCombinacion.enumTiposDocumento.Text)}
        Combinacion(doc)
        Assert.Equal({"Ana & Cía" & vbNewLine & "Luis"}, doc.DocCombinados)
    End Sub

    Private Function PlantillaDocx() As MemoryStream
        Dim campo As New W.Paragraph(New W.SimpleField(New W.Run(New W.Text("«NOMBRE»"))) With {.Instruction = " MERGEFIELD NOMBRE "})
        Return Docx.Crear(campo, Docx.Parrafo(PLANTILLA.Substring("«NOMBRE»;".Length)))
    End Function

    <Fact>
    Public Sub CombinaOpenXmlUnDocxPorRegistro()
        Dim doc As New LTDocCombinacion(LTDocCombinacion.enumTiposDocumento.OpenXML, PlantillaDocx()) With {.MostrarErroresEnDocumento = True}
        Combinacion(doc)
        Assert.Equal(2, doc.DocCombinados.Count)
        Dim partes = Docx.Texto(doc.DocCombinados(0)).Split("|"c)
        Assert.StartsWith("NOEXISTE (ERR: ", partes(0))
        Assert.Equal("Ana & Cía", partes(1))
        Assert.StartsWith("ES91 2100 0418 4502 0005 1332;2100 0418 45 0200051332;«VACIO»;NOEXISTE (ERR: ", partes(2))
        Assert.EndsWith(";[uno][dos]", partes(2))
    End Sub

    <Fact>
    Public Sub CombinaOpenXmlUnidoConSaltoDePagina()
        Dim doc As New LTDocCombinacion(LTDocCombinacion.enumTiposDocumento.OpenXML, Docx.Crear(Docx.Parrafo("Hola «NOMBRE»"))) With {
            .TipoSeparador = LTDocCombinacion.enumTipoSeparador.Separador,
            .Separador = "</w:t>" & clsSeparadores.Salto_Pagina(LTDocCombinacion.enumTiposDocumento.OpenXML) & "<w:t>"}
        Combinacion(doc)
        Assert.Single(doc.DocCombinados)
        Dim ms As Stream = doc.DocCombinados(0)
        Assert.Equal("Hola Ana & Cía||Hola Luis", Docx.Texto(ms))
        Using d = WordprocessingDocument.Open(ms, False)
            Assert.Equal(W.BreakValues.Page, d.MainDocumentPart.Document.Descendants(Of W.Break).Single.Type.Value)
        End Using
    End Sub

    <Fact>
    Public Sub CombinaDocConWord()
        Dim ruta As String = Path.Combine(Path.GetTempPath(), "plantilla_word.docx")
        File.WriteAllBytes(ruta, Docx.Crear(Docx.Parrafo("Sr. «NOMBRE», «IBAN»")).ToArray())
        Dim app As Object = CreateObject("Word.Application")
        Dim doc As New LTDocCombinacion(LTDocCombinacion.enumTiposDocumento.Doc, app.Documents.Open(ruta))
        Combinacion(doc)
        Assert.Equal("Sr. Luis, ES79 2100 0813 6101 2345 6789" & vbCr, doc.DocCombinados(1).Content.Text)
    End Sub

    <Fact>
    Public Sub UnirFicherosInsertaElOrigenEnLaEtiqueta()
        Dim origen As String = Path.GetTempFileName(), destino As String = Path.GetTempFileName()
        File.WriteAllBytes(origen, Docx.Crear(Docx.Parrafo("anexo")).ToArray())
        File.WriteAllBytes(destino, Docx.Crear(Docx.Parrafo("inicio"), Docx.Parrafo("##ANEXO##")).ToArray())
        LTCombinacion.UnirFicheros(origen, destino, "##ANEXO##")
        Using d = WordprocessingDocument.Open(destino, False)
            ' The chunk lands inside the marker's paragraph, where the SDK reads it back as an unknown element.
            Dim chunk = d.MainDocumentPart.Document.Descendants().Single(Function(e) e.LocalName = "altChunk")
            Dim parte = d.MainDocumentPart.GetPartById(chunk.GetAttribute("id", "http://schemas.openxmlformats.org/officeDocument/2006/relationships").Value)
            Assert.Equal("anexo", Docx.Texto(parte.GetStream()))
            Assert.DoesNotContain("##ANEXO##", d.MainDocumentPart.Document.InnerText)
        End Using
    End Sub

    <Fact>
    Public Sub GetMembretesListaLosDocxDeLaCarpeta()
        Dim carpeta As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "membretes_" & Guid.NewGuid.ToString("N"))).FullName
        File.WriteAllText(Path.Combine(carpeta, "carta.docx"), "")
        File.WriteAllText(Path.Combine(carpeta, "otro.txt"), "")
        Assert.Throws(Of LTCombinacion.ExcepcionFaltaTipoServidor)(Function() New LTCombinacion().GetMembretes(carpeta))
        Dim lista = New LTCombinacion(LTCombinacion.EnumTipoServidor.SQLServer, "").GetMembretes(carpeta & "\*.docx")
        Assert.Equal({"(Sin membrete)", "carta"}, lista.Select(Function(m) m.Nombre))
        Assert.Equal(carpeta & "\carta.docx", lista(1).Fichero)
        Assert.Equal("docx", lista(1).Extension)
        ' Google Drive storage stops at the Chilkat unlock, which the replacement refuses.
        Dim gdrive As New LTCombinacion(LTCombinacion.EnumTipoServidor.SQLServer, clsDocumentos.EnumTipoAlmacenamiento.GDrive, "", "cuenta", "token")
        Assert.Throws(Of clsGDrive.ExcepcionSinConexion)(Function() gdrive.GetMembretes(carpeta))
    End Sub

    <Fact>
    Public Sub RepairDocxQuitaLaMarcaIndicada()
        Dim p As New W.Paragraph(New W.ProofError() With {.Type = W.ProofingErrorValues.SpellStart}, New W.Run(New W.LastRenderedPageBreak(), New W.Text("texto")),
                                 New W.BookmarkStart() With {.Name = "_GoBack", .Id = "0"}, New W.BookmarkEnd() With {.Id = "0"}) With {.RsidParagraphAddition = "00AB12CD"}
        Dim bytes As Byte() = Docx.Crear(p).ToArray()
        LTCombinacion.RepairDocx(bytes)
        Using d = WordprocessingDocument.Open(New MemoryStream(bytes), False)
            Dim cuerpo = d.MainDocumentPart.Document.Body
            Assert.Empty(cuerpo.Descendants(Of W.ProofError))
            Assert.Empty(cuerpo.Descendants(Of W.LastRenderedPageBreak))
            Assert.Null(cuerpo.GetFirstChild(Of W.Paragraph).RsidParagraphAddition)
            Assert.Single(cuerpo.Descendants(Of W.BookmarkStart))
            Assert.Equal("texto", cuerpo.InnerText)
        End Using
    End Sub

    <Fact>
    Public Sub clsLic2RechazaUnCodigoAjeno()
        Assert.Throws(Of clsLic2.ExcepcionCodeIncorrecto)(Function() New clsLic2("LICENSE_KEY_PLACEHOLDER"))
    End Sub
End Class
