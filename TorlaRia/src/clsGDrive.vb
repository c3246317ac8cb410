' Wraps Google Drive v3 calls on one shared Chilkat Rest connection, and addresses files and
' folders by backslash paths that GetIdFolder_Path and GetIdFile_Path turn into Drive ids. Most
' Drive methods first resolve ids and call ClearRest. They then add the shared-drive parameters
' when _IdUnidadDrive is not "root", send one request, and pass failures to ExcepcionGenerica,
' which always throws. When _CacheActivo is set, folder ids are kept in a PathCache table in the
' same database as the stored tokens, the one named by _ConnectionString. Document records and the
' LastPageChange value use the database of pConnectionStringBackup, which must be set first.
' Request state lives in rest, so one instance handles one request at a time.
Imports System.Data.OleDb
Imports Chilkat

Public Class clsGDrive

#Region "Constructores Destructores"
    Public Sub New(pConnectionString As String, Tabla As String, CtaGoogle As String, Token As String, CacheActivo As Boolean, Optional UnidadDrive As String = "root")

        Dim glob As New Chilkat.Global

        ' A failed unlock stops construction with ExcepcionSinConexion carrying Chilkat's error
        ' text, before any field is set.
        If Not glob.UnlockBundle("CHILKAT_UNLOCK_CODE") Then Throw New ExcepcionSinConexion(glob.LastErrorText)

        _ConnectionString = pConnectionString
        _Tabla = Tabla
        _CtaGoogle = CtaGoogle
        _Token = Token
        _CacheActivo = CacheActivo

        ' The two True arguments turn on TLS and automatic reconnection, so later requests can go
        ' on using this one connection after the server closes it.
        If Not rest.Connect("www.googleapis.com", 443, True, True) Then Throw New ExcepcionSinConexion(rest.LastErrorText)
        ' The oauth2 field is typed Object, so these members are bound late; its AccessToken is
        ' what SetAuthOAuth2 attaches to every later rest request.
        oauth2.AccessToken = _Token
        rest.SetAuthOAuth2(oauth2)

        Try
            ' For the default "root" the field keeps its initial value, and the request methods
            ' then leave out the shared-drive query parameters.
            If UnidadDrive <> "root" Then
                _IdUnidadDrive = getDrive_id(UnidadDrive)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub
#End Region

