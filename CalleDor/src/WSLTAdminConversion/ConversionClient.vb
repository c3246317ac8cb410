' Calls the IConversion web service through a WCF channel, with blocking and Task-returning forms
' of each operation. ConverterToPDF_A sends a whole file as one Base64 string. BeginUploadFile
' returns a String, and UploadChunk, GetStatus and EndUploadFile each take a fileHandle String.
' The proxy keeps nothing between calls, so the caller must hold that handle and pass it to every
' later call.
Namespace WSLTAdminConversion
    <System.Diagnostics.DebuggerStepThrough(), _
     System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0")> _
    Public Class ConversionClient
        Inherits System.ServiceModel.ClientBase(Of IConversion)
        Implements IConversion

        ''' <summary>
        ''' Constructor overloads work as in the other proxies: configuration, a named endpoint, an
        ''' overriding address, or a binding and address built in code.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' The whole file travels in one message. Base64 grows data by a third, so a 3 MB file
        ''' becomes a string of about 4 MB, and the binding's message size limits must allow that.
        ''' </summary>
        Public Function ConverterToPDF_A(ByVal cBase64String As String) As String Implements IConversion.ConverterToPDF_A
            Return MyBase.Channel.ConverterToPDF_A(cBase64String)
        End Function

        Public Function ConverterToPDF_AAsync(ByVal cBase64String As String) As System.Threading.Tasks.Task(Of String) Implements IConversion.ConverterToPDF_AAsync
            Return MyBase.Channel.ConverterToPDF_AAsync(cBase64String)
        End Function

        Public Function BeginUploadFile() As String Implements IConversion.BeginUploadFile
            Return MyBase.Channel.BeginUploadFile()
        End Function

        Public Function BeginUploadFileAsync() As System.Threading.Tasks.Task(Of String) Implements IConversion.BeginUploadFileAsync
            Return MyBase.Channel.BeginUploadFileAsync()
        End Function

        ''' <summary>
        ''' startAt is passed through unchecked. The proxy does not verify that chunks follow each
        ''' other without gaps or overlaps.
        ''' </summary>
        Public Sub UploadChunk(ByVal fileHandle As String, ByVal data() As Byte, ByVal startAt As Long) Implements IConversion.UploadChunk
            MyBase.Channel.UploadChunk(fileHandle, data, startAt)
        End Sub

        ''' <summary>
        ''' Returns a plain Task with no result, so awaiting it is the only way to see a failure.
        ''' </summary>
        Public Function UploadChunkAsync(ByVal fileHandle As String, ByVal data() As Byte, ByVal startAt As Long) As System.Threading.Tasks.Task Implements IConversion.UploadChunkAsync
            Return MyBase.Channel.UploadChunkAsync(fileHandle, data, startAt)
        End Function

        ''' <summary>
        ''' Returns the service's Long for this handle without interpreting it.
        ''' </summary>
        Public Function GetStatus(ByVal fileHandle As String) As Long Implements IConversion.GetStatus
            Return MyBase.Channel.GetStatus(fileHandle)
        End Function

        Public Function GetStatusAsync(ByVal fileHandle As String) As System.Threading.Tasks.Task(Of Long) Implements IConversion.GetStatusAsync
            Return MyBase.Channel.GetStatusAsync(fileHandle)
        End Function

        ''' <summary>
        ''' quitUpload is forwarded as given, and the returned String comes from the service.
        ''' </summary>
        Public Function EndUploadFile(ByVal fileHandle As String, ByVal quitUpload As Boolean) As String Implements IConversion.EndUploadFile
            Return MyBase.Channel.EndUploadFile(fileHandle, quitUpload)
        End Function

        Public Function EndUploadFileAsync(ByVal fileHandle As String, ByVal quitUpload As Boolean) As System.Threading.Tasks.Task(Of String) Implements IConversion.EndUploadFileAsync
            Return MyBase.Channel.EndUploadFileAsync(fileHandle, quitUpload)
        End Function

        ''' <summary>
        ''' Takes a file name rather than an upload handle, and returns the service's Boolean
        ''' result.
        ''' </summary>
        Public Function DeleteFile(ByVal cFichero As String) As Boolean Implements IConversion.DeleteFile
            Return MyBase.Channel.DeleteFile(cFichero)
        End Function

        Public Function DeleteFileAsync(ByVal cFichero As String) As System.Threading.Tasks.Task(Of Boolean) Implements IConversion.DeleteFileAsync
            Return MyBase.Channel.DeleteFileAsync(cFichero)
        End Function
    End Class

End Namespace
