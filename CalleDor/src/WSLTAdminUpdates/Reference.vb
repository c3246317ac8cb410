' Declares the WCF service contract for update checks and the product enum both operations take.
' ComprobarUpdate and GetHashVersion receive the same pair, an UpdateseProductos value and a
' version string, and differ in returning a String array versus a single String.
Namespace WSLTAdminUpdates
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="WSLTAdminUpdates.IUpdates")>  _
    Public Interface IUpdates
        
        ''' <summary>
        ''' The blocking call returns String(); the Async variant wraps the same array in Task(Of
        ''' String()) and shares the Action, so both send the same message.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IUpdates/ComprobarUpdate", ReplyAction:="http://tempuri.org/IUpdates/ComprobarUpdateResponse")>  _
        Function ComprobarUpdate(ByVal eProducto As CalleDor.WSLTAdminUpdates.UpdateseProductos, ByVal cVersion As String) As String()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IUpdates/ComprobarUpdate", ReplyAction:="http://tempuri.org/IUpdates/ComprobarUpdateResponse")>  _
        Function ComprobarUpdateAsync(ByVal eProducto As CalleDor.WSLTAdminUpdates.UpdateseProductos, ByVal cVersion As String) As System.Threading.Tasks.Task(Of String())
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IUpdates/GetHashVersion", ReplyAction:="http://tempuri.org/IUpdates/GetHashVersionResponse")>  _
        Function GetHashVersion(ByVal eProducto As CalleDor.WSLTAdminUpdates.UpdateseProductos, ByVal cVersion As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IUpdates/GetHashVersion", ReplyAction:="http://tempuri.org/IUpdates/GetHashVersionResponse")>  _
        Function GetHashVersionAsync(ByVal eProducto As CalleDor.WSLTAdminUpdates.UpdateseProductos, ByVal cVersion As String) As System.Threading.Tasks.Task(Of String)
    End Interface
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Updates.eProductos", [Namespace]:="http://schemas.datacontract.org/2004/07/")>  _
    Public Enum UpdateseProductos
        
        ''' <summary>
        ''' Values start at 1, so the default 0 of an unassigned UpdateseProductos has no
        ''' EnumMember, and the data contract serializer throws when asked to write such a value.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        SOLROLIA = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        SYSATRO_STANDARD = 2
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        SYSATRO_ADVANCED_ACCESS = 3
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        SYSATRO_ADVANCED_SQL = 4
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        SYSATRO_PROFESIONAL_ACCESS = 5
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        SYSATRO_PROFESIONAL_SQL = 6
        
        ''' <summary>
        ''' LTBACKUP_X86 and LTBACKUP_X64 are separate members, so each architecture is its own
        ''' value, sent by name.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        LTBACKUP_X86 = 7
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        LTBACKUP_X64 = 8
    End Enum
End Namespace
