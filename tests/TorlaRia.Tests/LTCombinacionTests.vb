Imports TorlaRia

Public Class LTCombinacionTests
    ''' <summary>
    ''' «LINEAS» … «/LINEAS» marks a block repeated once per row of the iterative field's table.
    ''' «NOEXISTE» has no matching field.
    ''' </summary>
    Private Const PLANTILLA As String = "«NOMBRE»;«IBAN»;«CCC»;«VACIO»;«NOEXISTE»;«LINEAS»[«CONCEPTO»]«/LINEAS»"

    ' Two rows: a normal field, IBAN and CCC formats, an empty field, a field missing from the
    ' set and an iterative block over two lines.
    Private Function Combinacion(doc As LTDocCombinacion, Optional membrete As String = "") As LTCombinacion
        ' An empty MembreteDoc means no letterhead.
        Dim oComb As New LTCombinacion(LTCombinacion.EnumTipoServidor.SQLServer, "") With {.MembreteDoc = membrete}
        Dim dt As New DataTable()
        dt.Columns.Add("NOMBRE") : dt.Columns.Add("IBAN") : dt.Columns.Add("CCC") : dt.Columns.Add("VACIO")
        ' This row has a lowercase IBAN without spaces, a 20-digit CCC without separators, and
        ' VACIO as "".
        dt.Rows.Add("Ana & Cía", "es9121000418450200051332", "21000418450200051332", "")
        ' This row has an uppercase IBAN, a dashed CCC, and VACIO as DBNull, so both empty forms
        ' are covered.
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
        ' Combinar runs only after the table, fields and documents are set. It fills each
        ' document's DocCombinados and Errores.
        oComb.Combinar()
        Return oComb
    End Function

    <Fact>
    Public Sub CombinaTextoUnResultadoPorRegistro()
        Dim doc As New LTDocCombinacion(LTDocCombinacion.enumTiposDocumento.Text, PLANTILLA)
        Combinacion(doc)
        Assert.Equal(2, doc.DocCombinados.Count)
        ' Worked example: the IBAN "es91…1332" is uppercased and grouped in fours; the CCC
        ' "21000418450200051332" becomes 4-4-2-10 as "2100 0418 45 0200051332". An empty field
        ' keeps its «VACIO» marker, and the unknown field becomes error text.
        Assert.StartsWith("Ana & Cía;ES91 2100 0418 4502 0005 1332;2100 0418 45 0200051332;«VACIO»;NOEXISTE (ERR: ", doc.DocCombinados(0))
        Assert.EndsWith(";[uno][dos]", doc.DocCombinados(0))
        ' The dashed CCC ends in the same 4-4-2-10 grouping, and DBNull behaves like "".
        Assert.StartsWith("Luis;ES79 2100 0813 6101 2345 6789;2100 0813 61 0123456789;«VACIO»;", doc.DocCombinados(1))
        ' The unknown field is reported once for each record, so two records give two errors.
        Assert.Equal(2, doc.Errores.Where(Function(e) e.StartsWith("NOEXISTE (ERR:")).Count)
    End Sub

    <Fact>
    Public Sub CombinaTextoUnidoConSeparador()
        Dim doc As New LTDocCombinacion(LTDocCombinacion.enumTiposDocumento.Text, "«NOMBRE»") With {
            .TipoSeparador = LTDocCombinacion.enumTipoSeparador.Separador, .Separador = clsSeparadores.Salto_Linea(LTDocCombinacion.enumTiposDocumento.Text)}
        Combinacion(doc)
        ' With a separator, both records are joined into one string, here with a text line break
        ' between them.
        Assert.Equal({"Ana & Cía" & vbNewLine & "Luis"}, doc.DocCombinados)
    End Sub

    <Fact>
    Public Sub CombinaTextoConUnCampoSinCerrar()
        Dim doc As New LTDocCombinacion(LTDocCombinacion.enumTiposDocumento.Text, "«NOMBRE» «NOMBRE")
        ' The 30-second wait turns a hang on an unclosed marker into a failure. The unclosed
        ' "«NOMBRE" stays as literal text.
        Assert.True(Task.Run(Sub() Combinacion(doc)).Wait(30000))
        Assert.Equal("Ana & Cía «NOMBRE", doc.DocCombinados(0))
    End Sub

    Private Function Campo(nombre As String) As W.Paragraph
        ' This is a simple MERGEFIELD whose displayed text is «name».
        Return New W.Paragraph(New W.SimpleField(New W.Run(New W.Text("«" & nombre & "»"))) With {.Instruction = " MERGEFIELD " & nombre & " "})
    End Function

    Private Function PlantillaDocx() As MemoryStream
        ' The body holds the NOMBRE field paragraph, then the rest of the template from «IBAN» on.
        ' The header holds only the letterhead marker field.
        Return Docx.ConCabecera(Docx.Crear(Campo("NOMBRE"), Docx.Parrafo(PLANTILLA.Substring("«NOMBRE»;".Length))), Campo("Membrete_Todas_Pag"))
    End Function

    ''' <summary>Every record's header gets the letterhead document's header.</summary>
    <Fact>
    Public Sub CombinaOpenXmlUnDocxPorRegistro()
        Dim membrete As String = Path.GetTempFileName()
        ' The letterhead is a .docx file whose header reads "MEMBRETE".
        File.WriteAllBytes(membrete, Docx.ConCabecera(Docx.Crear(Docx.Parrafo("carta")), Docx.Parrafo("MEMBRETE")).ToArray())
        ' With errors shown in the document, the error text becomes the first paragraph, as
        ' partes(0) shows.
        Dim doc As New LTDocCombinacion(LTDocCombinacion.enumTiposDocumento.OpenXML, PlantillaDocx()) With {.MostrarErroresEnDocumento = True}
        Combinacion(doc, membrete)
        Assert.Equal(2, doc.DocCombinados.Count)
        For Each ms As Stream In doc.DocCombinados
            Using d = WordprocessingDocument.Open(ms, False)
                Assert.Equal("MEMBRETE", d.MainDocumentPart.HeaderParts.Single.Header.InnerText)
            End Using
        Next
        ' The parts are: the error paragraph, the merged NOMBRE field, and the rest of the
        ' template line.
        Dim partes = Docx.Texto(doc.DocCombinados(0)).Split("|"c)
        Assert.StartsWith("NOEXISTE (ERR: ", partes(0))
        Assert.Equal("Ana & Cía", partes(1))
        Assert.StartsWith("ES91 2100 0418 4502 0005 1332;2100 0418 45 0200051332;«VACIO»;NOEXISTE (ERR: ", partes(2))
        Assert.EndsWith(";[uno][dos]", partes(2))
    End Sub

    ''' <summary>
    ''' Only the letterhead marker is replaced, by the letterhead or by nothing: another merge field, a PAGE
    ''' field, a field typed as «text» and a lone « in the header stay, and the merge ends.
    ''' </summary>
    <Theory>
    <InlineData("MEMBRETE")>
    <InlineData("")>
    Public Sub CombinaOpenXmlConservaLoDemasDeLaCabecera(textoMembrete As String)
        ' An empty value means no letterhead file is passed at all.
        Dim membrete As String = ""
        If textoMembrete <> "" Then
            membrete = Path.GetTempFileName()
            File.WriteAllBytes(membrete, Docx.ConCabecera(Docx.Crear(Docx.Parrafo("carta")), Docx.Parrafo(textoMembrete)).ToArray())
        End If
        ' This is a complex PAGE field: begin, code, separate, cached result "7", end.
        Dim pagina As New W.Paragraph(New W.Run(New W.FieldChar() With {.FieldCharType = W.FieldCharValues.Begin}), New W.Run(New W.FieldCode(" PAGE ")),
                                      New W.Run(New W.FieldChar() With {.FieldCharType = W.FieldCharValues.Separate}), New W.Run(New W.Text("7")),
                                      New W.Run(New W.FieldChar() With {.FieldCharType = W.FieldCharValues.End}))
        ' «NOMBRE» is split over three runs. The expected result below shows it merged to the name
        ' all the same.
        Dim marcado As New W.Paragraph(New W.Run(New W.Text("«")), New W.Run(New W.Text("NOMBRE")), New W.Run(New W.Text("»")))
        Dim plantilla = Docx.ConCabecera(Docx.Crear(Docx.Parrafo("cuerpo")), Campo("NOMBRE"), pagina, marcado, Docx.Parrafo("«"), Campo("Membrete_Todas_Pag"))
        Dim doc As New LTDocCombinacion(LTDocCombinacion.enumTiposDocumento.OpenXML, plantilla)
        ' The lone "«" paragraph must not stall the merge, and the 60-second wait turns a hang
        ' into a failure.
        Assert.True(Task.Run(Sub() Combinacion(doc, membrete)).Wait(60000))
        Using d = WordprocessingDocument.Open(CType(doc.DocCombinados(0), Stream), False)
            Dim cabecera = d.MainDocumentPart.HeaderParts.Single.Header
            ' Where drops the empty letterhead text. Without a letterhead, the header therefore
            ' has four paragraphs: the marker paragraph is removed, not left empty.
            Assert.Equal({"Ana & Cía", "7", "Ana & Cía", "«", textoMembrete}.Where(Function(t) t <> ""), cabecera.Elements(Of W.Paragraph).Select(Function(p) String.Concat(p.Descendants(Of W.Text).Select(Function(t) t.Text))))
        End Using
    End Sub

    <Fact>
    Public Sub CombinaOpenXmlUnidoConSaltoDePagina()
        Dim doc As New LTDocCombinacion(LTDocCombinacion.enumTiposDocumento.OpenXML, Docx.Crear(Docx.Parrafo("Hola «NOMBRE»"))) With {
            .TipoSeparador = LTDocCombinacion.enumTipoSeparador.Separador,
            .Separador = "</w:t>" & clsSeparadores.Salto_Pagina(LTDocCombinacion.enumTiposDocumento.OpenXML) & "<w:t>"}
        Combinacion(doc)
        Assert.Single(doc.DocCombinados)
        Dim ms As Stream = doc.DocCombinados(0)
        ' The joined body reads as three paragraphs: the first record, one with no text, and the
        ' second record. The document holds exactly one page break.
        Assert.Equal("Hola Ana & Cía||Hola Luis", Docx.Texto(ms))
        Using d = WordprocessingDocument.Open(ms, False)
            Assert.Equal(W.BreakValues.Page, d.MainDocumentPart.Document.Descendants(Of W.Break).Single.Type.Value)
        End Using
        ' A template whose body ends with its section properties: the joined body ends with one copy.
        doc.Plantilla = Docx.ConCabecera(Docx.Crear(Docx.Parrafo("Hola «NOMBRE»")), Docx.Parrafo("cabecera"))
        ' The list is cleared so that Single below sees only this run's result.
        doc.DocCombinados.Clear()
        Combinacion(doc)
        Using d = WordprocessingDocument.Open(CType(doc.DocCombinados.Single, Stream), False)
            Dim cuerpo = d.MainDocumentPart.Document.Body
            ' The section properties appear once, and that single copy is the body's last child.
            Assert.Same(cuerpo.Elements(Of W.SectionProperties).Single, cuerpo.LastChild)
        End Using
    End Sub

    <Fact>
    Public Sub CombinaDocConWord()
        Dim ruta As String = Path.Combine(Path.GetTempPath(), "plantilla_word.docx")
        File.WriteAllBytes(ruta, Docx.Crear(Docx.Parrafo("Sr. «NOMBRE», «IBAN»")).ToArray())
        ' This is late-bound COM automation, so it needs Word installed on the host.
        Dim app As Object = CreateObject("Word.Application")
        Dim doc As New LTDocCombinacion(LTDocCombinacion.enumTiposDocumento.Doc, app.Documents.Open(ruta))
        Dim oComb = Combinacion(doc)
        ' Word's content text ends with a paragraph mark (vbCr). Index 1 is the second record.
        Assert.Equal("Sr. Luis, ES79 2100 0813 6101 2345 6789" & vbCr, doc.DocCombinados(1).Content.Text)
        oComb.Dispose()
        ' Disposing the combination releases the Word template and clears Plantilla.
        Assert.Null(doc.Plantilla)
    End Sub

    ''' <summary>LibreOffice, converting the joined file to text, shows the attached document where the tag was, or at the end.</summary>
    <Fact>
    Public Sub UnirFicherosInsertaElOrigenEnLaEtiqueta()
        ' origen keeps its temp-file name, while destino is given a .docx name for the conversion.
        Dim origen As String = Path.GetTempFileName(), destino As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".docx")
        Dim Texto = Function(docx As String) As String
                        ' The outdir is the temp path where destino lives, so the .txt lands
                        ' beside it and ChangeExtension finds it.
                        Process.Start("libreoffice", "--headless --convert-to txt:Text --outdir " & Path.GetTempPath() & " " & docx).WaitForExit()
                        ' Both line-ending styles are folded to "|", then edge separators and the
                        ' byte-order mark are trimmed.
                        Return File.ReadAllText(Path.ChangeExtension(docx, "txt")).Replace(vbCrLf, "|").Replace(vbLf, "|").Trim("|"c, ChrW(&HFEFF))
                    End Function
        File.WriteAllBytes(origen, Docx.Crear(Docx.Parrafo("anexo")).ToArray())
        File.WriteAllBytes(destino, Docx.Crear(Docx.Parrafo("inicio"), Docx.Parrafo("##ANEXO##"), Docx.Parrafo("fin")).ToArray())
        ' The tag paragraph is replaced by the source's content. The result "inicio||anexo|fin"
        ' shows an empty paragraph before "anexo".
        LTCombinacion.UnirFicheros(origen, destino, "##ANEXO##")
        Assert.Equal("inicio||anexo|fin", Texto(destino))
        ' Opening the file for writing would throw if UnirFicheros still held it open.
        File.AppendAllText(origen, "") ' the source file is no longer held open
        ' The stream overload has no tag, so the source ends up appended after the destination's
        ' text.
        File.WriteAllBytes(destino, LTCombinacion.UnirFicheros(New MemoryStream(File.ReadAllBytes(origen)), Docx.Crear(Docx.Parrafo("inicio"))).ToArray())
        Assert.Equal("inicio|anexo", Texto(destino))
    End Sub

    <Fact>
    Public Sub GetMembretesListaLosDocxDeLaCarpeta()
        Dim carpeta As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "membretes_" & Guid.NewGuid.ToString("N"))).FullName
        ' Empty files are enough, since only their names and extensions are listed.
        File.WriteAllText(Path.Combine(carpeta, "carta.docx"), "")
        File.WriteAllText(Path.Combine(carpeta, "otro.txt"), "")
        ' Without a server type, GetMembretes throws.
        Assert.Throws(Of LTCombinacion.ExcepcionFaltaTipoServidor)(Function() New LTCombinacion().GetMembretes(carpeta))
        ' The pattern is passed with a backslash. The list starts with a "(Sin membrete)" entry,
        ' followed by each match's name without its extension.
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
        ' The paragraph carries a spelling proof mark, a last-rendered page break, a _GoBack
        ' bookmark pair and an rsid attribute.
        Dim p As New W.Paragraph(New W.ProofError() With {.Type = W.ProofingErrorValues.SpellStart}, New W.Run(New W.LastRenderedPageBreak(), New W.Text("texto")),
                                 New W.BookmarkStart() With {.Name = "_GoBack", .Id = "0"}, New W.BookmarkEnd() With {.Id = "0"}) With {.RsidParagraphAddition = "00AB12CD"}
        Dim ruta As String = Path.GetTempFileName()
        File.WriteAllBytes(ruta, Docx.Crear(p).ToArray())
        ' The file is repaired in place, through its path.
        LTCombinacion.RepairDocx(ruta)
        Using d = WordprocessingDocument.Open(ruta, False)
            Dim cuerpo = d.MainDocumentPart.Document.Body
            Assert.Empty(cuerpo.Descendants(Of W.ProofError))
            Assert.Empty(cuerpo.Descendants(Of W.LastRenderedPageBreak))
            Assert.Null(cuerpo.GetFirstChild(Of W.Paragraph).RsidParagraphAddition)
            ' The bookmark survives. Only the proof marks, rendered page breaks and rsid
            ' attributes are removed, and the text is unchanged.
            Assert.Single(cuerpo.Descendants(Of W.BookmarkStart))
            Assert.Equal("texto", cuerpo.InnerText)
        End Using
    End Sub

    <Fact>
    Public Sub clsLic2RechazaUnCodigoAjeno()
        ' The constructor refuses any code other than the class's own.
        Assert.Throws(Of clsLic2.ExcepcionCodeIncorrecto)(Function() New clsLic2("LICENSE_KEY_PLACEHOLDER"))
    End Sub
End Class
