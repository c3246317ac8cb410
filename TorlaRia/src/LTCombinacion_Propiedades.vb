' Merges the rows of DtCombinar into the templates in Documentos, and lists letterhead files from
' the configured storage. Combinar works through each document and each row in turn. It binds the
' Normal fields to the current row and raises begin/end events around the merge. It then hands the
' row to Combina, combinaDoc or combinaOpenXML by document type, and either adds the result to
' DocCombinados or joins it into the first entry. While it runs, idRegistro, Registros and
' IdDocumento expose the current position, which GetValorOrigen uses to read field values.
Imports clsOpenXML = TorlaRia.clsOpenXML
Imports ChilkatDotNet47
Imports clsDocumentos = TorlaRia.clsDocumentos
Imports LTDocumentosDB = TorlaRia.LTDocumentosDB
Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Wordprocessing
Imports X14 = DocumentFormat.OpenXml.Office2010.Word

Partial Public Class LTCombinacion
    Private mDsCombinar As DataSet
    Private mDsProcedencia As DataSet
    Private mDsImplicadoFac As DataSet
    Private mDrImplicadoFac As DataSet
    Private strTrasladoCopia As String


    Public Event onGetValueCampo As onGetValueCampoEventHandler
    ''' <summary>
    ''' Raised by Combinar with the zero-based row index, after the Normal fields point at that row
    ''' and before the document type's merge runs.
    ''' </summary>
    Public Event onBeginCombinaRegistro As onBeginCombinaRegistroEventHandler
    ''' <summary>
    ''' Raised by Combinar with the same row index, once that row's result has been added to or
    ''' joined into DocCombinados.
    ''' </summary>
    Public Event onEndCombinaRegistro As onEndCombinaRegistroEventHandler
    Public Event onBeginCombinaRegistroIterativo As onBeginCombinaRegistroIterativoEventHandler
    Public Event onEndCombinaRegistroIterativo As onEndCombinaRegistroIterativoEventHandler
    Public Event onBeginCombinaFilaRegistroIterativo As onBeginCombinaFilaRegistroIterativoEventHandler
    Public Event onEndCombinaFilaRegistroIterativo As onEndCombinaFilaRegistroIterativoEventHandler


    Dim m_oDicIterativo As New Dictionary(Of String, Wordprocessing.Document)

    ''' <summary>
    ''' GetMembretes throws ExcepcionFaltaTipoServidor while this is still Nothing, which is the
    ''' case after the parameterless constructor.
    ''' </summary>
    Dim _TipoServidor As EnumTipoServidor? = Nothing
    Public Property TipoServidor() As EnumTipoServidor?
        Get
            TipoServidor = _TipoServidor
        End Get
        Set(value As EnumTipoServidor?)
            _TipoServidor = value
        End Set
    End Property

    ''' <summary>
    ''' When this is Nothing, both storage comparisons in GetMembretes evaluate to Nothing and count
    ''' as False, so the Local branch is taken.
    ''' </summary>
    Private _TipoAlmacenamiento As clsDocumentos.EnumTipoAlmacenamiento? = Nothing
    Public Property TipoAlmacenamiento() As clsDocumentos.EnumTipoAlmacenamiento?
        Get
            TipoAlmacenamiento = _TipoAlmacenamiento
        End Get
        Set(value As clsDocumentos.EnumTipoAlmacenamiento?)
            _TipoAlmacenamiento = value
        End Set
    End Property

    Private _ConnectionString As String
    Public Property ConnectionString() As String
        Get
            ConnectionString = _ConnectionString
        End Get
        Set(p_ConnectionString As String)
            _ConnectionString = p_ConnectionString
        End Set
    End Property

    Private _Token As String
    Public Property Token() As String
        Get
            Token = _Token
        End Get
        Set(value As String)
            _Token = value
        End Set
    End Property

    Private _UnidadDrive As String
    Public Property UnidadDrive() As String
        Get
            UnidadDrive = _UnidadDrive
        End Get
        Set(value As String)
            _UnidadDrive = value
        End Set
    End Property

    Private _CtaGoogle As String
    Public Property CtaGoogle() As String
        Get
            CtaGoogle = _CtaGoogle
        End Get
        Set(value As String)
            _CtaGoogle = value
        End Set
    End Property

    Public CtosCamposCombinacion As New LTCtosCamposCombinacion
    'Combinados
    Public Documentos As New List(Of LTDocCombinacion)
    ''' <summary>
    ''' Declared without a type so it can hold either a path or a stream. It starts as the
    ''' letterhead path; on the first OpenXML row, Combinar swaps it for a MemoryStream with the
    ''' file's bytes, or for Nothing if reading fails.
    ''' </summary>
    Public MembreteDoc = ""
    Private mDtCombinar As DataTable

    Property DtCombinar() As DataTable
        Get
            Return mDtCombinar
        End Get
        Set(ByVal Value As DataTable)
            mDtCombinar = Value
        End Set
    End Property

    ''' <summary>
    ''' Stays at -1 outside a merge. During Combinar it holds the zero-based row being merged, which
    ''' GetValorOrigen uses when a field has no bound row.
    ''' </summary>
    Private mIdRegistro As Long = -1
    Public ReadOnly Property idRegistro() As Long
        Get
            idRegistro = mIdRegistro
        End Get
    End Property

    ''' <summary>
    ''' Set to DtCombinar's row count for each document during Combinar, and reset to -1 afterwards.
    ''' </summary>
    Private mRegistros As Long = -1
    Public ReadOnly Property Registros() As Long
        Get
            Registros = mRegistros
        End Get
    End Property

    ''' <summary>
    ''' Index into Documentos of the entry being merged. Combinar starts it at -1 and increments it
    ''' before each document, so the first document is 0.
    ''' </summary>
    Private mIdDocumento As Long = -1
    Public ReadOnly Property IdDocumento() As Long
        Get
            IdDocumento = mIdDocumento
        End Get
    End Property
    Public Sub New()

    End Sub
    ''' <summary>
    ''' TipoAlmacenamiento is left Nothing here, so GetMembretes reads letterheads from Local
    ''' storage.
    ''' </summary>
    Public Sub New(p_TipoServidor As EnumTipoServidor, p_ConnectionString As String)
        _TipoServidor = p_TipoServidor

        _ConnectionString = p_ConnectionString
    End Sub
    ''' <summary>
    ''' p_UnidadDrive only reaches the storage layer for GDrive; GetMembretes passes "root" for the
    ''' other storage types.
    ''' </summary>
    Public Sub New(p_TipoServidor As EnumTipoServidor, p_TipoAlmacenamiento As clsDocumentos.EnumTipoAlmacenamiento, p_ConnectionString As String, p_CtaGoogle As String, p_Token As String, Optional p_UnidadDrive As String = "")
        _TipoServidor = p_TipoServidor
        _TipoAlmacenamiento = p_TipoAlmacenamiento
        _CtaGoogle = p_CtaGoogle
        _Token = p_Token
        _UnidadDrive = p_UnidadDrive
        _ConnectionString = p_ConnectionString
    End Sub
    ''' <summary>
    ''' Only Doc entries hold objects with a close method: their template and every merged document.
    ''' Text and HTML results are strings, and OpenXML results are streams; this loop leaves both
    ''' untouched.
    ''' </summary>
    Public Sub Dispose()

        For Each itmDocCombinacion In Documentos
            If itmDocCombinacion.TipoDocumento = LTDocCombinacion.enumTiposDocumento.Doc Then
                itmDocCombinacion.Plantilla.close()
                itmDocCombinacion.Plantilla = Nothing
                For Each itmDocumento In itmDocCombinacion.DocCombinados
                    itmDocumento.close()
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' The returned list always starts with a "no letterhead" entry, whose name comes from
    ''' resources, followed by one entry per file found.
    ''' </summary>
    Public Function GetMembretes(p_Ruta As String) As List(Of ltMembrete)
        Dim l_MembreteDefecto As String = ""

        If _TipoServidor Is Nothing Then
            Throw New ExcepcionFaltaTipoServidor
        End If

        If _TipoServidor Is Nothing Then
            Throw New ExcepcionFaltaConnectionString
        End If

        ' A path with wildcards has its last segment cut off, so each file path is built from the
        ' folder. For example, "C:\Membretes\*.docx" gives "C:\Membretes".
        If InStr(p_Ruta, "*") > 0 Or InStr(p_Ruta, "?") > 0 Then

            If Len(p_Ruta) > 0 Then
                l_MembreteDefecto = Left(p_Ruta, InStrRev(p_Ruta, "\") - 1)
            Else
                l_MembreteDefecto = p_Ruta
            End If
        Else
            l_MembreteDefecto = p_Ruta
        End If

        Dim listMembretes As New List(Of ltMembrete)
        Dim Documentos As clsDocumentos
        Dim dsMem As DataSet
        Dim itmMembrete As ltMembrete

        ' GDrive passes the Google account, token and drive unit. RemotoSQL and Local pass empty
        ' credentials and "root".
        If _TipoAlmacenamiento = clsDocumentos.EnumTipoAlmacenamiento.GDrive Then
            Documentos = New clsDocumentos(_TipoServidor, _ConnectionString, "", clsDocumentos.EnumTipoAlmacenamiento.GDrive, _CtaGoogle, _Token, True, _UnidadDrive)

        ElseIf _TipoAlmacenamiento = clsDocumentos.EnumTipoAlmacenamiento.RemotoSQL Then
            Documentos = New clsDocumentos(_TipoServidor, _ConnectionString, "", clsDocumentos.EnumTipoAlmacenamiento.RemotoSQL, "", "", True, "root")
        Else
            Documentos = New clsDocumentos(_TipoServidor, _ConnectionString, "", clsDocumentos.EnumTipoAlmacenamiento.Local, "", "", True, "root")
        End If


        ' The first table of the result supplies one row per file, with the FICHERO, EXTENSION,
        ' FECHA_CREACION and FECHA_MODIFICACION columns read below.
        dsMem = Documentos.LTDir(p_Ruta, "", "", False)
        itmMembrete = New ltMembrete
        itmMembrete.Nombre = My.Resources.LTGeneralMensajes.ResourceManager.GetString("resLTCombinacion_SinMembrete")
        listMembretes.Add(itmMembrete)
        For Each Fi As DataRow In dsMem.Tables(0).Rows
            itmMembrete = New ltMembrete

            ' EXTENSION has no dot, hence the extra -1. For example, "Carta.docx" with "docx"
            ' gives 10-4-1=5 characters, "Carta".
            If Fi("EXTENSION").ToString <> "" Then
                itmMembrete.Nombre = Fi("FICHERO").ToString.Substring(0, Fi("FICHERO").ToString.Length - Fi("EXTENSION").ToString.Length - 1)
            Else
                itmMembrete.Nombre = Fi("FICHERO").ToString()
            End If

            itmMembrete.Fichero = l_MembreteDefecto + "\" & Fi("FICHERO")
            ' A missing or empty date falls back to the current time, so the date is always
            ' filled.
            If Fi("FECHA_CREACION") IsNot Nothing AndAlso Fi("FECHA_CREACION").ToString <> "" Then
                itmMembrete.FechaCreacion = Fi("FECHA_CREACION")
            Else
                itmMembrete.FechaCreacion = Now()
            End If
            If Fi("FECHA_MODIFICACION") IsNot Nothing AndAlso Fi("FECHA_MODIFICACION").ToString <> "" Then
                itmMembrete.FechaModificacion = Fi("FECHA_MODIFICACION")
            Else
                itmMembrete.FechaModificacion = Now()
            End If

            itmMembrete.Extension = Fi("EXTENSION")
            listMembretes.Add(itmMembrete)
        Next

        Return listMembretes
    End Function

    ''' <summary>
    ''' DtCombinar must be set before calling, because its Rows are read for every document. Errors
    ''' are cleared per document, so each entry only reports problems from this run.
    ''' </summary>
    Public Sub Combinar()
        Dim vCombin1 As String = ""
        Dim l_DocCombinado As Object = Nothing
        Dim l_DocOpenXML As Object = Nothing

        mIdDocumento = -1

        For Each itmDocCombinacion In Documentos
            itmDocCombinacion.Errores.Clear()

            mIdDocumento += 1
            ' Every document is merged against all rows of the same table.
            mRegistros = mDtCombinar.Rows.Count
            For Registro As Integer = 0 To mDtCombinar.Rows.Count - 1
                mIdRegistro = Registro
                ' Only Normal fields are pointed at the current row; fields of other types keep
                ' whatever DRDatos they already had.
                For Each itmCampo In CtosCamposCombinacion.DicCampos
                    If itmCampo.Value.TipoCampo = LTCampoCombinacion.EnumTipoCampo.Normal Then
                        itmCampo.Value.DRDatos = mDtCombinar.Rows(Registro)
                    End If
                Next
                RaiseEvent onBeginCombinaRegistro(Registro)

                Select Case itmDocCombinacion.TipoDocumento
                    Case LTDocCombinacion.enumTiposDocumento.Text
                        ' Text and HTML share the same path: the placeholders are delimited by «
                        ' and », and when MostrarErroresEnDocumento is set the accumulated errors
                        ' are put in front of the result.
                        vCombin1 = Combina(itmDocCombinacion.Plantilla, Registro, "«", "»")

                        If itmDocCombinacion.MostrarErroresEnDocumento Then
                            vCombin1 = itmDocCombinacion.GetErrores() + vCombin1
                        End If
                    Case LTDocCombinacion.enumTiposDocumento.HTML
                        vCombin1 = Combina(itmDocCombinacion.Plantilla, Registro, "«", "»")

                        If itmDocCombinacion.MostrarErroresEnDocumento Then
                            vCombin1 = itmDocCombinacion.GetErrores() + vCombin1
                        End If
                    Case LTDocCombinacion.enumTiposDocumento.Doc
                        ' Each row gets a new Word document created from the template file, so
                        ' the template itself is not changed. Dispose closes it with the
                        ' merged documents.
                        l_DocCombinado = combinaDoc(itmDocCombinacion.Plantilla.Application.Documents.Add(itmDocCombinacion.Plantilla.Path & "\" & itmDocCombinacion.Plantilla.Name), Registro)
                    Case LTDocCombinacion.enumTiposDocumento.OpenXML

                        Try
                            ' The String test holds only until MembreteDoc has been replaced by a
                            ' stream or by Nothing, so the file is read at most once per call.
                            If Documentos(IdDocumento).TipoDocumento = LTDocCombinacion.enumTiposDocumento.OpenXML AndAlso TypeOf MembreteDoc Is String Then
                                ' The letterhead path in MembreteDoc is replaced by an
                                ' in-memory copy of the file, which the later rows reuse. If reading fails, MembreteDoc
                                ' becomes Nothing and combinaOpenXML is left to report the
                                ' problem.
                                Dim l_data() As Byte = System.IO.File.ReadAllBytes(MembreteDoc)
                                Dim l_mstr As New System.IO.MemoryStream
                                l_mstr.Write(l_data, 0, l_data.Length)
                                MembreteDoc = l_mstr
                            End If
                        Catch ex As Exception
                            MembreteDoc = Nothing
                            'Ignoramos error porque el metodo Combina ya se encarga de lanzar errores
                        End Try
                        l_DocOpenXML = combinaOpenXML(itmDocCombinacion.Plantilla, Registro)
                End Select

                ' With the Salto separator each row becomes its own entry. Otherwise the rows are
                ' folded into the first entry, in a way that depends on the type.
                Select Case itmDocCombinacion.TipoDocumento
                    Case LTDocCombinacion.enumTiposDocumento.Text, LTDocCombinacion.enumTiposDocumento.HTML

                        If itmDocCombinacion.TipoSeparador = LTDocCombinacion.enumTipoSeparador.Salto Then
                            itmDocCombinacion.DocCombinados.Add(vCombin1)

                        Else
                            If itmDocCombinacion.DocCombinados.Count = 0 Then
                                itmDocCombinacion.DocCombinados.Add(vCombin1)

                            Else
                                ' For example, rows giving "A", "B" and "C" with Separador ", "
                                ' leave one entry, "A, B, C".
                                itmDocCombinacion.DocCombinados(0) = itmDocCombinacion.DocCombinados(0).ToString + itmDocCombinacion.Separador + vCombin1

                            End If
                        End If
                    Case LTDocCombinacion.enumTiposDocumento.Doc

                        If itmDocCombinacion.TipoSeparador = LTDocCombinacion.enumTipoSeparador.Salto Then
                            itmDocCombinacion.DocCombinados.Add(l_DocCombinado)

                        Else
                            ' When not using Salto, only the first row's Word document is kept;
                            ' the documents built for later rows are not added to DocCombinados.
                            If itmDocCombinacion.DocCombinados.Count = 0 Then
                                itmDocCombinacion.DocCombinados.Add(l_DocCombinado)

                            End If
                        End If
                    Case LTDocCombinacion.enumTiposDocumento.OpenXML
                        If itmDocCombinacion.TipoSeparador = LTDocCombinacion.enumTipoSeparador.Salto Then
                            itmDocCombinacion.DocCombinados.Add(l_DocOpenXML)

                        Else
                            ' The new stream is appended and then joined into entry 0 with the
                            ' separator, after which entry 1 is removed, so the list never grows
                            ' past one entry. For example, row 1 gives [S0,S1] and then [S0].
                            itmDocCombinacion.DocCombinados.Add(l_DocOpenXML)
                            If itmDocCombinacion.DocCombinados.Count > 1 Then
                                Dim l_DocOrigen As System.IO.Stream = itmDocCombinacion.DocCombinados.Item(0)
                                Dim l_DocDestino As System.IO.Stream = itmDocCombinacion.DocCombinados.Item(1)
                                UneDocumentosOpenXML(l_DocOrigen, l_DocDestino, itmDocCombinacion.Separador)
                                itmDocCombinacion.DocCombinados.Remove(itmDocCombinacion.DocCombinados.Item(1))

                            End If
                        End If
                End Select
                RaiseEvent onEndCombinaRegistro(Registro)
            Next


        Next
        ' Resetting all three to -1 marks that no merge is in progress for the read-only
        ' properties.
        mIdRegistro = -1
        mRegistros = -1
        mIdDocumento = -1


    End Sub

    ''' <summary>
    ''' When the field has a bound row, that row is read. Otherwise the value comes from DtCombinar
    ''' at idRegistro, which only holds a row index while Combinar runs, for example inside its
    ''' event handlers.
    ''' </summary>
    Public Function GetValorOrigen(pLTCampoCombinacion As LTCampoCombinacion) As Object
        If (pLTCampoCombinacion.DRDatos Is Nothing) Then
            GetValorOrigen = DtCombinar.Rows(idRegistro)(pLTCampoCombinacion.CampoOrigen)
        Else
            GetValorOrigen = pLTCampoCombinacion.DRDatos(pLTCampoCombinacion.CampoOrigen)
        End If
    End Function
    ''' <summary>
    ''' Looks the field up by name in DicCampos and then reads it through the overload above.
    ''' </summary>
    Public Function GetValorOrigen(pCampoCombinacion As String) As Object
        GetValorOrigen = GetValorOrigen(CtosCamposCombinacion.DicCampos(pCampoCombinacion))
    End Function


End Class
