' Declares an enum the data contract serializer exchanges as
' FrmGestionaDoc.enumTipoVentanaFicheros, its namespace joined from two string pieces; Minutas is
' 0, so it is the default value.
Namespace wcfSysaTroAdv
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="FrmGestionaDoc.enumTipoVentanaFicheros", [Namespace]:="http://schemas.datacontract.or"& _ 
        "g/2004/07/SvrDlgSysatroAdv")>  _
    Public Enum FrmGestionaDocenumTipoVentanaFicheros
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Minutas = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Membretes = 1
    End Enum
End Namespace
