' Wraps backup and restore work on a SQL Server instance reached through OLE DB, using the
' connection string given to the constructor. The three Backup_ functions each open a fresh
' connection, run the stored procedure of the same name and hand back its scalar result. Restaurar
' and RestaurarArea first check the instance's database list and then either create the target or
' stop unless forcing is requested. Next they read the target's physical file paths with
' sp_helpfile and restore the backup file over those paths. The two Devuelve functions read
' logical file names the same way but turn any failure into a fixed default, and names or text
' spliced into SQL pass through SqlIdent or SqlTexto.
Imports System.Data.OleDb
Public Class clsBackup

    ''' <summary>
    ''' Every method opens and closes its own connection from this string, so no connection is held
    ''' between calls.
    ''' </summary>
    Private mConnectionString As String
    Private Const NOMBRESERVIDORNEGOCIOS As String = "torlaRia"

    Public Sub New(ByVal ConnectionString As String)
        Me.mConnectionString = ConnectionString
    End Sub

    ''' <summary>
    ''' Brackets an identifier and doubles each closing bracket inside it, e.g. Area]1 becomes
    ''' [Area]]1], so CREATE DATABASE, USE and RESTORE read the whole name as one identifier.
    ''' </summary>
    Private Shared Function SqlIdent(ByVal nombre As String) As String
        Return "[" & Replace(nombre, "]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Doubles single quotes for use inside a quoted SQL literal, e.g. D:\b'k.bak becomes
    ''' D:\b''k.bak; the caller writes the surrounding quotes.
    ''' </summary>
    Private Shared Function SqlTexto(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' Runs the stored procedure Backup_DB and returns the first column of its first row,
    ''' implicitly converted to a byte array.
    ''' </summary>
    Function Backup_DB() As Byte()
        Dim spName As String = NOMBRESERVIDORNEGOCIOS & " - " & TypeName(Me) & " - " & "Backup_DB"

        Dim blId As Byte()

        Dim cnRA As New OleDb.OleDbConnection(mConnectionString)


        Try
            cnRA.Open()

            Dim cmdRA As New OleDb.OleDbCommand

            cmdRA.Connection = cnRA
            cmdRA.CommandType = CommandType.StoredProcedure
            cmdRA.CommandText = "Backup_DB"
            ' ExecuteScalar yields Nothing when the procedure returns no rows, and that is passed
            ' back as is; a value that is not binary fails the conversion with an exception, and
            ' the Finally still closes the connection.
            blId = cmdRA.ExecuteScalar
            cmdRA.Dispose()

        Finally
            cnRA.Close()
        End Try
        cnRA = Nothing


        Backup_DB = blId
    End Function

    ''' <summary>
    ''' Same pattern as Backup_DB, calling the Backup_Folder procedure instead.
    ''' </summary>
    Function Backup_Folder() As Byte()
        Dim spName As String = NOMBRESERVIDORNEGOCIOS & " - " & TypeName(Me) & " - " & "Backup_Folder"

        Dim blId As Byte()

        Dim cnRA As New OleDb.OleDbConnection(mConnectionString)


        Try
            cnRA.Open()

            Dim cmdRA As New OleDb.OleDbCommand

            cmdRA.Connection = cnRA
            cmdRA.CommandType = CommandType.StoredProcedure
            cmdRA.CommandText = "Backup_Folder"
            blId = cmdRA.ExecuteScalar
            cmdRA.Dispose()

        Finally
            cnRA.Close()
        End Try
        cnRA = Nothing


        Backup_Folder = blId
    End Function


    ''' <summary>
    ''' With no declared return type it returns Object: whatever scalar the Backup_Clean procedure
    ''' yields, unconverted, or Nothing when it yields no rows.
    ''' </summary>
    Function Backup_Clean()
        Dim spName As String = NOMBRESERVIDORNEGOCIOS & " - " & TypeName(Me) & " - " & "Backup_Clean"

        Dim blId

        Dim cnRA As New OleDb.OleDbConnection(mConnectionString)


        Try
            cnRA.Open()

            Dim cmdRA As New OleDb.OleDbCommand

            cmdRA.Connection = cnRA
            cmdRA.CommandType = CommandType.StoredProcedure
            cmdRA.CommandText = "Backup_Clean"
            blId = cmdRA.ExecuteScalar
            cmdRA.Dispose()

        Finally
            cnRA.Close()
        End Try
        cnRA = Nothing


        Backup_Clean = blId
    End Function

    ''' <summary>
    ''' Raised by both restore methods when the target database already exists and overwriting was
    ''' not requested; the parameterless constructor takes its message from the resources.
    ''' </summary>
    Public Class ExcepcionBDExiste
        Inherits System.Exception

        Public Sub New()
            MyBase.New(My.Resources.LTGeneralMensajes.resClsBackup_ExisteBD)
        End Sub
        Public Sub New(ByVal mensaje As String)
            MyBase.New(mensaje)
        End Sub
        Public Sub New(ByVal mensaje As String, ByVal inner As System.Exception)
            MyBase.New(mensaje, inner)
        End Sub
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    ''' <summary>
    ''' Restores the backup at rutaBackup into BaseDatos, keeping the physical file paths the
    ''' database already has or was just given by CREATE DATABASE. With blnForzar False, an existing
    ''' database stops the call with ExcepcionBDExiste before anything is changed; with True the
    ''' existing database is overwritten. All commands share one connection, disposed in Finally
    ''' even when a step throws.
    ''' </summary>
    Public Sub Restaurar(ByVal BaseDatos As String, ByVal rutaBackup As String, Optional ByVal blnForzar As Boolean = False)
        Dim cnRA As New OleDb.OleDbConnection(mConnectionString)
        Try
            cnRA.Open()

            Dim BDExiste As Boolean


            If True Then
                Using cmdRA As New OleDb.OleDbCommand
                    cmdRA.Connection = cnRA
                    cmdRA.CommandType = CommandType.StoredProcedure
                    cmdRA.CommandText = "sp_databases"
                    Dim das As New OleDbDataAdapter(cmdRA)
                    Using dsdb As New DataSet
                        das.Fill(dsdb, "BASESDATOS")
                        For Each dr As DataRow In dsdb.Tables(0).Rows
                            ' The comparison is case-insensitive through UCase, so MiBase matches
                            ' an existing MIBASE.
                            If UCase(dr("DATABASE_NAME")) = UCase(BaseDatos) Then
                                BDExiste = True
                                Exit For
                            End If
                        Next
                    End Using
                End Using
            End If

            If True Then
                Using cx As New OleDb.OleDbCommand
                    ' A missing database is created first so that sp_helpfile below has files to
                    ' report and the restore has target paths to move onto.
                    If Not BDExiste Then
                        'Crear DBASE
                        cx.Connection = cnRA
                        cx.CommandType = CommandType.Text
                        cx.CommandText = "CREATE DATABASE " & SqlIdent(BaseDatos)
                        cx.ExecuteNonQuery()
                    Else
                        'La base de datos ya está creada
                        If blnForzar = False Then
                            Throw New ExcepcionBDExiste
                        Else
                            'Machacar IMPORTANTE
                        End If
                    End If
                End Using
            End If
            'Obtener nombres ficheros originales
            Dim initialNameData As String
            Dim nameDataFile As String
            Dim initialNameLog As String
            Dim nameLogFile As String
            If True Then
                'Obtener nombres fichero
                Using cmdN As New OleDb.OleDbCommand
                    cmdN.Connection = cnRA
                    cmdN.CommandType = CommandType.Text
                    ' USE switches this connection's database context to the target, because
                    ' sp_helpfile lists the files of the current database.
                    cmdN.CommandText = "USE " & SqlIdent(BaseDatos) & " EXEC sp_helpfile"
                    Dim das As New OleDbDataAdapter(cmdN)
                    Using dsF As New DataSet
                        das.Fill(dsF, "FICHEROS")
                        ' Row 0 is taken as the data file and row 1 as the log, by position only;
                        ' a database with fewer than two files raises an index error here, which
                        ' propagates to the caller.
                        initialNameData = Trim(dsF.Tables(0).Rows(0)("FILENAME"))
                        nameDataFile = Trim(dsF.Tables(0).Rows(0)("NAME"))
                        initialNameLog = Trim(dsF.Tables(0).Rows(1)("FILENAME"))
                        nameLogFile = Trim(dsF.Tables(0).Rows(1)("NAME"))
                    End Using
                End Using
            End If

            If True Then
                'Restaurar base de datos
                Using cxR As New OleDb.OleDbCommand
                    cxR.Connection = cnRA
                    cxR.CommandType = CommandType.Text
                    Dim timeout As Long = cxR.CommandTimeout
                    ' The timeout is in seconds, so the restore may run for 300 seconds before the
                    ' command fails.
                    cxR.CommandTimeout = 300 '5 minutos a lo mejor no basta
                    ' USE MASTER moves the connection off the target database, which the
                    ' sp_helpfile step made current and which would otherwise block the restore.
                    ' WITH REPLACE lets the backup overwrite the existing database, and each MOVE
                    ' maps a logical file name to the existing physical path, so the logical names
                    ' read from the current database must match those inside the backup.
                    cxR.CommandText = "USE MASTER  RESTORE DATABASE " & SqlIdent(BaseDatos) & " FROM DISK = '" & SqlTexto(rutaBackup) & "'  WITH REPLACE, " & _
                                    "     MOVE '" & SqlTexto(nameDataFile) & "' TO '" & SqlTexto(initialNameData) & "', " & _
                                    "     MOVE '" & SqlTexto(nameLogFile) & "' TO '" & SqlTexto(initialNameLog) & "'"
                    ' ExecuteScalar only runs the batch here; its result is discarded.
                    cxR.ExecuteScalar()
                End Using

            End If

        Finally
            'Cerrar la conexion
            If Not cnRA Is Nothing Then
                ' Dispose also closes the connection, releasing it both on success and after any
                ' exception thrown above.
                cnRA.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps as Restaurar, except that the logical names in the MOVE clauses come
    ''' from nombreBd and nombreLogBD rather than from the existing database, so they must be the
    ''' names stored in the backup; the physical paths are still read from BaseDatos.
    ''' </summary>
    Public Sub RestaurarArea(ByVal BaseDatos As String, ByVal rutaBackup As String, ByVal nombreBd As String, ByVal nombreLogBD As String, Optional ByVal blnForzar As Boolean = False)
        Dim cnRA As New OleDb.OleDbConnection(mConnectionString)
        Try
            cnRA.Open()

            Dim BDExiste As Boolean


            If True Then
                Using cmdRA As New OleDb.OleDbCommand
                    cmdRA.Connection = cnRA
                    cmdRA.CommandType = CommandType.StoredProcedure
                    cmdRA.CommandText = "sp_databases"
                    Dim das As New OleDbDataAdapter(cmdRA)
                    Using dsdb As New DataSet
                        das.Fill(dsdb, "BASESDATOS")
                        For Each dr As DataRow In dsdb.Tables(0).Rows
                            If UCase(dr("DATABASE_NAME")) = UCase(BaseDatos) Then
                                BDExiste = True
                                Exit For
                            End If
                        Next
                    End Using
                End Using
            End If

            If True Then
                Using cx As New OleDb.OleDbCommand
                    If Not BDExiste Then
                        'Crear DBASE
                        cx.Connection = cnRA
                        cx.CommandType = CommandType.Text
                        cx.CommandText = "CREATE DATABASE " & SqlIdent(BaseDatos)
                        cx.ExecuteNonQuery()
                    Else
                        'La base de datos ya está creada
                        If blnForzar = False Then
                            Throw New ExcepcionBDExiste
                        Else
                            'Machacar IMPORTANTE
                        End If
                    End If
                End Using
            End If
            'Obtener nombres ficheros originales
            Dim initialNameData As String
            Dim nameDataFile As String
            Dim initialNameLog As String
            Dim nameLogFile As String
            If True Then
                'Obtener nombres fichero
                Using cmdN As New OleDb.OleDbCommand
                    cmdN.Connection = cnRA
                    cmdN.CommandType = CommandType.Text
                    cmdN.CommandText = "USE " & SqlIdent(BaseDatos) & " EXEC sp_helpfile"
                    Dim das As New OleDbDataAdapter(cmdN)
                    Using dsF As New DataSet
                        das.Fill(dsF, "FICHEROS")
                        initialNameData = Trim(dsF.Tables(0).Rows(0)("FILENAME"))
                        nameDataFile = Trim(dsF.Tables(0).Rows(0)("NAME"))
                        initialNameLog = Trim(dsF.Tables(0).Rows(1)("FILENAME"))
                        nameLogFile = Trim(dsF.Tables(0).Rows(1)("NAME"))
                    End Using
                End Using
            End If

            If True Then
                'Restaurar base de datos
                Using cxR As New OleDb.OleDbCommand
                    cxR.Connection = cnRA
                    cxR.CommandType = CommandType.Text
                    Dim timeout As Long = cxR.CommandTimeout
                    cxR.CommandTimeout = 300 '5 minutos a lo mejor no basta
                    ' Only the MOVE sources differ from Restaurar: caller-supplied logical names
                    ' paired with the physical paths found by sp_helpfile.
                    cxR.CommandText = "USE MASTER  RESTORE DATABASE " & SqlIdent(BaseDatos) & " FROM DISK = '" & SqlTexto(rutaBackup) & "'  WITH REPLACE, " & _
                                    "     MOVE '" & SqlTexto(nombreBd) & "' TO '" & SqlTexto(initialNameData) & "', " & _
                                    "     MOVE '" & SqlTexto(nombreLogBD) & "' TO '" & SqlTexto(initialNameLog) & "'"
                    cxR.ExecuteScalar()
                End Using

            End If

        Finally
            'Cerrar la conexion
            If Not cnRA Is Nothing Then
                cnRA.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns the logical name of the database's first file. Any failure, including a missing
    ''' database or a failed connection, yields SYSATRO_DATA instead of an error.
    ''' </summary>
    Public Function DevuelveNombreFicheroBD(ByVal BaseDatos As String)
        Try
            Dim nombre As String = ""
            Using cnRA As New OleDb.OleDbConnection(mConnectionString)
                cnRA.Open()
                Using cmdN As New OleDb.OleDbCommand
                    cmdN.Connection = cnRA
                    cmdN.CommandType = CommandType.Text
                    ' The database context changes only on this connection, which the Using
                    ' disposes after this single read.
                    cmdN.CommandText = "USE " & SqlIdent(BaseDatos) & " EXEC sp_helpfile"
                    Dim das As New OleDbDataAdapter(cmdN)
                    Using dsF As New DataSet
                        das.Fill(dsF, "FICHEROS")
                        nombre = Trim(dsF.Tables(0).Rows(0)("NAME"))
                    End Using
                End Using
            End Using
            Return nombre
        Catch ex As Exception
            Return "SYSATRO_DATA"
        End Try
    End Function

    ''' <summary>
    ''' Returns the logical name of the second file, taken as the log. Any failure, including a
    ''' database with a single file, yields SYSATRO_LOG.
    ''' </summary>
    Public Function DevuelveNombreFicheroLog(ByVal BaseDatos As String)
        Try
            Dim nombre As String = ""
            Using cnRA As New OleDb.OleDbConnection(mConnectionString)
                cnRA.Open()
                Using cmdN As New OleDb.OleDbCommand
                    cmdN.Connection = cnRA
                    cmdN.CommandType = CommandType.Text
                    cmdN.CommandText = "USE " & SqlIdent(BaseDatos) & " EXEC sp_helpfile"
                    Dim das As New OleDbDataAdapter(cmdN)
                    Using dsF As New DataSet
                        das.Fill(dsF, "FICHEROS")
                        ' The name is chosen by position alone, so whatever file sp_helpfile lists
                        ' second is returned, whether or not it is a log.
                        nombre = Trim(dsF.Tables(0).Rows(1)("NAME"))
                    End Using
                End Using
            End Using
            Return nombre
        Catch ex As Exception
            Return "SYSATRO_LOG"
        End Try
    End Function


End Class
