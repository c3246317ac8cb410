Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Linq
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing

Partial Public Class LTCombinacion
    Private Sub PreparaCamposPegados(ByVal oDocx As WordprocessingDocument, ByVal eParteDocumento As ParteDocumento, Optional ByVal ntipo As Integer = 0)
        Try
            '-Combinamos los campos que se han quedado en varios textos/lineas
            Dim eltTexto As String = ""
            Dim oEl As New Dictionary(Of String, OpenXmlElement)
            'Recorremos el documento para localizar los campos
            Dim objDoc As Object  'Para trabajar con todas las partes del docx

            Dim lastElement As OpenXmlElement 'Para  poder salir del bucle, una vez tratado el ultimo elemento
            Select Case eParteDocumento
                Case ParteDocumento.Header
                    objDoc = oDocx.MainDocumentPart.HeaderParts(ntipo).RootElement
                    lastElement = oDocx.MainDocumentPart.HeaderParts(ntipo).RootElement.Descendants.Last
                Case ParteDocumento.Documento
                    objDoc = oDocx.MainDocumentPart.Document
                    lastElement = oDocx.MainDocumentPart.Document.Descendants.Last
                Case ParteDocumento.Footer
                    objDoc = oDocx.MainDocumentPart.FooterParts(ntipo).RootElement
                    lastElement = oDocx.MainDocumentPart.FooterParts(ntipo).RootElement.Descendants.Last
                Case Else
                    objDoc = oDocx.MainDocumentPart.Document
                    lastElement = oDocx.MainDocumentPart.Document.Descendants.Last
            End Select
            'Control NO combinación
            Dim bContinuar As Boolean = True
            ' Deleting nodes while enumerating Descendants can throw; the Catch below swallows it
            ' and this loop starts a fresh pass. A pass that finds no opening « leaves bContinuar
            ' False and ends the loop.
            While bContinuar
                bContinuar = False
                Try
                    For Each el As OpenXmlElement In objDoc.Descendants
                        ' A field opens at a node whose whole text is « or «/. A run and its text
                        ' child both match, so the last match, the innermost node, ends up as key
                        ' "0".
                        If el.InnerText = "«" Or el.InnerText = "«/" Then
                            oEl.Clear()
                            bContinuar = True
                            eltTexto = el.InnerText
                            oEl.Add("0", el)
                        ElseIf bContinuar And el.InnerText <> "»" Then
                            ' Parent nodes and their children repeat the same text, so only
                            ' text nodes are appended. Nodes with empty text add
                            ' nothing but are still removed. Example: «, Nombre, » becomes
                            ' "«Nombre»".
                            If TypeOf el Is DocumentFormat.OpenXml.Wordprocessing.Text Then
                                eltTexto = eltTexto & el.InnerText
                            End If

                            ' Keys are the running count, so "0" always stays the opening node and
                            ' no key repeats within one field.
                            oEl.Add(oEl.Count.ToString, el)
                        End If
                        ' The » node is not collected for removal; it is the child that gets
                        ' replaced by the merged run.
                        If bContinuar And el.InnerText = "»" Then
                            eltTexto = eltTexto & el.InnerText
                            Dim fmt As String = String.Empty
                            'Buscamos el formato para conservarlo
                            For Each r As DocumentFormat.OpenXml.Wordprocessing.RunProperties In oEl("0").Parent.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.RunProperties)
                                fmt = r.OuterXml
                                Exit For
                            Next
                            Dim run As New DocumentFormat.OpenXml.Wordprocessing.Run
                            If Not String.IsNullOrEmpty(fmt) Then
                                ' This constructor parses the outer XML string, so the new run
                                ' gets a copy of those properties.
                                run.Append(New DocumentFormat.OpenXml.Wordprocessing.RunProperties(fmt))
                            End If
                            Dim txt As New DocumentFormat.OpenXml.Wordprocessing.Text(eltTexto)
                            run.Append(txt)

                            'Crear el nuevo texto con todos los valores
                            Dim oPadre As OpenXmlElement
                            ' Key "0" is normally a w:t, so two levels up is the element holding
                            ' the field's runs.
                            oPadre = oEl("0").Parent.Parent  'No necesita UPCAST
                            'Eliminamos elementos
                            For Each elDel As OpenXmlElement In oEl.Values
                                elDel.Remove()
                            Next
                            'Creamos el nuevo elemento con todo el texto
                            oPadre.ReplaceChild(Of OpenXmlElement)(run, el)
                            ' Reset so the next « in the same pass starts a new field.
                            eltTexto = ""
                            oEl.Clear()
                        End If
                        ' Reaching the stop marker ends the loop after this pass, even if another
                        ' field was opened.
                        If el Is lastElement Then bContinuar = False
                    Next
                Catch ex As Exception
                    '-Es muy probable que salte debido a que se ha actualizado
                    ' la lista de elementos y ya no se puede seguir recorriendo la colección
                End Try
            End While
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ModificaCamposMacro(ByRef oDocx As WordprocessingDocument, ByVal eParteDocumento As ParteDocumento, ByRef oCopyStream As MemoryStream)

        Try
            ' Fields are collected before being changed, because editing the tree while
            ' enumerating Descendants breaks the enumeration.
            Dim campos As New Dictionary(Of String, FieldCode)
            Dim List As IEnumerable(Of FieldCode)
            Select Case eParteDocumento
                Case ParteDocumento.Header
                    ' Only the first header or footer part is handled here.
                    List = oDocx.MainDocumentPart.HeaderParts.First.RootElement.Descendants(Of FieldCode)()
                Case ParteDocumento.Documento
                    List = oDocx.MainDocumentPart.Document.Descendants(Of FieldCode)()
                Case ParteDocumento.Footer
                    List = oDocx.MainDocumentPart.FooterParts.First.RootElement.Descendants(Of FieldCode)()
                Case Else
                    List = oDocx.MainDocumentPart.Document.Descendants(Of FieldCode)()
            End Select
            '---------------------------------------------------------------------------------------
            Dim contador As Integer = 0 ' realizamos conteo para poder añadir al diccionario
            '---------------------------------------------------------------------------------------
            For Each item As FieldCode In List
                Dim texto As String = item.Text
                ' Or evaluates both Contains calls; a field code whose Text is Nothing throws, and
                ' the outer Catch then abandons every remaining field.
                If texto.Contains("MACROBUTTON") Or texto.Contains("NoMacro") Then
                    campos.Add(CStr(contador), item)
                    contador = contador + 1
                End If
            Next
            For i As Integer = 0 To campos.Count - 1
                Dim fld As FieldCode = campos(CStr(i))
                Dim fldnombre As String = CStr(GetFieldName(fld))
                ' Campos con Macro
                Try
                    ' Removes the element after the field code's run. A missing sibling is
                    ' ignored.
                    fld.Parent.NextSibling.Remove()
                Catch ex As Exception

                End Try

                ' Square brackets are encoded so they survive the merge. Example: "NoMacro
                ' [Nombre]" becomes "#@#Nombre@#@".
                fldnombre = fldnombre.Replace("NoMacro", "")
                fldnombre = Trim(fldnombre)
                fldnombre = fldnombre.Replace("[", "#@#")
                fldnombre = fldnombre.Replace("]", "@#@")

                ' Replaces the field code itself with the field name text.
                fld.Parent.ReplaceChild(Of OpenXmlElement)(New DocumentFormat.OpenXml.Wordprocessing.Text(fldnombre), fld)
                Select Case eParteDocumento
                    Case ParteDocumento.Header
                        ' Saved after every field, so each change already done is kept even if a
                        ' later field throws.
                        oDocx.MainDocumentPart.HeaderParts.First.Header.Save()
                    Case ParteDocumento.Documento
                        oDocx.MainDocumentPart.Document.Save()
                    Case ParteDocumento.Footer
                        oDocx.MainDocumentPart.FooterParts.First.Footer.Save()
                    Case Else
                        oDocx.MainDocumentPart.Document.Save()
                End Select
            Next
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' MembreteReplaceString
    ''' </summary>
    Private Sub MembreteReplaceString(ByRef oDocx As WordprocessingDocument, ByRef oCopyStream As System.IO.MemoryStream, ByRef cCadena As String)
        ' The document is closed and reopened on every pass, and oDocx is ByRef, so the caller
        ' ends up holding the last reopened instance.
        For n As Integer = 0 To oDocx.MainDocumentPart.HeaderParts.Count - 1
            'Lo primero de todo nos quedamos con los campos del membrete 
            '(los nuevos de la plantilla actualizada o el "noMacro" de los hitos anteriores)
            'eliminando el texto o los elementos macrobutton oportunos (los bordes y demás datos BrowseCode)
            'de modo que nos quedamos sólo con nuestros pedacitos OK (Mi NoMacro [Nombre])
            For Each el As Object In oDocx.MainDocumentPart.HeaderParts(n).Header.Descendants().ToList()
                ' el is Object under Option Strict Off, so Text and Parent are bound at run time.
                If TypeOf el Is FieldCode Then
                    Dim field_nombre As String = CStr(GetFieldName(CType(el, FieldCode)))

                    ' Only a letterhead field is replaced, and the scan of this header stops there.
                    If field_nombre = "«Membrete_Primera_Pag»" OrElse field_nombre = "Membrete_Primera_Pag" _
                        OrElse field_nombre = "«Membrete_Todas_Pag»" OrElse field_nombre = "Membrete_Todas_Pag" Then
                        'creamos el elemento a reemplazar con el campo que queremos
                        Dim r As New Run()

                        'elminar los elementos codigo y las cosillas sucias de word que se quedan pillando
                        el.Text = " MERGEFORMAT "
                        ' There is no Catch around these removals, so a field missing any of these
                        ' siblings throws out of the method.
                        el.Parent.PreviousSibling.Remove()
                        'Eliminar destinatario
                        el.Parent.NextSibling.Remove()

                        'Elimino el botón y la fecha
                        el.Parent.NextSibling.Remove()
                        el.Parent.NextSibling.Remove()

                        r.Append(New DocumentFormat.OpenXml.Wordprocessing.Text("##REMPLAZAMEMBRETE##"))

                        'reemplazamos el párrafo del campo por el nuevo con el texto de marca
                        CType(el.Parent.Parent, Paragraph).Parent.ReplaceChild(Of Paragraph)(New Paragraph(r), CType(el.Parent.Parent, Paragraph))

                        Exit For
                    End If
                ElseIf TypeOf el Is SimpleField Then
                    'Estas cosas forman parte de la plantilla actualizada y tienen "feo" el texto
                    Dim field_nombre As String = GetFieldName(CType(el, SimpleField))

                    'eliminar los elementos codigo y las cosillas sucias de word que se quedan pillando
                    If field_nombre = "Membrete_Primera_Pag" OrElse field_nombre = "Membrete_Todas_Pag" Then
                        'creamos el elemento a reemplazar con el campo que queremos
                        Dim r As New Run()
                        Dim t As New DocumentFormat.OpenXml.Wordprocessing.Text("##REMPLAZAMEMBRETE##")

                        r.Append(t)

                        'reemplazamos el párrafo del campo por el nuevo con el texto de marca
                        CType(el.Parent, Paragraph).Parent.ReplaceChild(Of Paragraph)(New Paragraph(r), CType(el.Parent, Paragraph))
                        Exit For
                    End If
                End If
            Next

            Try
                Dim campos As New Dictionary(Of String, OpenXmlElement)
                Dim eltTexto As String = ""
                Dim oEl1, oPadre1 As OpenXmlElement

                Dim objDocT As Object
                objDocT = oDocx.MainDocumentPart.HeaderParts(n).RootElement
                oEl1 = oDocx.MainDocumentPart.HeaderParts(n).RootElement.Descendants.Last
                Dim bContinuar As Boolean = True
                While bContinuar

                    bContinuar = False

                    'Recorremos el documento para localizar los campos que se hayan separado
                    Try

                        For Each el As OpenXmlElement In objDocT.Descendants

                            ' Only « opens a field here; «/ is not treated as a start.
                            If el.InnerText = "«" Then
                                campos.Clear()
                                bContinuar = True
                                eltTexto = el.InnerText
                                campos.Add("0", el)
                            ElseIf bContinuar And el.InnerText <> "»" Then
                                If TypeOf el Is DocumentFormat.OpenXml.Wordprocessing.Text Then eltTexto = eltTexto & el.InnerText
                                campos.Add(campos.Count.ToString, el)
                            End If

                            If bContinuar And el.InnerText = "»" Then
                                eltTexto = eltTexto & el.InnerText

                                Dim r As New Run()
                                Dim t As New DocumentFormat.OpenXml.Wordprocessing.Text("##REMPLAZAMEMBRETE##")

                                r.Append(t)

                                'Crear el nuevo texto con todos los valores
                                oPadre1 = campos("0").Parent.Parent  'No necesita UPCAST
                                ' The collected nodes are removed for every field found. The two
                                ' letterhead names get a marker run in their place; any other
                                ' field gets a run with its merged text.
                                For Each elDel As OpenXmlElement In campos.Values
                                    elDel.Remove()
                                Next

                                If eltTexto = "«Membrete_Primera_Pag»" OrElse eltTexto = "Membrete_Primera_Pag" Then
                                    'Creamos el nuevo elemento con todo el texto
                                    oPadre1.ReplaceChild(Of OpenXmlElement)(r, el)
                                    ' Clearing eltTexto here keeps the Todas_Pag check below from
                                    ' matching the same field.
                                    eltTexto = ""
                                End If

                                If eltTexto = "«Membrete_Todas_Pag»" OrElse eltTexto = "Membrete_Todas_Pag" Then
                                    'Creamos el nuevo elemento con todo el texto
                                    oPadre1.ReplaceChild(Of OpenXmlElement)(r, el)
                                    eltTexto = ""
                                    campos.Clear()
                                End If

                                If eltTexto <> "" Then
                                    oPadre1.ReplaceChild(Of OpenXmlElement)(New Run(New DocumentFormat.OpenXml.Wordprocessing.Text(eltTexto)), el)
                                    eltTexto = ""
                                    campos.Clear()
                                End If

                            End If
                            ' The stop marker is the last descendant of the header.
                            If el Is oEl1 Then
                                bContinuar = False
                            End If
                        Next
                    Catch ex As Exception
                        '-Es muy probable que salte debido a que se ha actualizado
                        ' la lista de elementos y ya no se puede seguir recorriendo la colección
                    End Try
                End While
            Catch ex As Exception

            End Try

            '-Guardamos para que se actualizen los cambios y poder generar el nuevo XML
            oDocx.MainDocumentPart.HeaderParts(n).Header.Save()

            ' The saved header XML is read as plain text so the marker can be stripped by string
            ' replacement.
            Dim strmParte As Stream = oDocx.MainDocumentPart.HeaderParts(n).GetStream
            Dim txt As String = ""
            Using objStream As New StreamReader(strmParte)
                txt = objStream.ReadToEnd
            End Using

            ' The package must be closed before it is reopened from oCopyStream.
            oDocx.Close()
            'borramos el texto que hemos introducido
            'estas lineas eliminan las líneas con el texto de marca introducido
            txt = txt.Replace("<w:p><w:r><w:t>##REMPLAZAMEMBRETE##</w:t></w:r></w:p>", "")
            'elimina el primer texto ##REMPLAZAMEMBRETE##
            'de las hojas siguientes
            txt = txt.Replace("<w:r><w:t>##REMPLAZAMEMBRETE##</w:t></w:r>", "")

            ' Reopening from oCopyStream assumes the document was opened on that stream.
            oDocx = WordprocessingDocument.Open(oCopyStream, True)

            'Escribimos el nuevo XML en la parte
            Using o As New StreamWriter(oDocx.MainDocumentPart.HeaderParts(n).GetStream(FileMode.Create))
                ' GetStream with FileMode.Create truncates the part, so the filtered XML fully
                ' replaces it.
                o.Write(txt)
            End Using

            oDocx.MainDocumentPart.HeaderParts(n).Header.Save()
            oDocx.MainDocumentPart.Document.Save()
            oDocx.Close()

            ' Reopened so the next header and the caller both get an open document.
            oDocx = WordprocessingDocument.Open(oCopyStream, True)

        Next

    End Sub
End Class
