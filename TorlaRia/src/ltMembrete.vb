''' <summary>
''' A letterhead template as listed by LTCombinacion.GetMembretes.
''' </summary>
Public Class ltMembrete
    Public Nombre As String = ""
    Public Fichero As String = ""
    Public Extension As String = ""
    Public FechaCreacion As Date
    Public FechaModificacion As Date
End Class
