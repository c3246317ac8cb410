' Appends tab-separated entries to a per-application log file under the application's
' Data\Logs\<year> folder. The one-argument constructor only prepares the file, after which
' InsertaLog can be called any number of times. The six-argument constructor drops Debug entries
' when debugging is off, prefixes the file name of Debug entries with DEBUG_, prepares the file
' and writes one entry. Preparation swallows every error, and if no log path was set, InsertaLog's
' write fails silently as well.
Imports System.IO

Public Class clsLTLog
    Private mRutaBaseData As String
    Private mRutaBaseLog As String
    Private mFicheroTrabajo As String
    Public ReadOnly Property FicheroTrabajo
        Get
            Return mFicheroTrabajo
        End Get
    End Property

    ''' <summary>
    ''' Esta funcion obtiene la ruta donde se almacenarán los ficheros de LOG.
    ''' </summary>
    Private Sub GetAppDataPath()
        mRutaBaseData = System.AppDomain.CurrentDomain.BaseDirectory + "Data"

        ' The Logs folder is created only when Data already exists; Data itself is never created,
        ' which leaves mRutaBaseLog as Nothing.
        If IO.Directory.Exists(mRutaBaseData) Then
            mRutaBaseLog = mRutaBaseData & "\Logs"
            If Not IO.Directory.Exists(mRutaBaseLog) Then
                IO.Directory.CreateDirectory(mRutaBaseLog)
            End If
        End If
    End Sub
    Private Sub Inicializa(nAplicacion As String)
        Try
            GetAppDataPath()
            If String.IsNullOrEmpty(mRutaBaseLog) Then
                Return
            End If
            ' For application App this gives <base>Data\Logs\<current year>\App.log, so each year
            ' gets its own folder and file.
            mFicheroTrabajo = mRutaBaseLog & "\" & Now.Year & "\" & nAplicacion & ".log"
            If Not Directory.Exists(mRutaBaseLog & "\" & Now.Year) Then
                Directory.CreateDirectory(mRutaBaseLog & "\" & Now.Year)
            End If
            If Not File.Exists(mFicheroTrabajo) Then
                File.Create(mFicheroTrabajo).Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub New(nAplicacion As String)
        Inicializa(nAplicacion)
    End Sub

    Public Sub New(enumTipo As enumTipoLog, blnActivadoDebug As Boolean, nAplicacion As String, strFuncion As String, strCodigoError As String, strDescripcion As String)

        ' A Debug entry with debugging off returns before any file work is done, so no folder or
        ' file is created. Incidencia entries are always written.
        If enumTipo = enumTipoLog.Debug And Not blnActivadoDebug Then
            Return
        End If

        If enumTipo = enumTipoLog.Debug And blnActivadoDebug Then
            nAplicacion = "DEBUG_" & nAplicacion
        End If

        Inicializa(nAplicacion)

        InsertaLog(strFuncion, strCodigoError, strDescripcion)

        Finalize()

    End Sub

    Public Enum enumTipoLog
        Incidencia = 1
        Debug = 2
    End Enum
    Public Sub InsertaLog(strFuncion As String, strCodigoError As String, strDescripcion As String)

        Try
            ' The timestamp is eight date digits, a space, then six time digits in 24-hour form.
            Dim strFechaAhora As String = Now.ToString("yyyyMMdd HHmmss")
            Dim S As String = ""


            ' Each entry ends with two CRLFs, so entries in the file are separated by a blank
            ' line.
            S = strFechaAhora & vbTab & strFuncion & vbTab & strCodigoError & vbTab & strDescripcion & vbCrLf & vbCrLf
            File.AppendAllText(mFicheroTrabajo, S)
        Catch ex As Exception
            'no se hace nada ante un error de logerror.
        End Try
    End Sub

End Class
