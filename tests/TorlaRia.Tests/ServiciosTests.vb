Imports System.Data.OleDb
Imports TorlaRia

' Library jobs that need a Windows host or SQL Server: what each does under Mono.
Public Class ServiciosTests

    ' Mono 6.8 has no OleDb (every OleDb constructor throws NotImplementedException, and the
    ' finalizer of a half-built OleDb object ends the process), so only the checks that run
    ' before LTDataSet builds its command can be tested here.
    <Fact>
    Public Sub LTDataSetRechazaLoQueNoPuedePaginar()
        Assert.Throws(Of LTDataSet.ExcepcionConexionNothing)(Function() New LTDataSet(CType(Nothing, OleDbConnection), "select a from t order by a"))
        Dim ex = Assert.Throws(Of Exception)(Function() New LTDataSet("Provider=SQLOLEDB", "select a from t").SelectPagina(1, 10))
        Assert.Equal("Es necesario especificar una clausula ORDER BY", ex.Message)
        ex = Assert.Throws(Of Exception)(Function() New LTDataSet("Provider=SQLOLEDB", "select a from t union select b from u order by 1").SelectPaginaIndexCero(0, 10))
        Assert.StartsWith("En una consulta tipo 'UNION'", ex.Message)
    End Sub

    <Fact>
    Public Sub clsEventLogEscribeEnElRegistroLocalDeMono()
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & Path.Combine(Path.GetTempPath(), "eventlog_" & Guid.NewGuid.ToString("N")))
        Try
            clsEventLog.WriteLog("aviso de prueba", EventLogEntryType.Warning)
            clsEventLog.WriteErrorLog(New InvalidOperationException("fallo de prueba"))
            Dim entradas = EventLog.GetEventLogs().SelectMany(Function(l) l.Entries.Cast(Of EventLogEntry)).ToList()
            Assert.Contains(entradas, Function(e) e.EntryType = EventLogEntryType.Warning AndAlso e.Message.StartsWith("aviso de prueba"))
            Assert.Contains(entradas, Function(e) e.EntryType = EventLogEntryType.Error AndAlso e.Message.StartsWith("fallo de prueba"))
        Finally
            Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub clsLTLogEscribeEnDataLogs()
        ' The same folder the log builds (the test host's base folder has no trailing separator).
        Dim data As String = AppDomain.CurrentDomain.BaseDirectory & "Data"
        Directory.CreateDirectory(data)
        Try
            Dim log As New clsLTLog("Prueba")
            log.InsertaLog("Funcion", "E01", "descripción")
            Dim nuevo As New clsLTLog(clsLTLog.enumTipoLog.Debug, False, "Prueba", "Otra", "E02", "no se escribe")
            nuevo = New clsLTLog(clsLTLog.enumTipoLog.Debug, True, "Prueba", "Depura", "D01", "traza")
            Dim carpeta As String = Path.Combine(data, "Logs", Now.Year.ToString())
            Dim lineas = File.ReadAllText(Path.Combine(carpeta, "Prueba.log"))
            Assert.Matches("^\d{8} \d{6}\tFuncion\tE01\tdescripción\r\n\r\n$", lineas)
            Assert.EndsWith(vbTab & "Depura" & vbTab & "D01" & vbTab & "traza" & vbCrLf & vbCrLf, File.ReadAllText(Path.Combine(carpeta, "DEBUG_Prueba.log")))
        Finally
            Directory.Delete(data, True)
        End Try
    End Sub

    ' advapi32 exists only on Windows: Mono cannot load it, so the logon never runs.
    <Fact>
    Public Sub clsImpersonateNecesitaWindows()
        Dim imp As New clsImpersonate()
        Assert.Throws(Of DllNotFoundException)(Function() imp.impersonateValidUser("usuario", "clave"))
        Assert.Throws(Of NullReferenceException)(Sub() imp.undoImpersonation())
    End Sub
End Class
