' Merges letterhead content into the headers of a Word document held in memory, and splices one
' Word file into another at a text tag, using the Open XML SDK. MembreteReplace marks each
' letterhead field or «…» placeholder in every header with a marker run and saves the header. It
' then swaps the marker's serialized XML for the letterhead XML that MontaHeader pulls from the
' letterhead document's first header, and copies that header's images. The two GetFieldName
' overloads reduce complex and simple field instructions to bare names for those checks.
' CombinaCamposEspeciales turns a value with tabs and line breaks into a raw WordprocessingML
' fragment, and UnirFicheros inserts a whole file as an AltChunk where a tag appears.
Imports System.Collections.Generic
Imports System.Text
Imports System.Text.RegularExpressions
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports DocumentFormat.OpenXml
Imports System.IO
Imports System.Security.Cryptography
Imports System.Net.Mail


Imports TorlaRia.LTConstantes
Imports TorlaRia.LTEnumerados
Imports TorlaRia.LTEstructuras
Imports TorlaRia.LTVariables

Imports TorlaRia.LTRutinas
Imports TorlaRia.LTFunciones

Partial Public Class LTCombinacion

#Region "Metodos Privados"

    ''' <summary>
    ''' oDocx must be open on oCopyStream, because each header pass saves, closes and reopens the
    ''' package on that stream. Being ByRef, the caller receives the reopened document. The
    ''' letterhead stream is opened again for every header, both in MontaHeader and for the image
    ''' copy.
    ''' </summary>
    Private Sub MembreteReplace(ByRef oDocx As WordprocessingDocument, ByRef oCopyStream As MemoryStream, ByRef oDocCabecera As MemoryStream)

        For ii = 0 To oDocx.MainDocumentPart.HeaderParts.Count - 1

            For Each child As Object In oDocx.MainDocumentPart.HeaderParts(ii).Header.Descendants()

                If TypeOf child Is FieldCode Then
                    Dim elemento As Run
                    Dim cField As String

                    cField = GetFieldName(CType(child, FieldCode))

                    ' Only a letterhead field is replaced, and scanning this header stops there.
                    If cField = "«Membrete_Primera_Pag»" Or cField = "Membrete_Primera_Pag" Or cField = "«Membrete_Todas_Pag»" Or cField = "Membrete_Todas_Pag" Then
                        elemento = New Run
                        ' The complex-field case assumes one run before the instruction run and
                        ' three after it (begin, then separator, result and end). Those runs are
                        ' removed, and the whole paragraph is replaced by one holding only the
                        ' marker run.
                        child.Text = " MERGEFORMAT "
                        child.Parent.PreviousSibling.Remove()
                        child.Parent.NextSibling.Remove()
                        child.Parent.NextSibling.Remove()
                        child.Parent.NextSibling.Remove()

                        elemento.Append(New Text("##REMPLAZAMEMBRETE##"))
                        CType(child.Parent.Parent, Paragraph).Parent.ReplaceChild(New Paragraph(elemento), CType(child.Parent.Parent, Paragraph))
                        ' Leaving the enumeration right after the tree changes avoids walking
                        ' removed elements, so this pass handles at most one field per header.
                        Exit For
                    End If

                ElseIf TypeOf child Is SimpleField Then

                    Dim cField As String
                    cField = GetFieldName(CType(child, SimpleField))

                    ' Simple fields are compared only with bare names, since the regex name group
                    ' cannot capture «.
                    If cField = "Membrete_Primera_Pag" Or cField = "Membrete_Todas_Pag" Then
                        Dim elemento As Run
                        Dim elementoText As Text
                        elemento = New Run
                        elementoText = New Text
                        elementoText = New Text("##REMPLAZAMEMBRETE##")


                        elemento.Append(elementoText)
                        CType(child.Parent, Paragraph).Parent.ReplaceChild(New Paragraph(elemento), CType(child.Parent, Paragraph))
                        Exit For
                    End If

                End If

            Next

            Try
                Dim dicRuns As Dictionary(Of String, OpenXmlElement)
                Dim cCode As String
                Dim child As OpenXmlElement
                dicRuns = New Dictionary(Of String, OpenXmlElement)
                cCode = ""

                Dim root As Object = oDocx.MainDocumentPart.HeaderParts(ii).RootElement
                ' child is the header's last descendant; reaching it means a scan finished with no
                ' marker left open.
                child = oDocx.MainDocumentPart.HeaderParts(ii).RootElement.Descendants.Last
                Dim cotinuar As Boolean = True
                Do While cotinuar
                    cotinuar = False
                    ' If the scan fails after the tree changes, the empty Catch lets the Do loop
                    ' start a fresh scan while a marker is still open. A scan that reaches the last
                    ' element ends the loop.
                    Try
                        For Each childCode As OpenXmlElement In root.Descendants

                            ' Starts collecting runs at «, and the collected elements are removed
                            ' when » closes a letterhead marker.
                            If childCode.InnerText = "«" Then
                                dicRuns.Clear()
                                cotinuar = True
                                cCode = childCode.InnerText
                                dicRuns.Add("0", childCode)
                            ElseIf cotinuar And childCode.InnerText <> "»" Then
                                ' Descendants yields a run and then its text child with the same
                                ' InnerText, so the Contains check keeps text from doubling. For
                                ' example, runs "«", "Membrete_", "Todas_Pag" and "»" build cCode
                                ' "«Membrete_Todas_Pag»".
                                If Not cCode.Contains(childCode.InnerText) Then
                                    cCode = cCode & childCode.InnerText
                                End If
                                ' Keys follow insertion order ("0", "1", …) and restart after each
                                ' Clear, so Add never meets a duplicate key.
                                dicRuns.Add(dicRuns.Count.ToString, childCode)
                            End If

                            If cotinuar And childCode.InnerText = "»" Then
                                cCode = cCode & childCode.InnerText
                                Dim elemento As Run
                                Dim elementoText As Text
                                elemento = New Run
                                elementoText = New Text
                                elementoText = New Text("##REMPLAZAMEMBRETE##")
                                elemento.Append(elementoText)

                                Dim padre As OpenXmlElement
                                ' padre is the element two levels above the first collected
                                ' element, normally the paragraph holding the placeholder.
                                padre = dicRuns("0").Parent.Parent
                                ' Only a letterhead marker's runs are removed; other text between « and » stays.
                                If cCode = "«Membrete_Primera_Pag»" Or cCode = "Membrete_Primera_Pag" Or cCode = "«Membrete_Todas_Pag»" Or cCode = "Membrete_Todas_Pag" Then
                                    For Each oRun As OpenXmlElement In dicRuns.Values
                                        oRun.Remove()
                                    Next
                                End If
                                If cCode = "«Membrete_Primera_Pag»" Or cCode = "Membrete_Primera_Pag" Then
                                    ' The marker run takes the place of the » element inside
                                    ' padre, which requires that element to be a direct child of
                                    ' padre.
                                    padre.ReplaceChild(elemento, childCode)
                                    cCode = ""
                                End If
                                If cCode = "«Membrete_Todas_Pag»" Or cCode = "Membrete_Todas_Pag" Then
                                    padre.ReplaceChild(elemento, childCode)
                                    cCode = ""
                                    dicRuns.Clear()
                                End If
                            End If
                            If childCode Is child Then
                                cotinuar = False
                            End If

                        Next

                    Catch ex As Exception

                    End Try
                Loop


            Catch ex As Exception

            End Try

            ' Saving writes the edited tree to the part stream, so the raw read below sees the
            ' marker runs.
            oDocx.MainDocumentPart.HeaderParts(ii).Header.Save()


            Dim bodyStreamAux = oDocx.MainDocumentPart.HeaderParts(ii).GetStream()
            Dim cTexto As String = ""
            Using sr As New StreamReader(bodyStreamAux)
                cTexto = sr.ReadToEnd()
            End Using

            ' Closing flushes the package into oCopyStream before it is reopened for the raw
            ' rewrite.
            oDocx.Close()
            Dim cAux As String
            cAux = MontaHeader(oDocCabecera)


            ' The paragraph form is replaced first; doing the run form first would leave an empty
            ' w:p wrapper around the inserted letterhead paragraphs.
            cTexto = cTexto.Replace("<w:p><w:r><w:t>##REMPLAZAMEMBRETE##</w:t></w:r></w:p>", cAux)
            cTexto = cTexto.Replace("<w:r><w:t>##REMPLAZAMEMBRETE##</w:t></w:r>", cAux)


            oDocx = WordprocessingDocument.Open(oCopyStream, True)

            ' FileMode.Create truncates the part, and the edited string replaces its whole XML, so
            ' the letterhead markup lands verbatim.
            Using sw As New StreamWriter(oDocx.MainDocumentPart.HeaderParts(ii).GetStream(FileMode.Create))
                sw.Write(cTexto)
            End Using


            Dim oDocCab As WordprocessingDocument = WordprocessingDocument.Open(oDocCabecera, True)
            For Each ImageP In oDocCab.MainDocumentPart.HeaderParts(0).ImageParts
                Dim id = oDocCab.MainDocumentPart.HeaderParts(0).GetIdOfPart(ImageP)

                ' Each image is added under the id it had in the letterhead header, so
                ' relationship references inside the copied XML resolve in this header.
                oDocx.MainDocumentPart.HeaderParts(ii).AddPart(ImageP, id)
            Next

            oDocx.MainDocumentPart.HeaderParts(ii).Header.Save()
            oDocx.MainDocumentPart.Document.Save()
            oDocx.Close()
            ' The reopened document serves the next header and is what the caller gets back.
            oDocx = WordprocessingDocument.Open(oCopyStream, True)
        Next

    End Sub

    ''' <summary>
    ''' Removing the first descendant also removes its subtree, so the next First is the following
    ''' top-level header element. The result is the outer XML of every child of the first header, in
    ''' order. Descendants().First throws once the header is empty, and the Catch ends the loop
    ''' there; an empty header gives "".
    ''' </summary>
    Private Function MontaHeader(ByRef oDocCabecera As MemoryStream) As String
        Dim oDocx As WordprocessingDocument = WordprocessingDocument.Open(oDocCabecera, True)

        Dim fld As Object = oDocx.MainDocumentPart.HeaderParts(0).Header.Descendants().First
        Dim cRet As String = ""
        Try
            Do Until fld Is Nothing
                cRet = cRet + fld.outerXMl
                fld.remove()

                fld = oDocx.MainDocumentPart.HeaderParts(0).Header.Descendants().First
            Loop


        Catch ex As Exception

        End Try
        Return cRet
    End Function

    ''' <summary>
    ''' Tabs become a closed run, a w:tab run and a reopened w:t, each using cPropRun. For example,
    ''' "A&lt;tab&gt;B" gives
    ''' "A&lt;/w:t&gt;&lt;/w:r&gt;&lt;w:r&gt;{rPr}&lt;w:tab/&gt;&lt;/w:r&gt;&lt;w:r&gt;{rPr}&lt;w:t&gt;B".
    ''' </summary>
    Private Function CombinaCamposEspeciales(ByVal oDocx As WordprocessingDocument, ByVal field As FieldCode, ByVal fieldName As String, ByVal cPropParagraph As String, ByVal cPropRun As String) As String
        Dim cText As String
        cText = GetValorCampo(fieldName, Nothing)

        'SI TIENE TAB
        'SI TIENE ENTER O SALTO DE LINEA

        cText = cText.Replace(Chr(9), "</w:t></w:r><w:r>" & cPropRun & "<w:tab/></w:r><w:r>" + cPropRun + "<w:t>")
        ' Only CR+LF pairs become new paragraphs carrying cPropParagraph; a lone CR or LF stays in
        ' the text.
        cText = cText.Replace(Chr(13) & Chr(10), "</w:t></w:r></w:p><w:p>" & cPropParagraph + "<w:r>" + cPropRun + "<w:t>")


        'SE VUELVE A PONER EL 

        cText = "</w:t></w:r></w:p><w:p>" & cPropParagraph + "<w:r>" + cPropRun + "<w:t>" & cText

        ' The prefix closes the current text, run and paragraph and opens a new one, so the value
        ' always starts a paragraph. The result must be spliced inside an open w:t, and its
        ' trailing open w:t is closed by the surrounding markup.
        Return cText

    End Function

    ''' <summary>
    ''' Obtiene el nombre del campo
    ''' </summary>
    ''' <remarks>
    ''' Creada   : 13/07/2019
    ''' </remarks>
    Private Function GetFieldName(ByVal oField As FieldCode)
        Dim cText As String
        Dim cName As String
        Dim lens As Integer
        Dim iIni As Integer
        cText = oField.Text
        cName = ""
        lens = 0
        iIni = 0
        Try
            ' Assumes the 12-character prefix " MERGEFIELD ". For example, " MERGEFIELD Nombre \*
            ' MERGEFORMAT " finds " \*" at 18 and takes Substring(12, 6) = "Nombre".
            iIni = cText.IndexOf(" \*")
            If iIni = -1 Then
                If cText.Contains("MACROBUTTON") Then
                    lens = cText.Length
                    ' For MACROBUTTON, everything after the first 12 characters is returned
                    ' trimmed.
                    cName = Trim(cText.Substring(12, lens - 12))
                Else
                    lens = cText.Length
                    cName = oField.Text
                    cName = cName.Replace("MERGEFIELD", "")
                    cName = Trim(cName)
                End If
            Else
                lens = cText.Length - iIni
                cName = Trim(cText.Substring(12, iIni - 12))
            End If

        Catch ex As Exception
            ' Substring throws before cName is assigned, so an instruction too short for the fixed
            ' offset yields "".
            iIni = 0
        End Try
        Return Trim(cName)
    End Function

    ''' <summary>
    ''' Obtiene el nombre del campo, con una expresión regular
    ''' </summary>
    ''' <remarks>
    ''' Creada   : 2016
    ''' Modificada: 13/07/2019
    ''' </remarks>
    Private Function GetFieldName(ByVal pField As SimpleField) As String


        Dim snValue As OpenXmlAttribute
        snValue = pField.GetAttribute("instr", "http://schemas.openxmlformats.org/wordprocessingml/2006/main")
        Dim fieldName As String = String.Empty
        Dim fieldCode As String = snValue.Value
        ' Anchored at the start and case-insensitive. The name group takes word characters plus
        ' the three escaped punctuation characters, so " MERGEFIELD Nombre \* MERGEFORMAT " gives
        ' "Nombre".
        Dim re As Regex = New System.Text.RegularExpressions.Regex("^[\s]*MERGEFIELD[\s]+(?<name>[\x2F\x28\x29\w]*){1}[\s]*(\\\*[\s]+(?<Format>[\w]*){1})?[\s]*(\\b[\s]+[" & Chr(34) & "]?(?<PreText>[^\\]*){1})?[\s]*(\\f[\s]+[" & Chr(34) & "]?(?<PostText>[^\\]*){1})?", RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture Or RegexOptions.Compiled Or RegexOptions.Singleline Or RegexOptions.IgnorePatternWhitespace Or RegexOptions.CultureInvariant)


        ' An empty instruction or a non-matching one returns String.Empty.
        If Not String.IsNullOrEmpty(fieldCode) Then
            Dim mt As Match = re.Match(fieldCode)
            If mt.Success Then
                fieldName = mt.Groups("name").ToString().Trim()
            End If
        End If

        Return fieldName

    End Function


    ''' <summary>
    ''' Opens the destination editable, so the changes are written back to that file on save. Only
    ''' the first Text element containing cEtiqueta is used.
    ''' </summary>
    Public Shared Sub UnirFicheros(ByVal ficheroOrigen As String, ByVal ficheroDestino As String, ByVal cEtiqueta As String)
        Dim objetoReemplazar As Object
        Dim o As WordprocessingDocument = WordprocessingDocument.Open(ficheroDestino, True)
        Dim cp As New Paragraph
        Dim ici As New AltChunk
        Dim cantidadIC = o.MainDocumentPart.Document.Descendants(Of AltChunk)().Count()
        Dim reEtiqueta As New Regex(cEtiqueta)


        For Each elemento As Object In o.MainDocumentPart.Document.Descendants(Of Text)()
            Try
                ' A plain substring test; a tag split across several Text elements is not found.
                If elemento.Text.Contains(cEtiqueta) Then

                    objetoReemplazar = elemento


                    Exit For
                End If
            Catch ex As Exception

            End Try

        Next
        Dim aipChunk1 As AlternativeFormatImportPart
        Dim fsSource As FileStream
        Dim chunk1 As AltChunk
        aipChunk1 = o.MainDocumentPart.AddAlternativeFormatImportPart(AlternativeFormatImportPartType.WordprocessingML)
        fsSource = New FileStream(ficheroOrigen, FileMode.Open)
        ' The source file's bytes become a WordprocessingML import part, and the AltChunk points
        ' at it by relationship id, so Word renders that document in place of the chunk.
        aipChunk1.FeedData(fsSource)
        fsSource.Close()
        chunk1 = New AltChunk
        chunk1.Id = o.MainDocumentPart.GetIdOfPart(aipChunk1)
        Try
            ' The chunk goes after the element two levels above the tag's Text, normally its
            ' paragraph, and only the Text element is removed. If no tag was found, this fails
            ' inside the Try, and the file is saved with the import part but no chunk.
            objetoReemplazar.Parent.Parent.InsertAfterSelf(chunk1)
            objetoReemplazar.Remove()
        Catch ex As Exception

        End Try

        o.MainDocumentPart.Document.Save()
        o.Close()

    End Sub

#End Region
End Class