#Region "Propiedades"
    ''' <summary>
    ''' Database holding the token table named by _Tabla and the PathCache table used by the
    ''' path-to-id cache.
    ''' </summary>
    Private _ConnectionString As String = ""
    ''' <summary>
    ''' Empty until pConnectionStringBackup is set; GetDataset, GuardarRegistros, EjecutarEscalar,
    ''' BorrarRegistro, EjecutarSinRegistros and GetLTDataSet open their connections with it.
    ''' </summary>
    Private _ConnectionStringBackup As String = ""
    ''' <summary>
    ''' Selects the token table layout: SetToken and GetToken build SQL only for "Google_AuthToken"
    ''' and "AuthToken", and for any other value the command is left without text.
    ''' </summary>
    Private _Tabla As String = ""
    ''' <summary>
    ''' Account key written with each token row and used as the lookup key in GetToken.
    ''' </summary>
    Private _CtaGoogle As String = ""
    ''' <summary>
    ''' Access token given to the constructor; also used as the bearer token of the separate Http
    ''' object in GuardarFicheroStream and as the requestId in CrearUnidadCompartida.
    ''' </summary>
    Private _Token As String = ""
    ''' <summary>
    ''' When False, PathCache is neither read nor written: GetPath_Id goes straight to Drive,
    ''' SetId_Path and DeleteId_Path return at once, and GetIdFolder_Path queries every path
    ''' segment.
    ''' </summary>
    Private _CacheActivo As Boolean = True
    ''' <summary>
    ''' Either "root" or a shared drive id. The check &lt;&gt; "" And &lt;&gt; "root", repeated
    ''' across the request methods, decides whether corpora, driveId and the team-drive flags are
    ''' added.
    ''' </summary>
    Private _IdUnidadDrive As String = "root"
    ''' <summary>
    ''' Set through Cancelar and read only between chunks of GuardarFicheroStream. Nothing in the
    ''' class sets it back to False, so once True, later stream uploads open their session and then
    ''' return "" before sending any chunk.
    ''' </summary>
    Private m_bCancel As Boolean = False

    Public WriteOnly Property Cancelar
        Set(value)
            m_bCancel = value
        End Set
    End Property


    ''' <summary>
    ''' Connection string of the database with the Documentos and Propiedades tables; the backing
    ''' field starts empty, so it must be set before any record helper runs.
    ''' </summary>
    Public Property pConnectionStringBackup() As String
        Get
            Return _ConnectionStringBackup
        End Get
        Set(ByVal cConnectionStringBackup As String)
            _ConnectionStringBackup = cConnectionStringBackup
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Shared by all Drive calls. Each call clears and refills its parts, headers and query
    ''' parameters, so the state of one request would leak into an overlapping one.
    ''' </summary>
    Private rest As New Chilkat.Rest
    ''' <summary>
    ''' Holds the access token for rest; it is a different object from the local OAuth2 created in
    ''' SolicitarToken.
    ''' </summary>
    Private oauth2 As Object = New Chilkat.OAuth2

    ''' <summary>
    ''' Runs the interactive OAuth2 authorization-code flow with PKCE (S256). Chilkat listens on
    ''' local port 55568 for the browser redirect and asks for the drive scope. On success the
    ''' method writes the raw token response JSON to a relative file, inserts the access token
    ''' through SetToken and returns it. Any failure, including no answer within the wait, returns
    ''' "".
    ''' </summary>
    Public Function SolicitarToken() As String

        Dim url As String ' The Authorization Request URL.  Launch a browser with this URL.

        ' This local shadows the oauth2 field: the token obtained here is stored and returned, but
        ' rest keeps authenticating with the token given to the constructor.
        Dim oauth2 As New Chilkat.OAuth2
        oauth2.ListenPort = 55568
        oauth2.AuthorizationEndpoint = "https://accounts.google.com/o/oauth2/v2/auth"
        oauth2.TokenEndpoint = "https://www.googleapis.com/oauth2/v4/token"
        oauth2.ClientId = "YOUR_CLIENT_ID.apps.googleusercontent.com"
        oauth2.ClientSecret = "YOUR_CLIENT_SECRET"
        oauth2.CodeChallenge = True
        oauth2.CodeChallengeMethod = "S256"
        oauth2.Scope = "https://www.googleapis.com/auth/drive"

        ' StartAuth starts Chilkat's background listener and returns the URL the user must open;
        ' if it fails, nothing is listening and the method gives up.
        url = oauth2.StartAuth
        If (oauth2.LastMethodSuccess <> True) Then
            Return ""
        End If

        ' Launch a browser with the Authorization URL.
        ' The URL can just be pasted into the browser, or this comment
        ' can be replaced with one line of code that will automatically launch
        ' the default web browser:
        Process.Start(url)

        ' Wait for the access token before proceeding..
        Dim numMsWaited As Integer = 0
        ' Polls every 100 ms for up to 30000 ms, at most 300 polls. A state below 3 means the flow
        ' is still running, so the loop ends early on success and on failure alike.
        While (numMsWaited < 30000) And (oauth2.AuthFlowState < 3)
            oauth2.SleepMs(100)
            numMsWaited = numMsWaited + 100
        End While

        ' Still running after the wait: Cancel stops the background listener before the method
        ' returns empty.
        If (oauth2.AuthFlowState < 3) Then
            oauth2.Cancel()
            Return ""
        End If

        If (oauth2.AuthFlowState = 5) Then
            ' The OAuth2 background thread has failed..
            ' called the .LastErrorText, .LastErrorHtml, etc to get
            ' information about the failure that occurred.
            Return ""
        End If

        If (oauth2.AuthFlowState = 4) Then
            ' The OAuth2 flow has failed.  Check the error information:
            Return ""
        End If

        If (oauth2.AuthFlowState <> 3) Then
            ' If we get to this line, then an unexpected failure has occurred.
            Return ""
        End If

        ' Notes:
        ' This example does not have provisions for refreshing the access token
        ' after is has expired which happens automatically after 1 hour.
        ' To refresh the access token, simply set your RefreshToken property to the value
        ' in the AccessTokenResponse.refresh_token, and then call RefreshAccessToken.
        ' This will refresh the access token without requiring the end user to again
        ' approve your application.

        ' Save the response to this file:
        Dim responseJson As New Chilkat.StringBuilder
        responseJson.Append(oauth2.AccessTokenResponse)

        ' The path is relative to the process working directory; the token is stored and returned
        ' whether or not this write succeeded.
        Dim success As Boolean = responseJson.WriteFile("qa_data/tokens/googleDrive.json", "utf-8", False)
        ' Storing the token before returning it means a later GetToken for the same account finds
        ' it in the table instead of opening another browser flow.
        SetToken(oauth2.AccessToken)
        Return oauth2.AccessToken
    End Function

    ''' <summary>
    ''' Inserts one row pairing _CtaGoogle with the token into the table named by _Tabla, using the
    ''' column names of whichever known layout it is. The INSERT runs through the adapter's Fill and
    ''' the DataSet it fills is discarded. Nothing here looks for an existing row for the account,
    ''' so whether a second insert is accepted depends on the table's keys.
    ''' </summary>
    Public Sub SetToken(ByVal Token As String)
        Using connection As OleDbConnection = New OleDbConnection(_ConnectionString)
            connection.Open()

            Dim command As OleDbCommand = New OleDbCommand
            command.Connection = connection
            command.CommandType = CommandType.Text
            ' OleDb binds question marks by position and ignores parameter names, so the account
            ' must be added first and the token second for both layouts.
            If _Tabla = "Google_AuthToken" Then
                command.CommandText = "INSERT INTO " & _Tabla & " (UserKey,Token) VALUES(?,?)"
            ElseIf _Tabla = "AuthToken" Then
                command.CommandText = "INSERT INTO " & _Tabla & " (EmailAlmacenamiento,JSonAuth) VALUES(?,?)"
            End If
            command.Parameters.AddWithValue("CtaGoogle", _CtaGoogle)
            command.Parameters.AddWithValue("Token", Token)

            Dim dataAdapter As OleDbDataAdapter = New OleDbDataAdapter(command)
            Dim dataSet As DataSet = New DataSet()
            dataAdapter.Fill(dataSet, _Tabla)
        End Using
    End Sub

    ''' <summary>
    ''' Returns the first stored token for _CtaGoogle. When there is none it falls back to
    ''' SolicitarToken, which opens the browser flow and stores the result, so the next call for the
    ''' same account is answered from the table. The query has no ORDER BY, so with several rows for
    ''' the account the one returned depends on the database's row order. The return type is Object:
    ''' a stored value comes back as read, while the fallback returns a string that is "" when the
    ''' flow fails.
    ''' </summary>
    Public Function GetToken()
        Using connection As OleDbConnection = New OleDbConnection(_ConnectionString)
            connection.Open()

            Dim command As OleDbCommand = New OleDbCommand
            command.Connection = connection
            command.CommandType = CommandType.Text
            If _Tabla = "Google_AuthToken" Then
                command.CommandText = "SELECT Token FROM " & _Tabla & " WHERE UserKey=?"
            ElseIf _Tabla = "AuthToken" Then
                command.CommandText = "SELECT JSonAuth FROM " & _Tabla & " WHERE EmailAlmacenamiento=?"
            End If
            command.Parameters.AddWithValue("CtaGoogle", _CtaGoogle)


            Dim dataAdapter As OleDbDataAdapter = New OleDbDataAdapter(command)
            Dim dataSet As DataSet = New DataSet
            dataAdapter.Fill(dataSet, _Tabla)

            If dataSet.Tables(0).Rows.Count > 0 Then
                Return dataSet.Tables(0).Rows(0).Item(0)
            End If
            Return SolicitarToken()

        End Using

    End Function

    ''' <summary>
    ''' Same as GetIdFolder_Path, but any exception, including Drive errors raised through
    ''' ExcepcionGenerica, becomes "", so callers cannot tell a missing folder from a failed
    ''' request.
    ''' </summary>
    Public Function GetId_Path_(ByVal strRuta As String) As String
        Try
            Return GetIdFolder_Path(strRuta)
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Maps a Drive id back to a backslash path. With the cache on it first looks up PathCache by
    ''' id; otherwise, or on a miss, it climbs the parents in Drive through GetPathFolder_Id. A path
    ''' built by that climb is not written to PathCache. Any exception, from the database or from
    ''' Drive, yields "". Cached paths have no trailing backslash while the climb's result ends with
    ''' one, so the same folder can come back in two shapes.
    ''' </summary>
    Public Function GetPath_Id(ByVal id As String) As String
        Try
            ' With the cache off, every call climbs Drive's parent chain, one request per level.
            If Not _CacheActivo Then Return GetPathFolder_Id(id)
            Using connection As OleDbConnection = New OleDbConnection(_ConnectionString)
                connection.Open()

                Dim command As OleDbCommand = New OleDbCommand
                command.Connection = connection
                command.CommandType = CommandType.Text

                ' When the same id was cached under several paths, the first row returned wins.
                command.CommandText = "SELECT Path FROM PathCache WHERE id=?"
                command.Parameters.AddWithValue("id", id)
                Dim dataAdapter As OleDbDataAdapter = New OleDbDataAdapter(command)
                Dim dataSet As DataSet = New DataSet
                dataAdapter.Fill(dataSet, "PathCache")
                If dataSet.Tables(0).Rows.Count > 0 Then
                    Return dataSet.Tables(0).Rows(0).Item("Path")
                End If

                Return GetPathFolder_Id(id)

            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Records one path-to-id pair. GetIdFolder_Path calls it for each segment it resolves from
    ''' Drive, so resolving "A\B\C" from an empty cache inserts rows for "A", "A\B" and "A\B\C". No
    ''' existing row is looked up first, and an error from the insert, such as a key violation,
    ''' reaches the caller.
    ''' </summary>
    Public Sub SetId_Path(ByVal strRuta As String, ByVal id As String)
        If Not _CacheActivo Then Exit Sub

        Using connection As OleDbConnection = New OleDbConnection(_ConnectionString)
            connection.Open()

            Dim command As OleDbCommand = New OleDbCommand
            command.Connection = connection
            command.CommandType = CommandType.Text

            ' path and id are bound in this order to the two question marks.
            command.CommandText = "INSERT INTO PathCache (path,id) VALUES(?,?)"
            command.Parameters.AddWithValue("path", strRuta)
            command.Parameters.AddWithValue("id", id)

            Dim dataAdapter As OleDbDataAdapter = New OleDbDataAdapter(command)
            Dim dataSet As DataSet = New DataSet
            dataAdapter.Fill(dataSet, "PathCache")
        End Using
    End Sub
    ''' <summary>
    ''' Removes only the row whose path equals strRuta exactly; rows for deeper paths under it stay.
    ''' ExisteDirectorio and BorrarDirectorio call it so a folder gone from Drive is not served from
    ''' the cache again.
    ''' </summary>
    Public Sub DeleteId_Path(ByVal strRuta As String)
        If Not _CacheActivo Then Exit Sub
        Using connection As OleDbConnection = New OleDbConnection(_ConnectionString)
            connection.Open()

            Dim command As OleDbCommand = New OleDbCommand
            command.Connection = connection
            command.CommandType = CommandType.Text

            command.CommandText = "DELETE FROM PathCache WHERE path=?"
            command.Parameters.AddWithValue("path", strRuta)

            Dim dataAdapter As OleDbDataAdapter = New OleDbDataAdapter(command)
            Dim dataSet As DataSet = New DataSet
            dataAdapter.Fill(dataSet, "PathCache")
        End Using
    End Sub

    ''' <summary>
    ''' Loads every column of the Documentos row for one idDocumento from the backup database. An
    ''' unknown id gives a DataSet with an empty table, and any failure, including an unset backup
    ''' connection string, returns Nothing rather than throwing.
    ''' </summary>
    Public Function RegistroCompleto(ByVal id As String) As DataSet
        Try
            Dim strSql As String = "SELECT * FROM Documentos WHERE idDocumento=?"
            Dim cmSql As New OleDbCommand(strSql)
            cmSql.Parameters.AddWithValue("idDocumento", id.ToString)
            Return GetDataset("Documentos", cmSql)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Whole Documentos table from the backup database, or Nothing on any error.
    ''' </summary>
    Public Function GetDatasetBackup() As DataSet
        Try
            Dim strSql As String = "SELECT * FROM Documentos"
            Return GetDataset("Documentos", strSql)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Renames a path in Documentos with two saves. First the row whose Ruta equals the old path is
    ''' changed and saved; with no such row, Rows(0) throws before anything is written. Then every
    ''' row whose Ruta starts with the old path is loaded and rewritten. The first save has already
    ''' committed, so the renamed row no longer matches that second query. Example: old
    ''' "Obras\Viejo", new "Obras\Nuevo" turns "Obras\Viejo\Planos" into "Obras\Nuevo\Planos".
    ''' </summary>
    Public Sub ActualizaCambioNombreBBDD(ByVal strRutaAnt As String, ByVal strRutaNueva As String)
        Dim strSql As String
        Dim oDataSet As DataSet
        Dim cmSql As OleDbCommand

        Try
            strSql = "SELECT * FROM Documentos WHERE Ruta=?"
            cmSql = New OleDbCommand(strSql)
            cmSql.Parameters.AddWithValue("Ruta", strRutaAnt)
            oDataSet = GetDataset("Documentos", cmSql)
            oDataSet.Tables(0).Rows(0)("Ruta") = strRutaNueva

            GuardarRegistros("Documentos", oDataSet)

            strSql = "SELECT * FROM Documentos WHERE Ruta like ?"
            cmSql = New OleDbCommand(strSql)
            cmSql.Parameters.AddWithValue("Ruta", strRutaAnt & "%")
            oDataSet = GetDataset("Documentos", cmSql)

            For Each dr As DataRow In oDataSet.Tables(0).Rows
                ' String.Replace changes every occurrence of the old path in the value, not only
                ' the leading one.
                dr("Ruta") = dr("Ruta").ToString.Replace(strRutaAnt, strRutaNueva)
            Next

            GuardarRegistros("Documentos", oDataSet)

        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' True when at least one Documentos row has this exact Ruta; database errors are not caught
    ''' here and reach the caller.
    ''' </summary>
    Public Function ComprobarRutaEnBBDD(ByVal strRuta As String) As Boolean
        Dim strSql As String

        strSql = "SELECT * FROM Documentos WHERE Ruta=?"
        Dim cmSql As New OleDbCommand(strSql)
        cmSql.Parameters.AddWithValue("Ruta", strRuta.ToString)
        If GetDataset("Documentos", cmSql).Tables(0).Rows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns, as text, the idDocumento of the first Documentos row with this exact Ruta; with no
    ''' match, Rows(0) throws and the exception reaches the caller.
    ''' </summary>
    Public Function GetIdFolderBackup(ByVal strRuta) As String
        Dim strSql As String = "SELECT * FROM Documentos WHERE Ruta=?"
        Dim cmSql As New OleDbCommand(strSql)
        cmSql.Parameters.AddWithValue("Ruta", strRuta.ToString)
        Return GetDataset("Documentos", cmSql).Tables(0).Rows(0).Item("idDocumento").ToString
    End Function
    ''' <summary>
    ''' Saves rows in Documentos with "id" as the numbered field: rows whose id is null or at most 0
    ''' are numbered from MAX(id)+1 upward before the update. Returns the id of the table's first
    ''' row after saving, which is the new id when one row is passed.
    ''' </summary>
    Public Function InsertaRegistro(ByVal oDataSet As DataSet) As Long

        Return GuardarRegistros("Documentos", oDataSet, "id", False)
    End Function
    ''' <summary>
    ''' Deletes the Documentos row with this idDocumento; for the two error codes that
    ''' BorrarRegistro maps, the caller gets ExcepcionGenericaDrive with that method's fixed
    ''' message.
    ''' </summary>
    Public Sub Borrar(ByVal id As String)
        Try
            BorrarRegistro("Documentos", "idDocumento", id.ToString)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reads the value of the Propiedades row keyed LastPageChange as text; the row must exist, as
    ''' Rows(0) is read without a check. DataRow column lookup falls back to a case-insensitive
    ''' match, so "valor" here and "Valor" in SetLastPageChange reach the same column.
    ''' </summary>
    Public Function GetLastPageChange() As String
        Dim strSql As String = "SELECT * FROM Propiedades WHERE Propiedad ='LastPageChange'"
        Return GetDataset("Propiedades", strSql).Tables(0).Rows(0).Item("valor").ToString
    End Function
    ''' <summary>
    ''' Overwrites the value of the existing LastPageChange row and saves it through
    ''' GuardarRegistros without a numbered field; the row is not created when missing.
    ''' </summary>
    Public Function SetLastPageChange(ByVal cLastPageChange) As String
        Dim strSql As String = "SELECT * FROM Propiedades WHERE Propiedad='LastPageChange'"
        Dim oDataSet As DataSet
        oDataSet = GetDataset("Propiedades", strSql)
        oDataSet.Tables(0).Rows.Item(0).Item("Valor") = cLastPageChange
        GuardarRegistros("Propiedades", oDataSet)
    End Function

    ''' <summary>
    ''' Passes the backup connection string, the SQL and the table name straight to the LTDataSet
    ''' constructor.
    ''' </summary>
    Public Function GetLTDataSet(ByVal p_Tabla As String, ByVal p_SQL As String) As LTDataSet
        Return New LTDataSet(_ConnectionStringBackup, p_SQL, p_Tabla)
    End Function

    ''' <summary>
    ''' Wraps a SQL string in a command and hands it to the command overload, which opens and closes
    ''' the connection.
    ''' </summary>
    Public Function GetDataset(ByVal p_Tabla As String, ByVal p_SQL As String) As DataSet
        Try
            Dim cmLoad As OleDb.OleDbCommand
            Dim dsLoad As DataSet, daLoad As OleDb.OleDbDataAdapter
            cmLoad = New OleDb.OleDbCommand()
            cmLoad.CommandType = CommandType.Text
            cmLoad.CommandText = p_SQL
            daLoad = New OleDb.OleDbDataAdapter(cmLoad)
            dsLoad = New DataSet
            dsLoad = GetDataset(p_Tabla, cmLoad)
            cmLoad = Nothing
            Return dsLoad
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Opens a new connection to the backup database for each call, attaches it to the caller's
    ''' command, and fills a DataSet whose first table is named p_Tabla. The connection is closed
    ''' before returning, and also on the error path before the exception is rethrown.
    ''' </summary>
    Public Function GetDataset(ByVal p_Tabla As String, ByVal p_Command As OleDb.OleDbCommand) As DataSet
        Dim dsLoad As DataSet
        Dim cnLoad As OleDb.OleDbConnection = Nothing
        Dim daLoad As OleDb.OleDbDataAdapter

        Try
            'cnLoad regenera la conexion con la base de datos. 
            cnLoad = New OleDb.OleDbConnection(_ConnectionStringBackup)
            cnLoad.Open()
            p_Command.Connection = cnLoad
            daLoad = New OleDb.OleDbDataAdapter(p_Command)
            dsLoad = New DataSet
            daLoad.Fill(dsLoad, p_Tabla)
            GetDataset = dsLoad
            dsLoad = Nothing
            cnLoad.Close()
            cnLoad = Nothing
        Catch ex As Exception
            If Not cnLoad Is Nothing Then
                cnLoad.Close()
                cnLoad = Nothing
            End If
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Runs the command on a fresh backup connection and returns the first column of the first row,
    ''' as ExecuteScalar does; the Using block closes the connection after the value is taken.
    ''' </summary>
    Public Function EjecutarEscalar(ByVal p_Command As OleDb.OleDbCommand) As Object
        Try
            Using connection As OleDbConnection = New OleDbConnection(_ConnectionStringBackup)
                connection.Open()
                p_Command.Connection = connection

                Dim daLoad As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(p_Command)
                Return p_Command.ExecuteScalar
            End Using
        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Next value for a numeric key, computed as MAX(p_Campo)+1 over a separate connection. For an
    ''' empty table MAX gives NULL and the result is 1; with a highest id of 41 the result is 42.
    ''' Table and field names go into the SQL text unquoted, so they must be plain identifiers. The
    ''' value is read at one moment, and the retry loop in GuardarRegistros handles another writer
    ''' taking it first.
    ''' </summary>
    Public Function GetSiguienteId(ByVal p_Tabla As String, ByVal p_Campo As String) As Long
        Dim dsLoad As New DataSet
        dsLoad = GetDataset(p_Tabla, "SELECT MAX(" & p_Campo & ") + 1 FROM " & p_Tabla)
        If IsDBNull(dsLoad.Tables(0).Rows(0).Item(0)) Then
            GetSiguienteId = 1
        Else
            GetSiguienteId = dsLoad.Tables(0).Rows(0).Item(0)
        End If
    End Function
    ''' <summary>
    ''' Writes all pending changes of the first table of p_Registro to p_Tabla with an
    ''' OleDbCommandBuilder, then calls AcceptChanges. When p_CampoAuto is given, rows without a
    ''' positive value there are numbered from GetSiguienteId upward before the save. Returns the
    ''' p_CampoAuto value of the first row, or 0 when there is no numbered field.
    ''' </summary>
    Public Function GuardarRegistros(ByVal p_Tabla As String,
                                     ByVal p_Registro As DataSet,
                                     Optional ByVal p_CampoAuto As String = "",
                                     Optional ByVal b_OrigenDistintoDestino As Boolean = False) As Long

        Dim dRow As DataRow, blnErrorDeId As Boolean, intSigId As Integer, cnLoad As OleDb.OleDbConnection
        Dim daLoad As OleDb.OleDbDataAdapter
        Dim cbSave As OleDb.OleDbCommandBuilder, strSql As String, NumIntentos As Integer

        Try
            'cnLoad regenera la conexion con la base de datos. 
            cnLoad = New OleDb.OleDbConnection(_ConnectionStringBackup)
            cnLoad.Open()

            'Se prepara los comandos que va a ejecutar el adaptador de datos cuando se detecte
            'que hay que añadir un nuevo registro o actualizar uno existente 
            strSql = ""
            ' With b_OrigenDistintoDestino the builder sees every column of the table; otherwise
            ' only the DataSet's own columns take part in the generated commands.
            If b_OrigenDistintoDestino Then
                strSql = "SELECT * FROM " & p_Tabla
            Else
                Dim strCampos As String = ""
                For Each Columna As DataColumn In p_Registro.Tables(0).Columns
                    strCampos = strCampos & Columna.ColumnName & ","
                Next
                ' Drops the trailing comma: columns id and Ruta give "id,Ruta".
                strCampos = strCampos.Substring(0, strCampos.Length - 1)
                strSql = "SELECT " & strCampos & " FROM " & p_Tabla
            End If

            daLoad = New OleDb.OleDbDataAdapter(strSql, cnLoad)
            ' The builder derives INSERT, UPDATE and DELETE from the SELECT's key metadata, so
            ' p_Tabla needs a primary key for the update and delete commands to be built. The
            ' brackets let column names with spaces or reserved words through.
            cbSave = New OleDb.OleDbCommandBuilder(daLoad)
            cbSave.QuotePrefix = "["
            cbSave.QuoteSuffix = "]"
            daLoad.UpdateCommand = cbSave.GetUpdateCommand
            daLoad.InsertCommand = cbSave.GetInsertCommand
            daLoad.DeleteCommand = cbSave.GetDeleteCommand

            'Si la tabla va a tener un campo autoincremento, se comprueba si el
            'registro es nuevo o se trata de una modificación
            If p_CampoAuto <> "" Then
                'Se saca el siguiente número  
                intSigId = GetSiguienteId(p_Tabla, p_CampoAuto)
                ' Example: MAX(id)=41 gives intSigId 42, so two new rows with id 0 become 42 and
                ' 43, while a row already holding 17 is left for an update. blnErrorDeId records
                ' that at least one id was assigned here, which is the only case where a
                ' duplicate-key error is retried.
                For Each dRow In p_Registro.Tables(0).Rows
                    ' OrElse keeps the comparison from running on DBNull; a null or non-positive
                    ' value marks the row as one to number.
                    If IsDBNull(dRow.Item(p_CampoAuto)) OrElse dRow.Item(p_CampoAuto) <= 0 Then
                        'Al tener un id <=0, el adaptador intentará añadirlo, y ponemos el id 
                        'detectado + 1 (almacenado en intSigId=, para que no coincida con otros
                        'que pudiera haber ya guardados)
                        blnErrorDeId = True 'blnErrorDeId se pondrá a true si ocurre un error por
                        'coincidencia del id, es decir, en el caso de que más de un usuario esté
                        'agregando simultáneamente registros a la base de datos.
                        dRow.Item(p_CampoAuto) = intSigId
                        intSigId += 1
                    End If
                Next
            End If

            ' The adapter accepts each row it saves, so after a failed pass a retry sends only the
            ' rows still pending.
            NumIntentos = 0
            ' NumIntentos is incremented before each Update; for the retried error codes the loop
            ' allows four attempts, and the fourth failure is rethrown.
            Do
                Try
                    NumIntentos += 1
                    daLoad.Update(p_Registro, p_Tabla)
                    Exit Do
                Catch exSave As OleDb.OleDbException
                    'En caso de multiusuario, si no se ha podido guardar por error debido al autoincremento,
                    'hay tres reintentos, y si en el tercero se sigue sin poder agregar el registro, es que 
                    'la tabla está mal diseñada, o que concurrentemente se están borrando o grabando registros 
                    'a demasiada velocidad
                    Select Case exSave.ErrorCode
                        ' This code is retried as is, without renumbering, until the fourth
                        ' attempt fails.
                        Case -2147467259
                            If NumIntentos > 3 Then Throw
                        ' For these codes, rows the adapter marked with an error get a fresh id
                        ' before the next attempt, but only when ids were assigned by this call;
                        ' otherwise the error reaches the caller.
                        Case -2147217873, 3621
                            'Error de clave repetida
                            If blnErrorDeId And NumIntentos <= 3 Then 'Se reintena si el id estaba repetido
                                Dim drErrores() As DataRow
                                ' GetErrors returns the rows whose RowError the failed Update set;
                                ' each gets its own GetSiguienteId call against the current table
                                ' maximum.
                                drErrores = p_Registro.Tables(0).GetErrors()
                                Dim drError As DataRow
                                For Each drError In drErrores
                                    drError.Item(p_CampoAuto) = GetSiguienteId(p_Tabla, p_CampoAuto)
                                Next
                            Else
                                Throw
                            End If
                        ' Any other OleDb error code stops the save at once.
                        Case Else
                            Throw
                    End Select
                Catch dbex As DBConcurrencyException
                    'El registro ha sido modificado por otro usuario, y no se puede guardar 
                    Throw New ExcepcionGenericaDrive("Registro modificado")
                Catch ex As Exception
                    Throw
                End Try
            Loop
            ' Runs only after an Update completed; marking every row unchanged lets the DataSet be
            ' passed in again without resending the same changes.
            p_Registro.AcceptChanges()
            'Esta instrucción devuelve el valor actualizado del campo autonumérico
            If p_CampoAuto <> "" Then
                ' Only the first row is read, so with several new rows the caller gets the first
                ' one's id.
                Return p_Registro.Tables(0).Rows(0).Item(p_CampoAuto)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Deletes rows where p_CampoClave equals the given text, on a fresh backup connection. Table
    ''' and key names are concatenated into the SQL, and the value is bound as a positional
    ''' parameter. The two listed OleDb error codes become ExcepcionGenericaDrive with a fixed
    ''' message; any other error is rethrown unchanged.
    ''' </summary>
    Public Sub BorrarRegistro(ByVal p_Tabla As String, ByVal p_CampoClave As String, ByVal p_IDCampoClave As String)

        '  Se crea el objeto command que se va a utilizar para la conexión
        Try
            Dim cmSave As OleDb.OleDbCommand = New OleDb.OleDbCommand
            Using connection As OleDbConnection = New OleDbConnection(_ConnectionStringBackup)
                connection.Open()

                cmSave.Connection = connection
                cmSave.CommandType = CommandType.Text
                cmSave.CommandText = "DELETE FROM " & p_Tabla & " WHERE " & p_CampoClave & " = ?"
                cmSave.Parameters.AddWithValue(p_CampoClave, p_IDCampoClave)
                Try
                    cmSave.ExecuteNonQuery()
                Catch ex As OleDbException
                    Select Case ex.ErrorCode
                        Case -2147467259, -2147217873
                            'Si el borrado estuviera restringido, se puede mostrar el mensaje:
                            Throw New ExcepcionGenericaDrive("Registro relacionado con otra tabla")
                        Case Else
                            Throw
                    End Select
                Catch ex As Exception
                    Throw
                End Try
                cmSave.Dispose()
            End Using
        Catch ex As Exception
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Executes SQL text with no result set on a fresh backup connection; every error, OleDb or
    ''' not, is rethrown as is.
    ''' </summary>
    Public Sub EjecutarSinRegistros(ByVal p_SQL As String)
        '  Se crea el objeto command que se va a utilizar para la conexión
        Try
            Dim cmEjecutar As OleDb.OleDbCommand = New OleDb.OleDbCommand
            Using connection As OleDbConnection = New OleDbConnection(_ConnectionStringBackup)
                connection.Open()

                cmEjecutar.Connection = connection
                cmEjecutar.CommandType = CommandType.Text
                cmEjecutar.CommandText = p_SQL
                Try
                    cmEjecutar.ExecuteNonQuery()
                Catch ex As OleDbException
                    Select Case ex.ErrorCode
                        Case Else
                            Throw
                    End Select
                Catch ex As Exception
                    Throw
                End Try
                cmEjecutar.Dispose()
            End Using
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Finds a file's Drive id from a backslash path. The part before the last backslash is
    ''' resolved to a folder id with GetIdFolder_Path unless idFolderParent is given, and the part
    ''' after it is searched among that folder's non-trashed children. Only the first of up to 50
    ''' matches is returned, so with duplicate names the result follows Drive's ordering. No match
    ''' or a 404 gives ""; any other failure throws through ExcepcionGenerica. File ids are not
    ''' cached.
    ''' </summary>
    Public Function GetIdFile_Path(ByVal pathFichero As String, Optional ByVal idFolderParent As String = "") As String
        Try
            Dim strNombreFichero As String = ""
            Dim strRutaPadre As String = ""

            ' Example: "Obras\Planos\acta.pdf" gives parent "Obras\Planos" and name "acta.pdf".
            If pathFichero <> "" And pathFichero.Contains("\") Then
                strRutaPadre = pathFichero.Substring(0, pathFichero.LastIndexOf("\"))
                strNombreFichero = pathFichero.Substring(pathFichero.LastIndexOf("\") + 1)
            Else
                strRutaPadre = pathFichero
                strNombreFichero = pathFichero
            End If
            'obtenemos el Id de la ruta del fichero
            If idFolderParent = "" Then idFolderParent = GetIdFolder_Path(strRutaPadre)
            ClearRest()

            ' On a shared drive, a parent that could not be resolved falls back to the drive id,
            ' so the search runs in the drive's top level.
            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
                If idFolderParent = "" Then idFolderParent = _IdUnidadDrive
            End If

            rest.AddQueryParam("pageSize", "50")
            ' A name containing ".*" switches to a substring search: "informe.*" loses its
            ' trailing asterisks and becomes name contains 'informe.'.
            If strNombreFichero.Contains(".*") Then
                rest.AddQueryParam("q", "'" & idFolderParent & "' in parents and name contains '" & strNombreFichero.TrimEnd("*"c) & "' and trashed = false")
            Else
                rest.AddQueryParam("q", "'" & idFolderParent & "' in parents and name='" & strNombreFichero & "' and trashed = false")
            End If

            Dim versionJson As New Chilkat.JsonObject()
            versionJson.EmitCompact = False

            ' FullRequestNoBody returns the body as a string; transport success and the status
            ' code are checked separately below.
            Dim jsonResponse As String = rest.FullRequestNoBody("GET", "/drive/v3/files")

            If rest.LastMethodSuccess = True And rest.ResponseStatusCode = 200 Then
                versionJson.Load(jsonResponse)
                ' Drive returns matches in a files array, and an empty array means no such file in
                ' that folder.
                If versionJson.SizeOfArray("files") >= 1 Then
                    Return versionJson.StringOf("files[0].id")
                Else
                    Return ""
                End If
            Else
                If rest.ResponseStatusCode = "404" Then
                    Return ""
                Else
                    ' ExcepcionGenerica always throws, so the Return after it is not reached.
                    ExcepcionGenerica()
                    Return ""
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds a path by climbing parents from id, one GetIdParents request per level. The name of
    ''' each fetched item that is a folder and still has a parent is put in front, followed by a
    ''' backslash. Example: file F in folder B under folder A under the root gives "A\B\". F is
    ''' skipped as not a folder, B and A are prepended, and the climb ends at the root, which has no
    ''' parents value.
    ''' </summary>
    Private Function GetPathFolder_Id(ByVal id As String) As String
        Dim ResultGetIdParent As Dictionary(Of String, String)
        Dim strPath As String = ""
        ResultGetIdParent = GetIdParents(id)
        ' The drive's own id is answered from its name, or with "" when that name is "Drive".
        If id <> _IdUnidadDrive Then
            ' The parents member comes back as JSON array text, so stripping [" and "] turns
            ' ["abc"] into the bare id abc.
            Dim idParenstAux As String = ResultGetIdParent.Item("parents").Replace("[""", "").Replace("""]", "")
            While idParenstAux <> ""
                If ResultGetIdParent.Item("parents") IsNot Nothing Then
                    idParenstAux = ResultGetIdParent.Item("parents").Replace("[""", "").Replace("""]", "")
                    If ResultGetIdParent.Item("mimeType") = "application/vnd.google-apps.folder" Then
                        strPath = ResultGetIdParent.Item("name") & "\" & strPath
                    End If
                    ResultGetIdParent = GetIdParents(idParenstAux)
                Else
                    idParenstAux = ""
                End If
            End While
            Return strPath
        Else
            If ResultGetIdParent.Item("name") = "Drive" Then
                Return ""
            Else
                Return ResultGetIdParent.Item("name")
            End If
        End If
    End Function

    ''' <summary>
    ''' Fetches one item's metadata and returns five of its members, parents, id, name, kind and
    ''' mimeType, as strings; parents keeps its JSON array text. A transport failure throws with
    ''' Chilkat's error text, and a non-200 status throws through ExcepcionGenerica.
    ''' </summary>
    Private Function GetIdParents(ByVal id As String) As Dictionary(Of String, String)

        Try

            ClearRest()
            Dim strRuta As New Chilkat.StringBuilder
            strRuta.Append("/drive/v3/files/")
            strRuta.Append(id)

            Dim strProperties As String = "parents,id,name,kind,mimeType"

            ' fields=* asks for every member, so parents and mimeType are present whenever the
            ' item has them.
            rest.AddQueryParam("fields", "*")
            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If

            Dim versionJson As New Chilkat.JsonObject()
            versionJson.EmitCompact = False

            Dim jsonResponse As String = rest.FullRequestNoBody("GET", strRuta.GetAsString)
            versionJson.Load(jsonResponse)

            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If

            Dim ReturnValue As New Dictionary(Of String, String)

            Dim arProp = strProperties.Split(",")

            For Each prp As String In arProp
                ReturnValue.Add(prp, versionJson.StringOf(prp))
            Next

            Return ReturnValue

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Strips one trailing backslash, then asks GetIdFolder_Path. Without idFolderParent and with
    ''' the cache on, a path already in PathCache counts as existing without any request to Drive.
    ''' When nothing is found, the exact path is dropped from PathCache before returning False.
    ''' Drive errors propagate instead of giving False.
    ''' </summary>
    Public Function ExisteDirectorio(ByVal strRuta As String, Optional ByVal idFolderParent As String = "") As Boolean
        Try
            If strRuta.EndsWith("\") Then strRuta = strRuta.Substring(0, strRuta.Length - 1)
            If GetIdFolder_Path(strRuta, idFolderParent) = "" Then
                DeleteId_Path(strRuta)
                Return False
            End If
            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Creates folder nombreNuevaCarpeta under the folder resolved from strRutaPadre, or under
    ''' idFolderParent, and returns the new id from the response. When the parent cannot be
    ''' resolved, the folder goes to the top of the shared drive or of My Drive instead of failing.
    ''' The new folder is not added to PathCache; the next path lookup through it queries Drive and
    ''' caches it then. Drive allows duplicate names, so calling twice creates two folders.
    ''' </summary>
    Public Function CrearDirectorio(ByVal strRutaPadre As String,
                                    ByVal nombreNuevaCarpeta As String,
                                    Optional ByVal idFolderParent As String = "") As String
        Try
            If idFolderParent = "" Then idFolderParent = GetIdFolder_Path(strRutaPadre)
            If idFolderParent = "" Then
                If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                    idFolderParent = _IdUnidadDrive
                Else
                    idFolderParent = "root"
                End If
            End If
            ClearRest()
            rest.AddHeader("Content-Type", "multipart/related")
            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If
            ' PartSelector "1" sends the following header and body to the first MIME part, which
            ' carries the JSON metadata.
            rest.PartSelector = "1"
            rest.AddHeader("Content-Type", "application/json; charset=UTF-8")

            Dim json As New Chilkat.JsonObject()
            json.AppendString("name", nombreNuevaCarpeta)
            json.AppendString("description", "SysaTro Folder")
            json.AppendString("mimeType", "application/vnd.google-apps.folder")
            ' AddStringAt with index -1 appends, so parents becomes a one-element array holding
            ' the parent id.
            json.AppendArray("parents").AddStringAt(-1, idFolderParent)

            rest.SetMultipartBodyString(json.Emit())

            ' No content part is sent; the folder mimeType in the metadata is what makes Drive
            ' create a folder.
            Dim jsonResponse As String = rest.FullRequestMultipart("POST", "/upload/drive/v3/files?uploadType=multipart")

            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If
            json.Load(jsonResponse)
            Return json.StringOf("id")
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Deletes a folder by id, resolving the id from strRuta when none is passed. Afterwards only
    ''' the PathCache row for strRuta itself is removed, so cached rows for its subfolders remain.
    ''' </summary>
    Public Sub BorrarDirectorio(ByVal strRuta As String, Optional ByVal idFolder As String = "")
        Try
            If idFolder = "" Then idFolder = GetIdFolder_Path(strRuta)
            ClearRest()
            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If
            Dim strRutaFichero As New Chilkat.StringBuilder
            strRutaFichero.Append("/drive/v3/files/")
            strRutaFichero.Append(idFolder)

            rest.FullRequestNoBody("DELETE", strRutaFichero.GetAsString)
            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            ' A successful delete answers 204 with no body, so any other code, even another 2xx,
            ' goes to ExcepcionGenerica.
            If rest.ResponseStatusCode <> 204 Then
                ExcepcionGenerica()
            End If
            DeleteId_Path(strRuta)

        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Lists a folder's children into a DataSet named "Documentos" with one table DOCUMENTOS,
    ''' following nextPageToken 50 items at a time until a response has no token. showTrashed
    ''' switches the query to trashed items only, and bOnlyFiles, True by default, excludes folders.
    ''' Each row gets name, modification time, extension and id, while creation date and size stay
    ''' null. Example: 120 matching files come back as pages of 50, 50 and 20 in three requests.
    ''' </summary>
    Public Function GetDir(ByVal strRuta As String, Optional ByVal idFolderParent As String = "", Optional ByVal Patron As String = "", Optional ByVal showTrashed As Boolean = False, Optional ByVal bOnlyFiles As Boolean = True) As DataSet
        Try
            'Si suministramos la ruta en lugar del ID de la carpeta. Sacamos el Id
            If idFolderParent = "" Then idFolderParent = GetIdFolder_Path(strRuta)

            Dim strShowTrashed As String = "false"
            If showTrashed Then strShowTrashed = "true"

            Dim strPatron As String = ""
            ' Patron "acta" adds name contains 'acta', while "" and "." list everything.
            If Patron.Length > 0 And Patron <> "." Then
                strPatron = " and name contains '" & Patron & "'"
            End If

            Dim oDataSet As DataSet
            oDataSet = New DataSet("Documentos")
            Dim oDataTableDocumentos As DataTable = oDataSet.Tables.Add("DOCUMENTOS")
            oDataTableDocumentos.Columns.Add("FICHERO", System.Type.GetType("System.String"))
            oDataTableDocumentos.Columns.Add("FECHA_CREACION", System.Type.GetType("System.DateTime"))
            oDataTableDocumentos.Columns.Add("FECHA_MODIFICACION", System.Type.GetType("System.DateTime"))
            oDataTableDocumentos.Columns.Add("EXTENSION", System.Type.GetType("System.String"))
            oDataTableDocumentos.Columns.Add("TAMAÑO", System.Type.GetType("System.Int64"))
            oDataTableDocumentos.Columns.Add("ID", System.Type.GetType("System.String"))

            ClearRest()

            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If

            rest.AddQueryParam("fields", "*")
            rest.AddQueryParam("pageSize", "50")
            ' The q text combines parent, optional name filter and trash state, and is reused
            ' unchanged for every later page.
            Dim csq As String = "'" & idFolderParent & "' in parents" & strPatron & " and trashed = " & strShowTrashed
            If bOnlyFiles Then
                csq = csq & " and mimeType != 'application/vnd.google-apps.folder'"
            End If
            rest.AddQueryParam("q", csq)
            If Not rest.LastMethodSuccess = True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If
            Dim versionJson As New Chilkat.JsonObject()
            versionJson.EmitCompact = False


            Dim jsonResponse As String = rest.FullRequestNoBody("GET", "/drive/v3/files")
            Dim nGetPage As Integer = 1

            Dim nextPageToken As String
            Dim i As Integer
            Dim n As Integer

            ' The loop runs while the latest request succeeded; a failed page ends it and the
            ' checks after Fin throw.
            While rest.LastMethodSuccess = True And rest.ResponseStatusCode = 200

                versionJson.Load(jsonResponse)

                'Si vienen registros los escribe
                n = versionJson.SizeOfArray("files")
                i = 0
                While i < n
                    versionJson.I = i
                    Dim row As DataRow = oDataTableDocumentos.Rows.Add()
                    row("FICHERO") = versionJson.StringOf("files[i].name")
                    row("FECHA_CREACION") = DBNull.Value
                    ' modifiedTime arrives as RFC 3339 text and is converted on assignment to the
                    ' DateTime column.
                    row("FECHA_MODIFICACION") = versionJson.StringOf("files[i].modifiedTime")
                    ' FileInfo is used only to split off the extension with its leading dot:
                    ' "acta.pdf" gives ".pdf" and a name without a dot gives "". CopiarDirectorio
                    ' relies on that empty value to pick out folders.
                    row("EXTENSION") = New System.IO.FileInfo(versionJson.StringOf("files[i].name")).Extension
                    row("TAMAÑO") = DBNull.Value
                    row("ID") = versionJson.StringOf("files[i].id")
                    i += 1
                End While

                ' On the last page the response has no nextPageToken, so StringOf fails,
                ' LastMethodSuccess turns False and the jump to Fin ends paging.
                nextPageToken = versionJson.StringOf("nextPageToken")

                If versionJson.LastMethodSuccess Then
                    ' The parameters are rebuilt from scratch for the next page, with the same q
                    ' and the new pageToken.
                    rest.ClearAllQueryParams()
                    If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                        rest.AddQueryParam("corpora", "drive")
                        rest.AddQueryParam("driveId", _IdUnidadDrive)
                        rest.AddQueryParam("includeTeamDriveItems", "true")
                        rest.AddQueryParam("supportsTeamDrives", "true")
                    End If
                    rest.AddQueryParam("pageSize", "50")
                    rest.AddQueryParam("pageToken", nextPageToken)
                    rest.AddQueryParam("fields", "*")
                    rest.AddQueryParam("q", csq)
                    jsonResponse = rest.FullRequestNoBody("GET", "/drive/v3/files")
                    nGetPage += 1
                Else
                    GoTo Fin
                End If
            End While
Fin:        If Not rest.LastMethodSuccess = True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If
            Return oDataSet
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Fetches one page of a folder's children, up to nPageSize, and returns it as an LTDirPage of
    ''' LTPath entries tagged Directorio or Fichero by mimeType. Unlike GetDir, a Patron of "." is
    ''' used as a filter and no fields parameter is sent. When p_Token is empty the page carries the
    ''' response's nextPageToken; when a token was passed in, the page carries that same token back.
    ''' </summary>
    Public Function GetDirPaginado(ByVal strRuta As String, ByVal p_Token As String, ByVal Patron As String, ByVal idFolderParent As String, ByVal showTrashed As Boolean,
                                          ByVal bOnlyFiles As Boolean, Optional ByVal nPageSize As Integer = 50) As clsDocumentos.LTDirPage
        Try
            If idFolderParent = "" Then idFolderParent = GetIdFolder_Path(strRuta)

            Dim strShowTrashed As String = "false"
            If showTrashed Then strShowTrashed = "true"

            Dim strPatron As String = ""
            If Patron.Length > 0 Then
                strPatron = " and name contains '" & Patron & "'"
            End If


            ClearRest()

            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If

            rest.AddQueryParam("pageSize", nPageSize.ToString)
            If Not p_Token = "" Then
                rest.AddQueryParam("pageToken", p_Token)
            End If

            Dim csq As String = "'" & idFolderParent & "' in parents" & strPatron & " and trashed = " & strShowTrashed
            If bOnlyFiles Then
                csq = csq & " and mimeType != 'application/vnd.google-apps.folder'"
            End If
            rest.AddQueryParam("q", csq)

            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            Dim versionJson As New Chilkat.JsonObject()
            versionJson.EmitCompact = False


            Dim jsonResponse As String = rest.FullRequestNoBody("GET", "/drive/v3/files")

            Dim i As Integer
            Dim n As Integer

            Dim objReturn As clsDocumentos.LTDirPage

            ' A failed request leaves objReturn unset, but the checks below throw before it could
            ' be returned.
            If rest.LastMethodSuccess = True And rest.ResponseStatusCode = 200 Then

                versionJson.Load(jsonResponse)

                'Si vienen registros los escribe
                n = versionJson.SizeOfArray("files")
                i = 0

                If p_Token = "" Then
                    p_Token = versionJson.StringOf("nextPageToken")
                End If

                objReturn = New clsDocumentos.LTDirPage(p_Token)
                While i < n
                    versionJson.I = i

                    ' Dates stay Nothing and size 0; only name, extension, id and type are filled
                    ' from the response.
                    Dim fichero As New clsDocumentos.LTPath(versionJson.StringOf("files[i].name"),
                                                            Nothing,
                                                            Nothing,
                                                            New System.IO.FileInfo(versionJson.StringOf("files[i].name")).Extension,
                                                            0,
                                                            versionJson.StringOf("files[i].id"),
                                                            IIf(versionJson.StringOf("files[i].mimeType") = "application/vnd.google-apps.folder",
                                                                clsDocumentos.LTPath.eTipo.Directorio,
                                                                clsDocumentos.LTPath.eTipo.Fichero))

                    objReturn.AddLTPath(fichero)
                    i += 1
                End While

            End If
            If Not rest.LastMethodSuccess = True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If
            Return objReturn
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' True only when GetIdFile_Path finds an id; a missing file, a failed request and any
    ''' exception all give False.
    ''' </summary>
    Public Function ExisteFichero(ByVal strRuta As String, Optional ByVal idFolderParent As String = "") As Boolean
        'Si suministramos la ruta en lugar del ID de la carpeta. Sacamos el Id
        Try
            If GetIdFile_Path(strRuta, idFolderParent) = "" Then Return False

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Moves a file between folders with one PATCH whose addParents and removeParents query
    ''' parameters carry the folder ids; the JSON body is an empty object. Ids not passed in are
    ''' resolved by path, and an unresolved file id stops the call before the request. The
    ''' destination's last segment is not used, so the file keeps its name.
    ''' </summary>
    Public Sub MoverFichero(ByVal strRutaOrigen As String,
                            ByVal strRutaDestino As String,
                            Optional ByVal idFile As String = "",
                            Optional ByVal idFolderOrigen As String = "",
                            Optional ByVal idFolderDestino As String = "")
        Dim strRutaOrigenPadre As String
        Dim strRutaDestinoPadre As String
        Try
            ' Both paths must contain a backslash: "Obras\Planos\acta.pdf" gives the source parent
            ' "Obras\Planos", and a path without one makes Substring throw.
            strRutaOrigenPadre = strRutaOrigen.Substring(0, strRutaOrigen.LastIndexOf("\"))
            strRutaDestinoPadre = strRutaDestino.Substring(0, strRutaDestino.LastIndexOf("\"))

            If idFolderOrigen = "" Then idFolderOrigen = GetIdFolder_Path(strRutaOrigenPadre)
            If idFolderDestino = "" Then idFolderDestino = GetIdFolder_Path(strRutaDestinoPadre)
            If idFile = "" Then idFile = GetIdFile_Path(strRutaOrigen)

            ClearRest()
            ' Here includeTeamDriveItems and supportsTeamDrives go with every request, while
            ' corpora and driveId are added only for a shared drive.
            rest.AddQueryParam("includeTeamDriveItems", "true")
            rest.AddQueryParam("supportsTeamDrives", "true")
            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
            End If
            rest.AddQueryParam("removeParents", idFolderOrigen)
            rest.AddQueryParam("addParents", idFolderDestino)

            Dim json As New Chilkat.JsonObject()
            Dim SbJson As New Chilkat.StringBuilder
            json.EmitSb(SbJson)
            rest.AddHeader("Content-Type", "application/json")

            ' All ids are resolved before this check, so a missing source is reported before any
            ' PATCH is sent.
            If idFile = "" Then
                Throw New ExcepcionGenericaDrive("Error al mover el fichero, compruebe que el fichero de origen no haya sido eliminado o movido.")
            End If

            Dim SbResponse As New Chilkat.StringBuilder
            ' FullRequestSb returns False only for transport failures; the status code is checked
            ' next.
            Dim success As Boolean = rest.FullRequestSb("PATCH", "/drive/v3/files/" & idFile, SbJson, SbResponse)

            If Not success Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Moves a folder the way MoverFichero moves a file: one PATCH on the folder's id with
    ''' removeParents and addParents and an empty JSON body. Ids for the old parent, the new parent
    ''' and the folder are resolved by path unless passed in, and an empty folder id stops the call
    ''' before the request. PathCache rows for the old path are left as they were.
    ''' </summary>
    Public Sub MoverDirectorio(ByVal strRutaOrigen As String,
                               ByVal strRutaDestino As String,
                               Optional ByVal idFolderOrigen As String = "",
                               Optional ByVal idFolderDestino As String = "",
                               Optional ByVal idFolder As String = "")
        Dim strRutaOrigenPadre As String
        Dim strRutaOrigenAbuelo As String
        Dim strRutaDestinoPadre As String
        Try
            strRutaOrigenPadre = strRutaOrigen.Substring(0, strRutaOrigen.LastIndexOf("\"))
            strRutaDestinoPadre = strRutaDestino.Substring(0, strRutaDestino.LastIndexOf("\"))
            strRutaOrigenAbuelo = strRutaOrigenPadre.Substring(0, strRutaOrigenPadre.Length - strRutaOrigenPadre.LastIndexOf("\"))

            If idFolderOrigen = "" Then idFolderOrigen = GetIdFolder_Path(strRutaOrigenAbuelo)
            If idFolderDestino = "" Then idFolderDestino = GetIdFolder_Path(strRutaDestinoPadre)
            If idFolder = "" Then idFolder = GetIdFolder_Path(strRutaOrigen)

            ClearRest()
            rest.AddQueryParam("includeTeamDriveItems", "true")
            rest.AddQueryParam("supportsTeamDrives", "true")
            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
            End If
            rest.AddQueryParam("removeParents", idFolderOrigen)
            rest.AddQueryParam("addParents", idFolderDestino)

            Dim json As New Chilkat.JsonObject()
            Dim SbJson As New Chilkat.StringBuilder
            json.EmitSb(SbJson)
            rest.AddHeader("Content-Type", "application/json")

            If idFolder = "" Then
                Throw New ExcepcionGenericaDrive("Error al mover el fichero, compruebe que el fichero de origen no haya sido eliminado o movido.")
            End If

            Dim SbResponse As New Chilkat.StringBuilder
            Dim success As Boolean = rest.FullRequestSb("PATCH", "/drive/v3/files/" & idFolder, SbJson, SbResponse)

            If Not success Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Copies a file with Drive's copy endpoint into the folder of strRutaDestino, naming the copy
    ''' after the destination's last segment. idFolderOrigen, when given, is the source file's
    ''' parent folder id. Returns True when the response carries an id. A source that cannot be
    ''' found throws ExcepcionGenericaDrive with the last rest error text.
    ''' </summary>
    Public Function CopiarFichero(ByVal strRutaOrigen As String,
                                  ByVal strRutaDestino As String,
                                  Optional ByVal idFolderOrigen As String = "",
                                  Optional ByVal idFolderDestino As String = "") As Boolean
        Dim strRutaDestinoPadre As String

        Try
            strRutaDestinoPadre = strRutaDestino.Substring(0, strRutaDestino.LastIndexOf("\"))

            If idFolderDestino = "" Then idFolderDestino = GetIdFolder_Path(strRutaDestinoPadre)

            ' With idFolderOrigen empty, GetIdFile_Path resolves the source's parent from the
            ' source path.
            Dim idFileGoogle = GetIdFile_Path(strRutaOrigen, idFolderOrigen)
            If idFileGoogle = "" Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            ' "Dest\copia.pdf" names the copy "copia.pdf".
            Dim SoloNombreFichero As String = strRutaDestino.Substring(strRutaDestino.LastIndexOf("\") + 1)
            ClearRest()
            rest.AddQueryParam("includeTeamDriveItems", "true")
            rest.AddQueryParam("supportsTeamDrives", "true")
            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
            End If

            Dim json As New Chilkat.JsonObject()
            json.UpdateString("name", SoloNombreFichero)
            json.AppendArray("parents").AddStringAt(-1, idFolderDestino)

            Dim SbJson As New Chilkat.StringBuilder
            json.EmitSb(SbJson)
            rest.AddHeader("Content-Type", "application/json")

            Dim SbResponse As New Chilkat.StringBuilder
            ' The copy is made on Drive's side; no file content passes through this process.
            rest.FullRequestSb("POST", "/drive/v3/files/" & idFileGoogle & "/copy", SbJson, SbResponse)
            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If

            Dim versionJson As New Chilkat.JsonObject()
            versionJson.LoadSb(SbResponse)
            If versionJson.StringOf("id") IsNot Nothing Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Recursively copies a folder's contents into strRutaDestino, which must already exist in
    ''' Drive. GetDir lists folders too, and each entry with an empty EXTENSION is treated as a
    ''' folder: it is created in the destination and copied by a recursive call. Every other entry
    ''' goes to CopiarFichero. Example: source "A" holding "x.pdf" and folder "B" copies x.pdf,
    ''' creates "Dest\B" and recurses from "A\B" into "Dest\B". A failure throws part-way and leaves
    ''' what was already copied.
    ''' </summary>
    Public Function CopiarDirectorio(ByVal strRutaOrigen As String,
                                     ByVal strRutaDestino As String,
                                     Optional ByVal idFolderOrigen As String = "",
                                     Optional ByVal idFolderDestino As String = "") As Boolean

        Dim oDataSet As DataSet
        Try
            If idFolderOrigen = "" Then idFolderOrigen = GetIdFolder_Path(strRutaOrigen)

            oDataSet = GetDir(strRutaOrigen, idFolderOrigen, "", False, False)
            For Each Dr As DataRow In oDataSet.Tables(0).Rows
                If Dr("EXTENSION") = "" Then
                    CrearDirectorio(strRutaDestino, Dr("FICHERO"))
                    ' The child's id is passed as idFolderOrigen, so the recursive call lists it
                    ' without resolving its path again.
                    CopiarDirectorio(strRutaOrigen & "\" & Dr("FICHERO"), strRutaDestino & "\" & Dr("FICHERO"), Dr("ID").ToString)
                Else
                    CopiarFichero(strRutaOrigen & "\" & Dr("FICHERO"), strRutaDestino & "\" & Dr("FICHERO"))
                End If
            Next
            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Renames a file in place with a PATCH whose body sets only name, taken from the last segment
    ''' of strRutaDestino; the file stays in its folder. Returns True when the response carries an
    ''' id.
    ''' </summary>
    Public Function CambiarNombreFichero(ByVal strRutaOrigen As String,
                                         ByVal strRutaDestino As String,
                                         Optional ByVal idFolderOrigen As String = "",
                                         Optional ByVal idFolderDestino As String = "") As Boolean
        Try
            Dim strRutaDestinoPadre As String = strRutaDestino.Substring(0, strRutaDestino.LastIndexOf("\"))

            If idFolderDestino = "" Then idFolderDestino = GetIdFolder_Path(strRutaDestinoPadre)

            Dim idFileGoogle As String = GetIdFile_Path(strRutaOrigen, idFolderOrigen)
            If idFileGoogle = "" Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If
            Dim SoloNombreFichero As String = strRutaDestino.Substring(strRutaDestino.LastIndexOf("\") + 1)

            ClearRest()
            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If

            Dim json As New Chilkat.JsonObject()
            json.UpdateString("name", SoloNombreFichero)

            Dim sb As New Chilkat.StringBuilder
            json.EmitSb(sb)
            rest.AddHeader("Content-Type", "application/json")

            Dim sbResponse As New Chilkat.StringBuilder
            rest.FullRequestSb("PATCH", "/drive/v3/files/" & idFileGoogle, sb, sbResponse)

            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If

            Dim versionJson As New Chilkat.JsonObject()
            versionJson.LoadSb(sbResponse)
            If versionJson.StringOf("id") IsNot Nothing Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Uploads a byte array as a new file in the folder of strRutaDestino with one multipart
    ''' request: part 1 is the JSON metadata with name and parent, part 2 the bytes. With
    ''' RemplazarExistente, an existing file of the same name in that folder is deleted first;
    ''' otherwise Drive keeps both. The whole content goes in one request.
    ''' </summary>
    Public Sub GuardarFichero(ByVal ficheroOrigen() As Byte,
                              ByVal strRutaDestino As String,
                              Optional ByVal idFolderDestino As String = "",
                              Optional ByVal RemplazarExistente As Boolean = True)

        Try
            ' strRutaDestino must contain a backslash: the part before the last one names the
            ' folder, the part after it the new file.
            Dim strRutaDestinoPadre As String = strRutaDestino.Substring(0, strRutaDestino.LastIndexOf("\"))

            'El Id de la carpeta raíz es root
            If idFolderDestino = "" Then idFolderDestino = GetIdFolder_Path(strRutaDestinoPadre)
            Dim SoloNombreFichero As String = strRutaDestino.Substring(strRutaDestino.LastIndexOf("\") + 1)
            If RemplazarExistente Then
                If ExisteFichero(strRutaDestino, idFolderDestino) Then
                    BorrarFichero(strRutaDestino, "", idFolderDestino)
                End If
            End If
            ClearRest()

            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If

            rest.AddHeader("Content-Type", "multipart/related")
            rest.PartSelector = "1"
            rest.AddHeader("Content-Type", "application/json; charset=UTF-8")
            Dim json As New Chilkat.JsonObject()

            json.AppendString("name", SoloNombreFichero)
            json.AppendArray("parents").AddStringAt(-1, idFolderDestino)

            rest.SetMultipartBodyString(json.Emit())

            ' Part 2 receives the file bytes; Drive reads the metadata from the first part and the
            ' content from the second.
            rest.PartSelector = "2"
            Dim bd As Chilkat.BinData = New Chilkat.BinData
            If Not bd.LoadBinary(ficheroOrigen) Then
                Throw New ExcepcionGenericaDrive("Error al cargar el fichero de origen")
            End If

            rest.SetMultipartBodyBd(bd)

            Dim jsonResponse As String = rest.FullRequestMultipart("POST", "/upload/drive/v3/files?uploadType=multipart")

            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Same multipart upload as the byte-array overload, but the content is loaded from the local
    ''' file strRutaOrigen and the id of the created file is returned. A local file that cannot be
    ''' loaded throws before the upload request.
    ''' </summary>
    Public Function GuardarFichero(ByVal strRutaOrigen As String,
                                   ByVal strRutaDestino As String,
                                   Optional ByVal idFolderDestino As String = "",
                                   Optional ByVal RemplazarExistente As Boolean = True) As String

        Dim oBinaryFile As BinData
        Dim versionJson As Chilkat.JsonObject
        Dim strJsonResult As String

        Try
            Dim strRutaDestinoPadre As String = strRutaDestino.Substring(0, strRutaDestino.LastIndexOf("\"))

            'El Id de la carpeta raíz es root
            If idFolderDestino = "" Then idFolderDestino = GetIdFolder_Path(strRutaDestinoPadre)
            Dim SoloNombreFichero As String = strRutaDestino.Substring(strRutaDestino.LastIndexOf("\") + 1)

            If RemplazarExistente Then
                If ExisteFichero(strRutaDestino, idFolderDestino) Then
                    BorrarFichero(strRutaDestino, "", idFolderDestino)
                End If
            End If

            ClearRest()
            rest.AddHeader("Content-Type", "multipart/related")
            rest.PartSelector = "1"

            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If

            rest.AddHeader("Content-Type", "application/json; charset=UTF-8")

            versionJson = New Chilkat.JsonObject()

            versionJson.AppendString("name", SoloNombreFichero)
            versionJson.AppendArray("parents").AddStringAt(-1, idFolderDestino)

            rest.SetMultipartBodyString(versionJson.Emit())

            rest.PartSelector = "2"
            oBinaryFile = New Chilkat.BinData

            If Not oBinaryFile.LoadFile(strRutaOrigen) Then
                Throw New ExcepcionGenericaDrive("Error al cargar el fichero de origen")
            End If

            rest.SetMultipartBodyBd(oBinaryFile)

            strJsonResult = rest.FullRequestMultipart("POST", "/upload/drive/v3/files?uploadType=multipart")

            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If
            versionJson.Load(strJsonResult)
            ' Returning the new id lets callers address the file without another path lookup.
            Return versionJson.StringOf("id")
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Uploads a local file with Drive's resumable protocol. A first POST sends the JSON metadata
    ''' and announces size and type in X-Upload headers, and the Location header of the reply is the
    ''' session URL. The file then goes in 5 MiB PUT requests, each with a Content-Range, Progreso
    ''' is raised after each chunk, and the id is read from the reply to the last chunk. A separate
    ''' Chilkat Http object carries the constructor's token instead of rest.
    ''' </summary>
    Public Function GuardarFicheroStream(ByVal strRutaOrigen As String,
                                   ByVal strRutaDestino As String,
                                   Optional ByVal idFolderDestino As String = "",
                                   Optional ByVal RemplazarExistente As Boolean = True) As String

        Dim strRutaDestinoPadre As String = strRutaDestino.Substring(0, strRutaDestino.LastIndexOf("\"))

        'El Id de la carpeta raíz es root
        If idFolderDestino = "" Then idFolderDestino = GetIdFolder_Path(strRutaDestinoPadre)
        Dim SoloNombreFichero As String = strRutaDestino.Substring(strRutaDestino.LastIndexOf("\") + 1)

        If RemplazarExistente Then
            If ExisteFichero(strRutaDestino, idFolderDestino) Then
                BorrarFichero(strRutaDestino, "", idFolderDestino)
            End If
        End If

        ' FileInfo.Length is the byte count announced in X-Upload-Content-Length and used as the
        ' total in every Content-Range.
        Dim infoFichero As New System.IO.FileInfo(strRutaOrigen)
        Dim totalBytes As Long = infoFichero.Length

        Dim http As New Chilkat.Http()
        ' AuthToken makes the Http object send the token as a bearer Authorization header on each
        ' request.
        http.AuthToken = _Token
        ' Tell Google Drive how many total bytes to expect in the file.
        http.SetRequestHeader("X-Upload-Content-Type", "application/octet-stream")
        http.SetRequestHeader("X-Upload-Content-Length", totalBytes.ToString)
        Dim json As New Chilkat.JsonObject()
        json.AppendArray("parents").AddStringAt(-1, idFolderDestino)
        json.UpdateString("name", SoloNombreFichero)

        Dim sUnidadCompartida As String = ""
        If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
            ' The shared-drive parameters are appended to the URL text because this request does
            ' not go through rest's query parameters.
            sUnidadCompartida = "&corpora=drive&driveId=" & _IdUnidadDrive & "&includeTeamDriveItems=true&supportsTeamDrives=true"
        End If
        ' PostJson3 sends the metadata as the body of the session-creating POST, together with the
        ' X-Upload headers set above.
        Dim resp As Chilkat.HttpResponse = http.PostJson3("https://www.googleapis.com/upload/drive/v3/files?uploadType=resumable" & sUnidadCompartida, "application/json", json)
        If http.LastMethodSuccess <> True Then
            ExcepcionGenerica()
        End If
        ' Opening the session must answer 200; the reply has no file yet, only the Location of the
        ' session.
        If resp.StatusCode <> 200 Then
            ExcepcionGenerica()
        End If

        Dim sbUploadUrl As New Chilkat.StringBuilder
        ' All chunk requests go to this session URL.
        sbUploadUrl.Append(resp.GetHeaderField("Location"))

        Dim uploadUrl As String = sbUploadUrl.GetAsString

        ' A safe chunk size for Google Drive to upload is between 5 and 20MB
        Const ChunkSize As Integer = 5242880 '5 * 1024 * 1024
        ' The # of chunks is the roundup of the file size divided by the chunk size.
        Dim chunkCount As Integer = CInt(Math.Ceiling(CDbl(totalBytes / CDbl(ChunkSize))))
        ' Counts the chunks as they are uploaded.
        Dim chunkNum As Long = 0
        ' Keep looping until our bytesRemaining is 0.
        Dim bytesRemaining As Long = totalBytes

        Dim partUrl As New Chilkat.Url()

        Dim versionJson As Chilkat.JsonObject

        Dim IdFichero As String

        ' ClearHeaders drops the X-Upload headers so they are not repeated on the chunk PUTs.
        http.ClearHeaders()

        versionJson = New Chilkat.JsonObject
        versionJson.EmitCompact = False

        Dim url As New Chilkat.Url
        url.ParseUrl(uploadUrl)

        ' Stream the file a chunk at a time..
        Dim bytesStreamed As Long

        Dim req As New Chilkat.HttpRequest
        ' One HttpRequest serves every chunk: verb, path with the session's query string, and
        ' content type are set once, while the body and Content-Range change per chunk.
        req.HttpVerb = "PUT"
        req.Path = url.PathWithQueryParams
        req.ContentType = "application/octet-stream"

        ' Example: a 12,000,000-byte file gives chunkCount = ceiling(12,000,000 / 5,242,880) = 3.
        ' The chunks cover bytes 0-5242879, 5242880-10485759 and 10485760-11999999, the last
        ' holding 1,514,240 bytes, so its header reads "bytes 10485760-11999999/12000000". An
        ' empty file gives chunkCount 0, so no PUT is sent.
        While chunkNum < chunkCount
            If m_bCancel Then
                Return ""
            End If

            ' Get the next chunk of data
            bytesStreamed = ChunkSize
            ' Only the last chunk can be shorter than ChunkSize.
            If bytesRemaining < bytesStreamed Then
                bytesStreamed = bytesRemaining
            End If

            ' StreamChunkFromFile sets the request body to bytesStreamed bytes read from the file
            ' starting at chunkNum * ChunkSize, so the file is read one chunk at a time rather
            ' than loaded whole.
            Dim success As Boolean = req.StreamChunkFromFile(strRutaOrigen, (chunkNum * ChunkSize).ToString, bytesStreamed.ToString)
            If success <> True Then
                Throw New ExcepcionGenericaDrive(req.LastErrorText)
            End If

            ' Provide the Content-Range header.
            ' This tells Google which chunk we are uploading to the uploadUrl...
            Dim contentRange As String = "bytes " & (chunkNum * ChunkSize).ToString & "-" & (chunkNum * ChunkSize + bytesStreamed - 1).ToString & "/" & totalBytes.ToString
            req.AddHeader("Content-Range", contentRange)

            ' Send the chunk and get the response.
            resp = http.SynchronousRequest(url.Host, url.Port, url.Ssl, req)
            ' versionJson is reloaded from every reply, so after the loop it holds the last one,
            ' where the id is read.
            If http.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(http.LastErrorText)
            End If
            versionJson.Load(resp.BodyStr)

            bytesRemaining -= bytesStreamed

            ' On to the next chunk..
            chunkNum += 1

            ' Once chunkNum * ChunkSize exceeds the file size, Progreso reports the full size as
            ' the uploaded byte count.
            If totalBytes < chunkNum * ChunkSize Then
                RaiseEvent Progreso(chunkNum, chunkCount, totalBytes, totalBytes)
            Else
                RaiseEvent Progreso(chunkNum, chunkCount, chunkNum * ChunkSize + bytesStreamed - 1, totalBytes)
            End If

        End While

        ' After a completed upload, the last reply is the file resource and carries its id.
        IdFichero = versionJson.StringOf("id")

        Return IdFichero

    End Function

    ''' <summary>
    ''' Uploads each file directly inside the local folder strRutaOrigen, without subfolders, as a
    ''' new Drive file, one multipart request per file. Unless idFolderDestino is given, the target
    ''' folder id is resolved once, on the first file, from strRutaDestino cut at its last
    ''' backslash, and reused for the rest. Existing files of the same name are not removed, and an
    ''' empty local folder sends nothing.
    ''' </summary>
    Public Sub GuardarDirectorio(ByVal strRutaOrigen As String,
                                 ByVal strRutaDestino As String,
                                 Optional ByVal idFolderDestino As String = "")

        Dim strRutaDestinoPadre As String

        Try

            For Each UnFichero As String In System.IO.Directory.GetFiles(strRutaOrigen)
                If idFolderDestino = "" Then
                    strRutaDestinoPadre = strRutaDestino.Substring(0, strRutaDestino.LastIndexOf("\"))
                    idFolderDestino = GetIdFolder_Path(strRutaDestinoPadre)
                End If

                ClearRest()
                rest.AddHeader("Content-Type", "multipart/related")
                rest.PartSelector = "1"
                rest.AddHeader("Content-Type", "application/json; charset=UTF-8")
                If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                    rest.AddQueryParam("corpora", "drive")
                    rest.AddQueryParam("driveId", _IdUnidadDrive)
                    rest.AddQueryParam("includeTeamDriveItems", "true")
                    rest.AddQueryParam("supportsTeamDrives", "true")
                End If

                Dim SoloNombreFichero As String = strRutaDestino.Substring(strRutaDestino.LastIndexOf("\") + 1)

                Dim json As New Chilkat.JsonObject()
                ' Each Drive file takes the local file's own name; only the parent comes from the
                ' destination.
                json.AppendString("name", System.IO.Path.GetFileName(UnFichero))
                json.AppendArray("parents").AddStringAt(-1, idFolderDestino)

                rest.SetMultipartBodyString(json.Emit())

                rest.PartSelector = "2"
                Dim bd As Chilkat.BinData = New Chilkat.BinData
                If Not bd.LoadFile(UnFichero) Then
                    Throw New ExcepcionGenericaDrive("Error al cargar el fichero de origen")
                End If

                rest.SetMultipartBodyBd(bd)

                Dim jsonResponse As String = rest.FullRequestMultipart("POST", "/upload/drive/v3/files?uploadType=multipart")

                If rest.LastMethodSuccess <> True Then
                    Throw New ExcepcionGenericaDrive(rest.LastErrorText)
                End If

                If rest.ResponseStatusCode <> 200 Then
                    ExcepcionGenerica()
                End If
                json.Load(jsonResponse)

            Next

        Catch ex As Exception
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Downloads a file's content and returns it as one byte array, so the whole file is held in
    ''' memory. The id is resolved from strRuta only when none is given. The request is sent first
    ''' and the status read next, so anything but 200 throws before the body is read.
    ''' </summary>
    Public Function DescargarFichero(ByVal strRuta As String,
                                     Optional ByVal idFichero As String = "") As Byte()
        Try
            If idFichero = "" Then idFichero = GetIdFile_Path(strRuta)
            ClearRest()

            Dim strRutaFichero As New Chilkat.StringBuilder
            strRutaFichero.Append("/drive/v3/files/")
            strRutaFichero.Append(idFichero)

            ' alt=media asks for the file's content instead of its metadata.
            rest.AddQueryParam("alt", "media")
            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If

            If Not rest.SendReqNoBody("GET", strRutaFichero.GetAsString) Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            ' ReadResponseHeader returns the status code and leaves the body unread, so the body
            ' is read only after a 200.
            Dim respStatusCode As Integer = rest.ReadResponseHeader()
            'Por ahora solo guarda la última versión del fichero
            If respStatusCode <> 200 Then
                ExcepcionGenerica()
            End If
            Dim bd As Byte() = rest.ReadRespBodyBinary()
            If rest.LastMethodSuccess <> True Then
                ' read failed.
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If

            Return bd
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Streams a file's content to the local path strRutaDestino on a Chilkat background task
    ''' instead of holding it in memory. The size is fetched first through getFileSize so progress
    ''' can be reported. While the task runs, Progreso and Abortar are raised roughly every 200 ms,
    ''' and a handler that sets cancel to True cancels the task and makes the method return "".
    ''' Otherwise the method returns strRutaDestino once the task finishes and the stream is
    ''' detached.
    ''' </summary>
    Public Function DescargarFicheroStream(ByVal strRutaDestino As String,
                                     ByVal strRuta As String,
                                     ByVal idFichero As String) As String
        If idFichero = "" Then idFichero = GetIdFile_Path(strRuta)

        ' The size comes back as text and is converted to Long on assignment.
        Dim length As Long = getFileSize(idFichero, "size").Item("size")

        ClearRest()

        Dim strRutaFichero As New Chilkat.StringBuilder
        strRutaFichero.Append("/drive/v3/files/")
        strRutaFichero.Append(idFichero)

        rest.AddQueryParam("alt", "media")
        If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
            rest.AddQueryParam("corpora", "drive")
            rest.AddQueryParam("driveId", _IdUnidadDrive)
            rest.AddQueryParam("includeTeamDriveItems", "true")
            rest.AddQueryParam("supportsTeamDrives", "true")
        End If

        ' The same 5 MiB figure as the upload; here it only scales the part numbers reported by
        ' Progreso.
        Dim chunkSize As Long = 5242880
        ' Dividing with / gives a Double that VB rounds when storing it in a Long: 12,000,000
        ' bytes gives 2.29 and so 2, while 13,500,000 gives 2.57 and so 3.
        Dim nParts As Long = length / chunkSize

        ' Use a stream to send the response body contents to a file.
        Dim stm As New Chilkat.Stream
        ' As chunks arrive in the background of the rest object, they are written into stm
        ' (on same background thread).
        stm.SourceFilePartSize = nParts
        ' Set the output file path..
        stm.SinkFile = strRutaDestino

        ' The stream must be "attached" to the Rest object before calling any of the
        ' SetResponsBodyXXX methods that follow.
        ' Tell the HTTP object to write the response body to stm...
        ' If the HTTP response has a status code that is not 200, then the response body
        ' will always be directed to a string.  Only in the case of a 200 response
        ' can the body be written to stm.
        rest.SetResponseBodyStream(200, True, stm)


        ' Chunks are received and written on a background thread, so simply
        ' do the synchronous send from a background task so it doesn't block our GUI..
        Dim task As Chilkat.Task = rest.FullRequestNoBodyAsync("GET", strRutaFichero.GetAsString)
        ' Run only starts the task; True means it was started, and the download's end is known
        ' only when Finished turns True.
        Dim success As Boolean = task.Run()
        If Not success Then
            Throw New ExcepcionGenericaDrive(task.ResultErrorText)
        End If

        Dim cancel As Boolean = False
        Do While task.Finished = False
            ' Each pass sleeps twice for 100 ms, then reports received bytes divided by the chunk
            ' size as the part number; the Long parameter rounds that quotient, so 7,000,000
            ' received bytes report part 1.
            System.Threading.Thread.Sleep(100)
            'Se incrementa en cada iteracion una. Es una variable descriptora de las partes descargadas. El total es nParts. 
            RaiseEvent Progreso(stm.NumReceived / chunkSize,
                                nParts,
                                stm.NumReceived,
                                length)
            ' Abortar passes cancel by reference, so a handler stops the download by setting it to
            ' True.
            RaiseEvent Abortar(cancel)
            If cancel Then
                ' Cancel asks the background task to stop, and the method returns without waiting
                ' for it.
                task.Cancel()
                Return ""
            End If
            task.SleepMs(100)
        Loop

        ' The stream stays attached to rest until this call, so it must run before the shared
        ' object sends another request.
        rest.ClearResponseBodyStream()

        Return strRutaDestino
    End Function

    ''' <summary>
    ''' Fetches a file's metadata and returns the requested top-level members as strings.
    ''' strProperties is a comma-separated list of member names, so "size,name" yields the keys
    ''' "size" and "name". A name listed twice makes Dictionary.Add throw.
    ''' </summary>
    Public Function getFileSize(ByVal idFichero As String, ByVal strProperties As String) As Dictionary(Of String, String)
        Try

            ClearRest()
            Dim strRuta As New Chilkat.StringBuilder

            strRuta.Append("/drive/v3/files/")
            strRuta.Append(idFichero)

            rest.AddQueryParam("fields", "*")
            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If


            Dim versionJson As New Chilkat.JsonObject()
            versionJson.EmitCompact = False


            Dim jsonResponse As String = rest.FullRequestNoBody("GET", strRuta.GetAsString)
            versionJson.Load(jsonResponse)

            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If

            Dim ReturnValue As New Dictionary(Of String, String)

            Dim arProp = strProperties.Split(",")

            For Each prp As String In arProp
                ReturnValue.Add(prp, versionJson.StringOf(prp))
            Next

            Return ReturnValue


        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns rootFolderId from the Drive v2 about resource, the id of the user's My Drive root.
    ''' </summary>
    Public Function getRootFolder() As String
        Try
            ClearRest()
            Dim strRuta As New Chilkat.StringBuilder

            strRuta.Append("/drive/v2/about/")

            rest.AddQueryParam("fields", "*")
            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If

            Dim versionJson As New Chilkat.JsonObject() With {.EmitCompact = False}
            Dim jsonResponse As String = rest.FullRequestNoBody("GET", "/drive/v2/about")
            versionJson.Load(jsonResponse)

            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If

            Return versionJson.StringOf("rootFolderId")
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Creates a shared drive named unidad with POST /drive/v3/drives. Drive requires a requestId
    ''' as an idempotency key for this call, and the access token serves as that key here, so
    ''' repeated creations under the same token share one key. A non-200 reply throws through
    ''' ExcepcionGenerica.
    ''' </summary>
    Public Function CrearUnidadCompartida(ByVal unidad As String) As String

        Try
            ClearRest()
            Dim json As New Chilkat.JsonObject()
            Dim sbResponse As New Chilkat.StringBuilder
            Dim sbRequestBody As New Chilkat.StringBuilder

            ' requestId is a query parameter of the create call, not part of the JSON body.
            rest.AddQueryParam("requestId", _Token)


            json.AppendString("name", unidad)


            json.EmitSb(sbRequestBody)
            rest.AddHeader("Content-Type", "application/json")

            rest.FullRequestSb("POST", "/drive/v3/drives", sbRequestBody, sbResponse)
            If (rest.LastMethodSuccess <> True) Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If


            If (rest.ResponseStatusCode <> 200) Then
                ExcepcionGenerica()
            End If

            Dim jsonResponse As New Chilkat.JsonObject()
            jsonResponse.LoadSb(sbResponse)

            Return jsonResponse.StringOf("drives[0].id")

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Resolves the id by name and passes the name on, which makes BorrarUnidadCompartidaPorId
    ''' empty the drive before deleting it.
    ''' </summary>
    Public Sub BorrarUnidadCompartidaPorNombre(ByVal unidad As String)
        BorrarUnidadCompartidaPorId(getDrive_id(unidad), unidad)
    End Sub

    ''' <summary>
    ''' Deletes a shared drive, first emptying its top level when nombreUnidadCompartida is given.
    ''' The emptying loop keeps asking for the first page of up to 100 top-level items and deletes
    ''' each file with BorrarFichero and each folder with BorrarDirectorio, both by id, stopping
    ''' when a page comes back empty. Deleted items drop out of the listing, so the first page
    ''' always holds what is left. Without a name the contents are not touched, and a 403 reply is
    ''' mapped to ExcepcionUnidadCompartidaBorrarTieneHijos.
    ''' </summary>
    Public Sub BorrarUnidadCompartidaPorId(ByVal idUnidadCompartida As String, Optional ByVal nombreUnidadCompartida As String = "")
        '4. eliminar carpetas
        '5. borrar unidad compartida
        Dim Count As Integer
        Dim reader As clsDocumentos.LTDirPage
        Try
            ClearRest()
            If nombreUnidadCompartida <> "" Then
                ' Any non-zero start enters the loop; after that, Count is the size of the last
                ' page.
                Count = 100
                While Count <> 0
                    ' The drive id is passed as the parent, so only items directly in the drive's
                    ' top level are listed, folders included.
                    reader = GetDirPaginado(nombreUnidadCompartida, "", "", idUnidadCompartida, False, False, 100)
                    Count = reader.pLTPathArray.Count
                    For Each obj In reader.pLTPathArray
                        If obj.pTipo = clsDocumentos.LTPath.eTipo.Fichero Then
                            BorrarFichero(obj.pFichero, obj.pId)
                        Else
                            BorrarDirectorio(obj.pFichero, obj.pId)
                        End If
                    Next
                End While
            End If
            ' The drive itself is deleted by id; success is 204 with no body.
            rest.FullRequestNoBody("DELETE", "/drive/v3/drives/" & idUnidadCompartida)
            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If
            If rest.ResponseStatusCode = 403 Then
                Throw New ExcepcionUnidadCompartidaBorrarTieneHijos()
            End If
            If rest.ResponseStatusCode <> 204 Then
                ExcepcionGenerica()
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Finds a shared drive's id by exact name through a row filter on the list from getListDrive.
    ''' No match throws ExcepcionNoExisteUnidadCompartida; when several drives share the name, the
    ''' first row's id is returned. The name is put between single quotes in the filter expression.
    ''' </summary>
    Public Function getDrive_id(ByVal unidad As String) As String
        Dim v As DataView

        v = getListDrive.Tables(0).DefaultView
        v.RowFilter = "NAME='" & unidad & "'"
        If v.Count <= 0 Then
            Throw New ExcepcionNoExisteUnidadCompartida()
        ElseIf v.Count > 1 Then
            getDrive_id = v.Item(0)("ID")
            Exit Function
        Else
            getDrive_id = v.Item(0)("ID")
        End If
    End Function
    ''' <summary>
    ''' Collects the shared drives visible to the user into a DataSet with one DRIVES table of NAME
    ''' and ID, asking for 100 per page and following nextPageToken. A 400 on the first request is
    ''' read as having no shared drives and throws ExcepcionNoExisteUnidadCompartida; other errors
    ''' throw through ExcepcionGenerica. Paging jumps to Fin when the token read equals the one
    ''' already held, or when no token remains.
    ''' </summary>
    Public Function getListDrive() As DataSet
        Try

            Dim nextPageToken As String = ""
            ClearRest()
            Dim PageSize As Integer = 100

            ' useDomainAdminAccess=false keeps the list to drives the user is a member of, rather
            ' than every drive of the domain.
            rest.AddQueryParam("useDomainAdminAccess", "false")
            rest.AddQueryParam("pageSize", PageSize.ToString)

            Dim versionJson As New Chilkat.JsonObject()
            versionJson.EmitCompact = False


            Dim jsonResponse As String = rest.FullRequestNoBody("GET", "/drive/v3/drives")
            versionJson.Load(jsonResponse)

            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                'si no hay unidades compartidas => 400 Bad request
                If rest.ResponseStatusCode = 400 Then
                    Throw New ExcepcionNoExisteUnidadCompartida
                End If
                ExcepcionGenerica()
            End If

            Dim oDataSet As New DataSet("DRIVES")
            Dim oDataTableDocumentos As DataTable = oDataSet.Tables.Add("DRIVES")
            oDataTableDocumentos.Columns.Add("NAME", System.Type.GetType("System.String"))
            oDataTableDocumentos.Columns.Add("ID", System.Type.GetType("System.String"))

            Dim v As Integer = versionJson.SizeOfArray("drives")
            Dim k As Integer = 0
            Dim i As Integer = 1

            'Si vienen registros los escribe
            Dim bSeguir As Boolean = rest.LastMethodSuccess = True And rest.ResponseStatusCode = 200
            While bSeguir
                versionJson.Load(jsonResponse)
                v = versionJson.SizeOfArray("drives")
                k = 0
                While k < v
                    ' versionJson.I fills the i placeholder in "drives[i]". The loop counter is k,
                    ' while this method's own variable i counts pages and has nothing to do with
                    ' the placeholder.
                    versionJson.I = k
                    Dim row As DataRow = oDataTableDocumentos.Rows.Add()
                    row("NAME") = versionJson.StringOf("drives[i].name")
                    row("ID") = versionJson.StringOf("drives[i].id")
                    k += 1
                End While

                ' i is 1 only for the first page, so the first token read is always followed;
                ' later pages continue only while a token is held.
                If nextPageToken <> "" Or i = 1 Then
                    If nextPageToken <> versionJson.StringOf("nextPageToken") Then
                        nextPageToken = versionJson.StringOf("nextPageToken")
                    Else
                        GoTo Fin
                    End If

                    ' The page token is added to the parameters left from the previous request, so
                    ' pageSize and the admin flag go again with it.
                    rest.AddQueryParam("pageToken", nextPageToken)
                    jsonResponse = rest.FullRequestNoBody("GET", "/drive/v3/drives")
                    i += 1
                    If versionJson.StringOf("nextPageToken") IsNot Nothing Then
                        nextPageToken = versionJson.StringOf("nextPageToken")
                    Else
                        GoTo Fin
                    End If
                Else
                    GoTo Fin
                End If
            End While

Fin:
            Return oDataSet

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Switches this instance to another shared drive by name, and every later request carries its
    ''' id as driveId. The id is returned. An unknown name throws inside getDrive_id before the
    ''' field changes.
    ''' </summary>
    Public Function SetUnidadCompartida(ByVal UnidadCompartida As String) As String
        _IdUnidadDrive = getDrive_id(UnidadCompartida)
        Return _IdUnidadDrive
    End Function

    ''' <summary>
    ''' Deletes a file by id. The id is resolved from strRuta, within idFolderParent when that is
    ''' given, only when IdFile is empty. Success is 204, and the file is removed outright rather
    ''' than moved to the trash.
    ''' </summary>
    Public Sub BorrarFichero(ByVal strRuta As String, Optional ByVal IdFile As String = "", Optional ByVal idFolderParent As String = "")
        Try
            If IdFile = "" Then
                If idFolderParent <> "" Then
                    IdFile = GetIdFile_Path(strRuta, idFolderParent)
                Else
                    IdFile = GetIdFile_Path(strRuta)
                End If
            End If

            ClearRest()
            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If

            Dim strRutaFichero As New Chilkat.StringBuilder
            strRutaFichero.Append("/drive/v3/files/")
            strRutaFichero.Append(IdFile)
            rest.FullRequestNoBody("DELETE", strRutaFichero.GetAsString)

            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 204 Then
                ExcepcionGenerica()
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Grants writer access on idFile to one user by email through a permissions POST, then fetches
    ''' the file's webViewLink with a second request. Returns a miDocumento built from the link, the
    ''' new permission's id and the file id; that permission id is what DescompartirFichero needs
    ''' later. sendNotificationEmail=false is added only on a shared drive, so elsewhere Drive's
    ''' default notification applies.
    ''' </summary>
    Public Function CompartirFichero(ByVal idFile As String, ByVal CorreoCompartido As String) As clsDocumentos.miDocumento
        Try
            ClearRest()
            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
                rest.AddQueryParam("sendNotificationEmail", "false")
            End If

            Dim json As New Chilkat.JsonObject()

            ' Role writer lets the user edit, and type user ties the permission to the single
            ' email address given.
            json.AppendString("role", "writer")
            json.AppendString("type", "user")
            json.AppendString("emailAddress", CorreoCompartido)

            Dim strJson As New Chilkat.StringBuilder
            json.EmitSb(strJson)
            rest.AddHeader("Content-Type", "application/json")

            Dim strJsonResponse As New Chilkat.StringBuilder
            rest.FullRequestSb("POST", "/drive/v3/files/" & idFile & "/permissions", strJson, strJsonResponse)
            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If
            Dim versionJson As New Chilkat.JsonObject
            versionJson.LoadSb(strJsonResponse)

            Dim strIdPermiso As String = versionJson.StringOf("id")

            Dim strLink As String = GetLinkFile(idFile)

            Return New clsDocumentos.miDocumento(strLink, strIdPermiso, idFile)
        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Removes one permission from a file by the permission's id; success is 204.
    ''' </summary>
    Public Sub DescompartirFichero(ByVal idFile As String, ByVal idPermiso As String)
        Try
            ClearRest()

            rest.AddQueryParam("includeTeamDriveItems", "true")
            rest.AddQueryParam("supportsTeamDrives", "true")
            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
            End If

            Dim sbRequest As New Chilkat.StringBuilder
            ' FullRequestNoBodySb writes the reply body into sbRequest, which is empty for a 204.
            Dim success As Boolean = rest.FullRequestNoBodySb("DELETE", "/drive/v3/files/" & idFile & "/permissions/" & idPermiso, sbRequest)

            If Not success Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 204 Then
                ExcepcionGenerica()
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Changes an existing permission to reader and sets the fixed expirationTime literal from the
    ''' body; the reply is loaded but nothing is read from it.
    ''' </summary>
    Public Sub SetExpirationTimeFile(ByVal idFile As String, ByVal IdPermiso As String)
        Try
            ClearRest()
            Dim json As New Chilkat.JsonObject()

            json.AppendString("role", "reader")
            json.AppendString("expirationTime", "2019-10-19T21:59:59.000Z")
            Dim sbJson As New Chilkat.StringBuilder
            json.EmitSb(sbJson)

            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If

            rest.AddHeader("Content-Type", "application/json")
            Dim sbResult As New Chilkat.StringBuilder
            rest.FullRequestSb("PATCH", "/drive/v3/files/" & idFile & "/permissions/" & IdPermiso, sbJson, sbResult)
            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If

            Dim versionJson As New Chilkat.JsonObject

            versionJson.LoadSb(sbResult)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Requests the file with an explicit fields list and returns its webViewLink, the browser link
    ''' that CompartirFichero, AsignarPermisos and AsignarPropietario use.
    ''' </summary>
    Public Function GetLinkFile(ByVal idFile As String) As String
        Try
            ClearRest()
            Dim strRuta As New Chilkat.StringBuilder

            strRuta.Append("/drive/v3/files/")
            strRuta.Append(idFile)
            ' Of all the members requested, only webViewLink is read from the reply.
            Dim strProperties As String = ("appProperties,capabilities,contentHints,createdTime,description,explicitlyTrashed,fileExtension,folderColorRgb,fullFileExtension,headRevisionId,iconLink,id,imageMediaMetadata,isAppAuthorized,kind,lastModifyingUser,md5Checksum,mimeType,modifiedByMeTime,modifiedTime,name,originalFilename,ownedByMe,owners,parents,permissions,properties,quotaBytesUsed,shared,sharedWithMeTime,sharingUser,size,spaces,starred,thumbnailLink,trashed,version,videoMediaMetadata,viewedByMe,viewedByMeTime,viewersCanCopyContent,webContentLink,webViewLink,writersCanShare")
            rest.AddQueryParam("fields", strProperties)

            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If

            Dim jsonResponse As String = rest.FullRequestNoBody("GET", strRuta.GetAsString)
            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If
            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If

            Dim versionJson As New Chilkat.JsonObject
            versionJson.Load(jsonResponse)

            Return versionJson.StringOf("webViewLink")
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Grants role strPermision to strEmail on a file, or on a folder when isFolder is True,
    ''' resolving the id from strRuta unless idGoogle is given. Returns a miDocumento with the link,
    ''' the new permission id and the item id. Every exception, including failed resolution and HTTP
    ''' errors, yields Nothing.
    ''' </summary>
    Public Function AsignarPermisos(ByVal strRuta As String,
                                    ByVal strPermision As String,
                                    ByVal strEmail As String,
                                    Optional ByVal idGoogle As String = "",
                                    Optional ByVal isFolder As Boolean = False) As clsDocumentos.miDocumento
        Try
            Dim versionJson As Chilkat.JsonObject
            Dim strDocId As String
            Dim strLink As String

            If Not isFolder Then
                If idGoogle = "" Then idGoogle = GetIdFile_Path(strRuta)
            Else
                If idGoogle = "" Then idGoogle = GetIdFolder_Path(strRuta)
            End If

            ClearRest()
            Dim json As New Chilkat.JsonObject()

            Dim sbJson As New Chilkat.StringBuilder
            Dim sbJsonResult As New Chilkat.StringBuilder
            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If

            json.AppendString("role", strPermision)
            json.AppendString("type", "user")
            json.AppendString("emailAddress", strEmail)
            json.EmitSb(sbJson)
            rest.AddHeader("Content-Type", "application/json")
            rest.FullRequestSb("POST", "/drive/v3/files/" & idGoogle & "/permissions", sbJson, sbJsonResult)
            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If
            versionJson = New Chilkat.JsonObject
            versionJson.LoadSb(sbJsonResult)

            strDocId = versionJson.StringOf("id")

            strLink = GetLinkFile(idGoogle)

            Return New clsDocumentos.miDocumento(strLink, strDocId, idGoogle)

        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Lists the non-trashed children of a folder whose modifiedTime is at or after dFecha, paging
    ''' 50 at a time into the same DOCUMENTOS table shape as GetDir. The date is formatted for the
    ''' Drive query by clsDocumentos.ToRfc3339String. Unlike GetDir, the modification date column
    ''' stays null and no fields parameter is sent.
    ''' </summary>
    Public Function GetModificaciones(ByVal strRuta As String,
                                      ByVal dFecha As Date,
                                      Optional ByVal idFolderParent As String = "") As DataSet
        Try
            If idFolderParent = "" Then idFolderParent = GetIdFolder_Path(strRuta)

            Dim strShowTrashed As String = "false"
            Dim strDateFile As String = ""
            strDateFile = " and modifiedTime >= '" & clsDocumentos.ToRfc3339String(dFecha) & "'"

            Dim oDataSet As DataSet
            oDataSet = New DataSet("Documentos")
            Dim oDataTableDocumentos As DataTable = oDataSet.Tables.Add("DOCUMENTOS")
            oDataTableDocumentos.Columns.Add("FICHERO", System.Type.GetType("System.String"))
            oDataTableDocumentos.Columns.Add("FECHA_CREACION", System.Type.GetType("System.DateTime"))
            oDataTableDocumentos.Columns.Add("FECHA_MODIFICACION", System.Type.GetType("System.DateTime"))
            oDataTableDocumentos.Columns.Add("EXTENSION", System.Type.GetType("System.String"))
            oDataTableDocumentos.Columns.Add("TAMAÑO", System.Type.GetType("System.Int64"))
            oDataTableDocumentos.Columns.Add("ID", System.Type.GetType("System.String"))

            ClearRest()

            rest.AddQueryParam("pageSize", "50")

            ' Folders are not excluded here, unlike GetDir with its default bOnlyFiles.
            Dim csq As String = "'" & idFolderParent & "' in parents" & strDateFile & " and trashed = " & strShowTrashed
            rest.AddQueryParam("q", csq)

            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If

            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            Dim versionJson As New Chilkat.JsonObject
            versionJson.EmitCompact = False

            Dim jsonResponse As String = rest.FullRequestNoBody("GET", "/drive/v3/files")
            Dim nGetPage As Integer = 1

            Dim nextPageToken As String
            Dim i As Integer
            Dim n As Integer

            While rest.LastMethodSuccess = True And rest.ResponseStatusCode = 200

                versionJson.Load(jsonResponse)

                'Si vienen registros los escribe
                n = versionJson.SizeOfArray("files")
                i = 0
                While i < n
                    versionJson.I = i
                    Dim row As DataRow = oDataTableDocumentos.Rows.Add()
                    row("FICHERO") = versionJson.StringOf("files[i].name")
                    row("FECHA_CREACION") = DBNull.Value
                    row("FECHA_MODIFICACION") = DBNull.Value
                    row("EXTENSION") = New System.IO.FileInfo(versionJson.StringOf("files[i].name")).Extension
                    row("TAMAÑO") = DBNull.Value
                    row("ID") = versionJson.StringOf("files[i].id")
                    i += 1
                End While

                nextPageToken = versionJson.StringOf("nextPageToken")

                ' A missing nextPageToken on the last page ends the paging, as in GetDir.
                If versionJson.LastMethodSuccess Then
                    rest.ClearAllQueryParams()
                    rest.AddQueryParam("pageSize", "50")
                    rest.AddQueryParam("pageToken", nextPageToken)
                    rest.AddQueryParam("q", csq)
                    If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                        rest.AddQueryParam("corpora", "drive")
                        rest.AddQueryParam("driveId", _IdUnidadDrive)
                        rest.AddQueryParam("includeTeamDriveItems", "true")
                        rest.AddQueryParam("supportsTeamDrives", "true")
                    End If
                    jsonResponse = rest.FullRequestNoBody("GET", "/drive/v3/files")
                    nGetPage += 1
                Else
                    GoTo Fin
                End If
            End While

Fin:

            If Not rest.LastMethodSuccess = True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If
            Return oDataSet
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns one page of items modified at or after strFechaUTC, which goes into the query
    ''' verbatim and so must already be an RFC 3339 timestamp. With bSinPadre the parent condition
    ''' is dropped and the whole corpus is searched, though idFolderParent is still resolved from
    ''' strRuta when empty. The returned page always carries the response's nextPageToken.
    ''' </summary>
    Public Function GetModificacionesPaginado(ByVal strRuta As String,
                                              ByVal strFechaUTC As String,
                                              ByVal p_Token As String,
                                              Optional ByVal nPageSize As Integer = 50,
                                              Optional ByVal idFolderParent As String = "",
                                              Optional ByVal bSinPadre As Boolean = False) As clsDocumentos.LTDirPage
        Try
            If idFolderParent = "" Then idFolderParent = GetIdFolder_Path(strRuta)

            Dim strShowTrashed As String = "false"
            Dim strDateFile As String = ""
            strDateFile = " and modifiedTime >= '" & strFechaUTC & "'"

            ClearRest()
            rest.AddQueryParam("pageSize", nPageSize.ToString)
            If Not p_Token = "" Then
                rest.AddQueryParam("pageToken", p_Token)
            End If

            Dim csq As String
            If bSinPadre Then
                csq = "trashed = " & strShowTrashed & strDateFile
            Else
                csq = "'" & idFolderParent & "' in parents" & strDateFile & " and trashed = " & strShowTrashed
            End If

            rest.AddQueryParam("q", csq)

            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If
            rest.AddQueryParam("fields", "*")

            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If


            Dim versionJson As New Chilkat.JsonObject()
            versionJson.EmitCompact = False


            Dim jsonResponse As String = rest.FullRequestNoBody("GET", "/drive/v3/files")


            Dim i As Integer
            Dim n As Integer

            Dim objReturn As clsDocumentos.LTDirPage

            If rest.LastMethodSuccess = True And rest.ResponseStatusCode = 200 Then

                versionJson.Load(jsonResponse)

                'Si vienen registros los escribe
                n = versionJson.SizeOfArray("files")
                i = 0

                p_Token = versionJson.StringOf("nextPageToken")

                objReturn = New clsDocumentos.LTDirPage(p_Token)
                While i < n
                    versionJson.I = i
                    Dim fichero As New clsDocumentos.LTPath(versionJson.StringOf("files[i].name"),
                                                            Nothing,
                                                            Nothing,
                                                            New System.IO.FileInfo(versionJson.StringOf("files[i].name")).Extension,
                                                            0,
                                                            versionJson.StringOf("files[i].id"),
                                                            IIf(versionJson.StringOf("files[i].mimeType") = "application/vnd.google-apps.folder",
                                                                clsDocumentos.LTPath.eTipo.Directorio,
                                                                clsDocumentos.LTPath.eTipo.Fichero))

                    objReturn.AddLTPath(fichero)
                    i += 1
                End While

            End If

            If Not rest.LastMethodSuccess = True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If
            Return objReturn

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Asks Drive for the change-feed start token of one shared drive, the token GetChangesPaginado
    ''' then reads from; a non-200 reply throws through ExcepcionGenerica.
    ''' </summary>
    Public Function GetStartPageToken(ByVal p_IdDrive As String) As String
        ClearRest()

        ' supportsAllDrives=true is needed for Drive to accept a shared drive id on this call.
        rest.AddQueryParam("driveId", p_IdDrive)
        rest.AddQueryParam("supportsAllDrives", "true")

        If rest.LastMethodSuccess <> True Then
            Throw New ExcepcionGenericaDrive(rest.LastErrorText)
        End If

        Dim versionJson As New Chilkat.JsonObject()
        versionJson.EmitCompact = False

        Dim jsonResponse As String = rest.FullRequestNoBody("GET", "/drive/v3/changes/startPageToken")

        If rest.LastMethodSuccess <> True Then
            Throw New ExcepcionGenericaDrive(rest.LastErrorText)
        End If

        If rest.ResponseStatusCode = 200 Then
            versionJson.Load(jsonResponse)
            Return versionJson.StringOf("startPageToken")
        Else
            ExcepcionGenerica()
        End If
    End Function

    ''' <summary>
    ''' Reads one page of the change feed from p_Token, optionally limited to one drive. Each change
    ''' becomes an LTChange with file name, change time, file id, folder or file type, a deleted
    ''' flag and the parents text. The page carries the response's nextPageToken.
    ''' </summary>
    Public Function GetChangesPaginado(ByVal p_Token As String,
                                       Optional ByVal p_IdDrive As String = "",
                                       Optional ByVal nPageSize As Integer = 50) As clsDocumentos.LTDirPageChanges
        Try

            ClearRest()

            rest.AddQueryParam("pageSize", nPageSize.ToString)
            If Not p_Token = "" Then
                rest.AddQueryParam("pageToken", p_Token)
            End If

            rest.AddQueryParam("fields", "*")
            If Not p_IdDrive = "" Then
                rest.AddQueryParam("driveId", p_IdDrive)
            End If

            ' includeItemsFromAllDrives and includeRemoved make the feed report shared-drive items
            ' and removals, which the deleted flag below depends on.
            rest.AddQueryParam("includeItemsFromAllDrives", "true")
            rest.AddQueryParam("includeRemoved", "true")
            rest.AddQueryParam("supportsTeamDrives", "true")

            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            Dim versionJson As New Chilkat.JsonObject()
            versionJson.EmitCompact = False


            Dim jsonResponse As String = rest.FullRequestNoBody("GET", "/drive/v3/changes")


            Dim i As Integer
            Dim n As Integer

            Dim objReturn As clsDocumentos.LTDirPageChanges

            If rest.LastMethodSuccess = True And rest.ResponseStatusCode = 200 Then

                versionJson.Load(jsonResponse)

                'Si vienen registros los escribe
                n = versionJson.SizeOfArray("changes")
                i = 0

                p_Token = versionJson.StringOf("nextPageToken")

                objReturn = New clsDocumentos.LTDirPageChanges(p_Token)
                While i < n
                    versionJson.I = i

                    Dim StrParent As String = ""
                    Try
                        ' parents keeps its JSON array text, and an exception while reading it
                        ' falls back to "".
                        StrParent = versionJson.StringOf("changes[i].file.parents")
                    Catch ex As Exception
                        StrParent = ""
                    End Try

                    Dim bEliminado As Boolean = False
                    ' A change counts as deleted when Drive reports it removed or the file is
                    ' trashed; Chilkat returns both booleans as the text "true".
                    If versionJson.StringOf("changes[i].removed") = "true" Or versionJson.StringOf("changes[i].file.trashed") = "true" Then
                        bEliminado = True
                    End If

                    objReturn.AddLTChanges(New clsDocumentos.LTChange(versionJson.StringOf("changes[i].file.name"),
                                                            versionJson.StringOf("changes[i].time"),
                                                            versionJson.StringOf("changes[i].fileId"),
                                                            IIf(versionJson.StringOf("changes[i].file.mimeType") = "application/vnd.google-apps.folder",
                                                                clsDocumentos.LTPath.eTipo.Directorio,
                                                                clsDocumentos.LTPath.eTipo.Fichero),
                                                                bEliminado, StrParent))
                    i += 1
                End While

            End If
            If Not rest.LastMethodSuccess = True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If
            Return objReturn

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Changes an existing permission's role with transferOwnership=true, the flag Drive requires
    ''' when the new role is owner. Returns True only when both the PATCH and the later link lookup
    ''' succeed; any exception gives False.
    ''' </summary>
    Public Function AsignarPropietario(ByVal strPermision As String, ByVal idFile As String, Optional ByVal idPermission As String = "") As Boolean
        Try
            ClearRest()
            Dim json As New Chilkat.JsonObject()

            Dim sbJson As New Chilkat.StringBuilder
            Dim sbJsonResult As New Chilkat.StringBuilder
            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If
            rest.AddQueryParam("transferOwnership", "true")
            json.AppendString("role", strPermision)
            json.EmitSb(sbJson)
            rest.AddHeader("Content-Type", "application/json")

            rest.FullRequestSb("PATCH", "/drive/v3/files/" & idFile & "/permissions/" & idPermission, sbJson, sbJsonResult)
            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode <> 200 Then
                ExcepcionGenerica()
            End If
            Dim versionJson As New Chilkat.JsonObject
            versionJson.LoadSb(sbJsonResult)

            Dim strIdPermiso As String = versionJson.StringOf("id")

            Dim strLink = GetLinkFile(idFile)
            Dim objDocto As New clsDocumentos.miDocumento(strLink, strIdPermiso, idFile)

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Resets parts, headers and query parameters of the shared rest object, keeping the connection
    ''' and the OAuth2 settings; the request methods call it first so nothing from the previous
    ''' request is sent again.
    ''' </summary>
    Private Sub ClearRest()
        rest.ClearAllParts()
        rest.ClearAllHeaders()
        rest.ClearAllQueryParams()
    End Sub

    ''' <summary>
    ''' Always throws ExcepcionGenericaDrive: for a status from 400 to 500 inclusive the message is
    ''' the HTTP status text, and otherwise it is Chilkat's last error text. A 404 thus gives the
    ''' status text and a 503 the library text. Callers put it after failed checks, so the code that
    ''' follows the call is not reached.
    ''' </summary>
    Private Sub ExcepcionGenerica()
        If rest.ResponseStatusCode >= 400 And rest.ResponseStatusCode <= 500 Then
            Throw New ExcepcionGenericaDrive(rest.ResponseStatusText)
        Else
            Throw New ExcepcionGenericaDrive(rest.LastErrorText)
        End If
    End Sub

    ''' <summary>
    ''' Finds the longest prefix of strRuta with a cached id, starting with the whole path and
    ''' cutting the last segment each time. Example: for "A\B\C" with only "A\B" cached, it looks up
    ''' "A\B\C" and then "A\B", giving miFolder(id of A\B, "A\B"). Each step opens its own
    ''' connection. Any database error returns an empty miFolder.
    ''' </summary>
    Public Function GetId_PathCache(ByVal strRuta As String) As miFolder
        Try
            Dim strId As String = ""
            Dim strPath As String = strRuta
            ' strId stays "" until a row is found, so the loop ends either at Exit While or by the
            ' exception from Substring.
            While strId = ""
                Using connection As OleDbConnection = New OleDbConnection(_ConnectionString)
                    connection.Open()

                    Dim command As OleDbCommand = New OleDbCommand
                    command.Connection = connection
                    command.CommandType = CommandType.Text

                    command.CommandText = "SELECT id FROM PathCache WHERE path=?"
                    command.Parameters.AddWithValue("path", strPath)
                    Dim dataAdapter As OleDbDataAdapter = New OleDbDataAdapter(command)
                    Dim dataSet As DataSet = New DataSet
                    dataAdapter.Fill(dataSet, "PathCache")
                    If dataSet.Tables(0).Rows.Count > 0 Then
                        strId = dataSet.Tables(0).Rows(0).Item("id")
                    End If
                End Using
                If strId <> "" Then Exit While
                ' LastIndexOf gives -1 once no backslash remains, and Substring(0, -1) then
                ' throws, which the Catch turns into an empty miFolder.
                strPath = strPath.Substring(0, strPath.LastIndexOf("\"))
            End While
            If strId <> "" Then
                Return New miFolder(strId, strPath)
            Else
                Return New miFolder("", "")
            End If

        Catch ex As Exception
            Return New miFolder("", "")
        End Try
    End Function
    ''' <summary>
    ''' Resolves a backslash folder path to a Drive id one segment at a time; each segment must be a
    ''' non-trashed folder of that name inside the previous one. Without idInicial and with the
    ''' cache on, the walk starts after the longest cached prefix, and a fully cached path returns
    ''' without any request. Each segment found from Drive is written to PathCache under its path so
    ''' far. A missing segment returns "", and a failed request throws.
    ''' </summary>
    Public Function GetIdFolder_Path(ByVal pathFichero As String, Optional ByVal idInicial As String = "") As String
        'busca la ruta
        Dim tablaLlamadas = pathFichero.Split("\")
        Dim idPadre As String = idInicial

        Dim objFolder As miFolder
        Dim n As Integer = 0
        Dim rutaPadre As String = ""

        If idPadre = "" Then
            If _CacheActivo Then
                objFolder = GetId_PathCache(pathFichero)
                idPadre = objFolder.mIdFolder
                If objFolder.mRutaFolder <> "" Then
                    ' n counts the cached segments so the For loop skips them: a cached "A\B"
                    ' gives 2, and the walk resumes at the third segment with idPadre set to the
                    ' cached id.
                    n = objFolder.mRutaFolder.Split("\").Length
                    rutaPadre = objFolder.mRutaFolder
                End If
                If objFolder.mRutaFolder = pathFichero Then
                    Return objFolder.mIdFolder
                End If
            End If
        End If

        ' rutaPadre grows by one segment per pass, and TrimStart removes the leading backslash
        ' added when it started empty.
        For i As Integer = n To tablaLlamadas.Length - 1
            rutaPadre = rutaPadre & "\" & tablaLlamadas(i)
            rutaPadre = rutaPadre.TrimStart("\")
            ClearRest()
            If _IdUnidadDrive <> "" And _IdUnidadDrive <> "root" Then
                rest.AddQueryParam("corpora", "drive")
                rest.AddQueryParam("driveId", _IdUnidadDrive)
                rest.AddQueryParam("includeTeamDriveItems", "true")
                rest.AddQueryParam("supportsTeamDrives", "true")
            End If

            rest.AddQueryParam("pageSize", "50")
            ' The first segment is searched in the drive itself; for My Drive _IdUnidadDrive is
            ' "root", which the Drive query accepts as the root folder's alias.
            If i = 0 And idInicial = "" Then
                rest.AddQueryParam("q", "'" & _IdUnidadDrive & "' in parents and name='" & tablaLlamadas(i) & "' and mimeType='application/vnd.google-apps.folder' and trashed = false")
            Else
                rest.AddQueryParam("q", "'" & idPadre & "' in parents and name='" & tablaLlamadas(i) & "' and mimeType='application/vnd.google-apps.folder' and trashed = false ")
            End If
            Dim versionJson As New Chilkat.JsonObject()
            versionJson.EmitCompact = False


            Dim jsonResponse As String = rest.FullRequestNoBody("GET", "/drive/v3/files")

            ' Transport failures throw here and a non-200 status throws below, so an empty result
            ' from this loop means a segment was not found.
            If rest.LastMethodSuccess <> True Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            If rest.ResponseStatusCode = 200 Then
                versionJson.Load(jsonResponse)
                If versionJson.SizeOfArray("files") >= 1 Then
                    ' With several folders of the same name, the first in Drive's listing is taken
                    ' and cached.
                    idPadre = versionJson.StringOf("files[0].id")
                    SetId_Path(rutaPadre, idPadre)
                Else
                    Return ""
                End If
            Else
                ExcepcionGenerica()
            End If

        Next
        Return idPadre
    End Function
    ''' <summary>
    ''' Only resolves the path, which with the cache on stores each segment's id in PathCache; the
    ''' id itself is discarded.
    ''' </summary>
    Public Sub GetDir(ByVal strRuta As String)
        'busca la ruta
        Dim idPadre As String = GetIdFolder_Path(strRuta)


    End Sub

    ''' <summary>
    ''' Reads access_token from a stored token JSON, asks the OAuth2 v1 userinfo endpoint for the
    ''' account and returns its email. It is Shared and uses its own Http object, so it needs
    ''' neither an instance nor the rest connection.
    ''' </summary>
    Public Shared Function GetEmail(ByVal strJson As String) As String
        Dim strTokenRefresh As String
        Dim http As Chilkat.Http
        Dim json As Chilkat.JsonObject
        Dim strJsonResponse As String

        Dim ubUrl As UriBuilder
        Dim strClientSecret As String
        Dim urlCompleta As String
        Dim strResponse As HttpResponse

        Try
            http = New Chilkat.Http
            json = New Chilkat.JsonObject
            json.Load(strJson)

            http.AuthToken = json.StringOf("access_token")
            ubUrl = New UriBuilder("https://www.googleapis.com/oauth2/v1/userinfo")
            strClientSecret = "YOUR_API_KEY"
            ' The token goes both as bearer header and as access_token query parameter, and fields
            ' limits the reply to email, id and verified_email.
            ubUrl.Query = "access_token=" & json.StringOf("access_token") & "&fields=email%2Cid%2Cverified_email&key=" & strClientSecret
            urlCompleta = ubUrl.Uri.AbsoluteUri
            strResponse = http.QuickGetObj(urlCompleta)
            json.Load(strResponse.BodyStr)
            json.EmitCompact = False

            Return json.StringOf("email")

        Catch ex As Exception
            Throw
        End Try
    End Function

#Region "Eventos"
    ''' <summary>
    ''' Raised by GuardarFicheroStream after each uploaded chunk and by DescargarFicheroStream while
    ''' the download task runs; handlers run on the calling thread.
    ''' </summary>
    Public Event Progreso(nPart As Long, nTotalParts As Long, nbytesUploaded As Long, TotalBytes As Long)
    ''' <summary>
    ''' Raised only by DescargarFicheroStream; setting cancel to True in a handler cancels the
    ''' download, and that method then returns "".
    ''' </summary>
    Public Event Abortar(ByRef cancel As Boolean)
#End Region

#Region "Excepciones"
    ''' <summary>
    ''' Thrown by ExcepcionGenerica and on Chilkat transport failures, carrying either the HTTP
    ''' status text or the library's error text.
    ''' </summary>
    Public Class ExcepcionGenericaDrive
        Inherits Exception
        Public Sub New(mensaje As String)
            MyBase.New(mensaje)
        End Sub
        Public Sub New(mensaje As String, inner As System.Exception)
            MyBase.New(mensaje, inner)
        End Sub
        Public Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class
    Public Class ExcepcionSinConexion
        Inherits Exception
        Public Sub New()
            MyBase.New("No se ha podido acceder al servidor de Google Drive.")
        End Sub
        Public Sub New(mensaje As String)
            MyBase.New(mensaje)
        End Sub
        Public Sub New(mensaje As String, inner As System.Exception)
            MyBase.New(mensaje, inner)
        End Sub
        Public Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class
    Public Class ExcepcionSinIdCarpetaPadre
        Inherits Exception
        Public Sub New()
            MyBase.New("No se ha encontrado el Id de la carpeta padre.")
        End Sub
        Public Sub New(mensaje As String)
            MyBase.New(mensaje)
        End Sub
        Public Sub New(mensaje As String, inner As System.Exception)
            MyBase.New(mensaje, inner)
        End Sub
        Public Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class
    ''' <summary>
    ''' Thrown by getDrive_id when no drive has the name, and by getListDrive on a 400 reply.
    ''' </summary>
    Public Class ExcepcionNoExisteUnidadCompartida
        Inherits Exception
        Public Sub New()
            MyBase.New("La unidad compartida especificada no existe.")
        End Sub
        Public Sub New(mensaje As String)
            MyBase.New(mensaje)
        End Sub
        Public Sub New(mensaje As String, inner As System.Exception)
            MyBase.New(mensaje, inner)
        End Sub
        Public Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class
    Public Class ExcepcionExistenVariasUnidadesCompartidadas
        Inherits Exception
        Public Sub New()
            MyBase.New("Existen varias unidades compartidas con el mismo nombre.")
        End Sub
        Public Sub New(mensaje As String)
            MyBase.New(mensaje)
        End Sub
        Public Sub New(mensaje As String, inner As System.Exception)
            MyBase.New(mensaje, inner)
        End Sub
        Public Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class
    ''' <summary>
    ''' Thrown by BorrarUnidadCompartidaPorId when deleting the drive returns 403.
    ''' </summary>
    Public Class ExcepcionUnidadCompartidaBorrarTieneHijos
        Inherits Exception
        Public Sub New()
            MyBase.New("La Unidad compartida no se puede borrar mientras no este vacía.")
        End Sub
        Public Sub New(mensaje As String)
            MyBase.New(mensaje)
        End Sub
        Public Sub New(mensaje As String, inner As System.Exception)
            MyBase.New(mensaje, inner)
        End Sub
        Public Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Pair returned by GetId_PathCache: the cached id and the path prefix it belongs to, both
    ''' empty when no prefix was found.
    ''' </summary>
    Public Class miFolder
        Public Sub New(IdFolder As String, RutaFolder As String)
            mIdFolder = IdFolder
            mRutaFolder = RutaFolder
        End Sub
        Public mIdFolder As String
        Public mRutaFolder As String
    End Class
End Class
