' Fills the merge fields of a Word package for one record and offers a markup-simplifying repair
' routine. combinaOpenXML drives the merge: it copies the input stream, replaces the letterhead,
' then for each header, the body and each footer cleans field markup with LimpiarCampos (which
' relies on BuscarElemento), lets the Prepara helpers rewrite fields, and reads the part's raw
' XML. Combina then replaces the «...» markers in that XML with field values, and the result is
' written back into the part. Because raw part streams are read and rewritten, the package is
' closed and reopened on the same MemoryStream around each text pass, so helpers always receive
' the current WordprocessingDocument and the copy stream. Errors are collected in
' Documentos(IdDocumento).Errores rather than stopping the merge.
Imports System.IO
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports DocumentFormat.OpenXml

Partial Public Class LTCombinacion

    ''' <summary>
    ''' Returns strTexto with every InicioCampo...FinCampo marker replaced by GetValorCampo's value
    ''' for the name between them. Iterative blocks are expanded first. Plain markers are then
    ''' located in an unchanging copy, sTextoCombinado, while the replacements go into strTexto, so
    ''' positions found in the copy stay valid whatever the lengths of the substituted values.
    ''' </summary>
    Private Function Combina(strTexto As String, idRegistro As Long, Optional InicioCampo As String = "«", Optional FinCampo As String = "»") As String

        Dim i As Integer
        Dim j As Integer = 1, cm As String
        Dim campo As String = ""
        ' Saved so the flag can be forced on only while iterative blocks are expanded, then
        ' restored.
        Dim bAnterior As Boolean = Documentos(IdDocumento).CamposCombinacionEnBlanco

        Documentos(IdDocumento).CamposCombinacionEnBlanco = True
        'Tratamiento previo iterativos
        For Each oCampo In CtosCamposCombinacion.DicCampos
            If oCampo.Value.TipoCampo = LTCampoCombinacion.enumTipoCampo.Iterativo Then
                ' The loop ends only when no opening delimiter followed by this field's name
                ' remains, compared without case, so each CombinaBloqueIterativo call has to
                ' consume at least one occurrence.
                While strTexto.IndexOf(InicioCampo & oCampo.Value.Campo, StringComparison.OrdinalIgnoreCase) > -1
                    CombinaBloqueIterativo(oCampo.Value, strTexto, idRegistro, InicioCampo, FinCampo)
                End While
            End If
        Next
        Documentos(IdDocumento).CamposCombinacionEnBlanco = bAnterior

        Dim sTextoCombinado As String = strTexto
        ' Loop Until 1 = 2 never ends by itself; the only exits are the two GoTo Final lines,
        ' taken when no further opening or closing delimiter exists from the current position.
        Do
            Try
                ' InStr is 1-based and returns 0 when nothing is found. j starts at 1 and
                ' afterwards holds the previous closing delimiter's position, so each search
                ' resumes after the last marker.
                i = InStr(j, sTextoCombinado, InicioCampo)
                If i = 0 Then GoTo Final
                j = InStr(i, sTextoCombinado, FinCampo)
                If j = 0 Then GoTo Final
                If i > 0 And j > 0 Then
                    ' With one-character delimiters on "ab«Nombre»": i = 3 and j = 10, so cm =
                    ' Mid(s, 3, 8) = "«Nombre»", the whole marker, and the next line gives campo =
                    ' Mid(s, 4, 6) = "Nombre".
                    cm = Mid(sTextoCombinado, i, j - i + InicioCampo.Length)
                Else
                    cm = ""
                End If
                campo = Mid(sTextoCombinado, i + InicioCampo.Length, j - i - FinCampo.Length)
                ' In raw WordprocessingML a marker can be split across runs, leaving tags inside
                ' the name; the span from the first "<" to the last ">" is cut out, so
                ' "Nom</w:t><w:t>bre" becomes "Nombre".
                If campo.Contains("<") Or campo.Contains(">") Then
                    campo = campo.Substring(0, campo.IndexOf("<")) & campo.Substring(campo.LastIndexOf(">") + 1, campo.Length - 1 - campo.LastIndexOf(">"))
                End If
                ' Names in HTML documents are decoded with Uri.UnescapeDataString, so
                ' "Fecha%20Alta" turns into "Fecha Alta".
                If Documentos(IdDocumento).TipoDocumento = LTDocCombinacion.enumTiposDocumento.HTML Then
                    campo = Uri.UnescapeDataString(campo)
                End If

                Dim campoMayus As String = UCase(campo)
                ' Replace substitutes every occurrence of this marker in strTexto at once; later
                ' copies found in sTextoCombinado then no longer match and leave the text
                ' unchanged.
                strTexto = strTexto.Replace(cm, GetValorCampo(campo, Nothing))

            Catch ex As Exception
                ' A failure affects only this marker: the error is logged with the field name and
                ' scanning continues from j.
                Documentos(IdDocumento).Errores.Add("(" & campo & ") " & ex.Message)
            End Try
        Loop Until 1 = 2

