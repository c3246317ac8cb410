''' <summary>
''' One merge field. An Iterativo field names a block «Campo»…«/Campo» that is repeated once per
''' row of DTDatos.
''' </summary>
Public Class LTCampoCombinacion
    Public Enum enumTipoCampo
        Normal = 0
        Iterativo = 1
    End Enum

    Public Campo As String = ""
    Public CampoOrigen As String = ""
    Public Formato As String = ""
    Public TipoCampo As enumTipoCampo = enumTipoCampo.Normal
    Public DRDatos As DataRow
    Public DTDatos As DataTable

    Public Sub New()
    End Sub
    Public Sub New(p_Campo As String, Optional p_CampoOrigen As String = "", Optional p_Formato As String = "", Optional p_TipoCampo As enumTipoCampo = enumTipoCampo.Normal)
        Campo = p_Campo
        CampoOrigen = p_CampoOrigen
        Formato = p_Formato
        TipoCampo = p_TipoCampo
    End Sub
End Class
