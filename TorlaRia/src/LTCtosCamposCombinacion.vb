''' <summary>
''' The merge fields of a template, keyed by the name written in it (case-insensitive).
''' </summary>
Public Class LTCtosCamposCombinacion
    Public DicCampos As New Dictionary(Of String, LTCampoCombinacion)(StringComparer.OrdinalIgnoreCase)

    Public Sub Add(p_Campo As LTCampoCombinacion)
        DicCampos.Add(p_Campo.Campo, p_Campo)
    End Sub
End Class