Final:
        Return strTexto
    End Function

    ''' <summary>
    ''' Rewinds source and copies all its bytes into destination in chunks of 32,769 bytes, since a
    ''' VB array bound is the upper index; destination's position is left at its end. The last pass
    ''' writes zero bytes, which does nothing.
    ''' </summary>
    Public Sub CopyStream(ByRef source As Stream, ByRef destination As Stream)
        Dim buffer As Byte() = New Byte(32768) {}
        Dim readNow As Integer = -1

        source.Position = 0
        While readNow <> 0
            readNow = source.Read(buffer, 0, buffer.Length)
            destination.Write(buffer, 0, readNow)
        End While
    End Sub

    ''' <summary>
    ''' Returns a new MemoryStream holding the merged copy of oStream for record idRegistro;
    ''' oStream's content is not modified. Parts are handled in the order headers, body, footers,
    ''' and within each part every step is saved before the next one reads it.
    ''' </summary>
    Private Function combinaOpenXML(oStream As MemoryStream, idRegistro As Long) As MemoryStream
        Dim oCopyStream As New MemoryStream()
        CopyStream(oStream, oCopyStream)
        Dim oPrincipalDocx As WordprocessingDocument = WordprocessingDocument.Open(oCopyStream, True)
        ' Turns a template package into a normal document so the output is a regular .docx.
        oPrincipalDocx.ChangeDocumentType(WordprocessingDocumentType.Document)
        Dim oPrincipalElement As OpenXmlElement = oPrincipalDocx.MainDocumentPart.Document

        'Remplazo membrete
        Try

            ' With no letterhead, or an empty string, MembreteReplaceString is called with ""; any
            ' other value, such as a MemoryStream, goes to MembreteReplace. Letterhead failures
            ' are logged and the merge goes on.
            If MembreteDoc Is Nothing Then
                MembreteReplaceString(oPrincipalDocx, oCopyStream, "")
            Else
                ' The type-name test runs first so that a MemoryStream is never compared with a
                ' string.
                If MembreteDoc.GetType().Name <> "MemoryStream" AndAlso MembreteDoc = "" Then
                    MembreteReplaceString(oPrincipalDocx, oCopyStream, "")
                Else
                    MembreteReplace(oPrincipalDocx, oCopyStream, MembreteDoc)
                End If

            End If

        Catch ex As Exception
            Documentos(IdDocumento).Errores.Add(ex.Message)
        End Try


        'Busco iterativos del documento principal
        LoadDicIterativos(oPrincipalElement)


        'Preparamos los que tienen framefield
        If oPrincipalDocx.MainDocumentPart.HeaderParts.Count > 0 Then
            ' Special fields in every header, the body and every footer are prepared in one pass
            ' before any text is merged.
            For i = 0 To oPrincipalDocx.MainDocumentPart.HeaderParts.Count - 1
                PreparaCamposEspeciales(oPrincipalDocx, ParteDocumento.Header, oCopyStream, i)
            Next
        End If
        ' Count is the number of child elements of the Document root, so the body is processed
        ' only when the root has any.
        If oPrincipalDocx.MainDocumentPart.Document.Count > 0 Then
            PreparaCamposEspeciales(oPrincipalDocx, ParteDocumento.Documento, oCopyStream, 0)
        End If
        If oPrincipalDocx.MainDocumentPart.FooterParts.Count > 0 Then
            For i = 0 To oPrincipalDocx.MainDocumentPart.FooterParts.Count - 1
                PreparaCamposEspeciales(oPrincipalDocx, ParteDocumento.Footer, oCopyStream, i)
            Next
        End If

        ' Any failure in the merge stage is logged and rethrown, so the caller never receives a
        ' partly merged stream.
        Try
            'Combinamos las cabeceras
            If oPrincipalDocx.MainDocumentPart.HeaderParts.Count > 0 Then
                For i = 0 To oPrincipalDocx.MainDocumentPart.HeaderParts.Count - 1

                    ' Index i selects the header that LimpiarCampos and the Prepara helpers work
                    ' on; the header is saved after each step so the next step and the raw read
                    ' below see the changes.
                    LimpiarCampos(oPrincipalDocx, ParteDocumento.Header, oCopyStream, i)
                    PreparaCamposSimples(oPrincipalDocx, ParteDocumento.Header, i)

                    oPrincipalDocx.MainDocumentPart.HeaderParts(i).Header.Save()

                    'Preparamos los que tienen separate
                    PreparaCamposPegados(oPrincipalDocx, ParteDocumento.Header, i)

                    oPrincipalDocx.MainDocumentPart.HeaderParts(i).Header.Save()

                    Dim docText As String = ""
                    ' The part's serialized XML is read as text so Combina can also find markers
                    ' split across runs.
                    Using sr As New StreamReader(oPrincipalDocx.MainDocumentPart.HeaderParts(i).GetStream())
                        docText = sr.ReadToEnd()
                    End Using

                    ' Closing flushes the package into oCopyStream; it is reopened after merging
                    ' so the text can be written back into the same header index i.
                    oPrincipalDocx.Close()

                    Dim strTextoCombinado As String = Combina(docText, idRegistro)

                    ' The placeholders #@# and @#@ are turned back into « and » only after Combina
                    ' has run, so they are never read as field delimiters.
                    strTextoCombinado = strTextoCombinado.Replace("#@#", "«")
                    strTextoCombinado = strTextoCombinado.Replace("@#@", "»")

                    oPrincipalDocx = WordprocessingDocument.Open(oCopyStream, True)
                    ' FileMode.Create truncates the part stream, so the merged XML fully replaces
                    ' the old content.
                    Using sw As New StreamWriter(oPrincipalDocx.MainDocumentPart.HeaderParts(i).GetStream(FileMode.Create))
                        sw.Write(strTextoCombinado)
                    End Using

                    oPrincipalDocx.MainDocumentPart.HeaderParts(i).Header.Save()

                Next
            End If

            If oPrincipalDocx.MainDocumentPart.Document.Count > 0 Then

                ' The body goes through the same save, read, close, merge, reopen and rewrite
                ' sequence as each header.
                oPrincipalDocx.MainDocumentPart.Document.Save()

                LimpiarCampos(oPrincipalDocx, ParteDocumento.Documento, oCopyStream)

                PreparaCamposSimples(oPrincipalDocx, ParteDocumento.Documento, 0)

                'Preparamos los que tienen separate
                oPrincipalDocx.MainDocumentPart.Document.Save()

                PreparaCamposPegados(oPrincipalDocx, ParteDocumento.Documento, 0)

                oPrincipalDocx.MainDocumentPart.Document.Save()

                Dim docText As String = ""
                Using sr As New StreamReader(oPrincipalDocx.MainDocumentPart.GetStream())
                    docText = sr.ReadToEnd()
                End Using

                oPrincipalDocx.Close()

                Dim strTextoCombinado As String = ""
                strTextoCombinado = Combina(docText, idRegistro)

                strTextoCombinado = strTextoCombinado.Replace("#@#", "«")
                strTextoCombinado = strTextoCombinado.Replace("@#@", "»")

                oPrincipalDocx = WordprocessingDocument.Open(oCopyStream, True)

                Using sw As New StreamWriter(oPrincipalDocx.MainDocumentPart.GetStream(FileMode.Create))
                    sw.Write(strTextoCombinado)
                End Using

                oPrincipalDocx.MainDocumentPart.Document.Save()

            End If

            If oPrincipalDocx.MainDocumentPart.FooterParts.Count > 0 Then
                For i = 0 To oPrincipalDocx.MainDocumentPart.FooterParts.Count - 1

                    LimpiarCampos(oPrincipalDocx, ParteDocumento.Footer, oCopyStream, i)
                    PreparaCamposSimples(oPrincipalDocx, ParteDocumento.Footer, i)

                    'guardar el footer

                    oPrincipalDocx.MainDocumentPart.FooterParts(i).Footer.Save()

                    'Preparamos los que tienen separate
                    PreparaCamposPegados(oPrincipalDocx, ParteDocumento.Footer, i)

                    oPrincipalDocx.MainDocumentPart.FooterParts(i).Footer.Save()

                    Dim docText As String = ""
                    Using sr As New StreamReader(oPrincipalDocx.MainDocumentPart.FooterParts(i).GetStream())
                        docText = sr.ReadToEnd()
                    End Using

                    oPrincipalDocx.Close()

                    Dim strTextoCombinado As String = ""
                    strTextoCombinado = Combina(docText, idRegistro)

                    strTextoCombinado = strTextoCombinado.Replace("#@#", "«")
                    strTextoCombinado = strTextoCombinado.Replace("@#@", "»")

                    oPrincipalDocx = WordprocessingDocument.Open(oCopyStream, True)
                    Using sw As New StreamWriter(oPrincipalDocx.MainDocumentPart.FooterParts(i).GetStream(FileMode.Create))
                        sw.Write(strTextoCombinado)
                    End Using


                    oPrincipalDocx.MainDocumentPart.FooterParts(i).Footer.Save()

                    oPrincipalDocx.MainDocumentPart.FooterParts(i).Footer.Save()

                Next
            End If

            ' When enabled, the text from GetErrores is spliced into the raw body XML right after
            ' the literal "<w:body>" tag, placing it at the start of the document; this runs after
            ' every part is merged, so it includes their errors.
            If Documentos(IdDocumento).MostrarErroresEnDocumento Then
                If oPrincipalDocx.MainDocumentPart.Document.Count > 0 Then

                    Dim docText As String = ""
                    Using sr As New StreamReader(oPrincipalDocx.MainDocumentPart.GetStream())
                        docText = sr.ReadToEnd()
                    End Using

                    oPrincipalDocx.Close()

                    docText = docText.Replace("<w:body>", "<w:body>" & Documentos(IdDocumento).GetErrores)

                    oPrincipalDocx = WordprocessingDocument.Open(oCopyStream, True)
                    Using sw As New StreamWriter(oPrincipalDocx.MainDocumentPart.GetStream(FileMode.Create))
                        sw.Write(docText)
                    End Using

                    oPrincipalDocx.MainDocumentPart.Document.Save()

                End If
            End If

            ' The final Close writes all changes into oCopyStream, which is then returned.
            oPrincipalDocx.Close()

            combinaOpenXML = oCopyStream

        Catch ex As Exception
            Documentos(IdDocumento).Errores.Add(ex.Message)
            ' Throw without an argument keeps the original stack trace once the error has been
            ' logged.
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Loads the file at ruta fully into memory, simplifies it with the byte-array overload and
    ''' overwrites the same file with the result; every option is passed through unchanged.
    ''' </summary>
    Public Shared Sub RepairDocx(ruta As String, Optional bRemoveComments As Boolean = True, Optional bRemoveContentControls As Boolean = True, Optional bRemoveEndAndFootNotes As Boolean = True, Optional bRemoveFieldCodes As Boolean = False, Optional bRemoveLastRenderedPageBreak As Boolean = True, Optional bRemovePermissions As Boolean = True, Optional bRemoveProof As Boolean = True, Optional bRemoveRsidInfo As Boolean = True, Optional bRemoveSmartTags As Boolean = True, Optional bRemoveSoftHyphens As Boolean = True, Optional bReplaceTabsWithSpaces As Boolean = True, Optional bRemoveBookmark As Boolean = False, Optional bRemoveGoBackBookmark As Boolean = False, Optional bRemoveWebHiddien As Boolean = False)
        Dim fs As New FileStream(ruta, FileMode.Open, FileAccess.Read)
        ' VB array bounds are upper indexes, so fs.Length - 1 gives an array of exactly fs.Length
        ' bytes.
        Dim byteDoc(CInt(fs.Length - 1)) As Byte
        fs.Read(byteDoc, 0, byteDoc.Length)
        fs.Close()
        RepairDocx(byteDoc, bRemoveComments, bRemoveContentControls, bRemoveEndAndFootNotes, bRemoveFieldCodes, bRemoveLastRenderedPageBreak, bRemovePermissions, bRemoveProof, bRemoveRsidInfo, bRemoveSmartTags, bRemoveSoftHyphens, bReplaceTabsWithSpaces, bRemoveBookmark, bRemoveGoBackBookmark, bRemoveWebHiddien)
        File.WriteAllBytes(ruta, byteDoc)
    End Sub

    ''' <summary>
    ''' Runs the OpenXmlPowerTools markup simplifier over byteDoc and replaces the caller's array
    ''' with the simplified package. By default comments, content controls, notes, rendered page
    ''' breaks, permissions, proofing marks, rsid data, smart tags and soft hyphens are removed and
    ''' tabs become spaces, while field codes, bookmarks, the GoBack bookmark and web-hidden text
    ''' are kept; with RemoveFieldCodes on, LimpiarCampos would find no FieldCode elements.
    ''' </summary>
    Public Shared Sub RepairDocx(ByRef byteDoc As Byte(), Optional bRemoveComments As Boolean = True, Optional bRemoveContentControls As Boolean = True, Optional bRemoveEndAndFootNotes As Boolean = True, Optional bRemoveFieldCodes As Boolean = False, Optional bRemoveLastRenderedPageBreak As Boolean = True, Optional bRemovePermissions As Boolean = True, Optional bRemoveProof As Boolean = True, Optional bRemoveRsidInfo As Boolean = True, Optional bRemoveSmartTags As Boolean = True, Optional bRemoveSoftHyphens As Boolean = True, Optional bReplaceTabsWithSpaces As Boolean = True, Optional bRemoveBookmark As Boolean = False, Optional bRemoveGoBackBookmark As Boolean = False, Optional bRemoveWebHiddien As Boolean = False)
        Try
            Dim settings As New OpenXmlPowerTools.SimplifyMarkupSettings()
            settings.RemoveComments = bRemoveComments
            settings.RemoveContentControls = bRemoveContentControls
            settings.RemoveEndAndFootNotes = bRemoveEndAndFootNotes
            settings.RemoveFieldCodes = bRemoveFieldCodes
            settings.RemoveLastRenderedPageBreak = bRemoveLastRenderedPageBreak
            settings.RemovePermissions = bRemovePermissions
            settings.RemoveProof = bRemoveProof
            settings.RemoveRsidInfo = bRemoveRsidInfo
            settings.RemoveSmartTags = bRemoveSmartTags
            settings.RemoveSoftHyphens = bRemoveSoftHyphens
            settings.ReplaceTabsWithSpaces = bReplaceTabsWithSpaces
            settings.RemoveBookmarks = bRemoveBookmark
            settings.RemoveGoBackBookmark = bRemoveGoBackBookmark
            settings.RemoveWebHidden = bRemoveWebHiddien
            Dim ms As New MemoryStream()
            ' SimplifyMarkup returns a new document whose DocumentByteArray is the complete
            ' simplified package.
            Dim resultado As Byte() = OpenXmlPowerTools.MarkupSimplifier.SimplifyMarkup(New OpenXmlPowerTools.WmlDocument(New OpenXmlPowerTools.OpenXmlPowerToolsDocument(byteDoc)), settings).DocumentByteArray
            ms.Write(resultado, 0, resultado.Length)
            byteDoc = ms.ToArray()
            settings = Nothing
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every ProofError element from the chosen part, saves the main document, writes the
    ''' main part's XML back through a close-and-reopen round trip, and leaves oDocx, passed ByRef,
    ''' pointing to a freshly opened package on oCopyStream. Any exception is swallowed, so the
    ''' caller gets no error.
    ''' </summary>
    Private Sub ReparaProofErr(ByRef oDocx As WordprocessingDocument, eParteDocumento As LTCombinacion.ParteDocumento, oCopyStream As MemoryStream, Optional ntipo As Integer = 0)

        Dim oProofError As IEnumerable(Of ProofError)
        Try
            Select Case eParteDocumento
                Case ParteDocumento.Header
                    ' ntipo picks which header or footer is searched; any other part value falls
                    ' back to the body.
                    oProofError = oDocx.MainDocumentPart.HeaderParts(ntipo).RootElement.Descendants(Of ProofError)()
                Case ParteDocumento.Documento
                    oProofError = oDocx.MainDocumentPart.Document.Descendants(Of ProofError)()
                Case ParteDocumento.Footer
                    oProofError = oDocx.MainDocumentPart.FooterParts(ntipo).RootElement.Descendants(Of ProofError)()
                Case Else
                    oProofError = oDocx.MainDocumentPart.Document.Descendants(Of ProofError)()
            End Select

            'Removemos todos los proof error
            For Each pe As OpenXmlElement In oProofError
                pe.Remove()
            Next
            oDocx.MainDocumentPart.Document.Save()

            'Obtenemos el string de campos
            Dim s As Stream = oDocx.MainDocumentPart.GetStream()
            Dim docText As String = ""
            Using sr As New StreamReader(s)
                docText = sr.ReadToEnd()
            End Using

            oDocx.Close()

            ' Reopened so the text can be written back into the main part after the close.
            oDocx = WordprocessingDocument.Open(oCopyStream, True)

            Using sw As New StreamWriter(oDocx.MainDocumentPart.GetStream(FileMode.Create))
                sw.Write(docText)
            End Using


            oDocx.MainDocumentPart.Document.Save()
            oDocx.Close()

            oDocx = WordprocessingDocument.Open(oCopyStream, True)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Walks the siblings of the FieldCode's parent run, backward or forward as Direccion says, and
    ''' returns all FieldChar elements of the first sibling holding one whose type equals elemento
    ''' without regard to case. With runs begin, instr, separate, result, end, searching forward for
    ''' "end" from the instr run passes the separate and result runs and returns the end run's
    ''' FieldChars. Reaching the edge without a match gives an empty list.
    ''' </summary>
    Private Function BuscarElemento(oFieldCode As FieldCode, Direccion As EnumDireccionBusqueda, elemento As String) As IEnumerable(Of DocumentFormat.OpenXml.Wordprocessing.FieldChar)

        Dim listaEncontrado As IEnumerable(Of DocumentFormat.OpenXml.Wordprocessing.FieldChar) = Nothing

        'buscamos los hermanos anteriores

        Dim oPadre As OpenXmlElement = oFieldCode.Parent
        Do
            If Direccion = EnumDireccionBusqueda.Anterior Then
                oPadre = oPadre.PreviousSibling
            Else
                oPadre = oPadre.NextSibling
            End If
            If oPadre Is Nothing Then Return New List(Of FieldChar)()
            listaEncontrado = oPadre.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.FieldChar)()
            For Each oFc As FieldChar In listaEncontrado
                ' FieldCharType.ToString() yields the markup value, such as "begin", "separate" or
                ' "end".
                If oFc.FieldCharType.ToString().ToUpper() = elemento.ToUpper() Then
                    Return listaEncontrado
                End If
            Next
        Loop While Not oPadre Is Nothing


        Return Nothing

    End Function

    ''' <summary>
    ''' Strips the field structure from every MERGEFIELD in the chosen part: its begin, separate and
    ''' end FieldChar elements and, unless it contains "NoMacro", its FieldCode, leaving the result
    ''' text between separate and end in place for Combina. The main document is saved at the end
    ''' whichever part was processed.
    ''' </summary>
    Private Sub LimpiarCampos(oPrincipalDocx As WordprocessingDocument, eParteDocumento As LTCombinacion.ParteDocumento, oCopyStream As MemoryStream, Optional ntipo As Integer = 0)

        Dim oFielCodes As IEnumerable(Of FieldCode)

        Select Case eParteDocumento
            Case ParteDocumento.Header
                oFielCodes = oPrincipalDocx.MainDocumentPart.HeaderParts(ntipo).RootElement.Descendants(Of FieldCode)()
            Case ParteDocumento.Documento
                oFielCodes = oPrincipalDocx.MainDocumentPart.Document.Descendants(Of FieldCode)()
            Case ParteDocumento.Footer
                oFielCodes = oPrincipalDocx.MainDocumentPart.FooterParts(ntipo).RootElement.Descendants(Of FieldCode)()
            Case Else
                oFielCodes = oPrincipalDocx.MainDocumentPart.Document.Descendants(Of FieldCode)()
        End Select


        Try

            Dim listaMergeformatBegin As IEnumerable(Of FieldChar)
            Dim listaMergeformatSeparate As IEnumerable(Of FieldChar)
            Dim listaMergeformatEnd As IEnumerable(Of FieldChar)
            Dim DicMergeformat As New Dictionary(Of Integer, FieldCode)
            Dim i As Integer = 0
            Dim DicTodoMergeformat As New Dictionary(Of Integer, FieldChar)
            Dim j As Integer = 0

            For Each oFc As FieldCode In oFielCodes
                ' The match is case-sensitive and allows at most one leading space before
                ' MERGEFIELD.
                If oFc.Text.StartsWith("MERGEFIELD") Or oFc.Text.StartsWith(" MERGEFIELD") Then
                    listaMergeformatBegin = BuscarElemento(oFc, EnumDireccionBusqueda.Anterior, "begin")
                    listaMergeformatSeparate = BuscarElemento(oFc, EnumDireccionBusqueda.Siguiente, "separate")
                    listaMergeformatEnd = BuscarElemento(oFc, EnumDireccionBusqueda.Siguiente, "end")
                    ' Field codes and their markers are collected under running indexes, and
                    ' removal waits until the loop has finished walking the lazy Descendants
                    ' sequence.
                    DicMergeformat.Add(i, oFc)
                    i += 1
                    For Each oFC2 As FieldChar In listaMergeformatBegin
                        DicTodoMergeformat.Add(j, oFC2)
                        j += 1
                    Next
                    For Each oFC2 As FieldChar In listaMergeformatSeparate
                        DicTodoMergeformat.Add(j, oFC2)
                        j += 1
                    Next
                    For Each oFC2 As FieldChar In listaMergeformatEnd
                        DicTodoMergeformat.Add(j, oFC2)
                        j += 1
                    Next

                End If
            Next

            ' A failed removal ends this inner Try, so the markers after it stay in place, but the
            ' field codes below are still handled.
            Try
                For x As Integer = 0 To DicTodoMergeformat.Count - 1
                    DicTodoMergeformat(x).Remove()
                Next
            Catch ex As Exception
            End Try
            For x As Integer = 0 To DicMergeformat.Count - 1
                ' Codes containing "NoMacro" are kept and passed to ModificaCamposMacro, always
                ' with the body part; all other codes are removed.
                If DicMergeformat(x).Text.Contains("NoMacro") Then
                    ModificaCamposMacro(oPrincipalDocx, ParteDocumento.Documento, oCopyStream)
                Else
                    DicMergeformat(x).Remove()
                End If
            Next

        Catch ex As Exception
            Documentos(IdDocumento).Errores.Add(ex.Message)
        End Try

        oPrincipalDocx.MainDocumentPart.Document.Save()

    End Sub

End Class
