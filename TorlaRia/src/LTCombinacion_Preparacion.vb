' Rewrites Word merge fields into plain «name» text markers before merging. LoadDicIterativos
' lists the fields whose entry in CtosCamposCombinacion.DicCampos is of iterative type.
' PreparaIterativos turns each opening/closing pair of one iterative field into literal «name» and
' «/name» text. PreparaCamposEspeciales moves the combined content of the minuta field to the end
' of its paragraph, and PreparaCamposSimples turns each SimpleField into a text run. The methods
' that close and reopen oDocx over oCopyStream require the document to have been opened from that
' same stream, and they return the new instance through ByRef.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.CustomProperties
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports OpenXmlPowerTools
Imports System
Imports System.Xml.Linq
Imports System.IO
Imports System.Collections
Imports System.Linq

Partial Public Class LTCombinacion
    ''' <summary>
    ''' Maps marker text to field name. For SimpleFields the key is the field's displayed InnerText;
    ''' for field codes it is "«name»". A name missing from DicCampos raises an exception that is
    ''' swallowed for that field only, so it is simply skipped.
    ''' </summary>
    Private Function LoadDicIterativos(ByVal oMainDocx As OpenXmlElement) As Dictionary(Of String, String)
        'Fill Custom Dictionary from MergeFields that starts and end with '«' and '»'
        Dim DicIterativos As New Dictionary(Of String, String)
        Try
            'Buscamos las marcas de cierre (Simple Field)
            For i As Integer = 0 To oMainDocx.Descendants(Of SimpleField).Count - 1
                Dim CampoCierre As String = GetFieldName(oMainDocx.Descendants(Of SimpleField)(i))
                Try
                    ' A duplicate InnerText makes Add throw, and the inner Catch absorbs it, so
                    ' the first occurrence wins.
                    If CtosCamposCombinacion.DicCampos(CampoCierre).TipoCampo = LTCampoCombinacion.enumTipoCampo.Iterativo Then
                        DicIterativos.Add(oMainDocx.Descendants(Of SimpleField)(i).InnerText, CampoCierre)
                    End If
                Catch ex As Exception
                    'Not found -> continue, no error
                End Try
            Next
        Catch ex As Exception
        End Try

        Try
            'Buscamos las marcas de cierre (Field Code)
            For i As Integer = 0 To oMainDocx.Descendants(Of FieldCode).Count - 1
                Dim strValue As String = oMainDocx.Descendants(Of FieldCode)(i).Text
                Dim strProps As String = ""
                Dim intInicioProps As Integer = 0
                Dim intFinProps As Integer = 0
                Try
                    ' The name starts at index 12, the length of " MERGEFIELD ". For " MERGEFIELD
                    ' Lineas \* MERGEFORMAT ", IndexOf gives 18 and Substring(12, 6) yields
                    ' "Lineas". Codes shorter than 12 characters throw here and leave strProps
                    ' empty.
                    intInicioProps = strValue.IndexOf(" \*")
                    If intInicioProps = -1 Then
                        intFinProps = strValue.Length 'Se pone el fin del string
                        strProps = Trim(strValue.Substring(12, intFinProps - 12)) 'Se substae lo que biene
                    Else
                        intFinProps = strValue.Length - intInicioProps
                        strProps = Trim(strValue.Substring(12, intInicioProps - 12)) 'Se substae lo que biene
                    End If

                Catch ex As Exception
                    intInicioProps = 0
                End Try
                strProps = Trim(strProps)

                Try
                    ' This loop does not check for the MERGEFIELD prefix, so whatever text follows
                    ' index 12 in any field code is looked up as a name.
                    If CtosCamposCombinacion.DicCampos(strProps).TipoCampo = LTCampoCombinacion.enumTipoCampo.Iterativo Then
                        ' The guard stops a field used several times, or already added from a
                        ' SimpleField with the same text, from raising a duplicate-key error.
                        If Not DicIterativos.ContainsKey("«" & strProps & "»") Then DicIterativos.Add("«" & strProps & "»", strProps)
                    End If
                Catch ex As Exception
                    'Not found -> continue, no error
                End Try
            Next
        Catch ex As Exception
        End Try
        Return DicIterativos
    End Function
    ''' <summary>
    ''' cNombreCampoIterativo carries one wrapper character on each side, such as «Lineas».
    ''' Substring(1, Length - 2) strips them to get the bare name, and "/" plus that name is the
    ''' closing field. The DicCampos lookup sits outside the Try, so an unknown name throws straight
    ''' to the caller.
    ''' </summary>
    Private Sub PreparaIterativos(ByVal cNombreCampoIterativo As String, ByRef oDocx As WordprocessingDocument, ByVal oCopyStream As MemoryStream)
        'Lo que hace es localizar los pares de <<xx>> y <</xx>> para q despues seria mas facil de manejar
        Dim oCampo As LTCampoCombinacion = CtosCamposCombinacion.DicCampos(cNombreCampoIterativo.Substring(1, cNombreCampoIterativo.Length - 2))
        Dim nDelCamp As Int32 = 0
        Dim nGuardados As Int32 = 0
        Try
            Dim FieldInicio As New Dictionary(Of String, FieldCode)
            Dim FieldCierre As New Dictionary(Of String, FieldCode)
            ' Pairs fields by number. An opener is stored under the current nDelCamp, and a closer
            ' is stored under the same number before the counter advances. For open, close, open,
            ' close the keys are "0","0","1","1". A second opener before its closer is ignored.
            For Each MergeField As FieldCode In oDocx.MainDocumentPart.Document.Descendants(Of FieldCode)()
                Dim strValue As String = MergeField.Text
                Dim strProps As String = ""
                Dim IntLen As Int32 = 0
                If strValue.StartsWith(" MERGEFIELD ") Then
                    Dim intInicioProps As Integer = 0
                    Try
                        intInicioProps = strValue.IndexOf(" \*")
                        If intInicioProps = -1 Then
                            IntLen = strValue.Length 'Se pone el fin del string
                            strProps = Trim(strValue.Substring(12, IntLen - 12)) 'Se substae lo que biene
                        Else
                            IntLen = strValue.Length - intInicioProps
                            strProps = Trim(strValue.Substring(12, intInicioProps - 12)) 'Se substae lo que biene
                        End If

                    Catch ex As Exception
                        intInicioProps = 0
                    End Try
                End If
                If strProps = cNombreCampoIterativo.Substring(1, cNombreCampoIterativo.Length - 2) Then
                    If Not FieldInicio.ContainsKey(nDelCamp.ToString) Then FieldInicio.Add(nDelCamp.ToString, MergeField)
                End If
                If strProps = "/" & cNombreCampoIterativo.Substring(1, cNombreCampoIterativo.Length - 2) Then
                    If Not FieldCierre.ContainsKey("«/" & cNombreCampoIterativo.Substring(1, cNombreCampoIterativo.Length - 2) & "»") Then FieldCierre.Add(nDelCamp.ToString, MergeField)
                    nDelCamp += 1
                End If
            Next

            ' This assumes the usual complex-field layout: begin fldChar run, instrText run
            ' (parent of the FieldCode), separate fldChar run, result run, end fldChar run. One
            ' run before and three after are removed, and the instrText run is then replaced by a
            ' bare Text element.
            For Counter As Int32 = 0 To FieldInicio.Count - 1
                Dim strips As String = cNombreCampoIterativo
                Dim strc As String = "«/" & cNombreCampoIterativo.Substring(1, cNombreCampoIterativo.Length - 2) & "»"
                Dim iis As New Text
                iis.Text = strips
                ' If an opener has no matching closer, FieldCierre has no entry for Counter. The
                ' resulting KeyNotFoundException is rethrown by the Catch below.
                FieldInicio(Counter.ToString).Parent.PreviousSibling.Remove()
                FieldInicio(Counter.ToString).Parent.NextSibling.Remove()
                FieldInicio(Counter.ToString).Parent.NextSibling.Remove() 'Borramos el fldchar
                FieldInicio(Counter.ToString).Parent.NextSibling.Remove()
                FieldInicio(Counter.ToString).Parent.Parent.ReplaceChild(iis, FieldInicio(Counter.ToString).Parent)
                Dim ies As New Text
                ies.Text = strc
                FieldCierre(Counter.ToString).Parent.PreviousSibling.Remove()
                FieldCierre(Counter.ToString).Parent.NextSibling.Remove()
                FieldCierre(Counter.ToString).Parent.NextSibling.Remove() 'Borramos el fldchar
                FieldCierre(Counter.ToString).Parent.NextSibling.Remove()

                FieldCierre(Counter.ToString).Parent.Parent.ReplaceChild(ies, FieldCierre(Counter.ToString).Parent)
                nGuardados += 1
                ' Saves the DOM into the part so the string read below reflects the removals just
                ' made.
                oDocx.MainDocumentPart.Document.Save()
                Dim strNewHeaderContentBis As String
                Dim sr As Stream = oDocx.MainDocumentPart.GetStream()
                strNewHeaderContentBis = ""
                Using clsStreamReader As New System.IO.StreamReader(sr)
                    strNewHeaderContentBis = clsStreamReader.ReadToEnd() 'Read all data
                End Using
                ' Closing flushes the package into oCopyStream; the reopened instance below reads
                ' that saved content.
                oDocx.Close()
                ' A Text placed directly in a paragraph serialises as <w:t>«name»</w:t>. Removing
                ' the tags leaves the marker as raw paragraph text, and this only matches that
                ' exact serialised form.
                strNewHeaderContentBis = strNewHeaderContentBis.Replace("<w:t>" & iis.Text & "</w:t>", iis.Text)
                strNewHeaderContentBis = strNewHeaderContentBis.Replace("<w:t>" & ies.Text & "</w:t>", ies.Text)

                oDocx = WordprocessingDocument.Open(oCopyStream, True)
                ' FileMode.Create truncates the main part before the edited XML string is written
                ' back.
                Using clsStreamWriter As New StreamWriter(oDocx.MainDocumentPart.GetStream(System.IO.FileMode.Create))
                    clsStreamWriter.Write(strNewHeaderContentBis)
                End Using
                oDocx.MainDocumentPart.Document.Save()
            Next
            oDocx.MainDocumentPart.Document.Save()


        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The loop does not stop at the first match, so the last merge field named minuta or
    ''' detalle_minuta (compared in lowercase) is the one moved. Any exception is swallowed, so a
    ''' failure leaves the part partly edited.
    ''' </summary>
    Private Sub PreparaCamposEspeciales(ByRef oDocx As WordprocessingDocument, ByVal eParteDocumento As ParteDocumento, ByRef oCopyStream As MemoryStream, Optional ByVal ntipo As Int32 = 0)
        'Lo que hace es buscar el Campo Especial 'Minuta' y lo eliminamos de su posición en la plantilla, para ir a ponerlo al final

        Try

            'Buscamos el Record (FieldCode) minuta o detalleminuta
            Dim DicCampos As New Dictionary(Of String, FieldCode)
            Dim MergeField As FieldCode = Nothing
            Dim oMergeFields As IEnumerable(Of FieldCode)
            Select Case eParteDocumento
                Case ParteDocumento.Header
                    oMergeFields = oDocx.MainDocumentPart.HeaderParts(ntipo).RootElement.Descendants(Of FieldCode)()

                Case ParteDocumento.Documento
                    oMergeFields = oDocx.MainDocumentPart.Document.Descendants(Of FieldCode)()

                Case ParteDocumento.Footer
                    oMergeFields = oDocx.MainDocumentPart.FooterParts(ntipo).RootElement.Descendants(Of FieldCode)()

                Case Else
                    oMergeFields = oDocx.MainDocumentPart.Document.Descendants(Of FieldCode)()
            End Select
            Dim nPos As Int32 = 0
            For Each oField As FieldCode In oMergeFields
                If oField.Text.Contains("MERGEFIELD") Then
                    ' nPos is an Integer, but the dictionary has String keys; VB converts 0, 1, 2…
                    ' to "0", "1", "2", and Item(p) below converts the same way.
                    DicCampos.Add(nPos, oField)
                    nPos += 1
                End If
            Next

            'Buscamos el Campo Especial
            For p As Int32 = 0 To DicCampos.Count - 1
                Dim strValueField As FieldCode = DicCampos.Item(p)
                Dim strNameField As String = StrConv(GetFieldName(strValueField), VbStrConv.Lowercase)
                If strNameField = "minuta" OrElse strNameField = "detalle_minuta" Then
                    MergeField = DicCampos.Item(p)
                End If
            Next

            If MergeField IsNot Nothing Then
                Dim strMinuta As String = ""
                Dim strMinutaInicio As String = ""
                Dim strMinutaFin As String = ""

                ' Takes the OuterXml of the paragraph's first child and of the field run's first
                ' child. Both are handed to CombinaCamposEspeciales together with the field name,
                ' and the returned string is kept for the replacement below.
                strMinutaInicio = MergeField.Parent.Parent.ChildElements(0).OuterXml.ToString
                strMinutaFin = MergeField.Parent.ChildElements(0).OuterXml.ToString
                strMinuta = CombinaCamposEspeciales(oDocx, MergeField, GetFieldName(MergeField), strMinutaInicio, strMinutaFin)
                ' Uses the same five-run removal as PreparaIterativos, so only the instrText run
                ' remains until it is removed after the placeholder is appended.
                MergeField.Parent.PreviousSibling.Remove()
                MergeField.Parent.NextSibling.Remove()
                MergeField.Parent.NextSibling.Remove() 'Borramos el fldchar
                MergeField.Parent.NextSibling.Remove()
                ' The placeholder run goes at the end of the paragraph, so the special content
                ' ends up there, wherever the field originally stood. The cast throws if the run's
                ' parent is not a Paragraph.
                CType(MergeField.Parent.Parent, Paragraph).AppendChild(Of Run)(New Run(New Text("##REMPLAZOESPECIAL##")))
                MergeField.Parent.Remove()
                ObtenParte(oDocx, eParteDocumento, ntipo).RootElement.Save()
                Dim strNewHeaderContentBis As String
                Dim sr As Stream = ObtenParte(oDocx, eParteDocumento, ntipo).GetStream()
                strNewHeaderContentBis = ""
                Using clsStreamReader As New System.IO.StreamReader(sr)
                    strNewHeaderContentBis = clsStreamReader.ReadToEnd() 'Read all data
                End Using
                oDocx.Close()

                ' A plain string replacement, so strMinuta is inserted into the part as raw XML
                ' markup.
                strNewHeaderContentBis = strNewHeaderContentBis.Replace("##REMPLAZOESPECIAL##", strMinuta)

                oDocx = WordprocessingDocument.Open(oCopyStream, True)
                ' ObtenParte resolves the same header, footer or main part that was scanned, and
                ' Create overwrites that part with the edited XML.
                Using clsStreamWriter As New StreamWriter(ObtenParte(oDocx, eParteDocumento, ntipo).GetStream(System.IO.FileMode.Create))
                    clsStreamWriter.Write(strNewHeaderContentBis)
                End Using
                ObtenParte(oDocx, eParteDocumento, ntipo).RootElement.Save()

            End If

            ' Runs even when no special field was found, so on success the caller's oDocx is
            ' always a fresh instance over oCopyStream.
            oDocx.Close()
            oDocx = WordprocessingDocument.Open(oCopyStream, True)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Each pass re-queries First after replacing a field. The replaced SimpleField is gone, so the
    ''' next one becomes first. When none remain, First throws InvalidOperationException; the empty
    ''' Catch absorbs it, and that is how the loop normally ends.
    ''' </summary>
    Private Sub PreparaCamposSimples(ByVal oDocx As WordprocessingDocument, ByVal eParteDocumento As ParteDocumento, Optional ByVal ntipo As Int32 = 0)
        Try
            Dim MergeField As SimpleField
            'Buscamos el Campo Simple (SimpleField)
            Select Case eParteDocumento
                Case ParteDocumento.Header
                    MergeField = oDocx.MainDocumentPart.HeaderParts(ntipo).RootElement.Descendants(Of SimpleField)().First

                Case ParteDocumento.Documento
                    MergeField = oDocx.MainDocumentPart.Document.Descendants(Of SimpleField)().First

                Case ParteDocumento.Footer
                    MergeField = oDocx.MainDocumentPart.FooterParts(ntipo).RootElement.Descendants(Of SimpleField)().First

                Case Else
                    MergeField = oDocx.MainDocumentPart.Document.Descendants(Of SimpleField)().First

            End Select
            Do While Not MergeField Is Nothing
                Dim CampoCierre As String = GetFieldName(MergeField)
                ' A field with an empty name ends the loop and leaves it and any later
                ' SimpleFields unconverted.
                If CampoCierre = "" Then Exit Do
                If Not String.IsNullOrEmpty(CampoCierre) Then
                    Dim RunProperties As String = String.Empty
                    ' Only the first RunProperties found inside the field is copied, rebuilt from
                    ' its OuterXml, so the new run keeps the formatting of the field's first run.
                    For Each propertyRuns As RunProperties In MergeField.Descendants(Of RunProperties)()
                        RunProperties = propertyRuns.OuterXml
                        Exit For
                    Next
                    Dim fieldRun As New Run()

                    If Not String.IsNullOrEmpty(RunProperties) Then
                        fieldRun.Append(New RunProperties(RunProperties))
                    End If
                    Dim fieldText As New Text("«" & CampoCierre & "»")
                    fieldRun.Append(fieldText)

                    ' The new run takes the field's place in its parent, keeping the position and
                    ' the displayed «name» marker.
                    MergeField.Parent.ReplaceChild(fieldRun, MergeField)
                End If

                Select Case eParteDocumento
                    Case ParteDocumento.Header
                        MergeField = oDocx.MainDocumentPart.HeaderParts(ntipo).RootElement.Descendants(Of SimpleField)().First

                    Case ParteDocumento.Documento
                        MergeField = oDocx.MainDocumentPart.Document.Descendants(Of SimpleField)().First

                    Case ParteDocumento.Footer
                        MergeField = oDocx.MainDocumentPart.FooterParts(ntipo).RootElement.Descendants(Of SimpleField)().First

                    Case Else
                        MergeField = oDocx.MainDocumentPart.Document.Descendants(Of SimpleField)().First

                End Select
            Loop
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Maps the part selector to the part itself: ntipo indexes headers or footers, and Documento
    ''' or any other value returns the main document part.
    ''' </summary>
    Private Function ObtenParte(ByVal oDocx As WordprocessingDocument, ByVal eParteDocumento As ParteDocumento, ByVal ntipo As Int32) As OpenXmlPart
        Select Case eParteDocumento
            Case ParteDocumento.Header
                Return oDocx.MainDocumentPart.HeaderParts(ntipo)
            Case ParteDocumento.Footer
                Return oDocx.MainDocumentPart.FooterParts(ntipo)
            Case Else
                Return oDocx.MainDocumentPart
        End Select
    End Function
End Class
