' Stand-ins for Chilkat's small helper classes: StringBuilder, BinData, Stream, Url, CkDateTime, FileAccess, Task, AuthAws.
Imports System.Text

Public Class StringBuilder
    Private ReadOnly sb As New System.Text.StringBuilder
    Public Function Append(s As String) As Boolean
        sb.Append(s)
        Return True
    End Function
    Public Function AppendInt64(n As Long) As Boolean
        sb.Append(n)
        Return True
    End Function
    Public Sub Clear()
        sb.Clear()
    End Sub
    Public Function GetAsString() As String
        Return sb.ToString()
    End Function
    Public Sub SetString(s As String)
        sb.Clear().Append(s)
    End Sub
    Public Function Replace(find As String, repl As String) As Integer
        Dim s = sb.ToString()
        If find = "" Then Return 0
        Dim n = (s.Length - s.Replace(find, "").Length) \ find.Length
        SetString(s.Replace(find, repl))
        Return n
    End Function
    Public Function StartsWith(s As String, caseSensitive As Boolean) As Boolean
        Return sb.ToString().StartsWith(s, If(caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase))
    End Function
    Public Function WriteFile(path As String, charset As String, emitBom As Boolean) As Boolean
        Return FileAccess.WriteText(path, sb.ToString(), charset, emitBom)
    End Function
End Class

Public Class BinData
    Friend Data As Byte() = {}
    Public ReadOnly Property NumBytes As Integer
        Get
            Return Data.Length
        End Get
    End Property
    Public Function LoadFile(path As String) As Boolean
        Try
            Data = IO.File.ReadAllBytes(path)
            Return True
        Catch
            Return False
        End Try
    End Function
    Public Function LoadBinary(bytes As Byte()) As Boolean
        If bytes Is Nothing Then Return False
        Data = CType(bytes.Clone(), Byte())
        Return True
    End Function
    Public Function AppendBinary(bytes As Byte()) As Boolean
        If bytes Is Nothing Then Return False
        Data = Data.Concat(bytes).ToArray()
        Return True
    End Function
    Public Function GetBinary() As Byte()
        Return Data
    End Function
End Class

Public Class Stream
    Public Property SourceFile As String = ""
    Public Property SinkFile As String = ""
    Public Property SourceFilePart As Integer
    Public Property SourceFilePartSize As Integer
    Public Property NumSent As Long
    Public Property NumReceived As Long

    Friend Function ReadSource() As Byte()
        If SourceFilePartSize <= 0 Then Return IO.File.ReadAllBytes(SourceFile)
        Return ReadChunk(SourceFile, CLng(SourceFilePart) * SourceFilePartSize, SourceFilePartSize)
    End Function

    ''' <summary>Up to count bytes of the file from offset (fewer near its end, none past it).</summary>
    Friend Shared Function ReadChunk(path As String, offset As Long, count As Integer) As Byte()
        Using f = IO.File.OpenRead(path)
            f.Seek(offset, IO.SeekOrigin.Begin)
            Dim buf(count - 1) As Byte
            Dim n = 0
            While n < buf.Length
                Dim k = f.Read(buf, n, buf.Length - n)
                If k <= 0 Then Exit While
                n += k
            End While
            Array.Resize(buf, n)
            Return buf
        End Using
    End Function

    Friend Sub WriteSink(data As Byte())
        IO.File.WriteAllBytes(SinkFile, data)
        NumReceived = data.Length
    End Sub
End Class

Public Class Url
    Public Property Host As String = ""
    Public Property Port As Integer
    Public Property Ssl As Boolean
    Public Property PathWithQueryParams As String = ""
    Public Function ParseUrl(s As String) As Boolean
        Dim u As Uri = Nothing
        If Not Uri.TryCreate(s, UriKind.Absolute, u) Then Return False
        Host = u.Host
        Port = u.Port
        Ssl = u.Scheme = "https"
        PathWithQueryParams = u.PathAndQuery
        Return True
    End Function
End Class

Public Class CkDateTime
    Private t As DateTime = DateTime.UtcNow
    Public Function SetFromCurrentSystemTime() As Boolean
        t = DateTime.UtcNow
        Return True
    End Function
    Public Function AddSeconds(n As Integer) As Boolean
        t = t.AddSeconds(n)
        Return True
    End Function
    Public Function GetAsUnixTimeStr(bLocal As Boolean) As String
        Dim x = If(bLocal, t.ToLocalTime(), t)
        Return CLng((x - New DateTime(1970, 1, 1)).TotalSeconds).ToString()
    End Function
End Class

Public Class FileAccess
    Public Function WriteEntireTextFile(path As String, text As String, charset As String, includePreamble As Boolean) As Boolean
        Return WriteText(path, text, charset, includePreamble)
    End Function
    Friend Shared Function WriteText(path As String, text As String, charset As String, bom As Boolean) As Boolean
        Try
            Dim enc As Encoding = If(String.IsNullOrEmpty(charset) OrElse charset.ToLower.Replace("-", "") = "utf8", New UTF8Encoding(bom), Encoding.GetEncoding(charset))
            IO.File.WriteAllText(path, text, enc)
            Return True
        Catch
            Return False
        End Try
    End Function
End Class

Public Class AuthAws
    Public Property AccessKey As String = ""
    Public Property SecretKey As String = ""
    Public Property ServiceName As String = "s3"
    Public Property Region As String = "us-east-1"
    Public Sub Dispose()
    End Sub
End Class

''' <summary>A background job: Run starts it, Finished tells when it is done.</summary>
Public Class Task
    Private ReadOnly work As Func(Of Task, Object)
    Private result As Object
    Private th As Threading.Thread
    Friend Canceled As Boolean
    Public Property Finished As Boolean
    Public Property PercentDone As Integer
    Public Property ResultErrorText As String = ""

    Public Sub New()
    End Sub
    Friend Sub New(w As Func(Of Task, Object))
        work = w
    End Sub

    Public Function Run() As Boolean
        If work Is Nothing OrElse th IsNot Nothing Then Return False
        th = New Threading.Thread(Sub()
                                      Try
                                          result = work(Me)
                                      Catch ex As Exception
                                          ResultErrorText = ex.Message
                                      End Try
                                      PercentDone = 100
                                      Finished = True
                                  End Sub) With {.IsBackground = True}
        th.Start()
        Return True
    End Function
    Public Sub SleepMs(ms As Integer)
        Threading.Thread.Sleep(ms)
    End Sub
    Public Sub Cancel()
        Canceled = True
    End Sub
    Public Function GetResultBytes() As Byte()
        Return TryCast(result, Byte())
    End Function
    ''' <summary>Whether the task's method succeeded: a finished task with a result that is not False.</summary>
    Public ReadOnly Property TaskSuccess As Boolean
        Get
            Return Finished AndAlso result IsNot Nothing AndAlso Not False.Equals(result)
        End Get
    End Property
End Class
