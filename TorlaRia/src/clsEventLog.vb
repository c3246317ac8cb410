''' <summary>
''' Writes entries to the Windows event log, under a source and a log that are both named after the
''' running assembly. Each shared method builds its own EventLog object, registers the source if it
''' does not exist yet, writes one entry, and then closes and disposes the object, so nothing is
''' kept between calls.
''' </summary>
Public Class clsEventLog

    ''' <summary>
    ''' Escribe nuevo registro en el Events
    ''' </summary>
    Public Shared Sub WriteLog(ByVal p_strMensaje As String, ByVal p_EventLogType As System.Diagnostics.EventLogEntryType)

        Dim EventLog As EventLog
        EventLog = New System.Diagnostics.EventLog(My.Application.Info.AssemblyName)
        EventLog.Source = My.Application.Info.AssemblyName

        ' Creating a source that already exists throws, so the check lets repeated calls run.
        If Not System.Diagnostics.EventLog.SourceExists(My.Application.Info.AssemblyName) Then
            System.Diagnostics.EventLog.CreateEventSource(My.Application.Info.AssemblyName, My.Application.Info.AssemblyName)
        End If

        EventLog.BeginInit()
        ' The Finally still closes and disposes the log when WriteEntry throws.
        Try
            EventLog.WriteEntry(p_strMensaje, p_EventLogType)
            EventLog.EndInit()
        Finally
            EventLog.Close()
            EventLog.Dispose()
        End Try

    End Sub

    Public Shared Sub WriteErrorLog(ByVal p_Exception As Exception, Optional ByVal p_EventLogType As System.Diagnostics.EventLogEntryType = EventLogEntryType.Error)

        Dim EventLog As EventLog
        EventLog = New System.Diagnostics.EventLog(My.Application.Info.AssemblyName)
        EventLog.Source = My.Application.Info.AssemblyName

        If Not System.Diagnostics.EventLog.SourceExists(My.Application.Info.AssemblyName) Then
            System.Diagnostics.EventLog.CreateEventSource(My.Application.Info.AssemblyName, My.Application.Info.AssemblyName)
        End If

        EventLog.BeginInit()
        ' The message and stack trace are separated by a blank line. StackTrace is Nothing for an
        ' exception that was never thrown, and & joins it as empty text.
        EventLog.WriteEntry(p_Exception.Message & vbCrLf & vbCrLf & p_Exception.StackTrace, p_EventLogType)
        EventLog.EndInit()
        EventLog.Close()
        EventLog.Dispose()

    End Sub

End Class
