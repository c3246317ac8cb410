Imports System.Runtime.Serialization

''' <summary>
''' List item that the business service returns for the merge field sets (wcfSysaTroAdv
''' clsCombinacion_CargarCtosCampos); no caller reads a member of it.
''' </summary>
<DataContract>
Public Class LTListItem
End Class
