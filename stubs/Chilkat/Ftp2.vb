' Stand-in for Chilkat's Ftp2: downloads over FtpWebRequest, with Chilkat's progress events.
Imports System.Net

Public Class FtpTreeEventArgs
    Inherits EventArgs
    Public Property Path As String = ""
End Class

Public Class PercentDoneEventArgs
    Inherits EventArgs
    Public Property PercentDone As Integer
    Public Property Abort As Boolean
End Class

Public Class DataRateEventArgs
    Inherits EventArgs
    Public Property ByteCount As Long
    Public Property BytesPerSec As Integer
End Class

Public Class Ftp2
    Implements IDisposable
    Public Property Hostname As String = ""
    Public Property Port As Integer = 21
    Public Property Username As String = ""
    Public Property Password As String = ""
    Public Property Passive As Boolean = True
    Public Property EnableEvents As Boolean
    Public Property AutoXcrc As Boolean
    Public Property ConnectTimeout As Integer = 30
    Public Property ReadTimeout As Integer = 60
    Public Property IdleTimeoutMs As Integer
    Public Property HeartbeatMs As Integer
    Public Property RestartNext As Boolean
    Public Property ConnectFailReason As Integer
    Public Property LastErrorXml As String = ""
    Public Property SessionLog As String = ""
    Public Event OnBeginDownloadFile(sender As Object, args As FtpTreeEventArgs)
    Public Event OnEndDownloadFile(sender As Object, args As FtpTreeEventArgs)
    Public Event OnPercentDone(sender As Object, args As PercentDoneEventArgs)
    Public Event OnDownloadRate(sender As Object, args As DataRateEventArgs)
    Private connected As Boolean

    Public Function UnlockComponent(code As String) As Boolean
        If Not [Global].UnlockedByTest Then LastErrorXml = "<error>not unlocked</error>"
        Return [Global].UnlockedByTest
    End Function

    Private Function Req(path As String, method As String) As FtpWebRequest
        Dim r = CType(WebRequest.Create("ftp://" & Hostname & ":" & Port & "/" & path.TrimStart("/"c)), FtpWebRequest)
        r.Method = method
        r.Credentials = New NetworkCredential(Username, Password)
        r.UsePassive = Passive
        r.UseBinary = True
        r.KeepAlive = False
        r.Timeout = ConnectTimeout * 1000
        r.ReadWriteTimeout = ReadTimeout * 1000
        Return r
    End Function

    Private Function Fail(ex As Exception) As Boolean
        LastErrorXml = "<error>" & System.Security.SecurityElement.Escape(ex.Message) & "</error>"
        Return False
    End Function

    ''' <summary>Logs in (asks for the working directory) to check host and credentials.</summary>
    Public Function Connect() As Boolean
        Try
            Using r = Req("", WebRequestMethods.Ftp.PrintWorkingDirectory).GetResponse()
            End Using
            connected = True
            ConnectFailReason = 0
            Return True
        Catch ex As Exception
            ConnectFailReason = 1
            Return Fail(ex)
        End Try
    End Function

    Public Function GetFile(remotePath As String, localPath As String) As Boolean
        If Not connected Then Return Fail(New InvalidOperationException("Not connected"))
        Dim args As New FtpTreeEventArgs With {.Path = remotePath}
        Try
            Dim size As Long = -1
            Try
                Using r = Req(remotePath, WebRequestMethods.Ftp.GetFileSize).GetResponse()
                    size = r.ContentLength
                End Using
            Catch
            End Try
            If EnableEvents Then RaiseEvent OnBeginDownloadFile(Me, args)
            Dim sw = Diagnostics.Stopwatch.StartNew()
            Using r = Req(remotePath, WebRequestMethods.Ftp.DownloadFile).GetResponse(), s = r.GetResponseStream(), f = IO.File.Create(localPath)
                Dim buf(65535) As Byte, total As Long = 0, n As Integer
                Do
                    n = s.Read(buf, 0, buf.Length)
                    If n <= 0 Then Exit Do
                    f.Write(buf, 0, n)
                    total += n
                    If EnableEvents Then
                        Dim p As New PercentDoneEventArgs With {.PercentDone = If(size > 0, CInt(total * 100 \ size), 0)}
                        RaiseEvent OnPercentDone(Me, p)
                        RaiseEvent OnDownloadRate(Me, New DataRateEventArgs With {.ByteCount = total, .BytesPerSec = CInt(total / Math.Max(0.001, sw.Elapsed.TotalSeconds))})
                        If p.Abort Then Return Fail(New OperationCanceledException("Aborted by application"))
                    End If
                Loop
            End Using
            If EnableEvents Then RaiseEvent OnEndDownloadFile(Me, args)
            Return True
        Catch ex As Exception
            Return Fail(ex)
        End Try
    End Function

    Public Function Disconnect() As Boolean
        connected = False
        Return True
    End Function
    Public Sub Dispose() Implements IDisposable.Dispose
        connected = False
    End Sub
End Class
