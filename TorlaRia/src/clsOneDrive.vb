Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.IO
Imports Chilkat
Imports System.Net.Mail
Imports System.Threading
Imports System.Text

''' <summary>
''' Wraps one user's OneDrive through Microsoft Graph. Every request authenticates with _Token,
''' which is fixed at construction, so renewing a token does not change the token an existing
''' instance sends.
''' </summary>
Public Class clsOneDrive

	Private _Token As String = ""
    Private m_bCancel As Boolean= False
    Private rest As New Rest()
    Private oauth2 = New OAuth2()
    Private m_strRefreshToken As String

    'Constructor con autenticación explícita o automática
    Sub New(Token As String)

        ' Chilkat must be unlocked before any of its objects is used; a failed unlock stops
        ' construction.
        Dim glob As New Chilkat.[Global]()
        If Not glob.UnlockBundle("YOUR_CHILKAT_UNLOCK_CODE") Then
            Throw New ExcepcionSinConexion(glob.LastErrorText)
        End If
        ' An empty Token starts the interactive browser sign-in, which blocks for up to 30
        ' seconds.
        If Token <> "" Then
            _Token = Token
        Else
            _Token = GetToken()
        End If

        ' The shared rest connection uses TLS on port 443 and reconnects automatically. The
        ' methods below build their own Http or Rest objects with _Token instead.
        If Not rest.Connect("graph.microsoft.com", 443, True, True) Then
            Throw New ExcepcionSinConexion(rest.LastErrorText)
        End If

        ' Provide the access token to be used for the REST API calls.
        oauth2.AccessToken = _Token
        rest.SetAuthOAuth2(oauth2)

    End Sub

#Region "Constructor"

    ''' <summary>
    ''' Holds the last refresh token from sign-in or renewal; it is Nothing until one of them
    ''' succeeds.
    ''' </summary>
    Public ReadOnly Property pRefreshToken As String
        Get
            Return m_strRefreshToken
        End Get
    End Property

    Public Function GetToken() As String


        Return SolicitarToken()
    End Function

    ''' <summary>
    ''' Abre el explorador predeterminado y obtendra el token codificado en el navegador (Copiarlo en el enviado en el constructor)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SolicitarToken(Optional bjSonString As Boolean = False) As String

        ' This local OAuth2 shadows the class field, so the object the constructor gave to rest is
        ' not touched here.
        Dim oauth2 As New Chilkat.OAuth2

        oauth2.ListenPort = 3017
        oauth2.AuthorizationEndpoint = "https://login.microsoftonline.com/common/oauth2/v2.0/authorize"
        oauth2.TokenEndpoint = "https://login.microsoftonline.com/common/oauth2/v2.0/token"
        oauth2.ClientId = "YOUR_CLIENT_ID"
        oauth2.ClientSecret = "YOUR_CLIENT_SECRET"
        oauth2.CodeChallenge = False
        oauth2.Scope = "openid profile offline_access user.readwrite files.readwrite"


        ' Begin the OAuth2 three-legged flow.  This returns a URL that should be loaded in a browser.
        Dim url As String
        ' StartAuth also starts the local listener, and it runs even when a refresh token is
        ' available. On failure the caller gets an empty string and no browser is opened.
        url = oauth2.StartAuth()

        If (oauth2.LastMethodSuccess = False) Then
            Return ""
        End If

        ' If a refresh token is already available, renew the access token with it.
        ' RenewAccessToken stores the new refresh token itself.
        If m_strRefreshToken <> "" Then

            Return RenewAccessToken(m_strRefreshToken, bjSonString)

        End If
        ' The application now loads the URL in a browser.
        ' The user logs into their Microsoft account and authorizes the access requested by the application.
        ' At this point, the OAuth2 object is listening in the background for the
        ' response which will contain an authorization code.
        Dim p2 As Process = Process.Start(url)
        Dim numMsElapsed As Integer
        numMsElapsed = 0
        ' Polls every 100 ms for at most 30,000 ms (300 polls). States below 3 mean the flow is
        ' still waiting; the checks below treat 3 as success, 4 as denied and 5 as failed.
        While ((numMsElapsed < 30000) And (oauth2.AuthFlowState < 3))
            oauth2.SleepMs(100)
            numMsElapsed = numMsElapsed + 100
        End While

        ' Check for a timeout...
        If (oauth2.AuthFlowState < 3) Then

            ' Cancel ends the flow that is still waiting in the background before the timeout is
            ' reported.
            oauth2.Cancel()
            Throw New ExcepcionGenericaDrive("OAuth2 Proceso cancelado.")

        End If

        ' This should never happen, but just in case...
        If (oauth2.AuthFlowState = 5) Then

            Throw New ExcepcionGenericaDrive("OAuth2 failed to complete.")

        End If

        ' Get the final response.
        If (oauth2.AuthFlowState = 4) Then

            Throw New ExcepcionGenericaDrive("OAuth2 authorization was denied.")
           
        End If

        If (oauth2.AuthFlowState <> 3) Then
            Throw New ExcepcionGenericaDrive("Error al conectar con OneDrive")
        End If

        Dim gen As Chilkat.JsonObject = New Chilkat.JsonObject()
        gen.Load(oauth2.AccessTokenResponse)

        gen.EmitCompact = False

        
        ' Some token responses give only expires_in, in seconds from now. expires_on is added as
        ' Unix seconds so the saved JSON holds an absolute expiry; for example, expires_in 3599
        ' gives the current Unix time + 3599.
        If Not gen.HasMember("expires_on") Then

            Dim dt As Chilkat.CkDateTime = New Chilkat.CkDateTime()
            dt.SetFromCurrentSystemTime()

            ' dt now contains the current UTC time.
            ' Add the number of seconds from the expires_in member.
            dt.AddSeconds(gen.IntOf("expires_in"))

            ' dt now contains the expiration time of the OAuth2 access token
            ' The Unix time string, in seconds since the Unix epoch (which is January 1, 1970)
            gen.AppendString("expires_on", dt.GetAsUnixTimeStr(False))

        End If

        ' Kept so that pRefreshToken and a later SolicitarToken call can renew without the
        ' browser.
        m_strRefreshToken = gen.StringOf("refresh_token")

        'Escribe el JSON generado en el archivo "oneDrive.Json
        Dim fac As Chilkat.FileAccess = New Chilkat.FileAccess()
        ' The path is relative to the working directory of the process. The file holds the whole
        ' token response, refresh token included.
        fac.WriteEntireTextFile("qa_data/tokens/oneDrive.json", gen.Emit(), "utf-8", False)

        ' bjSonString True returns the whole token JSON, with expires_on; False returns only the
        ' access token.
        If bjSonString = True Then
            Return gen.Emit
        Else
            Return oauth2.AccessToken
        End If


    End Function

    ' Renovar Token
    Public Function RenewAccessToken(srtRefreshToken As String, Optional bJsonString As Boolean = False) As String

        Dim q2 As Chilkat.JsonObject = New Chilkat.JsonObject()
        Dim q3 As Chilkat.CkDateTime = New Chilkat.CkDateTime()
        Dim req As Chilkat.HttpRequest = New Chilkat.HttpRequest()
        req.AddParam("grant_type", "refresh_token")
        ' Must match ListenPort 3017 in SolicitarToken.
        req.AddParam("redirect_uri", "http://localhost:3017")
        req.AddParam("client_id", "YOUR_RENEW_CLIENT_ID")
        req.AddParam("client_secret", "YOUR_RENEW_CLIENT_SECRET")
        req.AddParam("refresh_token", srtRefreshToken)
        req.AddParam("scope", "openid profile offline_access user.readwrite files.readwrite")



        Dim http As Chilkat.Http = New Chilkat.Http()
        Dim resp As Chilkat.HttpResponse = http.PostUrlEncoded("https://login.microsoftonline.com/common/oauth2/v2.0/token", req)
        ' When the POST fails or the status is not 200, nothing is returned, so callers get
        ' Nothing. A 200 reply replaces the stored refresh token with the one it carries.
        If (http.LastMethodSuccess = True) Then
            q2.Load(resp.BodyStr)
            q2.EmitCompact = False
            If (resp.StatusCode = 200) Then
                'Gestión con "expires_on".
                If Not q2.HasMember("expires_on") Then
                    ' dt now contains the current UTC time.
                    q3.SetFromCurrentSystemTime()
                    ' Add the number of seconds from the expires_in member.
                    q3.AddSeconds(q2.IntOf("expires_in"))
                    ' dt now contains the expiration time of the OAuth2 access token
                    ' The Unix time string, in seconds since the Unix epoch (which is January 1, 1970)
                    q2.AppendString("expires_on", q3.GetAsUnixTimeStr(False))
                End If
                'Capturar token para futuras sesiones.
                m_strRefreshToken = q2.StringOf("refresh_token")
                ' Same choice as SolicitarToken: the full JSON or the access token alone.
                If bJsonString = True Then
                    Return q2.Emit
                Else
                    Return q2.StringOf("access_token")
                End If
            End If

        End If
    End Function

    ''' <summary>
    ''' Revocar Token
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RevokeAccessToken() As String

        ' Provide the current access token
        Dim http As Chilkat.Http = New Chilkat.Http()
        http.AuthToken = _Token

        Dim resp As Chilkat.HttpResponse = http.PostJson("https://graph.microsoft.com/v1.0/me/revokeSignInSessions", "")
        ' 204 means the sign-in sessions were revoked, and the function then returns Nothing, as
        ' it also does on transport failure. Any other status returns the reply body as indented
        ' JSON.
        If (http.LastMethodSuccess = True) AndAlso (resp.StatusCode <> 204) Then
            Dim json As Chilkat.JsonObject = New Chilkat.JsonObject()
            json.Load(resp.BodyStr)
            json.EmitCompact = False
            Return json.Emit()
        End If

    End Function

#End Region


    ''' <summary>
    ''' Returns a DataSet with the list of files and directories of an absolute or relative path
    ''' </summary>
    ''' <param name="strRuta">Root path from which to list files and folders</param>
    ''' <param name="strContains">Pattern or extension to filter results</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LTDir(strRuta As String, strContains As String) As DataSet

        ' Provide the current access token for this REST call.
        Dim http As Chilkat.Http = New Chilkat.Http()
        http.AuthToken = _Token

        ' In Microsoft Graph, the filesystem root can be accessed via "/me/drive/root/children"
        ' If accessing a file inside a folder, specify the path to the folder relative to the filesystem root.
        ' It must begin with a "/" and be URL-encoded if it contains spaces or special characters.

        Dim sResp As String = ""
        ' Only spaces are escaped. A path like "Mis docs\Ventas" becomes "/Mis%20docs/Ventas" once
        ' the leading slash is added below.
        strRuta = strRuta.Replace(" ", "%20")
        strRuta = strRuta.Replace("\", "/")
        ' Empty or "/" lists the drive root; anything else uses the root:/path:/children form.
        If (strRuta <> "" And strRuta <> "/") Then


            If Not (strRuta.StartsWith("/")) Then
                http.SetUrlVar("item_path", "/" + strRuta)
                strRuta = "/" + strRuta
            End If

            sResp = http.QuickGetStr("https://graph.microsoft.com/v1.0/me/drive/root:" + strRuta + ":/children")
        Else
            sResp = http.QuickGetStr("https://graph.microsoft.com/v1.0/me/drive/root/children")

        End If

        If Not (http.LastMethodSuccess = True) Then
            Throw New ExcepcionGenericaDrive(http.LastErrorText)
        End If

        ' The JSON response returned for a drive children GET will look like this:
        '
        'Sample Response Body:
        '
        '{
        '    "@odata.context": "https://graph.microsoft.com/v1.0/$metadata#Collection(driveItem)",
        '    "@odata.count": 1,
        '    "value": [
        '        {
        '            "@odata.type": "#microsoft.graph.driveItem",
        '            "createdDateTime": "2020-08-15T20:14:38Z",
        '            "id": "01HGTRXAAOU77SN52455B3FEPO64RLEUCVV",
        '            "lastModifiedDateTime": "2023-04-27T10:46:45Z",
        '            "name": "ABC123.docx",
        '            "size": 1407,
        '            "webUrl": "https://contoso-my.sharepoint.example/personal/user_onmicrosoft_com/Documents/ABC123.docx",
        '            "fileSystemInfo": {
        '                "createdDateTime": "2023-04-27T10:46:44Z",
        '                "lastModifiedDateTime": "2023-04-27T10:46:45Z"
        '            },
        '            "file": {
        '                "mimeType": "application/undefined"
        '            }
        '        }
        '    ]
        '}




        Dim jsonResponse As Chilkat.JsonObject = New Chilkat.JsonObject()
        jsonResponse.EmitCompact = False
        jsonResponse.Load(sResp)


        If (http.LastStatus <> 200) Then
            Throw New ExcepcionGenericaDrive("Response status = " & http.LastStatus)
        End If

        Dim miDataset As DataSet = New DataSet("Documentos")
        Dim mtbl As DataTable = miDataset.Tables.Add("DOCUMENTOS")


        ' Add columns to the table.
        With mtbl.Columns
            .Add("FICHERO", Type.GetType("System.String"))
            .Add("FECHA_CREACION", Type.GetType("System.DateTime"))
            .Add("FECHA_MODIFICACION", Type.GetType("System.DateTime"))
            .Add("EXTENSION", Type.GetType("System.String"))
            .Add("TAMAÑO", Type.GetType("System.Int64"))
            .Add("ID", Type.GetType("System.String"))
        End With


        Dim i = 0

        ' Only the items of this single response are listed. @odata.nextLink is not followed here;
        ' LTDirPaginado handles paging.
        While (i < jsonResponse.SizeOfArray("value"))

            jsonResponse.I = i

            ' "." or "" turns filtering off. Otherwise String.Contains makes it a case-sensitive
            ' substring match on the name.
            If strContains = "." Or strContains = "" Or jsonResponse.StringOf("value[i].name").Contains(strContains) Then

                With mtbl.Rows.Add
                    .Item("ID") = jsonResponse.StringOf("value[i].id")
                    .Item("FICHERO") = jsonResponse.StringOf("value[i].name")
                    ' The creation date is always left null.
                    .Item("FECHA_CREACION") = DBNull.Value
                    .Item("FECHA_MODIFICACION") = jsonResponse.StringOf("value[i].fileSystemInfo.lastModifiedDateTime")
                    .Item("TAMAÑO") = jsonResponse.IntOf("value[i].size")
                    If jsonResponse.HasMember("value[i].file") Then
                        .Item("EXTENSION") = jsonResponse.StringOf("value[i].file.mimeType")
                    End If

                End With

            End If

            'Siguiente
            i = i + 1

        End While

        Return miDataset

    End Function

    ''' <summary>
    ''' Devuelve las parametrización del directorio con paginación, en caso de siguiente página el token devuelto contendra un valor.
    ''' </summary>
    ''' <param name="strRuta">Ruta a consultar</param>
    ''' <param name="p_Token">Siguiente token</param>
    ''' <param name="Patron">Patron de busqueda</param>
    ''' <returns>LTDirPage</returns>
    ''' <remarks></remarks>
    Public Function LTDirPaginado(strRuta As String, p_Token As String, Patron As String, idFolderParent As String, showTrashed As Boolean, bOnlyFiles As Boolean, Optional nPageSize As Integer = 50) As clsDocumentos.LTDirPage

        Dim http As New Chilkat.Http
        http.AuthToken = _Token
        http.SetUrlVar("item_path", strRuta)


        Dim resp_str As String
        Dim i As Integer = 0

        Dim jsonResponse As New Chilkat.JsonObject
        jsonResponse.EmitCompact = False


        ' It's at this point that we examine p_token to see if it is empty. If it is,
        ' this is the first call. If it is not, then it contains the next link URL
        If (p_Token = "") Then

            ' On the first call the URL is built with $top=nPageSize, 50 by default. Later calls
            ' pass the previous page's nextLink as p_Token; it already holds the path and page
            ' size, so it is requested unchanged.
            If (strRuta <> "" And strRuta <> "/") Then
                ' {$item_path} is replaced by the value given to SetUrlVar above.
                p_Token = "https://graph.microsoft.com/v1.0/me/drive/root:{$item_path}:/children?" + "$top=" + nPageSize.ToString

            Else

                p_Token = "https://graph.microsoft.com/v1.0/me/drive/root/children?" + "$top=" + nPageSize.ToString

            End If
        End If

        resp_str = http.QuickGetStr(p_Token)
        If Not (http.LastMethodSuccess = True) Then

            Throw New ExcepcionGenericaDrive(http.LastErrorText)

        End If

        jsonResponse.Load(resp_str)

        If (http.LastStatus <> 200) Then

            Throw New ExcepcionGenericaDrive("Response status = " & http.LastStatus)

        End If

        ' The member name is quoted because it contains a dot, which would otherwise be read as a
        ' path separator. On the last page the member is absent.
        p_Token = jsonResponse.StringOf("""@odata.nextLink""")
        Dim mpLTDir As New clsDocumentos.LTDirPage(p_Token)

        While (i < jsonResponse.SizeOfArray("value"))

            jsonResponse.I = i

            If Patron = "." Or Patron = "" Or jsonResponse.StringOf("value[i].name").Contains(Patron) Then


                ' The extension comes from the name and keeps its dot: "a.pdf" gives ".pdf", and a
                ' name without a dot gives an empty string. The item is a Fichero when it has a
                ' file facet, otherwise a Directorio.
                Dim pItem As New clsDocumentos.LTPath(jsonResponse.StringOf("value[i].name"),
                                                      Nothing,
                                                    jsonResponse.StringOf("value[i].fileSystemInfo.lastModifiedDateTime"),
                                                    New FileInfo(jsonResponse.StringOf("value[i].name")).Extension,
                                                    jsonResponse.IntOf("value[i].size"), jsonResponse.StringOf("value[i].id"),
                                                    IIf(jsonResponse.HasMember("value[i].file"), clsDocumentos.LTPath.eTipo.Fichero, clsDocumentos.LTPath.eTipo.Directorio))

                mpLTDir.AddLTPath(pItem)

            End If

            'Siguiente
            i += 1


        End While


        Return mpLTDir

    End Function


    Public Function CrearDirectorio(strRutaPadre As String, nombreNuevaCarpeta As String, Optional idFolderParent As String = "") As String


        Try
            Dim http As New Chilkat.Http
            http.AuthToken = _Token


            Dim j_parent As New Chilkat.JsonObject
            j_parent.EmitCompact = False


            Dim resp_str As String = ""
            'Obtener el ID de la carpeta padre.
            If strRutaPadre = "/" Or strRutaPadre = "" Then
                ' For the root, its children are listed because the root's id is taken from a
                ' child's parentReference.
                resp_str = http.QuickGetStr("https://graph.microsoft.com/v1.0/me/drive/root/children")
            Else
                If Not strRutaPadre.StartsWith("/") Then strRutaPadre = "/" & strRutaPadre

                resp_str = http.QuickGetStr("https://graph.microsoft.com/v1.0/me/drive/root:" & strRutaPadre)
            End If

            If Not (http.LastMethodSuccess = True) Then

                ' Failures are returned as text in place of an id, so callers must tell an error
                ' message from an item id themselves. Only exceptions are rethrown.
                Return (http.LastErrorText)

            End If

            j_parent.Load(resp_str)

            If (http.LastStatus <> 200) Then

                Return "Failed to get parent folder item id, status code = " & Convert.ToString(http.LastStatus)

            End If

            If strRutaPadre = "/" Or strRutaPadre = "" Then
                ' The root ("/" or empty) takes its id from the first child, so this needs at
                ' least one item already in the root.
                http.SetUrlVar("parent_item_id", j_parent.StringOf("value[0].parentReference.id"))

            Else

                http.SetUrlVar("parent_item_id", j_parent.StringOf("id"))

            End If


            'Crear nuevo directorio
            Dim json_add As New Chilkat.JsonObject
            json_add.AppendString("name", nombreNuevaCarpeta)
            ' The empty folder object is what makes the new item a folder instead of a file.
            json_add.AppendObject("folder")
            Dim resp As Chilkat.HttpResponse
            Dim p_item As String = "https://graph.microsoft.com/v1.0/me/drive/items/{$parent_item_id}/children"
            resp = http.PostJson2(p_item, "application/json", json_add.Emit)
            If Not (http.LastMethodSuccess = True) Then

                Return http.LastErrorText

            End If

            j_parent.Load(resp.BodyStr)


            ' A 201 response indicates success.
            If (resp.StatusCode <> 201) Then

                Return "Failed to create folder. Response status code = " & Convert.ToString(resp.StatusCode)

            End If
            'Generar el ID del item creado
            Return j_parent.StringOf("id")

        Catch ex As Exception

            Throw

        End Try

    End Function
    ''' <summary>
    ''' Llama al método moverItem
    ''' </summary>
    ''' <param name="strRutaOrigen"></param>
    ''' <param name="strRutaDestino"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CambiarNombreFichero(strRutaOrigen As String, strRutaDestino As String) As Boolean

        Try

            ' A rename is a move to a path with a new name. Any failure, including a thrown status
            ' error, becomes False.
            Return MoverItem(strRutaOrigen, strRutaDestino)

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Guarda en una sola petición si el fichero tiene menos de 10Mb y no es mp3, zip o bck
    ''' </summary>
    ''' <param name="strRutaOrigen"></param>
    ''' <param name="strRutaDestino"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GuardarFichero(strRutaOrigen As String, strRutaDestino As String, Optional ByVal RemplazarExistente As Boolean = True) As String

        Try

            Dim bLoaded As Boolean = False

            If Not strRutaDestino.StartsWith("/") Then
                strRutaDestino = "/" + strRutaDestino
            End If
            Dim nombreFichero = strRutaDestino.Substring(strRutaDestino.LastIndexOf("/") + 1)

            Dim bin As New Chilkat.BinData
            ' The whole file is read into memory before the size test. Files over 10 MiB
            ' (10,485,760 bytes), or with extension mp3, zip or bck compared in lower case, go to
            ' the upload session instead.
            bLoaded = bin.LoadFile(strRutaOrigen)

            'Si el tamaño del fichero es mayor a 10MB o es mp3, zip o bck

            If (bin.NumBytes / 1024 / 1024) > 10 OrElse (nombreFichero.Substring(nombreFichero.LastIndexOf(".") + 1).ToLower = "mp3" Or nombreFichero.Substring(nombreFichero.LastIndexOf(".") + 1).ToLower = "zip" Or nombreFichero.Substring(nombreFichero.LastIndexOf(".") + 1).ToLower = "bck") Then
                ' The session path reads the file again from disk in parts; bin is not used there.
                Dim pResult As String
                pResult = GuardarFicheroStream(strRutaOrigen, strRutaDestino, RemplazarExistente)
                Return pResult

            End If

            'Borrar existente.
            If RemplazarExistente = True AndAlso ExisteItem(strRutaDestino) Then
                BorrarDirOrFile(strRutaDestino)
            End If

            'Instanciar clase HTTP
            Dim http As New Chilkat.Http
            http.AuthToken = _Token

            If Not bLoaded Then
                Throw New ExcepcionGenericaDrive("Error al cargar el fichero de origen")
            End If

            'Crear Parametro HTTP
            Dim req As New Chilkat.HttpRequest
            req.HttpVerb = "PUT"
            req.Path = "/v1.0/me/drive/root:" & strRutaDestino & ":/content"
            req.LoadBodyFromBd(bin)
            req.ContentType = "application/octet-stream"

            'Enviar solicitud.
            Dim resp As Chilkat.HttpResponse = http.SynchronousRequest("graph.microsoft.com", 443, True, req)

            'Error en la petición
            If Not (http.LastMethodSuccess = True) Then
                Throw New ExcepcionGenericaDrive(http.LastErrorText)
            End If

            Dim json As Chilkat.JsonObject = New Chilkat.JsonObject()
            json.EmitCompact = False
            json.Load(resp.BodyStr)

            'La respuesta debe ser 201 (Archivo creado)
            If resp.StatusCode <> 201 Then
                ' Only 201 (created) is accepted, and the replace step above deletes any existing
                ' item so that the PUT creates a new one. On success this overload returns
                ' Nothing; only the session path returns an id.
                Throw New ExcepcionGenericaDrive("Response status = " & resp.StatusCode)
            End If

        Catch ex As Exception

            Throw

        End Try

    End Function

    ''' <summary>
    ''' Guarda en una sola petición si el fichero tiene menos de 4Mb
    ''' </summary>
    ''' <param name="ficheroOrigen"></param>
    ''' <param name="strRutaDestino"></param>
    ''' <remarks></remarks>
    Public Sub GuardarFichero(ficheroOrigen As Byte(), strRutaDestino As String, Optional ByVal RemplazarExistente As Boolean = True)

        Try

            If Not strRutaDestino.StartsWith("/") Then
                strRutaDestino = "/" + strRutaDestino
            End If
            Dim nombreFichero = strRutaDestino.Substring(strRutaDestino.LastIndexOf("/") + 1)


            'Si el tamaño del fichero es mayor a 4MB
            If ficheroOrigen.Length / 1024 > 4000 Then
                ' Arrays over 4000 KiB (4,096,000 bytes) go to the chunked session; smaller ones
                ' are sent in one PUT.
                Dim pResult As String
                pResult = GuardarFicheroStream(ficheroOrigen, strRutaDestino, RemplazarExistente)
                Exit Sub


            End If

            If RemplazarExistente = True AndAlso ExisteItem(strRutaDestino) Then
                BorrarDirOrFile(strRutaDestino)
            End If

            'Instanciar cliente HTTP
            Dim http As New Chilkat.Http
            http.AuthToken = _Token

            Dim bin As New Chilkat.BinData
            bin.AppendBinary(ficheroOrigen)

            'Crear parámetro HTTP
            Dim req As New Chilkat.HttpRequest
            req.HttpVerb = "PUT"
            req.Path = "/v1.0/me/drive/root:" & strRutaDestino & ":/content"
            req.LoadBodyFromBd(bin)
            req.ContentType = "application/octet-stream"

            'Enviar solicitud
            Dim resp As Chilkat.HttpResponse = http.SynchronousRequest("graph.microsoft.com", 443, True, req)

            If Not (http.LastMethodSuccess = True) Then
                Throw New ExcepcionGenericaDrive(http.LastErrorText)
            End If

            Dim json As Chilkat.JsonObject = New Chilkat.JsonObject()
            json.EmitCompact = False
            json.Load(resp.BodyStr)

            If resp.StatusCode <> 201 Then
                Throw New ExcepcionGenericaDrive("Response status = " & resp.StatusCode)
            End If

        Catch ex As Exception

            Throw

        End Try

    End Sub

    ''' <summary>
    ''' Guarda el archivo mediante su ruta en el destino, en esta se incluye el nombre del archivo
    ''' </summary>
    ''' <param name="strRutaOrigen">Ruta del fichero local</param>
    ''' <param name="strRutaDestino">Ruta donde se guardar incluir el nombre de fichero</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GuardarFicheroStream(strRutaOrigen As String, strRutaDestino As String, Optional ByVal RemplazarExistente As Boolean = True) As String

        Try

            If Not strRutaDestino.StartsWith("/") Then
                strRutaDestino = "/" + strRutaDestino
            End If
            Dim nombreFichero = strRutaDestino.Substring(strRutaDestino.LastIndexOf("/") + 1)

            ' With RemplazarExistente, an item already at the path is deleted first. ExisteItem
            ' reads any lookup error as absence.
            If RemplazarExistente = True AndAlso ExisteItem(strRutaDestino) Then
                'Borrar existente.
                BorrarDirOrFile(strRutaDestino)
            End If

            'Instanciar cliente HTTP.
            Dim http As New Chilkat.Http
            http.AuthToken = _Token

            Dim json As New Chilkat.JsonObject
            json.EmitCompact = False


            'Obtener la ruta donde guardar el archivo...
            Dim p_item As String = "https://graph.microsoft.com/v1.0/me/drive/root:" & strRutaDestino & ":/createUploadSession"
            ' An empty JSON body asks for a session with default options, and a 200 reply carries
            ' uploadUrl.
            Dim resp As Chilkat.HttpResponse = http.PostJson2(p_item, "application/json", "{}")

            'Error en la petición.
            If Not (http.LastMethodSuccess = True) Then
                Throw New ExcepcionGenericaDrive(http.LastErrorText)
            End If

            json.Load(resp.BodyStr)

            ' A 200 response indicates the upload session was created.
            If (resp.StatusCode <> 200) Then
                Throw New ExcepcionGenericaDrive("Response status = " & resp.StatusCode)
            End If

            'Subir datos.
            Dim ficheroLocal As New FileInfo(strRutaOrigen)
            Dim nTotalBytes As Long = ficheroLocal.Length
            ' Each part is 5 MiB (5,242,880 bytes) and numParts rounds up. A 12,000,000-byte file
            ' gives 3 parts of 5,242,880, 5,242,880 and 1,514,240 bytes.
            Dim bytesPart As Long = 5 * 1024 * 1024
            Dim numParts As Long = CType(Math.Ceiling(nTotalBytes / bytesPart), Long)

            'Progreso
            Dim pctDone As Integer = 0

            'Recuperar y modificar URL
            Dim uploadUrl As Chilkat.Url = New Chilkat.Url
            uploadUrl.ParseUrl(json.StringOf("uploadUrl"))


            Dim jResp2 As New Chilkat.JsonObject
            jResp2.EmitCompact = False


            'El path que se usa es el uploadUrl obtenido en la respuesta anterior
            Dim req As New Chilkat.HttpRequest
            req.HttpVerb = "PUT"
            ' The session's upload URL is absolute and carries its own query string. Each part is
            ' sent to its host with that path and query.
            req.Path = uploadUrl.PathWithQueryParams
            req.ContentType = "application/octet-stream"

            Dim s As New Chilkat.StringBuilder
            Dim sNumBytes As New Chilkat.StringBuilder
            Dim sContentRange As New Chilkat.StringBuilder

            ' The session's upload URL is pre-authenticated, so no bearer token goes to its host.
            http.AuthToken = ""

            'Bucle para escribir todos los bytes
            Dim numBytesLeft As Long = nTotalBytes
            ' pctDone counts the parts already sent. Each pass streams its part straight from the
            ' file at offset pctDone * bytesPart, so the file is never loaded whole. For an empty
            ' file numParts is 0 and no part is sent.
            While (pctDone < numParts)

                'Obtener el tamaño del bloque
                Dim numBytesThisPart As Long = bytesPart
                ' Only a part shorter than bytesPart is treated as the final one, and it must get
                ' 201 (item created). Every other part must get 202.
                Dim expectedResponseCode As Integer = 202
                If (numBytesLeft < numBytesThisPart) Then

                    numBytesThisPart = numBytesLeft
                    expectedResponseCode = 201

                End If

                ' Send the file contents within a given byte range.
                s.Clear()

                s.AppendInt64(pctDone * bytesPart)
                sNumBytes.Clear()
                sNumBytes.AppendInt64(numBytesThisPart)

                'Enviar bloque de datos del fichero.
                req.StreamChunkFromFile(strRutaOrigen, s.GetAsString(), sNumBytes.GetAsString())

                'Añadir list "Content-range" al HttpRequest con los valores requeridos.
                sContentRange.SetString("bytes start-end/fileSize")
                ' The range end is inclusive, hence the - 1. The third part of the 12,000,000-byte
                ' example goes out as "bytes 10485760-11999999/12000000".
                Dim nCount As Long = sContentRange.Replace("start", CType(CType(pctDone, Long) * bytesPart, String))
                nCount = sContentRange.Replace("end", CType(CType(pctDone, Long) * bytesPart + numBytesThisPart - 1, String))
                nCount = sContentRange.Replace("fileSize", CType(nTotalBytes, String))
                req.AddHeader("Content-Range", sContentRange.GetAsString())

                'Enviar HttpRequest
                resp = http.SynchronousRequest(uploadUrl.Host, 443, True, req)

                'Excepción si falla la petición.
                If Not (http.LastMethodSuccess = True) Then

                    Throw New ExcepcionGenericaDrive(http.LastErrorText)
                End If

                jResp2.Load(resp.BodyStr)

                ' A 202 response indicates success for intermediate chunks.
                ' A 201 response indicates a successful file created & chunks
                If (resp.StatusCode <> expectedResponseCode) Then

                    Throw New ExcepcionGenericaDrive("Response status = " & resp.StatusCode)
                End If

                'Siguiente conjunto de bytes a escribir
                numBytesLeft = numBytesLeft - numBytesThisPart

                ' When numParts times the current part size exceeds the file size, the event
                ' receives the bytes sent so far. Otherwise it receives the offset of the last
                ' byte sent. In the 12,000,000-byte example, parts one and two take the first
                ' form; part three takes the second and reports 11,999,999.
                If nTotalBytes < (numParts * numBytesThisPart) Then
                    RaiseEvent Progreso(pctDone, numParts, nTotalBytes - numBytesLeft, nTotalBytes)
                Else
                    RaiseEvent Progreso(pctDone, numParts, pctDone * bytesPart + numBytesThisPart - 1, nTotalBytes)
                End If

                'Siguiente.
                pctDone = pctDone + 1

            End While
            ' The id is read from the last response, the 201 that created the item.
            Return jResp2.StringOf("id")


        Catch ex As Exception

            Throw

        End Try

    End Function

    Public Function GuardarFicheroStream(FicheroOrigen As Byte(), strRutaDestino As String, Optional ByVal RemplazarExistente As Boolean = True) As String

        Try

            If Not strRutaDestino.StartsWith("/") Then
                strRutaDestino = "/" + strRutaDestino
            End If
            Dim nombreFichero = strRutaDestino.Substring(strRutaDestino.LastIndexOf("/") + 1)

            If RemplazarExistente = True AndAlso ExisteItem(strRutaDestino) Then
                'Borrar existente.
                BorrarDirOrFile(strRutaDestino)
            End If

            'Instanciar cliente HTTP.
            Dim http As New Chilkat.Http
            http.AuthToken = _Token

            Dim json As New Chilkat.JsonObject
            json.EmitCompact = False


            'Obtener la ruta donde guardar el archivo...
            Dim p_item As String = "https://graph.microsoft.com/v1.0/me/drive/root:" & strRutaDestino & ":/createUploadSession"
            Dim resp As Chilkat.HttpResponse = http.PostJson2(p_item, "application/json", "{}")

            'Error en la petición.
            If Not (http.LastMethodSuccess = True) Then
                Throw New ExcepcionGenericaDrive(http.LastErrorText)
            End If

            json.Load(resp.BodyStr)

            ' A 200 response indicates the upload session was created.
            If (resp.StatusCode <> 200) Then
                Throw New ExcepcionGenericaDrive("Response status = " & resp.StatusCode)
            End If

            'Subir datos.
            Dim nTotalBytes As Long = FicheroOrigen.Length - 1
            ' 5 * 1024 * 64 = 327,680 bytes per part, the same width as the sample range in the
            ' nextExpectedRanges comment further down.
            Dim bytesPart As Long = 5 * 1024 * 64

            'Recuperar y modificar URL
            Dim uploadUrl As Chilkat.Url = New Chilkat.Url
            uploadUrl.ParseUrl(json.StringOf("uploadUrl"))


            Dim jResp2 As New Chilkat.JsonObject
            jResp2.EmitCompact = False


            'El path que se usa es el uploadUrl obtenido en la respuesta anterior
            Dim req As New Chilkat.HttpRequest
            req.HttpVerb = "PUT"
            req.Path = uploadUrl.PathWithQueryParams
            req.ContentType = "application/octet-stream"

            Dim s As New Chilkat.StringBuilder
            Dim sNumBytes As New Chilkat.StringBuilder
            Dim sContentRange As New Chilkat.StringBuilder

            ' The session's upload URL is pre-authenticated, so no bearer token goes to its host.
            http.AuthToken = ""

            'Bucle para escribir todos los bytes
            Dim numBytesLeft As Long = FicheroOrigen.Length

            'Bloque de bytes a enviar.
            Dim bytesTest As Byte()
            'Bucle para la escritura de bytes
            Dim iByteStart As Long = 0
            ' nTotalBytes above is the index of the last byte (Length - 1), and every range in
            ' this loop is inclusive. For a 1,000,000-byte array the first request carries bytes 0
            ' to 327679, which is 327,680 bytes (the service takes fragments in 320 KiB steps), sent
            ' as "bytes 0-327679/1000000". numBytesLeft then drops from 1,000,000 to 672,320.
            Dim iByteEnd As Long = bytesPart - 1

            While (numBytesLeft > 0)


                ' Each pass makes a new read-only MemoryStream over the same array and positions
                ' it at iByteStart; the array itself is not copied.
                Dim stream As IO.MemoryStream = New IO.MemoryStream(FicheroOrigen, False)
                Dim blnValid As Boolean
                stream.Position = iByteStart
                ' A VB array declaration gives the upper bound, so this array holds iByteEnd -
                ' iByteStart + 1 bytes, the same count as the inclusive range being sent.
                bytesTest = New Byte(iByteEnd - iByteStart) {}
                stream.Read(bytesTest, 0, iByteEnd - iByteStart + 1)

                'Datos binarios del bloque.
                Dim bytesToSend As New Chilkat.BinData
                blnValid = bytesToSend.AppendBinary(bytesTest)

                ' Fijar al body los bytes recibidos
                req.LoadBodyFromBd(bytesToSend)

                'Añadir list "Content-range" con los valores necesarias para la siguiente petición.
                sContentRange.SetString("bytes start-end/fileSize")
                blnValid = sContentRange.Replace("start", iByteStart.ToString)
                blnValid = sContentRange.Replace("end", iByteEnd.ToString)
                blnValid = sContentRange.Replace("fileSize", FicheroOrigen.Length)


                req.AddHeader("Content-Range", sContentRange.GetAsString())
                ' Content-Length is the inclusive range length, so it matches the body loaded
                ' above.
                req.AddHeader("Content-Length", iByteEnd - iByteStart + 1)

                ' Enviar HttpRequest
                resp = http.SynchronousRequest(uploadUrl.Host, 443, True, req)

                'Error en la petición.
                If Not (http.LastMethodSuccess = True) Then
                    Throw New ExcepcionGenericaDrive(http.LastErrorText)
                End If

                jResp2.Load(resp.BodyStr)

                'Controlar si se ha envió éxito y enviamos la última petición
                If (resp.StatusCode <> 202) And (resp.StatusCode <> 201) Then
                    Throw New ExcepcionGenericaDrive("Response status = " & resp.StatusCode)
                End If

                ' 202 means the session still expects data. 201 means the item was created, and
                ' its metadata, including the id, is in the body returned below.
                If (resp.StatusCode = 202) Then
                    ' Actualizar cuantos bytes restan


                    numBytesLeft = numBytesLeft - (iByteEnd - iByteStart + 1)

                    If numBytesLeft > 0 Then
                        ' Wrt the '202' case only..
                        ' Determine the byte range for the next part.
                        ' Examine the ... 
                        '  "nextExpectedRanges": ["327680-655359" ]
                        ' ... member...
                        Dim nextRange As String = jResp2.StringOf("nextExpectedRanges").Replace("[", "").Replace("]", "").Replace("""", "")
                        ' An open range such as "327680-" runs to the last byte.
                        If nextRange.EndsWith("-") Then nextRange = nextRange & nTotalBytes

                        ' The next start comes from the server's nextExpectedRanges, not from a
                        ' local counter, so the loop resumes wherever the session says data is
                        ' still missing. Brackets and quotes are stripped so that a single
                        ' "start-end" pair remains for the split.
                        iByteStart = CType(nextRange.Split(New [Char]() {"-"})(0), Long)

                        'Definir fin de iteración
                        If iByteStart + bytesPart <= CDbl(nextRange.Split(New [Char]() {"-"})(1)) Then

                            ' A part holds bytesPart bytes unless the expected range ends sooner,
                            ' in which case the range end is used. With start 327680 and range
                            ' "327680-700000" the end is 655359.
                            iByteEnd = iByteStart + bytesPart - 1

                        Else

                            iByteEnd = CType(nextRange.Split(New [Char]() {"-"})(1), Long)

                        End If

                    End If

                ElseIf (resp.StatusCode = 201) Then
                    'Salir del bucle
                    numBytesLeft = 0

                End If

            End While

            Return jResp2.StringOf("id")

        Catch ex As Exception

            Throw

        End Try

    End Function

    ''' <summary>
    ''' Recupera el fichero de OneDrive a local 
    ''' </summary>
    ''' <param name="strRuta">Ruta a descargar </param>
    ''' <remarks></remarks>
    Public Function DescargarFichero(strRuta As String) As Byte()

        Try

            'Instanciar cliente HTTP
            Dim http As New Chilkat.Http
            http.AuthToken = _Token

            'Descargar ajustes.
            http.FollowRedirects = True

            'Descarga el contenido de un fichero de OneDrive en memoria.
            If Not strRuta.StartsWith("/") Then
                strRuta = "/" + strRuta
            End If
            strRuta = strRuta.Replace(" ", "%20")
            strRuta = strRuta.Replace("\", "/")

            'El método DOWNLOAD de la clase HTTP pide una clase de tipo BinData referenciado para guardar los ficheros.
            Dim BinData As New Chilkat.BinData
            ' The /content address answers with a redirect to the data, which FollowRedirects lets
            ' DownloadBd follow. The whole file ends up in memory.
            Dim url As String = "https://graph.microsoft.com/v1.0/me/drive/root:" & strRuta & ":/content"

            'Descargar archivo a formato binario.
            http.DownloadBd(url, BinData)

            'Excepción en la petición
            If Not (http.LastMethodSuccess = True) Then
                Throw New ExcepcionGenericaDrive(http.LastErrorText)
            End If

            'Estado de la descarga
            If (http.LastStatus <> 200) Then
                Throw New ExcepcionGenericaDrive("Response Status Code = " & http.LastStatus)
            End If

            'Convertir BinData al arry de bytes del documento.
            DescargarFichero = BinData.GetBinary()

        Catch ex As Exception

            Throw

        End Try

    End Function


    ''' <summary>
    ''' Proceso de descarga
    ''' </summary>
    ''' <param name="strRutaDestino">Ruta local donde ira el flujo bytes recibido.</param>
    ''' <param name="strRuta">Ruta del documento</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DescargarFicheroStream(strRutaDestino As String, strRuta As String) As String

        'Obtener ruta
        If Not strRuta.StartsWith("/") Then
            strRuta = "/" + strRuta
        End If

        'PathEncode
        strRuta = strRuta.Replace(" ", "%20")

        'Recuperar tamaño del fichero.
        Dim tamañoFichero As Long = CLng(getFileSize(strRuta, "size")("size"))

        ' This local Rest shadows the class field and is connected, redirected and disconnected
        ' within this call only. tamañoFichero above comes from a separate metadata request and
        ' feeds only the part count and progress.
        Dim rest As New Chilkat.Rest()


        ' Connect to the REST server.
        Dim bTls As Boolean = True
        Dim port As Integer = 443
        Dim bAutoReconnect As Boolean = True
        Dim bSuccess As Boolean

        bSuccess = rest.Connect("graph.microsoft.com", port, bTls, bAutoReconnect)
        If (bSuccess <> True) Then
            Throw New ExcepcionGenericaDrive(rest.LastErrorText)
        End If

        ' Provide the access token for this REST call.
        Dim oauth2 As New Chilkat.OAuth2
        oauth2.AccessToken = _Token

        rest.SetAuthOAuth2(oauth2)


        Dim resource As String
        resource = "/v1.0/me/drive/root:" + strRuta + ":/content"


        rest.SendReqNoBody("GET", resource)

        If (rest.LastMethodSuccess = False) Then
            Throw New ExcepcionGenericaDrive(rest.LastErrorText)
        End If

        ' Read the response status and header.
        Dim responseStatusCode As Integer
        responseStatusCode = rest.ReadResponseHeader()

        ' Check for redirect.
        ' The response Status-Line is: "HTTP/1.1 302 Found"
        ' The response header will contain a Location header with the URL of the content.
        If (responseStatusCode = 302) Then

            ' Read the response body.
            Dim respBody As New Chilkat.BinData
            ' The 302 body is read and discarded so the connection is clear before disconnecting.
            rest.ReadRespBd(respBody)

            ' Disconnect from the server.
            rest.Disconnect(10)
            ' Auth is cleared so the bearer token is not sent to the redirected host.
            rest.ClearAuth()

            ' Get the redirect URL.
            Dim url As Chilkat.Url
            ' RedirectUrl is taken from the Location header of the 302 just read.
            url = rest.RedirectUrl()

            ' Connect to the location where we've been redirected.
            bSuccess = rest.Connect(url.Host, url.Port, url.Ssl, True)
            If (bSuccess <> True) Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            'Método GET
            rest.SendReqNoBody("GET", url.PathWithQueryParams)

            If (rest.LastMethodSuccess = False) Then
                Throw New ExcepcionGenericaDrive(rest.LastErrorText)
            End If

            ' Read the response status and header.
            responseStatusCode = rest.ReadResponseHeader()

        End If

        ' Any response code >= 300 is an error...

        ' If we received a JSON error response body,
        ' then parse the JSON
        If (responseStatusCode >= 300) Then

            Dim responseStr As New Chilkat.StringBuilder
            bSuccess = rest.ReadRespSb(responseStr)
            If (bSuccess <> True) Then

                Throw New ExcepcionGenericaDrive(rest.LastErrorText)


            End If

            ' Parse the JSON error response body.
            Dim json As New Chilkat.JsonObject()
            json.EmitCompact = False
            json.LoadSb(responseStr)
            Throw New ExcepcionGenericaDrive("Response status = " & responseStatusCode)

        End If

        ' Each reported part is 16,384,000 bytes. A 40,000,000-byte file gives 40,000,000 /
        ' 16,384,000 ≈ 2.44, rounded to nParts = 2.
        Dim nMbPart As Long = 16384000
        Dim nParts As Long = Math.Round((tamañoFichero / nMbPart))

        ' Read the response binary body into a file..
        Dim stream As New Chilkat.Stream
        stream.SourceFilePartSize = CType(nParts, Integer)
        stream.SinkFile = strRutaDestino


        ' Read the response body asynchronously.
        Dim task As Chilkat.Task
        ' Run starts the read in the background, writing the body to strRutaDestino, so the loop
        ' below can report progress in the meantime.
        task = rest.ReadRespBodyStreamAsync(stream, True)

        Dim success As Boolean
        success = task.Run()
        If (success <> True) Then

            Throw New ExcepcionGenericaDrive(task.ResultErrorText)

        End If

        ' Loop until task is finished.
        Dim bCanceled As Boolean
        bCanceled = False
        ' Each pass waits about 200 ms (100 ms Thread.Sleep plus 100 ms SleepMs), then raises
        ' Progreso and Abortar. The part number is NumReceived / 16,384,000 rounded, so 20,000,000
        ' received bytes report part 1.
        While (task.Finished <> True)
            Thread.Sleep(100)
            RaiseEvent Progreso(CType((stream.NumReceived / nMbPart), Long), CType(nParts, Long), CType(stream.NumReceived, Long), CType(tamañoFichero, Long))
            RaiseEvent Abortar(bCanceled)
            If bCanceled Then
                task.Cancel()
                ' A cancelled download returns an empty string instead of the destination path.
                Return ""
            Else
                task.SleepMs(100)
            End If

        End While

        ' Detaches the stream from rest once the task has finished.
        rest.ClearResponseBodyStream()

        Return strRutaDestino

    End Function


    ''' <summary>
    '''  Devuelve el tamaño del fichero especificado.
    ''' </summary>
    ''' <param name="strRuta">Ruta del fichero</param>
    ''' <param name="strProperties">Propiedades a solicitar, separadas por coma (","). puede existir solo una.</param>
    ''' <returns>Devuelve un diccionario [propiedad; valor]</returns>
    ''' <remarks></remarks>
    Public Function getFileSize(strRuta As String, strProperties As String) As Dictionary(Of String, String)

        Try

            'Instanciar cliente HTTP.
            Dim http As New Chilkat.Http
            http.AuthToken = _Token

            'Solicitamos el path 
            If Not strRuta.StartsWith("/") Then
                strRuta = "/" + strRuta
            End If
            strRuta = strRuta.Replace(" ", "%20")

            'Enviar petición
            Dim resp_str As String = http.QuickGetStr("https://graph.microsoft.com/v1.0/me/drive/root:" & strRuta)

            'Error en la petición
            If Not (http.LastMethodSuccess = True) Then
                Throw New ExcepcionGenericaDrive(http.LastErrorText)
            End If

            Dim jsonResponse As New Chilkat.JsonObject
            jsonResponse.EmitCompact = False
            jsonResponse.Load(resp_str)

            'El estado de la petición debe ser 200 
            If http.LastStatus <> 200 Then
                Throw New ExcepcionGenericaDrive("Response status = " & http.LastStatus)
            End If

            'Diccionario done iremos asignando las propiedades y su valor.
            Dim informacionFichero As New Dictionary(Of String, String)

            ' Each comma-separated name becomes a key exactly as written, so "size, name" gives
            ' the key " name" with its space. A name repeated in strProperties makes
            ' Dictionary.Add throw.
            Dim listaPropiedades As String() = strProperties.Split(",")
            For Each props In listaPropiedades
                ' Values are kept as strings; callers convert them, as DescargarFicheroStream does
                ' with CLng on "size".
                informacionFichero.Add(props, jsonResponse.StringOf(props))

            Next

            Return informacionFichero

        Catch ex As Exception

            Throw

        End Try

    End Function

    ''' <summary>
    ''' Crear URL para compartir
    ''' </summary>
    ''' <param name="strRutaFichero">Ruta del archivo almacenado en OneDrive para generar el URL</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CompartirFichero(strRutaFichero As String, Optional type As eTypeOpen = clsOneDrive.eTypeOpen.View, Optional nHoursExpiration As Integer = 0) As clsDocumentos.miDocumento

        Try

            Dim http As New Chilkat.Http
            http.AuthToken = _Token

            If Not strRutaFichero.StartsWith("/") Then
                http.SetUrlVar("item_path", "/" & strRutaFichero)
            Else
                http.SetUrlVar("item_path", strRutaFichero)
            End If

            Dim bodyJson As New Chilkat.JsonObject
            If type = clsOneDrive.eTypeOpen.View Then
                bodyJson.UpdateString("type", "view")
            ElseIf type = clsOneDrive.eTypeOpen.Edit Then
                bodyJson.UpdateString("type", "edit")
            End If

            'Fecha de expiración del enlace.
            If nHoursExpiration > 0 Then
                ' The expiration is sent only for a positive nHoursExpiration; with 0 the request
                ' carries no expiry.
                bodyJson.UpdateString("expirationDateTime", Now.AddHours(nHoursExpiration).ToString("yyyy-MM-ddTHH:mm:ssZ").ToString())
            End If

            ' The link is anonymous: anyone holding the URL gets the requested view or edit
            ' access.
            bodyJson.UpdateString("scope", "anonymous")


            Dim resp As Chilkat.HttpResponse = http.PostJson3("https://graph.microsoft.com/v1.0/me/drive/root:{$item_path}:/createLink", "application/json", bodyJson)

            If Not http.LastMethodSuccess Then
                Throw New ExcepcionGenericaDrive(http.LastErrorText)
            End If


            Dim jresp As New Chilkat.JsonObject
            jresp.EmitCompact = False

            jresp.Load(resp.BodyStr)

            'Documentación indica 201 [ ], pero el resultado es 200.
            If resp.StatusCode <> 201 AndAlso resp.StatusCode <> 200 Then

                'La fecha de expiración no es compatible con la licencia.
                If resp.BodyStr.Contains("accountUpgradeRequired") Then

                    'Eliminamos la fecha de expiración y hacemos de nuevo la petición.
                    bodyJson.Delete("expirationDateTime")
                    ' The retry keeps type and scope, and the resulting link has no expiry.
                    resp = http.PostJson3("https://graph.microsoft.com/v1.0/me/drive/root:{$item_path}:/createLink", "application/json", bodyJson)

                    'Error en la petición.
                    If Not http.LastMethodSuccess Then
                        Throw New ExcepcionGenericaDrive(http.LastErrorText)
                    End If

                    jresp.Load(resp.BodyStr)

                    'Documentación indica 201 [ ], pero el resultado es 200.
                    If resp.StatusCode <> 201 AndAlso resp.StatusCode <> 200 Then
                        Throw New ExcepcionGenericaDrive("Response Status Code = " & resp.StatusCode)
                    End If
                Else

                    Throw New ExcepcionGenericaDrive("Response Status Code = " & resp.StatusCode)

                End If

            End If
           
            ' The returned document carries only the webUrl; its other two fields are empty.
            Dim link As String = jresp.StringOf("link.webUrl")
            Return New clsDocumentos.miDocumento(link, "", "")

        Catch ex As Exception

            Throw

        End Try

    End Function

    ''' <summary>
    ''' Comprobar si existe un item en la ruta indicada.
    ''' </summary>
    ''' <param name="strRuta"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExisteItem(strRuta As String) As Boolean

        Try

            'Validar ruta, quitamos la última "/" si existe.
            If strRuta.EndsWith("/") Then
                strRuta = strRuta.Substring(0, strRuta.Length - 1)
            End If

            Dim pId As String
            ' GetItemId throws on any non-200 reply, including 404, so a missing item reaches the
            ' Catch and yields False. A network failure also yields False.
            pId = GetItemId(strRuta)

            If pId <> "" Then
                Return True

            End If

            Return False

        Catch ex As Exception
            Return False

        End Try


    End Function


    Public Function MoverItem(strRutaOrigen As String, strRutaDestino As String) As Boolean

        Try

            If Not strRutaOrigen.StartsWith("/") Then
                strRutaOrigen = "/" & strRutaOrigen
            End If
            ' Only the source, which goes in the URL, is escaped; the destination travels in the
            ' JSON body.
            strRutaOrigen = strRutaOrigen.Replace(" ", "%20")

            If Not strRutaDestino.StartsWith("/") Then
                strRutaDestino = "/" & strRutaDestino
            End If
            'Separar la ruta y el nombre del fichero.
            Dim ruta As String = strRutaDestino.Substring(0, strRutaDestino.LastIndexOf("/"))
            ' "/Docs/b.txt" splits into ruta "/Docs" and nombre "b.txt"; a destination in the
            ' root, "/b.txt", gives an empty ruta.
            Dim nombre As String = strRutaDestino.Substring(strRutaDestino.LastIndexOf("/") + 1, strRutaDestino.Length - strRutaDestino.LastIndexOf("/") - 1)

            Dim http As New Chilkat.Http
            http.AuthToken = _Token


            Dim json As New Chilkat.JsonObject()
            json.UpdateString("name", nombre)
            ' The new parent is given by path, so "/Docs" becomes "/drive/root:/Docs" and an empty
            ' ruta becomes "/drive/root:". Name and parent change in one PATCH, which covers both
            ' rename and move.
            json.UpdateString("parentReference.path", "/drive/root:" & ruta)

            'PATCH solicitación
            Dim req As New Chilkat.HttpRequest()
            req.HttpVerb = "PATCH"
            req.Path = "/v1.0/me/drive/root:" & strRutaOrigen
            req.LoadBodyFromString(json.Emit(), "utf-8")
            req.ContentType = "application/json"

            'Enviar petición.
            Dim resp As Chilkat.HttpResponse = http.SynchronousRequest("graph.microsoft.com", 443, True, req)

            'Error.
            If Not (http.LastMethodSuccess = True) Then
                Throw New ExcepcionGenericaDrive(http.LastErrorText)
            End If

            Dim jsone As New Chilkat.JsonObject
            jsone.EmitCompact = False
            jsone.Load(resp.BodyStr)

            ' A 201 or 200 response indicates success.
            If (resp.StatusCode = 201) Or (resp.StatusCode = 200) Then
                Return True
            Else
                Throw New ExcepcionGenericaDrive("Response status = " & resp.StatusCode)
            End If

        Catch ex As Exception

            Throw

        End Try

    End Function

    Public Function CopiarItem(strRutaOrigen As String, strRutaDestino As String) As Boolean
        Try

            'Cambiar Slash (\) por pleca (/)
            strRutaOrigen = strRutaOrigen.Replace("\", "/")
            strRutaDestino = strRutaDestino.Replace("\", "/")

            Dim http As New Chilkat.Http
            http.AuthToken = _Token

            If Not strRutaOrigen.StartsWith("/") Then
                strRutaOrigen = "/" & strRutaOrigen
            End If

            If Not strRutaDestino.StartsWith("/") Then
                strRutaDestino = "/" & strRutaDestino
            End If


            Dim nombreFichero As String = strRutaDestino.Substring(strRutaDestino.LastIndexOf("/") + 1, strRutaDestino.Length - strRutaDestino.LastIndexOf("/") - 1)
            Dim ruta As String = strRutaDestino.Substring(0, strRutaDestino.LastIndexOf("/"))

            Dim jsonResponse2 As New Chilkat.JsonObject
            jsonResponse2.EmitCompact = False
            'Buscar carpeta padre de destino.
            Dim resp_str As String = ""
            resp_str = http.QuickGetStr("https://graph.microsoft.com/v1.0/me/drive/root:" & ruta)

            'Error
            If Not (http.LastMethodSuccess = True) Then
                Throw New ExcepcionGenericaDrive(http.LastErrorText)
            End If

            jsonResponse2.Load(resp_str)
            'Estado debe ser 200.
            If (http.LastStatus <> 200) Then
                Throw New ExcepcionGenericaDrive("Failed to get parent folder item id, status code = " & Convert.ToString(http.LastStatus))
            End If

            'Sacar datos de carpeta padre.
            Dim ParentItemId As String = jsonResponse2.StringOf("id")
            ' The copy body needs both the destination folder id and its drive id, so the folder
            ' is fetched first.
            Dim ParentDriveId As String = jsonResponse2.StringOf("parentReference.driveId")


            'body de solicitud
            Dim jsonCopiado As New Chilkat.JsonObject
            jsonCopiado.AppendString("name", nombreFichero)
            Dim parentRefJson As Chilkat.JsonObject = jsonCopiado.AppendObject("parentReference")
            parentRefJson.AppendString("driveId", ParentDriveId)
            parentRefJson.AppendString("id", ParentItemId)

            'Sacar id del Item a copiar.
            Dim p_item As String = "https://graph.microsoft.com/v1.0/me/drive/items/" & Me.GetItemId(strRutaOrigen) & "/" & "oneDrive.copy"
            ' The source id is resolved through GetItemId, which throws if the source does not
            ' exist.
            Dim resp As Chilkat.HttpResponse = http.PostJson2(p_item, "application/json", jsonCopiado.Emit)

            'Error
            If Not (http.LastMethodSuccess = True) Then
                Return http.LastErrorText
            End If

            jsonResponse2.Load(resp.BodyStr)

            ' Código debe de ser 202.
            If (resp.StatusCode <> 202) Then
                Throw New ExcepcionGenericaDrive("Failed to create folder. Response status code = " & Convert.ToString(resp.StatusCode))
            Else
                ' 202 only means the copy was accepted and will run on the server afterwards, so
                ' True does not mean the copy is already in place.
                Return True
            End If

        Catch ex As Exception
            Throw

        End Try

    End Function

    ''' <summary>
    ''' Borrar fichero o directorio.
    ''' </summary>
    ''' <param name="strRuta"></param>
    ''' <remarks></remarks>
    Public Function BorrarDirOrFile(strRuta As String) As Boolean

        Dim http As New Chilkat.Http
        http.AuthToken = _Token

        If Not strRuta.StartsWith("/") Then
            strRuta = "/" + strRuta
        End If

        http.SetUrlVar("item_path", strRuta)

        Dim resp_str As String = http.QuickDeleteStr("https://graph.microsoft.com/v1.0/me/drive/root:{$item_path}")
        If Not (http.LastMethodSuccess = True) Then

            Throw New ExcepcionGenericaDrive(http.LastErrorText)
        End If

        'Si es 204 se ha borrado.
        If http.LastStatus = 204 Then
            Return True
        Else
            ' The exception message is the body of the non-204 reply.
            Throw New ExcepcionGenericaDrive(resp_str)
        End If


    End Function

    ''' <summary>
    ''' Obtener el id.
    ''' </summary>
    ''' <param name="strRuta"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetItemId(strRuta As String) As String

        Dim http As New Chilkat.Http
        http.AuthToken = _Token

        'Preparar el path
        If Not strRuta.StartsWith("/") Then
            strRuta = "/" & strRuta
        End If
        strRuta = strRuta.Replace(" ", "%20")

        Dim resp_str As String
        resp_str = http.QuickGetStr("https://graph.microsoft.com/v1.0/me/drive/root:" & strRuta)

        If Not (http.LastMethodSuccess = True) Then
            Throw New ExcepcionGenericaDrive(http.LastErrorText)

        End If

        Dim jsonResponse As New Chilkat.JsonObject
        jsonResponse.EmitCompact = False
        jsonResponse.Load(resp_str)

        ' Any status but 200, including 404 for a missing path, throws; ExisteItem relies on this.
        If (http.LastStatus <> 200) Then
            Throw New ExcepcionGenericaDrive("Response status = " & http.LastStatus)
        End If
        Return jsonResponse.StringOf("id")

    End Function

    ''' <summary>
    ''' Obtener la ID de un directorio o carpeta (busqueda).
    ''' </summary>
    ''' <param name="strRutaPadre">Ruta Padre.</param>
    ''' <param name="strPatron">Patron a buscar</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SearchDirectory(strRutaPadre As String, strPatron As String) As String

        Dim http As New Chilkat.Http
        http.AuthToken = _Token

        http.SetUrlVar("search_text", strPatron)
        Dim responseJson As New Chilkat.StringBuilder
        If strRutaPadre <> "" Then
            http.SetUrlVar("item_path", strRutaPadre)
            http.QuickGetSb("https://graph.microsoft.com/v1.0/me/drive/root:{$item_path}:/search(q='{$search_text}')?select=name", responseJson)

        Else
            http.QuickGetSb("https://graph.microsoft.com/v1.0/me/drive/root/search(q='{$search_text}')?select=name", responseJson)

        End If


        If Not (http.LastMethodSuccess = True) Then
            Throw New ExcepcionGenericaDrive(http.LastErrorText)
        End If

        Dim jsonResponse As New Chilkat.JsonObject
        jsonResponse.EmitCompact = False
        jsonResponse.LoadSb(responseJson)

        'Error.
        If (http.LastStatus <> 200) Then
            Throw New ExcepcionGenericaDrive("Response status = " & http.LastStatus)
        End If

        Dim i As Integer = 0

        While (i < jsonResponse.SizeOfArray("value"))

            jsonResponse.I = i

            'Solo Carpetas.
            If jsonResponse.HasMember("value[i].folder") Then
                ' The first result with a folder facet wins, in the order the search returns them;
                ' "" when none matches.
                Return jsonResponse.StringOf("value[i].id")
            End If
            i = i + 1

        End While

        Return ""


    End Function

    ''' <summary>
    ''' Obtener la ID de un fichero o archivo (busqueda)
    ''' </summary>
    ''' <param name="strRutaPadre"></param>
    ''' <param name="strPatron"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SearchFile(strRutaPadre As String, strPatron As String) As String

        Dim http As New Chilkat.Http
        http.AuthToken = _Token

        http.SetUrlVar("item_path", strRutaPadre)
        http.SetUrlVar("search_text", strPatron)
        Dim responseJson As New Chilkat.StringBuilder


        If strRutaPadre <> "" Then
            http.SetUrlVar("item_path", strRutaPadre)
            http.QuickGetSb("https://graph.microsoft.com/v1.0/me/drive/root:{$item_path}:/search(q='{$search_text}')", responseJson)

        Else

            http.QuickGetSb("https://graph.microsoft.com/v1.0/me/drive/root/search(q='{$search_text}')", responseJson)

        End If

        If Not (http.LastMethodSuccess = True) Then
            Throw New ExcepcionGenericaDrive(http.LastErrorText)
        End If

        Dim jsonResponse As New Chilkat.JsonObject
        jsonResponse.EmitCompact = False
        jsonResponse.LoadSb(responseJson)

        If (http.LastStatus <> 200) Then
            Throw New ExcepcionGenericaDrive("Response status = " & http.LastStatus)
        End If

        Dim i As Integer = 0

        While (i < jsonResponse.SizeOfArray("value"))

            jsonResponse.I = i

            'Verificar que no sea una carpeta
            If (Not jsonResponse.HasMember("value[i].folder")) Then
                ' The first result without a folder facet wins; "" when there are no results or
                ' all are folders.
                Return jsonResponse.StringOf("value[i].id")
            End If

            i = i + 1

        End While

        Return ""

    End Function

    'Eventos
    Public Event Progreso(nPart As Long, nTotalParts As Long, nbytesUploaded As Long, TotalBytes As Long)
    ''' <summary>
    ''' Raised on each polling pass of DescargarFicheroStream, which checks its cancel flag right
    ''' after.
    ''' </summary>
    Public Event Abortar(ByRef cancel As Boolean)

    'Tipos de documento de OneDrive
    Public Enum eTypeOpen
        View
        Edit
    End Enum

#Region "Excepciones"
    ''' <summary>
    ''' Raised for Graph failures, carrying Chilkat's LastErrorText or the HTTP status.
    ''' </summary>
    Class ExcepcionGenericaDrive
        Inherits Exception

        Public Sub New(mensaje As String)
            MyBase.New(mensaje)
            ' Constructor con un mensaje de error.
        End Sub

        Public Sub New(mensaje As String, inner As Exception)
            MyBase.New(mensaje, inner)
            ' Constructor con un mensaje de error y una excepción interna.
        End Sub

        Public Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            ' Constructor para la deserialización (necesario para la serialización de excepciones).
        End Sub
    End Class
    ''' <summary>
    ''' Raised when Chilkat cannot be unlocked or the constructor cannot connect to Graph.
    ''' </summary>
    Class ExcepcionSinConexion
        Inherits Exception

        Public Sub New()
            MyBase.New("No se ha podido acceder al servidor de OneDrive.")
            ' Constructor vacío.
        End Sub

        Public Sub New(mensaje As String)
            MyBase.New(mensaje)
            ' Constructor con un mensaje de error.
        End Sub

        Public Sub New(mensaje As String, inner As Exception)
            MyBase.New(mensaje, inner)
            ' Constructor con un mensaje de error y una excepción interna.
        End Sub

        Public Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            ' Constructor para la deserialización (necesario para la serialización de excepciones).
        End Sub
    End Class
#End Region

End Class
