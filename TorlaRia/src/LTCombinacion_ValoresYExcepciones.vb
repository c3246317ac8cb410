' Turns one merge field into the text that goes into the document, and holds the nested
' exceptions, enums and event delegates of LTCombinacion. GetValorCampo looks up the field's
' definition in CtosCamposCombinacion.DicCampos and chooses the DataRow to read. It raises
' onGetValueCampo so a handler can supply the value or cancel the read, then applies the field's
' Formato. Blank results become an empty string or a «name» placeholder, depending on the current
' document's CamposCombinacionEnBlanco. Results carrying the "(ERR:" marker are added to that
' document's Errores, and output for OpenXML or HTML documents is XML-escaped.
Option Strict Off
Option Explicit On

Imports ChilkatDotNet47

Partial Public Class LTCombinacion

    ''' <summary>
    ''' Errors are returned as text of the form "Campo (ERR: message) " instead of being thrown, so
    ''' a merge carries on past a bad field. A non-Nothing pDrCombina replaces the row stored on the
    ''' field definition.
    ''' </summary>
    Private Function GetValorCampo(ByVal Campo As String, Optional ByVal pDrCombina As DataRow = Nothing) As String
        Dim Dr As DataRow
        Dim strRetError As String = ""

        Dim objValor As Object

        Dim strCampoOrg As String = ""

        Dim lCampoCombinacion As LTCampoCombinacion = Nothing



        Dim bCancelado As Boolean = False

        Try
            ' An unknown field name makes this lookup throw. The error is logged and returned at
            ' once, so that result skips the blank-field handling and the escaping further down.
            lCampoCombinacion = CtosCamposCombinacion.DicCampos.Item(Campo)


        Catch ex As Exception
            Me.Documentos.Item(Me.IdDocumento).Errores.Add(Campo & " (ERR: " & ex.Message & ") ")
            Return Campo & " (ERR: " & ex.Message & ") "
        End Try

        strCampoOrg = lCampoCombinacion.CampoOrigen

        ' A definition without CampoOrigen reads the column that has the field's own name.
        If strCampoOrg = "" Then strCampoOrg = Campo

        'Determinamos si los datos los obtenemos del datarow interno o de uno que nos indiquen
        Dr = Nothing
        If pDrCombina IsNot Nothing Then
            Dr = pDrCombina
        Else
            Dr = lCampoCombinacion.DRDatos
        End If

        'objValor por defecto será lo que enontremos en el datarow
        objValor = Nothing

        'Evento para que el tipo de documento descriptivo pueda editar el objValor que se formateará
        RaiseEvent onGetValueCampo(lCampoCombinacion, Dr, objValor, bCancelado)

        ' Setting bCancelado skips the row read, so the handler's objValor is used. Without
        ' cancelling, a successful read overwrites whatever the handler put in objValor. If Dr is
        ' Nothing and nothing cancelled, the read throws and ends as error text in the general
        ' Catch.
        If bCancelado = False Then
            With Dr
                Try

                    objValor = .Item(strCampoOrg)
                Catch ex As ArgumentException

                    ' A missing column whose name contains a dot is retried with the part after
                    ' the first dot, so "CLIENTES.NOMBRE" is read as "NOMBRE". If the retry fails
                    ' too, the error text keeps the first exception's message.
                    If InStr(strCampoOrg, ".", CompareMethod.Binary) > 0 Then
                        strCampoOrg = Mid(strCampoOrg, InStr(strCampoOrg, ".", CompareMethod.Binary) + 1)

                        Try

                            objValor = .Item(strCampoOrg)
                        Catch ex2 As Exception
                            strRetError = Campo & " (ERR: " & ex.Message & ") "
                        End Try
                    Else
                        strRetError = Campo & " (ERR: " & ex.Message & ") "
                    End If
                Catch ex As Exception
                    strRetError = Campo & " (ERR: " & ex.Message & ") "
                End Try
            End With
        End If


        ' objValor is still Nothing when the read failed or the handler cancelled without a value,
        ' so strRetError keeps its error text or stays empty. If a read fails after the handler
        ' set objValor, that value replaces the error text below.
        If objValor IsNot Nothing Then


            If lCampoCombinacion.Formato <> "" And objValor IsNot DBNull.Value Then

                If CStr(objValor) <> "" Then
                    ' CCC and IBAN are matched regardless of case and handled by their own
                    ' helpers. Any other Formato is used as a .NET format string.
                    Select Case lCampoCombinacion.Formato.ToUpper
                        Case "CCC"
                            objValor = FormateaCCC(CStr(objValor))
                        Case "IBAN"
                            objValor = FormateaIBAN(objValor)
                        Case Else

                            Try
                                ' Decimals are formatted through Double, so with "0.00" the value
                                ' 3.456 gives "3.46", using the current culture's decimal
                                ' separator.
                                If TypeOf (objValor) Is Decimal Then
                                    Dim ValorDoubleCampoSecuencia As Double
                                    ValorDoubleCampoSecuencia = Double.Parse(CStr(objValor))
                                    objValor = ValorDoubleCampoSecuencia.ToString(lCampoCombinacion.Formato)
                                ElseIf TypeOf (objValor) Is DateTime Then
                                    Dim ValorDateCampoSecuencia As DateTime
                                    ValorDateCampoSecuencia = DateTime.Parse(CStr(objValor))
                                    objValor = ValorDateCampoSecuencia.ToString(lCampoCombinacion.Formato)
                                Else
                                    If TypeOf objValor Is IFormattable Then
                                        objValor = DirectCast(objValor, IFormattable).ToString(lCampoCombinacion.Formato, Nothing)
                                    Else
                                        objValor = CStr(objValor)
                                    End If
                                End If
                            Catch ex As Exception
                                ' If the value rejects the format, its plain text is used instead
                                ' of an error.
                                objValor = CStr(objValor)
                            End Try

                    End Select

                End If


            End If

            strRetError = objValor & ""

        End If

        ' Whitespace-only values count as blank. For example, field NOMBRE with
        ' CamposCombinacionEnBlanco False yields "«NOMBRE»".
        If LTrim(strRetError) = "" Then

            If Me.Documentos.Item(Me.IdDocumento).CamposCombinacionEnBlanco = True Then
                strRetError = ""
            Else
                strRetError = Me.formateaCampoVacio(Campo)
            End If

        End If


        ' Errors are recognised only by this marker, so a data value that contains "(ERR:" is
        ' logged as well.
        If strRetError.Contains("(ERR:") Then
            Me.Documentos.Item(Me.IdDocumento).Errores.Add(strRetError)
        End If


        ' Escaping follows the first document's TipoDocumento, not the one at IdDocumento. Only a
        ' Formato of exactly "CODIGO_FUENTE" (case-sensitive here) skips escaping. Otherwise "a<b"
        ' becomes "a&lt;b".
        If (Me.Documentos.Item(0).TipoDocumento = LTDocCombinacion.enumTiposDocumento.OpenXML Or Me.Documentos.Item(0).TipoDocumento = LTDocCombinacion.enumTiposDocumento.HTML) And lCampoCombinacion.Formato <> "CODIGO_FUENTE" Then
            Return Security.SecurityElement.Escape(strRetError)
        Else

            Return strRetError

        End If


    End Function

    ''' <summary>
    ''' Wraps the name in « » and adds only the marks it lacks. "NOMBRE" and "«NOMBRE" both give
    ''' "«NOMBRE»", and an empty name gives "«»".
    ''' </summary>
    Private Function formateaCampoVacio(ByVal strNombreCampo As String) As String
        If Left(strNombreCampo, 1) <> "«" Then
            strNombreCampo = "«" & strNombreCampo
        End If
        If Right(strNombreCampo, 1) <> "»" Then
            strNombreCampo = strNombreCampo & "»"
        End If

        Return strNombreCampo
    End Function


    Enum EnumTipoServidor
        SQLServer = 0
        SQLInternet = 1
        Access = 2
    End Enum

    Private Enum EnumDireccionBusqueda
        Anterior
        Siguiente
    End Enum

    ''' <summary>
    ''' objValor and Cancelar are ByRef, so a handler can return a value and stop GetValorCampo from
    ''' reading the row.
    ''' </summary>
    Public Delegate Sub onGetValueCampoEventHandler(ByVal pLTCampo As LTCampoCombinacion, ByVal pDataRow As DataRow, ByRef objValor As Object, ByRef Cancelar As Boolean)

    ''' <summary>
    ''' The parameterless constructors below take their message from the LTGeneralMensajes
    ''' resources, except the one in ExcepcionErrorCombinaCampo, which uses the base default. Each
    ''' SerializationInfo constructor supports deserialization.
    ''' </summary>
    Public Class ExcepcionRegistroNoEncontrado
        Inherits Exception
        Public Sub New()
            MyBase.New(My.Resources.LTGeneralMensajes.resLTCombinacion_RegistroNoEncontrado)
        End Sub
        Public Sub New(ByVal Mensaje As String)
            MyBase.New(Mensaje)
        End Sub
        Public Sub New(ByVal Mensaje As String, ByVal inner As Exception)
            MyBase.New(Mensaje, inner)
        End Sub

        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class


    Public Class ExcepcionFaltaTipoServidor
        Inherits Exception
        Public Sub New()
            MyBase.New(My.Resources.LTGeneralMensajes.resLTCombinacion_ErrorMetodo)
        End Sub
        Public Sub New(ByVal Mensaje As String)
            MyBase.New(Mensaje)
        End Sub
        Public Sub New(ByVal Mensaje As String, ByVal inner As Exception)
            MyBase.New(Mensaje, inner)
        End Sub
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    Public Class ExcepcionFaltaConnectionString
        Inherits Exception
        Public Sub New()
            MyBase.New(My.Resources.LTGeneralMensajes.resLTCombinacion_ErrorConnectionString)
        End Sub
        Public Sub New(ByVal Mensaje As String)
            MyBase.New(Mensaje)
        End Sub
        Public Sub New(ByVal Mensaje As String, ByVal inner As Exception)
            MyBase.New(Mensaje, inner)
        End Sub
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    Public Class ExcepcionErrorCombinaCampo
        Inherits Exception
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal Mensaje As String)
            MyBase.New(Mensaje)
        End Sub
        Public Sub New(ByVal Mensaje As String, ByVal inner As Exception)
            MyBase.New(Mensaje, inner)
        End Sub
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class


    Private Enum ParteDocumento
        Header
        Documento
        Footer
    End Enum

    ''' <summary>
    ''' Begin and End handler signatures for a whole record given by its id, for an iterative field,
    ''' and for each DataRow of that field.
    ''' </summary>
    Public Delegate Sub onBeginCombinaFilaRegistroIterativoEventHandler(ByVal CampoIterativo As LTCampoCombinacion, ByVal oDrFilaIterativa As DataRow)
    Public Delegate Sub onBeginCombinaRegistroEventHandler(ByVal idRegistro As Long)
    Public Delegate Sub onBeginCombinaRegistroIterativoEventHandler(ByVal pLTCampoCombinacion As LTCampoCombinacion)
    Public Delegate Sub onEndCombinaFilaRegistroIterativoEventHandler(ByVal CampoIterativo As LTCampoCombinacion, ByVal oDrFilaIterativa As DataRow)
    Public Delegate Sub onEndCombinaRegistroEventHandler(ByVal idRegistro As Long)
    Public Delegate Sub onEndCombinaRegistroIterativoEventHandler(ByVal pLTCampoCombinacion As LTCampoCombinacion)



End Class
