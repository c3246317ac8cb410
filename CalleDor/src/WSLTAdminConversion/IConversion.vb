' Declares the WCF service contract for a conversion and file-transfer service. Besides the
' single-call ConverterToPDF_A, which takes and returns strings, it exposes a set of file calls:
' BeginUploadFile takes nothing and returns a String, and UploadChunk, GetStatus and EndUploadFile
' each take a String fileHandle. Each operation has a blocking and a Task-returning variant with
' the same Action, which WCF maps to one operation.
Namespace WSLTAdminConversion
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="WSLTAdminConversion.IConversion")>  _
    Public Interface IConversion
        
        ''' <summary>
        ''' The whole payload goes in one request as a single string, so its size is capped by the
        ''' binding's message size limits, unlike UploadChunk, which sends data across several
        ''' calls.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IConversion/ConverterToPDF_A", ReplyAction:="http://tempuri.org/IConversion/ConverterToPDF_AResponse")>  _
        Function ConverterToPDF_A(ByVal cBase64String As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IConversion/ConverterToPDF_A", ReplyAction:="http://tempuri.org/IConversion/ConverterToPDF_AResponse")>  _
        Function ConverterToPDF_AAsync(ByVal cBase64String As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IConversion/BeginUploadFile", ReplyAction:="http://tempuri.org/IConversion/BeginUploadFileResponse")>  _
        Function BeginUploadFile() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IConversion/BeginUploadFile", ReplyAction:="http://tempuri.org/IConversion/BeginUploadFileResponse")>  _
        Function BeginUploadFileAsync() As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Declared as a Sub, yet it has a ReplyAction and is not one-way, so the caller still
        ''' waits for the reply and service faults reach it; data is a byte array, which the data
        ''' contract serializer writes as base64, and startAt is a Long, so values above
        ''' Integer.MaxValue can be passed.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IConversion/UploadChunk", ReplyAction:="http://tempuri.org/IConversion/UploadChunkResponse")>  _
        Sub UploadChunk(ByVal fileHandle As String, ByVal data() As Byte, ByVal startAt As Long)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IConversion/UploadChunk", ReplyAction:="http://tempuri.org/IConversion/UploadChunkResponse")>  _
        Function UploadChunkAsync(ByVal fileHandle As String, ByVal data() As Byte, ByVal startAt As Long) As System.Threading.Tasks.Task
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IConversion/GetStatus", ReplyAction:="http://tempuri.org/IConversion/GetStatusResponse")>  _
        Function GetStatus(ByVal fileHandle As String) As Long
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IConversion/GetStatus", ReplyAction:="http://tempuri.org/IConversion/GetStatusResponse")>  _
        Function GetStatusAsync(ByVal fileHandle As String) As System.Threading.Tasks.Task(Of Long)
        
        ''' <summary>
        ''' fileHandle here, as in UploadChunk and GetStatus, is a plain String, so nothing in the
        ''' contract checks that it came from BeginUploadFile; quitUpload is the only Boolean the
        ''' file calls take.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IConversion/EndUploadFile", ReplyAction:="http://tempuri.org/IConversion/EndUploadFileResponse")>  _
        Function EndUploadFile(ByVal fileHandle As String, ByVal quitUpload As Boolean) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IConversion/EndUploadFile", ReplyAction:="http://tempuri.org/IConversion/EndUploadFileResponse")>  _
        Function EndUploadFileAsync(ByVal fileHandle As String, ByVal quitUpload As Boolean) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IConversion/DeleteFile", ReplyAction:="http://tempuri.org/IConversion/DeleteFileResponse")>  _
        Function DeleteFile(ByVal cFichero As String) As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IConversion/DeleteFile", ReplyAction:="http://tempuri.org/IConversion/DeleteFileResponse")>  _
        Function DeleteFileAsync(ByVal cFichero As String) As System.Threading.Tasks.Task(Of Boolean)
    End Interface
End Namespace
