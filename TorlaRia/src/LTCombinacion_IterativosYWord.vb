Partial Public Class LTCombinacion

    ''' <summary>
    ''' Expands the first block «Campo»…«/Campo» of strTexto once per row of oCampo.DTDatos, the
    ''' fields inside it read from that row. The opening marker always goes, even with no closing
    ''' marker or no rows, so the loop in Combina ends.
    ''' </summary>
    Private Sub CombinaBloqueIterativo(oCampo As LTCampoCombinacion, ByRef strTexto As String, idRegistro As Long, InicioCampo As String, FinCampo As String)
        Dim nInicio As Integer = strTexto.IndexOf(InicioCampo & oCampo.Campo, StringComparison.OrdinalIgnoreCase)
        Dim nFinApertura As Integer = strTexto.IndexOf(FinCampo, nInicio)
        Dim strCierre As String = InicioCampo & "/" & oCampo.Campo & FinCampo
        Dim nCierre As Integer = If(nFinApertura < 0, -1, strTexto.IndexOf(strCierre, nFinApertura, StringComparison.OrdinalIgnoreCase))
        If nCierre < 0 Then
            strTexto = strTexto.Remove(nInicio, If(nFinApertura < 0, InicioCampo.Length + oCampo.Campo.Length, nFinApertura + FinCampo.Length - nInicio))
            Exit Sub
        End If
        Dim strBloque As String = strTexto.Substring(nFinApertura + FinCampo.Length, nCierre - nFinApertura - FinCampo.Length)
        Dim sbResultado As New System.Text.StringBuilder

        RaiseEvent onBeginCombinaRegistroIterativo(oCampo)
        If oCampo.DTDatos IsNot Nothing Then
            For Each oDrFila As DataRow In oCampo.DTDatos.Rows
                RaiseEvent onBeginCombinaFilaRegistroIterativo(oCampo, oDrFila)
                Dim strFila As String = strBloque
                Dim j As Integer = 0
                Do
                    Dim i As Integer = strBloque.IndexOf(InicioCampo, j)
                    If i < 0 Then Exit Do
                    j = strBloque.IndexOf(FinCampo, i)
                    If j < 0 Then Exit Do
                    Dim cm As String = strBloque.Substring(i, j - i + FinCampo.Length)
                    Dim campo As String = cm.Substring(InicioCampo.Length, cm.Length - InicioCampo.Length - FinCampo.Length)
                    If campo.Contains("<") Then campo = campo.Substring(0, campo.IndexOf("<")) & campo.Substring(campo.LastIndexOf(">") + 1)
                    strFila = strFila.Replace(cm, GetValorCampo(campo, oDrFila))
                Loop
                sbResultado.Append(strFila)
                RaiseEvent onEndCombinaFilaRegistroIterativo(oCampo, oDrFila)
            Next
        End If
        RaiseEvent onEndCombinaRegistroIterativo(oCampo)

        strTexto = strTexto.Substring(0, nInicio) & sbResultado.ToString & strTexto.Substring(nCierre + strCierre.Length)
    End Sub

    ''' <summary>
    ''' Merges one row into a Word document through automation: every «Campo» of the field set is
    ''' replaced in the whole document with its value.
    ''' </summary>
    Private Function combinaDoc(oDoc As Object, idRegistro As Long) As Object
        For Each oCampo In CtosCamposCombinacion.DicCampos
            If oCampo.Value.TipoCampo = LTCampoCombinacion.enumTipoCampo.Normal Then
                Dim oFind As Object = oDoc.Content.Find
                oFind.ClearFormatting()
                oFind.Replacement.ClearFormatting()
                oFind.Execute(FindText:="«" & oCampo.Key & "»", MatchCase:=False, ReplaceWith:=GetValorCampo(oCampo.Key), Replace:=2)
            End If
        Next
        Return oDoc
    End Function
End Class
