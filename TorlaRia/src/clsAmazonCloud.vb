''' <summary>
''' Works on the single bucket chosen at construction. Only copy destinations and the bucket-level
''' methods reach other buckets.
''' </summary>
Public Class clsAmazonCloud
    Private _Bucket As String = ""
    Private http As Chilkat.Http = Nothing
    ''' <summary>
    ''' Holds the current asynchronous transfer, and each upload or download replaces it.
    ''' </summary>
    Public WithEvents chilkatTask As Chilkat.Task = New Chilkat.Task()
    ''' <summary>
    ''' For single-request transfers, nPart and nTotalParts are both 1 and the byte count is
    ''' estimated from the percentage. Multipart uploads report the real part number.
    ''' </summary>
    Public Event Progreso(nPart As Integer, nTotalParts As Integer, nbytesUploaded As Long, TotalBytes As Long)
    Public Event ProgresoPorcentaje(porcentaje As Integer)
    ''' <summary>
    ''' Raised with the key of each deleted file, and then of its folder, in deletion order.
    ''' </summary>
    Public Event ProgresoBorrado(fichero As String)
    Private mCancelarBorrado As Boolean = False
    ''' <summary>
    ''' BorrarBucket throws this when S3 answers 409, so callers can catch it apart from other
    ''' errors.
    ''' </summary>
    Public Class ExcepcionBucketConDatos
        Inherits System.Exception

        Public Sub New(ByVal mensaje As String)
            MyBase.New(mensaje)
        End Sub

        Public Sub New(ByVal mensaje As String, inner As Exception)
            MyBase.New(mensaje, inner)
        End Sub

        ''' <summary>
        ''' Lets this exception be deserialized like other serializable exceptions.
        ''' </summary>
        Public Sub New(info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class
    ''' <summary>
    ''' The region is looked up once here and used for every endpoint and signature afterwards, so
    ''' construction makes a network request.
    ''' </summary>
    Public Sub New(ByVal AccessKey As String, ByVal SecretKey As String, ByVal Bucket As String)
        Dim glob As New Chilkat.Global
        ' The bundle is unlocked before this instance creates any other Chilkat object.
        glob.UnlockBundle("CHILKAT-UNLOCK-CODE")
        http = New Chilkat.Http
        http.AwsAccessKey = AccessKey
        http.AwsSecretKey = SecretKey
        _Bucket = Bucket
        http.AwsRegion = GetBucketRegion(Bucket)
    End Sub
    Public Property CancelarBorrado As Boolean
        Get
            Return mCancelarBorrado
        End Get
        Set(value As Boolean)
            mCancelarBorrado = value
        End Set
    End Property

    ''' <summary>
    ''' Valida que el directorio pasado exista en el bucket seleccionado. No busca recursivamente, solo a un nivel.
    ''' Normalmente se le pasará el nombre con '/' al final; si no lo lleva, se le añade.
    '''  Ejemplo sin tabs a la izquierda
    '''Private Sub ExisteDirectorio()
    '''Dim Bucket As New clsAmazonCloud(con.s3_accessKey, con.s3_secret, con.s3_Bucket)
    '''Bucket.ExisteDirectorio("Directorio/NuevoDirectorio/")
    '''End Sub
    ''' </summary>
    ''' <param name="directorio">El directorio que quieres validar que existe.</param>
    ''' <returns>Devuelve un booleano, false si no existe, true si existe.</returns>
    Public Function ExisteDirectorio(ByVal directorio As String)
        ' Backslashes become "/" and a trailing "/" is added, so "Docs\Nueva" checks the marker
        ' key "Docs/Nueva/". Last throws on an empty string.
        directorio = directorio.Replace("\", "/")
        If directorio.Last <> "/" Then
            directorio = directorio & "/"
        End If
        ' Only a positive result counts as existing; zero and negative both give False. The marker
        ' key is checked as an object of its own.
        If http.S3_FileExists(_Bucket, directorio) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Crea un directorio vacío en el bucket seleccionado.
    ''' 
    ''' Ejemplo sin tabs a la izquierda
    '''Private Sub CrearDirectorio()
    '''Dim Bucket As New clsAmazonCloud(con.s3_accessKey, con.s3_secret, con.s3_Bucket)
    '''CrearDirectorio("Directorio/", "NuevoDirectorio")  'se puede pasar la ruta completa en rutaDestino y nombreNuevaCarpeta vacío. No es obligatorio poner la barra final. Amazon no es un explorador de ficheros, es un bucket de datos.
    '''End Sub
    ''' </summary>
    ''' <param name="rutaDestino">El directorio en el que quieres crear una nueva carpeta</param>
    ''' <returns>Devuelve un booleano, false si no se ha creado, true si se ha creado</returns>
    Public Function CrearDirectorio(ByVal rutaDestino As String, ByVal nombreNuevaCarpeta As String)
        Dim retornar As Object
        rutaDestino = rutaDestino.Replace("\", "/")
        ' The empty check comes first because Last throws on an empty string. An empty rutaDestino
        ' becomes "/".
        If rutaDestino = "" OrElse rutaDestino.Last <> "/" Then
            rutaDestino = rutaDestino & "/"
        End If
        Dim Destino As String = rutaDestino & nombreNuevaCarpeta
        If Destino.Last <> "/" Then
            Destino = Destino & "/"
        End If

        ' A folder is a zero-length object whose key ends in "/". The empty text, charset and
        ' content type produce that object, and an existing marker is overwritten.
        If http.S3_UploadString("", "", "", _Bucket, Destino) = False Then
            retornar = False
        Else
            retornar = True
        End If

        Return retornar
    End Function



    ''' <summary>
    ''' Crea un directorio vacío en el bucket seleccionado.
    ''' En amazon no existen directorios en realidad, solo los archivos con las rutas introducidas en sus nombres.
    ''' Llamaremos ruta y directorio a las cadenas que utilizaremos al acceder a los ficheros.
    ''' Ejemplo sin tabs a la izquierda
    '''Private Sub CrearRutas()
    '''Dim Bucket As New clsAmazonCloud(con.s3_accessKey, con.s3_secret, con.s3_Bucket)
    '''CrearRutas("Directorio/NuevoDirectorio/ONuevaCarpeta")  'no es obligatorio poner la barra final.
    '''End Sub
    ''' </summary>
    ''' <param name="rutaDestino">El directorio que quieres crear</param>
    ''' <returns>Devuelve un booleano, false si no se ha creado, true si se ha creado</returns>
    Public Function CrearRutas(ByVal rutaDestino As String)
        ' This does the same marker upload as CrearDirectorio, with the whole path in one
        ' argument. Intermediate folders get no marker of their own.
        Dim retornar As Object
        Dim DesDestino As String = rutaDestino
        DesDestino = DesDestino.Replace("\", "/")
        If DesDestino.Last <> "/" Then
            DesDestino = DesDestino & "/"
        End If
        If http.S3_UploadString("", "", "", _Bucket, DesDestino) = False Then
            retornar = False
        Else
            retornar = True
        End If

        Return retornar
    End Function
    ''' <summary>
    ''' Borra un directorio con todo el contenido dentro. Si no se puede borrar lanza una excepción.
    ''' Ejemplo sin tabs a la izquierda
    '''Private Sub BorrarDirectorio()
    '''Dim Bucket As New clsAmazonCloud(con.s3_accessKey, con.s3_secret, con.s3_Bucket)
    '''BorrarDirectorio("Directorio/NuevoDirectorio/Borrar") 
    '''End Sub
    ''' </summary>
    ''' <param name="ruta">Directorio que se va a borrar</param>
    Public Sub BorrarDirectorio(ByVal ruta As String)
        ' "root" names the bucket's top level. It maps to an empty prefix, so getDir lists the
        ' whole top level of the bucket.
        If ruta = "root" Then
            ruta = ""
        Else
            ruta = ruta.Replace("\", "/")
            If ruta.Last <> "/" Then
                ruta = ruta & "/"
            End If
        End If


        'borramos los elementos del directorio en el caso de que los haya.
        Dim ficheros As DataSet = getDir(ruta, "")
        If Not IsNothing(ficheros) Then
            If ficheros.Tables(0).Rows.Count > 0 Then
                For Each fichero As DataRow In ficheros.Tables(0).Rows
                    ' A failure on one entry is swallowed so the rest of the folder is still
                    ' processed. Only the final delete of the folder itself throws.
                    Try
                        'si es un directorio
                        If fichero.Item("FICHERO").ToString.Last = "/" Then
                            BorrarDirectorio(ruta & fichero.Item("FICHERO"))
                            Continue For
                        End If
                        BorrarFichero(ruta & fichero.Item("FICHERO"))
                        RaiseEvent ProgresoBorrado(ruta & fichero.Item("FICHERO"))
                    Catch ex As Exception

                    End Try
                Next
            End If
        End If


        'borramos el propio directorio
        http.KeepResponseBody = True
        ' S3 answers a successful delete with 204, and any other status is a failure even when the
        ' call returned True. KeepResponseBody is on for this delete and reset on every exit path,
        ' including both throws.
        If Not (http.S3_DeleteObject(_Bucket, ruta)) Then
            http.KeepResponseBody = False
            Throw New Exception(http.LastErrorText)
        Else
            If http.LastStatus <> 204 Then
                http.KeepResponseBody = False
                Throw New Exception(http.LastErrorText)
            End If
        End If
        http.KeepResponseBody = False
        ' The folder's own event follows those of all its entries.
        RaiseEvent ProgresoBorrado(ruta)
    End Sub

    ''' <summary>
    ''' Guarda un fichero en la ruta indicada del bucket elegido  
    ''' </summary>
    ''' <param name="ficheroOrigen">Array de bytes que contiene el fichero a guardar</param>
    ''' <param name="rutaDestino">Ruta de destino donde se va a guardar el fichero </param>
    ''' <remarks>
    ''' No necesita crear Rutas a medida de destino y no hace falta comprobar nada. 
    ''' Amazon crea directamente la ruta indicada en el nombre del fichero.</remarks>
    Public Sub GuardarFichero(ByVal ficheroOrigen As Byte(), _
                              ByVal rutaDestino As String)
        ' FileInfo is used only to pull the extension from the key. Extensions missing from the
        ' table give a content type of "".
        Dim ext As String = GetContentType_Extension(New IO.FileInfo(rutaDestino).Extension)
        Dim destino As String = rutaDestino.Replace("\", "/")

        Dim lastProgress As Int32 = 0
        Dim nBytes As Long = ficheroOrigen.Length

        ' Assigning the WithEvents field moves any Handles-based handlers to the new task.
        chilkatTask = http.S3_UploadBytesAsync(ficheroOrigen, ext, _Bucket, destino)
        chilkatTask.Run()
        ' The loop blocks the caller until the task ends. It polls every 50 ms and raises Progreso
        ' only when the percentage changes.
        While (chilkatTask.Finished = False)
            If chilkatTask.PercentDone <> lastProgress Then
                lastProgress = chilkatTask.PercentDone
                ' Bytes are estimated from the percentage: 40 % of 2,000,000 bytes reports
                ' 800,000.
                RaiseEvent Progreso(1, 1, CInt((lastProgress * nBytes) / 100), nBytes)

            End If
            chilkatTask.SleepMs(50)

        End While
        If Not chilkatTask.TaskSuccess Then
            Throw New Exception(chilkatTask.ResultErrorText)
        End If
    End Sub
    ''' <summary>
    ''' Guarda un archivo existente al bucket elegido.    
    ''' Ejemplo sin tabs a la izquierda
    '''Private Sub GuardarFichero()
    '''Dim Bucket As New clsAmazonCloud(con.s3_accessKey, con.s3_secret, con.s3_Bucket)
    '''GuardarFichero("C:\Directorio\Prueba.pdf", "Directorio/NuevoDirectorio/Prueba.pdf")
    '''End Sub
    ''' </summary>
    ''' <param name="rutaOrigenLocal">Ruta del fichero original en local</param>
    ''' <param name="rutaDestino">Ruta del directorio de amazon donde quiere guardar el fichero. Si existe el archivo lo reemplaza y si los directorios no existen, los crea.</param>
    ''' <remarks>
    ''' No necesita crear Rutas a medida de destino y no hace falta comprobar nada. 
    ''' Amazon crea directamente la ruta indicada en el nombre del fichero.</remarks>
    Public Sub GuardarFichero(ByVal rutaOrigenLocal As String, _
                              ByVal rutaDestino As String)


        Dim OriFile As New IO.FileInfo(rutaOrigenLocal)
        Dim rutaorigen As String = OriFile.FullName
        Dim ext As String = GetContentType_Extension(OriFile.Extension)

        Dim destino As String = rutaDestino.Replace("\", "/")
        Dim nBytes As Long = OriFile.Length

        Dim lastProgress As Int32 = 0
        chilkatTask = http.S3_UploadFileAsync(rutaorigen, ext, _Bucket, destino)
        chilkatTask.Run()

        While (chilkatTask.Finished = False)
            If chilkatTask.PercentDone <> lastProgress Then
                lastProgress = chilkatTask.PercentDone
                RaiseEvent Progreso(1, 1, CLng((lastProgress * nBytes) / 100), nBytes)
                ' This overload also raises ProgresoPorcentaje with the same percentage.
                RaiseEvent ProgresoPorcentaje(lastProgress)
            End If
            chilkatTask.SleepMs(50)

        End While
        If Not chilkatTask.TaskSuccess Then
            Throw New Exception(chilkatTask.ResultErrorText)
        End If

    End Sub
    ''' <summary>
    ''' Guarda un archivo existente al bucket elegido subiéndolo por partes.  
    ''' Ejemplo sin tabs a la izquierda
    '''Private Sub GuardarFicheroStream()
    '''Dim Bucket As New clsAmazonCloud(con.s3_accessKey, con.s3_secret, con.s3_Bucket)
    '''GuardarFicheroStream("C:\Directorio\Prueba.pdf", "Directorio/NuevoDirectorio/Prueba.pdf") 
    '''  esta linea hace lo mismo que 
    '''GuardarFichero("C:\Directorio\Prueba.pdf", "Directorio/NuevoDirectorio/Prueba.pdf")
    '''End Sub
    ''' </summary>
    ''' <param name="rutaOrigenLocal">Ruta del fichero original en local</param>
    ''' <param name="rutaDestino">Ruta del directorio de amazon donde quiere guardar el fichero. Si existe el archivo lo reemplaza y si los directorios no existen, los crea.</param>
    ''' <remarks>
    ''' No necesita crear Rutas a medida de destino y no hace falta comprobar nada. 
    ''' Amazon crea directamente la ruta indicada en el nombre del fichero.</remarks>
    Public Sub GuardarFicheroStream(ByVal rutaOrigenLocal As String, ByVal rutaDestino As String)
        'Los ficheros grandes deben de ser subidos en trozos. A esta técnica se le llama Multipart. 
        'Cada trozo debe tener un tamaño mínimo de 5Mb, exceptuando el último bloque, que podrá ser más pequeño.

        'Para este proceso, debemos subir una petición iniciando el proceso con Post, a la que amazon nos devolverá un 
        'identificador; luego enviamos todos los trozos con ese identificador, guardando el ETag que se devuelve de cada uno,
        'y terminamos la sesión enviando la lista de trozos.


        rutaDestino = rutaDestino.Replace("\", "/")
        ' With no "/", LastIndexOf gives -1, so +1 takes the whole string as the file name.
        Dim nombreFichero As String = rutaDestino.Substring(rutaDestino.LastIndexOf("/") + 1)
        ' Only the file name is encoded and the folder part stays as given. Example: "Docs/Mi
        ' fichero.pdf" becomes "Docs/Mi%20fichero.pdf".
        nombreFichero = System.Net.WebUtility.UrlEncode(nombreFichero)
        nombreFichero = nombreFichero.Replace("+", "%20")
        If rutaDestino.LastIndexOf("/") <> -1 Then
            rutaDestino = rutaDestino.Substring(0, rutaDestino.LastIndexOf("/")) & "/" & nombreFichero
        Else
            rutaDestino = nombreFichero
        End If

        Dim rest As New Chilkat.Rest
        rest.Connect("s3-" & http.AwsRegion & ".amazonaws.com", 443, True, True)


        Dim authAws As New Chilkat.AuthAws
        authAws.AccessKey = http.AwsAccessKey
        authAws.SecretKey = http.AwsSecretKey()
        authAws.ServiceName = "s3"
        authAws.Region = http.AwsRegion
        rest.SetAuthAws(authAws)


        ' The connection goes to the regional endpoint, but the Host header names the bucket
        ' subdomain. Requests therefore use virtual-hosted addressing, and the signature covers
        ' that host.
        rest.Host = _Bucket & ".s3.amazonaws.com"
        rest.AddQueryParam("uploads", "")

        ' A POST to the key with the "uploads" query starts the multipart upload. The XML reply
        ' carries the UploadId that every part and the completion request must send.
        Dim responseMultiPart As String = rest.FullRequestNoBody("POST", "/" & rutaDestino)
        If (rest.LastMethodSuccess = False) Or (rest.ResponseStatusCode <> 200) Then
            Throw New Exception(rest.LastErrorText)
        End If
        Dim respXml As New Chilkat.Xml
        respXml.LoadXml(responseMultiPart)
        Dim uploadId As String = respXml.GetChildContent("UploadId")


        ' 5,242,880 bytes is 5 × 1024 × 1024, the smallest size S3 accepts for every part except
        ' the last.
        Dim tamanoBloque As Integer = 5242880
        Dim filesize As Long = New IO.FileInfo(rutaOrigenLocal).Length
        ' Example: a 12,000,000-byte file gives 12,000,000 / 5,242,880 ≈ 2.29, rounded up to 3
        ' parts, and the last part holds 1,514,240 bytes. An empty file gives 0 parts, so the loop
        ' is skipped and only the completion request is sent.
        Dim nParts As Integer = CInt(Math.Ceiling(filesize / tamanoBloque))


        Dim listaPart As New Chilkat.Xml
        listaPart.Tag = "CompleteMultipartUpload"
        ' Every request in this method uses a freshly connected Rest object with the same AuthAws.
        ' Query parameters from the initiate request do not carry over.
        rest.Disconnect(500)
        rest = New Chilkat.Rest

        rest.Connect("s3-" & http.AwsRegion & ".amazonaws.com", 443, True, True)
        rest.SetAuthAws(authAws)

        ' Amazon won't let us upload small files, with the minimum size being 5 megabytes,
        ' except for the last part, which can be less than 5 megabytes...
        ' It's up to us to pick a part size that's not too big, yet meets Amazon's requirement.
        rest.Host = _Bucket & ".s3.amazonaws.com"
        For idNumero As Integer = 1 To nParts
            Dim stream As New Chilkat.Stream()
            stream.SourceFile = rutaOrigenLocal
            stream.SourceFilePartSize = tamanoBloque
            ' SourceFilePart counts from zero while partNumber counts from one. Part 3 therefore
            ' reads bytes 10,485,760 to 15,728,639 of the file.
            stream.SourceFilePart = idNumero - 1

            rest.Disconnect(500)
            rest = New Chilkat.Rest

            rest.Connect("s3-" & http.AwsRegion & ".amazonaws.com", 443, True, True)
            rest.SetAuthAws(authAws)

            rest.Host = _Bucket & ".s3.amazonaws.com"
            rest.ClearAllQueryParams()

            rest.AddQueryParam("partNumber", idNumero)
            rest.AddQueryParam("uploadId", uploadId)
            rest.FullRequestStream("PUT", "/" & rutaDestino, stream)

            If (rest.LastMethodSuccess = False) Or (rest.ResponseStatusCode <> 200) Then
                Throw New Exception(rest.LastErrorText.ToString)
            End If

            ' S3 returns each part's ETag in this header, and the completion list must pair it
            ' with its part number.
            Dim eTag As String = rest.ResponseHdrByName("ETag")
            If rest.LastMethodSuccess <> True Then
                Throw New Exception(rest.LastErrorText)
            End If

            ' Keep track of the ETag and part numbers for each successful part upload.
            Dim partNode As Chilkat.Xml
            ' Parts are appended in loop order, so the completion XML lists PartNumber in
            ' ascending order.
            partNode = listaPart.NewChild("Part", "")
            partNode.NewChildInt2("PartNumber", idNumero)
            partNode.NewChild2("ETag", eTag)

            ' The stream is new for every part, so NumSent counts this part only, not a running
            ' total.
            RaiseEvent Progreso(idNumero, nParts, stream.NumSent, filesize)
        Next

        rest.Disconnect(500)
        rest = New Chilkat.Rest

        rest.Connect("s3-" & http.AwsRegion & ".amazonaws.com", 443, True, True)
        rest.SetAuthAws(authAws)

        ' Mandamos el mensaje para cerrar la conexión multipartida
        rest.Host = _Bucket & ".s3.amazonaws.com"
        ' The completion POST carries the uploadId and the list of parts. S3 only assembles the
        ' object after this request.
        rest.AddQueryParam("uploadId", uploadId)
        responseMultiPart = rest.FullRequestString("POST", "/" & rutaDestino, listaPart.GetXml)
        If (rest.LastMethodSuccess = False) Or (rest.ResponseStatusCode <> 200) Then
            Throw New Exception(rest.LastErrorText)
        End If
        rest.Disconnect(500)
        Me.http.CloseAllConnections()
    End Sub
    ''' <summary>
    ''' Guarda un archivo existente al bucket elegido subiéndolo por partes, leyendo el fichero por bloques.    
    ''' Ejemplo sin tabs a la izquierda
    '''Private Sub GuardarFicheroStream2()
    '''Dim Bucket As New clsAmazonCloud(con.s3_accessKey, con.s3_secret, con.s3_Bucket)
    '''GuardarFicheroStream2("C:\Directorio\Prueba.pdf", "Directorio/NuevoDirectorio/Prueba.pdf") 
    '''End Sub
    ''' </summary>
    ''' <param name="rutaOrigenLocal">Ruta del fichero original en local</param>
    ''' <param name="rutaDestino">Ruta del directorio de amazon donde quiere guardar el fichero. Si existe el archivo lo reemplaza y si los directorios no existen, los crea.</param>
    ''' <remarks>
    ''' No necesita crear Rutas a medida de destino y no hace falta comprobar nada. 
    ''' Amazon crea directamente la ruta indicada en el nombre del fichero.</remarks>
    Public Sub GuardarFicheroStream2(ByVal rutaOrigenLocal As String, ByVal rutaDestino As String)
        Dim rest As New Chilkat.Rest
        Try

            ' Unlike GuardarFicheroStream, this method encodes the whole path, folders included.
            rutaDestino = ParseRutaAmazon(rutaDestino)


            rest.Connect("s3-" & http.AwsRegion & ".amazonaws.com", 443, True, True)

            Dim authAws As New Chilkat.AuthAws
            authAws.AccessKey = http.AwsAccessKey
            authAws.SecretKey = http.AwsSecretKey()
            authAws.ServiceName = "s3"
            authAws.Region = http.AwsRegion
            rest.SetAuthAws(authAws)
            rest.Host = _Bucket & ".s3.amazonaws.com"
            rest.AddQueryParam("uploads", "")


            Dim responseMultiPart As String = rest.FullRequestNoBody("POST", "/" & rutaDestino)
            If (rest.LastMethodSuccess = False) Or (rest.ResponseStatusCode <> 200) Then
                Throw New Exception(rest.LastErrorText)
            End If

            Dim respXml As New Chilkat.Xml
            respXml.LoadXml(responseMultiPart)
            Dim uploadId As String = respXml.GetChildContent("UploadId")

            Dim tamanoBloque As Integer = 5242880
            Dim filesize As Long = New IO.FileInfo(rutaOrigenLocal).Length
            Dim nParts As Integer = CInt(Math.Ceiling(filesize / tamanoBloque))
            Dim nBytesSent As Long = 0
            Dim estructuraXML As New Chilkat.Xml
            estructuraXML.Tag = "CompleteMultipartUpload"
 
            ' FileShare.None makes the open fail if another process holds the file, and blocks
            ' other opens until the upload ends.
            Using fileStream As New IO.FileStream(rutaOrigenLocal, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
                Try
                    ' Amazon won't let us upload small files, with the minimum size being 5 megabytes,
                    ' except for the last part, which can be less than 5 megabytes...
                    ' It's up to us to pick a part size that's not too big, yet meets Amazon's requirement.

                    For idNumero As Integer = 1 To nParts
                        Try
                            ' Each part gets a new connection. The signing object is reused, and
                            ' the query is rebuilt for each part number.
                            rest.Disconnect(5000)
                            rest = New Chilkat.Rest
                            rest.Connect("s3-" & http.AwsRegion & ".amazonaws.com", 443, True, True)
                            rest.SetAuthAws(authAws)
                            rest.Host = _Bucket & ".s3.amazonaws.com"
                            rest.ClearAllQueryParams()
                            rest.AddQueryParam("partNumber", idNumero)
                            rest.AddQueryParam("uploadId", uploadId)
                        Catch ex As Exception
                            MsgBox("Error al conectar" & vbNewLine & vbNewLine & ex.Message)
                        End Try

                        Dim buffer(tamanoBloque - 1) As Byte
                        Dim bytesRead As Long
                        Dim bytesTotales(-1) As Byte
                        Try
                            ' Each Read continues where the last one stopped, so the parts follow
                            ' file order.
                            bytesRead = fileStream.Read(buffer, 0, tamanoBloque)

                            ' Zero bytes before the last part means the file holds fewer bytes
                            ' than FileInfo reported, and the upload stops here.
                            If bytesRead = 0 Then
                                Throw New Exception("Error al leer el fichero")
                            End If
                            ' Only the bytes actually read are sent. For the last part of a
                            ' 12,000,000-byte file that is 1,514,240 bytes.
                            ReDim bytesTotales(bytesRead - 1)
                            Array.Copy(buffer, bytesTotales, bytesRead)
                        Catch ex As Exception
                            Throw New Exception("Error al Subir el fichero(Buffer):" & vbNewLine & vbNewLine & ex.Message)
                        End Try

                        Dim eTag As String = ""
                        Try
                            rest.FullRequestBinary("PUT", "/" & rutaDestino, bytesTotales)
                            If (rest.LastMethodSuccess = False) Or (rest.ResponseStatusCode <> 200) Then
                                Throw New Exception("Error al Subir el fichero:" & vbNewLine & vbNewLine & rest.LastErrorText)
                            End If
                            eTag = rest.ResponseHdrByName("ETag")
                            If rest.LastMethodSuccess <> True Then
                                Throw New Exception("Error al Subir el fichero(PUT):" & vbNewLine & vbNewLine & rest.LastErrorText)
                            End If
                        Catch ex As Exception
                            Throw New Exception("Al enviar el bloque:" & vbNewLine & vbNewLine & ex.Message)
                        End Try

                        Try
                            Dim partNode As Chilkat.Xml
                            partNode = estructuraXML.NewChild("Part", "")
                            partNode.NewChildInt2("PartNumber", idNumero)
                            partNode.NewChild2("ETag", eTag)
                        Catch ex As Exception
                            Throw New Exception("Error al Guardar XML:" & vbNewLine & vbNewLine & rest.LastErrorText)
                        End Try

                        ' Running total: after part 2 of that file it is 10,485,760 of 12,000,000.
                        nBytesSent += bytesTotales.Length

                        RaiseEvent Progreso(idNumero, nParts, nBytesSent, filesize)
                    Next
                    fileStream.Close()
                Catch ex As Exception
                    fileStream.Close()
                    ' Errors inside the part loop are rethrown with their message only.
                    Throw New Exception("Error durante la subida:" & vbNewLine & ex.Message)
                End Try
            End Using

            Try
                ' Send the CompleteMultipartUpload XML to the server.
                rest.Disconnect(5000)
                rest = New Chilkat.Rest


                rest.Connect("s3-" & http.AwsRegion & ".amazonaws.com", 443, True, True)
                rest.SetAuthAws(authAws)
                rest.Host = _Bucket & ".s3.amazonaws.com"
                rest.AddQueryParam("uploadId", uploadId)

                responseMultiPart = rest.FullRequestString("POST", "/" & rutaDestino, estructuraXML.GetXml())

                If (rest.LastMethodSuccess = False) Or (rest.ResponseStatusCode <> 200) Then
                    Throw New Exception(rest.LastErrorText)
                End If
                rest.Disconnect(500)
            Catch ex As Exception
                Throw
            End Try
        Catch ex As Exception
            rest.Disconnect(500)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Borra el fichero indicado en la ruta indicada dentro de un bucket
    ''' Ejemplo sin tabs a la izquierda
    '''Private Sub BorrarFichero()
    '''Dim Bucket As New clsAmazonCloud(con.s3_accessKey, con.s3_secret, con.s3_Bucket)
    ''' BorrarFichero("Directorio/NuevoDirectorio/Borrar.pdf")  
    '''End Sub
    ''' </summary>
    ''' <param name="rutaFichero">Ruta del archivo a borrar. </param>
    Public Sub BorrarFichero(ByVal rutaFichero As String)
        Dim fichero As String = rutaFichero.Replace("\", "/")
        ' The key is encoded before the delete. The Replace above is repeated inside
        ' ParseRutaAmazon.
        fichero = ParseRutaAmazon(fichero)

        http.KeepResponseBody = True
        If (http.S3_DeleteObject(_Bucket, fichero) = False) Then
            Throw New Exception(http.LastErrorText)
        Else
            ' As in BorrarDirectorio, success requires status 204.
            If http.LastStatus <> 204 Then
                Throw New Exception(http.LastErrorText)
            End If
        End If
        http.KeepResponseBody = False

    End Sub


    ''' <summary>
    '''  Obtiene el tipo MIME para bucket S3 con Chilkat (Content-Type)
    ''' </summary>
    ''' <param name="extension">La extension del fichero. Se puede pasar con o sin el '.'</param>
    ''' <returns>Devuelve el tipo MIME para saber en los bucket de S3 qué tipo de datos se están guardando y cargando. </returns>
    Public Function GetContentType_Extension(ByVal [extension] As String)

        ' Every dot is removed and case is folded, so ".PDF" and "pdf" both give
        ' "application/pdf", while "tar.gz" becomes "targz".
        [extension] = [extension].Replace(".", "").ToLower()

        Select Case [extension]
            Case "3g2"
                Return ("video/3gpp2")
            Case "3gp"
                Return ("video/3gpp")
            Case "3gp2"
                Return ("video/3gpp2")
            Case "3gpp"
                Return ("video/3gpp")
            Case "aa"
                Return ("audio/audible")
            Case "aac"
                Return ("audio/vnd.dlna.adts")
            Case "aax"
                Return ("audio/vnd.audible.aax")
            Case "addin"
                Return ("text/xml")
            Case "adt"
                Return ("audio/vnd.dlna.adts")
            Case "adts"
                Return ("audio/vnd.dlna.adts")
            Case "ai"
                Return ("application/postscript")
            Case "aif"
                Return ("audio/aiff")
            Case "aifc"
                Return ("audio/aiff")
            Case "aiff"
                Return ("audio/aiff")
            Case "application"
                Return ("application/x-ms-application")
            Case "asax"
                Return ("application/xml")
            Case "ascx"
                Return ("application/xml")
            Case "asf"
                Return ("video/x-ms-asf")
            Case "ashx"
                Return ("application/xml")
            Case "asmx"
                Return ("application/xml")
            Case "aspx"
                Return ("application/xml")
            Case "asx"
                Return ("video/x-ms-asf")
            Case "au"
                Return ("audio/basic")
            Case "avi"
                Return ("video/avi")
            Case "bmp"
                Return ("image/bmp")
            Case "btapp"
                Return ("application/x-bittorrent-app")
            Case "btinstall"
                Return ("application/x-bittorrent-appinst")
            Case "btkey"
                Return ("application/x-bittorrent-key")
            Case "btsearch"
                Return ("application/x-bittorrentsearchdescription+xml")
            Case "btskin"
                Return ("application/x-bittorrent-skin")
            Case "cat"
                Return ("application/vnd.ms-pki.seccat")
            Case "cd"
                Return ("text/plain")
            Case "cer"
                Return ("application/x-x509-ca-cert")
            Case "config"
                Return ("application/xml")
            Case "contact"
                Return ("text/x-ms-contact")
            Case "crl"
                Return ("application/pkix-crl")
            Case "crt"
                Return ("application/x-x509-ca-cert")
            Case "cs"
                Return ("text/plain")
            Case "csproj"
                Return ("text/plain")
            Case "css"
                Return ("text/css")
            Case "csv"
                Return ("application/vnd.ms-excel")
            Case "datasource"
                Return ("application/xml")
            Case "der"
                Return ("application/x-x509-ca-cert")
            Case "dib"
                Return ("image/bmp")
            Case "dll"
                Return ("application/x-msdownload")
            Case "doc"
                Return ("application/msword")
            Case "docm"
                Return ("application/vnd.ms-word.document.macroEnabled.12")
            Case "docx"
                Return ("application/vnd.openxmlformats-officedocument.wordprocessingml.document")
            Case "dot"
                Return ("application/msword")
            Case "dotm"
                Return ("application/vnd.ms-word.template.macroEnabled.12")
            Case "dotx"
                Return ("application/vnd.openxmlformats-officedocument.wordprocessingml.template")
            Case "dtd"
                Return ("application/xml-dtd")
            Case "dtsconfig"
                Return ("text/xml")
            Case "eps"
                Return ("application/postscript")
            Case "exe"
                Return ("application/x-msdownload")
            Case "fdf"
                Return ("application/vnd.fdf")
            Case "fif"
                Return ("application/fractals")
            Case "gif"
                Return ("image/gif")
            Case "group"
                Return ("text/x-ms-group")
            Case "hdd"
                Return ("application/x-virtualbox-hdd")
            Case "hqx"
                Return ("application/mac-binhex40")
            Case "hta"
                Return ("application/hta")
            Case "htc"
                Return ("text/x-component")
            Case "htm"
                Return ("text/html")
            Case "html"
                Return ("text/html")
            Case "hxa"
                Return ("application/xml")
            Case "hxc"
                Return ("application/xml")
            Case "hxd"
                Return ("application/octet-stream")
            Case "hxe"
                Return ("application/xml")
            Case "hxf"
                Return ("application/xml")
            Case "hxh"
                Return ("application/octet-stream")
            Case "hxi"
                Return ("application/octet-stream")
            Case "hxk"
                Return ("application/xml")
            Case "hxq"
                Return ("application/octet-stream")
            Case "hxr"
                Return ("application/octet-stream")
            Case "hxs"
                Return ("application/octet-stream")
            Case "hxt"
                Return ("application/xml")
            Case "hxv"
                Return ("application/xml")
            Case "hxw"
                Return ("application/octet-stream")
            Case "ico"
                Return ("image/x-icon")
            Case "ics"
                Return ("text/calendar")
            Case "ipa"
                Return ("application/x-itunes-ipa")
            Case "ipg"
                Return ("application/x-itunes-ipg")
            Case "ipsw"
                Return ("application/x-itunes-ipsw")
            Case "iqy"
                Return ("text/x-ms-iqy")
            Case "iss"
                Return ("text/plain")
            Case "ite"
                Return ("application/x-itunes-ite")
            Case "itlp"
                Return ("application/x-itunes-itlp")
            Case "itls"
                Return ("application/x-itunes-itls")
            Case "itms"
                Return ("application/x-itunes-itms")
            Case "itpc"
                Return ("application/x-itunes-itpc")
            Case "jfif"
                Return ("image/jpeg")
            Case "jnlp"
                Return ("application/x-java-jnlp-file")
            Case "jpe"
                Return ("image/jpeg")
            Case "jpeg"
                Return ("image/jpeg")
            Case "jpg"
                Return ("image/jpeg")
            Case "js"
                Return ("application/javascript")
            Case "latex"
                Return ("application/x-latex")
            Case "library-ms"
                Return ("application/windows-library+xml")
            Case "m1v"
                Return ("video/mpeg")
            Case "m2t"
                Return ("video/vnd.dlna.mpeg-tts")
            Case "m2ts"
                Return ("video/vnd.dlna.mpeg-tts")
            Case "m2v"
                Return ("video/mpeg")
            Case "m3u"
                Return ("audio/mpegurl")
            Case "m3u8"
                Return ("audio/x-mpegurl")
            Case "m4a"
                Return ("audio/m4a")
            Case "m4b"
                Return ("audio/m4b")
            Case "m4p"
                Return ("audio/m4p")
            Case "m4r"
                Return ("audio/x-m4r")
            Case "m4v"
                Return ("video/x-m4v")
            Case "magnet"
                Return ("application/x-magnet")
            Case "man"
                Return ("application/x-troff-man")
            Case "master"
                Return ("application/xml")
            Case "mht"
                Return ("message/rfc822")
            Case "mhtml"
                Return ("message/rfc822")
            Case "mid"
                Return ("audio/mid")
            Case "midi"
                Return ("audio/mid")
            Case "mod"
                Return ("video/mpeg")
            Case "mov"
                Return ("video/quicktime")
            Case "mp2"
                Return ("audio/mpeg")
            Case "mp2v"
                Return ("video/mpeg")
            Case "mp3"
                Return ("audio/mpeg")
            Case "mp4"
                Return ("video/mp4")
            Case "mp4v"
                Return ("video/mp4")
            Case "mpa"
                Return ("video/mpeg")
            Case "mpe"
                Return ("video/mpeg")
            Case "mpeg"
                Return ("video/mpeg")
            Case "mpf"
                Return ("application/vnd.ms-mediapackage")
            Case "mpg"
                Return ("video/mpeg")
            Case "mpv2"
                Return ("video/mpeg")
            Case "mts"
                Return ("video/vnd.dlna.mpeg-tts")
            Case "odc"
                Return ("text/x-ms-odc")
            Case "odg"
                Return ("application/vnd.oasis.opendocument.graphics")
            Case "odm"
                Return ("application/vnd.oasis.opendocument.text-master")
            Case "odp"
                Return ("application/vnd.oasis.opendocument.presentation")
            Case "ods"
                Return ("application/vnd.oasis.opendocument.spreadsheet")
            Case "odt"
                Return ("application/vnd.oasis.opendocument.text")
            Case "otg"
                Return ("application/vnd.oasis.opendocument.graphics-template")
            Case "oth"
                Return ("application/vnd.oasis.opendocument.text-Web")
            Case "ots"
                Return ("application/vnd.oasis.opendocument.spreadsheet-template")
            Case "ott"
                Return ("application/vnd.oasis.opendocument.text-template")
            Case "ova"
                Return ("application/x-virtualbox-ova")
            Case "ovf"
                Return ("application/x-virtualbox-ovf")
            Case "oxt"
                Return ("application/vnd.openofficeorg.extension")
            Case "p10"
                Return ("application/pkcs10")
            Case "p12"
                Return ("application/x-pkcs12")
            Case "p7b"
                Return ("application/x-pkcs7-certificates")
            Case "p7c"
                Return ("application/pkcs7-mime")
            Case "p7m"
                Return ("application/pkcs7-mime")
            Case "p7r"
                Return ("application/x-pkcs7-certreqresp")
            Case "p7s"
                Return ("application/pkcs7-signature")
            Case "pcast"
                Return ("application/x-podcast")
            Case "pdf"
                Return ("application/pdf")
            Case "pdfxml"
                Return ("application/vnd.adobe.pdfxml")
            Case "pdx"
                Return ("application/vnd.adobe.pdx")
            Case "pfx"
                Return ("application/x-pkcs12")
            Case "pko"
                Return ("application/vnd.ms-pki.pko")
            Case "pls"
                Return ("audio/scpls")
            Case "png"
                Return ("image/png")
            Case "pot"
                Return ("application/vnd.ms-powerpoint")
            Case "potm"
                Return ("application/vnd.ms-powerpoint.template.macroEnabled.12")
            Case "potx"
                Return ("application/vnd.openxmlformats-officedocument.presentationml.template")
            Case "ppa"
                Return ("application/vnd.ms-powerpoint")
            Case "ppam"
                Return ("application/vnd.ms-powerpoint.addin.macroEnabled.12")
            Case "pps"
                Return ("application/vnd.ms-powerpoint")
            Case "ppsm"
                Return ("application/vnd.ms-powerpoint.slideshow.macroEnabled.12")
            Case "ppsx"
                Return ("application/vnd.openxmlformats-officedocument.presentationml.slideshow")
            Case "ppt"
                Return ("application/vnd.ms-powerpoint")
            Case "pptm"
                Return ("application/vnd.ms-powerpoint.presentation.macroEnabled.12")
            Case "pptx"
                Return ("application/vnd.openxmlformats-officedocument.presentationml.presentation")
            Case "prf"
                Return ("application/pics-rules")
            Case "ps"
                Return ("application/postscript")
            Case "psc1"
                Return ("application/PowerShell")
            Case "pwz"
                Return ("application/vnd.ms-powerpoint")
            Case "py"
                Return ("text/plain")
            Case "pyw"
                Return ("text/plain")
            Case "rat"
                Return ("application/rat-file")
            Case "rc"
                Return ("text/plain")
            Case "rc2"
                Return ("text/plain")
            Case "rct"
                Return ("text/plain")
            Case "rdlc"
                Return ("application/xml")
            Case "resx"
                Return ("application/xml")
            Case "rmi"
                Return ("audio/mid")
            Case "rmp"
                Return ("application/vnd.rn-rn_music_package")
            Case "rqy"
                Return ("text/x-ms-rqy")
            Case "rtf"
                Return ("application/msword")
            Case "sct"
                Return ("text/scriptlet")
            Case "settings"
                Return ("application/xml")
            Case "shtml"
                Return ("text/html")
            Case "sit"
                Return ("application/x-stuffit")
            Case "sitemap"
                Return ("application/xml")
            Case "skin"
                Return ("application/xml")
            Case "sldm"
                Return ("application/vnd.ms-powerpoint.slide.macroEnabled.12")
            Case "sldx"
                Return ("application/vnd.openxmlformats-officedocument.presentationml.slide")
            Case "slk"
                Return ("application/vnd.ms-excel")
            Case "sln"
                Return ("text/plain")
            Case "slupkg-ms"
                Return ("application/x-ms-license")
            Case "snd"
                Return ("audio/basic")
            Case "snippet"
                Return ("application/xml")
            Case "spc"
                Return ("application/x-pkcs7-certificates")
            Case "sst"
                Return ("application/vnd.ms-pki.certstore")
            Case "stc"
                Return ("application/vnd.sun.xml.calc.template")
            Case "std"
                Return ("application/vnd.sun.xml.draw.template")
            Case "stl"
                Return ("application/vnd.ms-pki.stl")
            Case "stw"
                Return ("application/vnd.sun.xml.writer.template")
            Case "svg"
                Return ("image/svg+xml")
            Case "sxc"
                Return ("application/vnd.sun.xml.calc")
            Case "sxd"
                Return ("application/vnd.sun.xml.draw")
            Case "sxg"
                Return ("application/vnd.sun.xml.writer.global")
            Case "sxw"
                Return ("application/vnd.sun.xml.writer")
            Case "tga"
                Return ("image/targa")
            Case "thmx"
                Return ("application/vnd.ms-officetheme")
            Case "tif"
                Return ("image/tiff")
            Case "tiff"
                Return ("image/tiff")
            Case "torrent"
                Return ("application/x-bittorrent")
            Case "ts"
                Return ("video/vnd.dlna.mpeg-tts")
            Case "tts"
                Return ("video/vnd.dlna.mpeg-tts")
            Case "txt"
                Return ("text/plain")
            Case "user"
                Return ("text/plain")
            Case "vb"
                Return ("text/plain")
            Case "vbox"
                Return ("application/x-virtualbox-vbox")
            Case "vbox-extpack"
                Return ("application/x-virtualbox-vbox-extpack")
            Case "vbproj"
                Return ("text/plain")
            Case "vcf"
                Return ("text/x-vcard")
            Case "vdi"
                Return ("application/x-virtualbox-vdi")
            Case "vdp"
                Return ("text/plain")
            Case "vdproj"
                Return ("text/plain")
            Case "vhd"
                Return ("application/x-virtualbox-vhd")
            Case "vmdk"
                Return ("application/x-virtualbox-vmdk")
            Case "vor"
                Return ("application/vnd.stardivision.writer")
            Case "vscontent"
                Return ("application/xml")
            Case "vsi"
                Return ("application/ms-vsi")
            Case "vspolicy"
                Return ("application/xml")
            Case "vspolicydef"
                Return ("application/xml")
            Case "vspscc"
                Return ("text/plain")
            Case "vsscc"
                Return ("text/plain")
            Case "vssettings"
                Return ("text/xml")
            Case "vssscc"
                Return ("text/plain")
            Case "vstemplate"
                Return ("text/xml")
            Case "vsto"
                Return ("application/x-ms-vsto")
            Case "wal"
                Return ("interface/x-winamp3-skin")
            Case "wav"
                Return ("audio/wav")
            Case "wave"
                Return ("audio/wav")
            Case "wax"
                Return ("audio/x-ms-wax")
            Case "wbk"
                Return ("application/msword")
            Case "wdp"
                Return ("image/vnd.ms-photo")
            Case "website"
                Return ("application/x-mswebsite")
            Case "wiz"
                Return ("application/msword")
            Case "wlz"
                Return ("interface/x-winamp-lang")
            Case "wm"
                Return ("video/x-ms-wm")
            Case "wma"
                Return ("audio/x-ms-wma")
            Case "wmd"
                Return ("application/x-ms-wmd")
            Case "wmv"
                Return ("video/x-ms-wmv")
            Case "wmx"
                Return ("video/x-ms-wmx")
            Case "wmz"
                Return ("application/x-ms-wmz")
            Case "wpl"
                Return ("application/vnd.ms-wpl")
            Case "wsc"
                Return ("text/scriptlet")
            Case "wsdl"
                Return ("application/xml")
            Case "wsz"
                Return ("interface/x-winamp-skin")
            Case "wvx"
                Return ("video/x-ms-wvx")
            Case "xaml"
                Return ("application/xaml+xml")
            Case "xbap"
                Return ("application/x-ms-xbap")
            Case "xdp"
                Return ("application/vnd.adobe.xdp+xml")
            Case "xdr"
                Return ("application/xml")
            Case "xfdf"
                Return ("application/vnd.adobe.xfdf")
            Case "xht"
                Return ("application/xhtml+xml")
            Case "xhtml"
                Return ("application/xhtml+xml")
            Case "xla"
                Return ("application/vnd.ms-excel")
            Case "xlam"
                Return ("application/vnd.ms-excel.addin.macroEnabled.12")
            Case "xld"
                Return ("application/vnd.ms-excel")
            Case "xlk"
                Return ("application/vnd.ms-excel")
            Case "xll"
                Return ("application/vnd.ms-excel")
            Case "xlm"
                Return ("application/vnd.ms-excel")
            Case "xls"
                Return ("application/vnd.ms-excel")
            Case "xlsb"
                Return ("application/vnd.ms-excel.sheet.binary.macroEnabled.12")
            Case "xlsm"
                Return ("application/vnd.ms-excel.sheet.macroEnabled.12")
            Case "xlsx"
                Return ("application/vnd.openxmlformats-officedocument.spreadsheetml.sheet")
            Case "xlt"
                Return ("application/vnd.ms-excel")
            Case "xltm"
                Return ("application/vnd.ms-excel.template.macroEnabled.12")
            Case "xltx"
                Return ("application/vnd.openxmlformats-officedocument.spreadsheetml.template")
            Case "xlw"
                Return ("application/vnd.ms-excel")
            Case "xml"
                Return ("text/xml")
            Case "xrm-ms"
                Return ("text/xml")
            Case "xsc"
                Return ("application/xml")
            Case "xsd"
                Return ("application/xml")
            Case "xsl"
                Return ("text/xml")
            Case "xslt"
                Return ("application/xml")
            Case "xss"
                Return ("application/xml")
            Case "zip"
                Return ("application/zip")
            ' Unknown extensions give "", and the upload methods pass that on as the content type.
            Case Else
                Return ("")
        End Select
    End Function
    ''' <summary>
    ''' Valida si existe un fichero en la ruta indicada. Usa el carácter "/" como separador.
    ''' Ejemplo sin tabs a la izquierda
    '''Private Sub ExisteFichero()
    '''Dim Bucket As New clsAmazonCloud(con.s3_accessKey, con.s3_secret, con.s3_Bucket)
    ''' ExisteFichero("Directorio/NuevoDirectorio/Prueba.pdf")  
    '''End Sub
    ''' </summary>
    ''' <param name="rutaDocumento">Ruta del archivo a consultar</param>
    ''' <returns>Devuelve un booleano indicando la existencia del fichero indicado. </returns>
    Public Function ExisteFichero(ByVal rutaDocumento As String)
        ' No trailing slash is added, so a folder name without "/" is checked as a file key. The
        ' path is not URL-encoded here.
        rutaDocumento = rutaDocumento.Replace("\", "/")

        If http.S3_FileExists(_Bucket, rutaDocumento) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Mueve el fichero indicado, de una ubicación a otra dentro del bucket elegido. 
    ''' Si la nueva ubicacion no existe, también crea los directorios necesarios.
    ''' Ejemplo sin tabs a la izquierda
    '''Private Sub MoverFichero()
    '''Dim Bucket As New clsAmazonCloud(con.s3_accessKey, con.s3_secret, con.s3_Bucket)
    ''' MoverFichero("Directorio/Prueba.pdf", "Directorio/NuevoDirectorio/Prueba.pdf")  
    '''End Sub
    ''' </summary>
    ''' <param name="rutaOrigen">Ruta del archivo a mover.</param>
    ''' <param name="rutaDestino">Ruta donde va a ser movido el archivo</param>
    Public Sub MoverFichero(ByVal rutaOrigen As String, ByVal rutaDestino As String)
        Try
            ' The original is deleted only after CopiarFichero returns True. A False result leaves
            ' the original in place, and exceptions propagate before any delete.
            If CopiarFichero(rutaOrigen, rutaDestino) Then
                BorrarFichero(rutaOrigen)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Cambia el nombre de un fichero, es decir le da una nueva ubicación; para ello lo copia y elimina el original.
    ''' Si la nueva ubicación no existía, crea los directorios necesarios.
    ''' 
    ''' Ejemplo sin tabs a la izquierda
    '''Private Sub CambiarNombreFichero()
    '''Dim Bucket As New clsAmazonCloud(con.s3_accessKey, con.s3_secret, con.s3_Bucket)
    ''' CambiarNombreFichero("Directorio/Prueba.pdf", "Directorio/OtroNombre.pdf")  
    '''End Sub
    ''' </summary>
    ''' <param name="rutaFicheroOrigen">La ruta actual del fichero.</param>
    ''' <param name="rutaFicheroDestino">El nuevo nombre del fichero.</param>
    Public Sub CambiarNombreFichero(ByVal rutaFicheroOrigen As String, ByVal rutaFicheroDestino As String)
        Try

            ' A rename is a copy followed by a delete, so for a moment both keys exist.
            If CopiarFichero(rutaFicheroOrigen, rutaFicheroDestino) Then
                BorrarFichero(rutaFicheroOrigen)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Returns the key in the encoded form that the REST calls put in the request path. If anything
    ''' throws, including on a null input, the input comes back unchanged.
    ''' </summary>
    Public Function ParseRutaAmazon(ByVal ruta As String)
        Try
            ' UrlEncode turns spaces into "+", so the "+" swap sends them as "%20". A literal "+"
            ' in a name is already "%2B" at this point, so only spaces change.
            Dim Ruta2 As String = System.Net.WebUtility.UrlEncode(ruta.Replace("\", "/")).Replace("+", "%20")
            ' WebUtility writes upper-case hex, so "%2F" matches every encoded "/" and the path
            ' separators come back. Example: "Docs/Mi fichero.pdf" becomes
            ' "Docs/Mi%20fichero.pdf".
            Ruta2 = Ruta2.Replace("%2F", "/")
            Return Ruta2
        Catch ex As Exception
            Return ruta
        End Try
    End Function

    ''' <summary>
    ''' Cambia el nombre de un Directorio dentro de un bucket.
    ''' </summary>
    ''' <param name="rutaOrigen">La carpeta a la que quieres cambiar el nombre, indicando su ruta <remarks>Directorio\Carpeta a renombrar </remarks></param>
    ''' <param name="rutaDestino">La nueva ruta de la carpeta <remarks>Directorio\Carpeta renombrada</remarks></param>
    Public Sub RenombrarCarpeta(ByVal rutaOrigen As String, ByVal rutaDestino As String)
        Try
            ' CopiarDirectorio returns True only when every entry was copied.
            If CopiarDirectorio(rutaOrigen, rutaDestino) Then
                BorrarDirectorio(rutaOrigen)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Crea una copia de un fichero existente a la ubicación indicada. 
    ''' Si esta no existe crea la nueva ubicación con los directorios necesarios.
    ''' Se puede pasar como destino el mismo Bucket que el original o otro cualquiera, incluso en otra región.
    ''' 
    ''' Ejemplo sin tabs a la izquierda
    '''Private Sub CopiarFichero()
    '''Dim Bucket As New clsAmazonCloud(con.s3_accessKey, con.s3_secret, con.s3_Bucket)
    '''CopiarFichero("Directorio/Prueba.pdf", "Directorio/NuevoDirectorio/Prueba.pdf")  'Mantiene el mismo nombre original
    '''CopiarFichero("Directorio/Prueba.pdf", "Directorio/NuevoDirectorio/OtroNombre.pdf" )  'Utiliza un nuevo nombre en la copia
    '''CopiarFichero("Directorio/Prueba.pdf", "Directorio/NuevoDirectorio/OtroNombre.pdf", NombreBucketDestino )  'Utiliza un nuevo nombre en la copia y en un bucket distinto Misma región
    '''CopiarFichero("Directorio/Prueba.pdf", "Directorio/NuevoDirectorio/OtroNombre.pdf", NombreBucketDestino, RegionDestino )  'Utiliza un nuevo nombre en la copia y en un bucket distinto Distinta región
    '''End Sub
    ''' </summary>
    ''' <param name="rutaFicheroOrigen">Ruta del fichero a copiar</param>
    ''' <param name="rutaFicheroDestino">Ruta donde va a ser copiado el fichero.</param>
    ''' <returns>Retorna si la copia se ha realizado con éxito</returns>
    Public Function CopiarFichero(ByVal rutaFicheroOrigen As String,
                                  ByVal rutaFicheroDestino As String,
                                  Optional ByVal BucketDestino As String = "",
                                  Optional ByVal RegionDestino As String = "")
        ' This is a server-side copy: one PUT to the destination key with an x-amz-copy-source
        ' header, so no file data passes through this machine.
        Dim rest As New Chilkat.Rest
        Try
            If BucketDestino = "" Then
                BucketDestino = _Bucket
            End If

            rutaFicheroOrigen = ParseRutaAmazon(rutaFicheroOrigen)
            rutaFicheroDestino = ParseRutaAmazon(rutaFicheroDestino)

            ' Both keys get a leading "/". First throws on an empty path.
            If rutaFicheroDestino.First <> "/" Then
                rutaFicheroDestino = "/" & rutaFicheroDestino
            End If

            If rutaFicheroOrigen.First <> "/" Then
                rutaFicheroOrigen = "/" & rutaFicheroOrigen
            End If

            Dim Conexion As String = ""
            Dim Region As String = ""

            'si voy a otro bucket
            If BucketDestino <> _Bucket Then
                ' The signature region must match the endpoint. For another bucket the region is
                ' therefore looked up unless the caller passes it.
                If RegionDestino = "" Then
                    Region = GetBucketRegion(BucketDestino)
                Else
                    Region = RegionDestino
                End If
                Conexion = "s3-" & Region & ".amazonaws.com"
            Else
                ' Copies within the same bucket reuse the region found at construction.
                Conexion = "s3-" & http.AwsRegion & ".amazonaws.com"
                Region = http.AwsRegion
            End If
            
            Dim authAws As New Chilkat.AuthAws
            authAws.AccessKey = http.AwsAccessKey
            authAws.SecretKey = http.AwsSecretKey()
            authAws.ServiceName = "s3"
            authAws.Region = Region

            rest.SetAuthAws(authAws)
            Dim success As Boolean
            success = rest.Connect(Conexion, 443, True, True)
            If success <> True Then
                Throw New Exception(rest.LastErrorText)
            End If

            ' The source is always read from this instance's bucket, written as "/bucket/key" with
            ' the encoded key, e.g. "/docs/Docs/a%20b.pdf".
            rest.AddHeader("x-amz-copy-source", "/" & _Bucket & rutaFicheroOrigen)

            Dim sb As New Chilkat.StringBuilder
            ' This is a path-style request. The destination bucket is the first path segment
            ' because Host stays the regional endpoint.
            Dim responseString As Boolean = rest.FullRequestNoBodySb("PUT", "/" & BucketDestino & rutaFicheroDestino, sb)
            ' Only status 400 and above throws here. For any lower status, the ETag check below
            ' decides the result.
            If (responseString = False) OrElse (rest.ResponseStatusCode >= 400) Then
                Throw New Exception(rest.LastErrorText)
            End If

            rest.Disconnect(1000)
            authAws.Dispose()

            Dim respXml As New Chilkat.Xml
            respXml.LoadSb(sb, True)
            ' A reply without an ETag returns False without throwing.
            If respXml.GetChildContent("ETag") = "" Then
                Return False
            End If
        Catch ex As Exception
            rest.Disconnect(500)
            Throw
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Mueve el Directorio indicado, de una ubicación a otra dentro del bucket elegido. 
    ''' Si la nueva ubicacion no existe, también crea los directorios necesarios.
    ''' </summary>
    ''' <param name="rutaOrigen">Ruta del directorio a mover.</param>
    ''' <param name="rutaDestino">Ruta donde va a ser movido el directorio</param>
    ''' <returns>Devuelve un booleano indicando si se ha realizado con éxito el movimiento del directorio</returns>
    Public Function MoverDirectorio(ByVal rutaOrigen As String, ByVal rutaDestino As String, Optional ByVal BucketDestino As String = "")
        Try
            ' The source is deleted only when every entry was copied.
            If CopiarDirectorio(rutaOrigen, rutaDestino, BucketDestino) Then
                BorrarDirectorio(rutaOrigen)
                Return True
            End If
            Return False
        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Crea una copia de un Directorio existente a la ubicación indicada. 
    ''' Si esta no existe crea la nueva ubicación con los directorios necesarios.
    ''' Se puede pasar como destino el mismo Bucket que el original o otro cualquiera, incluso en otra región.
    ''' </summary>
    ''' <param name="rutaOrigen">Ruta del Directorio a copiar</param>
    ''' <param name="rutaDestino">Ruta donde va a ser copiado el directorio.</param>
    ''' <returns>Devuelve un booleano indicando si la copia fue realizada con éxito</returns>
    ''' <remarks>Ha de realizarse copiando cada fichero por separado. Y por lo tanto esta función se llama de forma recursiva</remarks>
    Public Function CopiarDirectorio(ByVal rutaOrigen As String, ByVal rutaDestino As String, Optional ByVal BucketDestino As String = "", Optional ByVal RegionDestino As String = "") As Boolean
        Try
            'Validaciones previas
            rutaOrigen = rutaOrigen.Replace("\", "/")
            ' Both paths end in "/", so adding entry names below yields full keys.
            If (rutaOrigen.Last <> "/") Then
                rutaOrigen = rutaOrigen & "/"
            End If
            rutaDestino = rutaDestino.Replace("\", "/")
            If (rutaDestino.Last <> "/") Then
                rutaDestino = rutaDestino & "/"
            End If


            If (RegionDestino <> "") Then
                RegionDestino = GetBucketRegion(BucketDestino)
            End If

            ' dentro de rutaDestino ya esta todo el path (root + directorio y subs + directorio...)
            Dim nombreDirectorio As String = rutaDestino.Split("/")(rutaDestino.Split("/").Length - 2) & "/" ' el último directorio
            ' For "Docs/Nueva/", Split gives "Docs", "Nueva" and "", so the second-to-last piece
            ' is the folder. That makes nombreDirectorio "Nueva/" and contenedorDirectorio
            ' "Docs/".
            Dim contenedorDirectorio As String = rutaDestino.Substring(0, rutaDestino.Length - nombreDirectorio.Length) ' la ruta sin el último directorio


            ' Ahora veremos si existe la ruta de destino; si no existe se crea antes de copiar los archivos.
            If ExisteDirectorio(rutaDestino) = False Then
                ' The trailing "/" is trimmed because CrearDirectorio adds it back.
                CrearDirectorio(contenedorDirectorio, nombreDirectorio.Substring(0, nombreDirectorio.Length - 1))
            End If

            ' getDir skips the source folder's own marker, so the destination marker comes only
            ' from the step above.
            Dim ficherosAcopiar As DataSet = getDir(rutaOrigen, "")
            Dim bCopiados As Boolean = True
            If Not IsNothing(ficherosAcopiar) Then
                If ficherosAcopiar.Tables(0).Rows.Count > 0 Then
                    For Each fichero As DataRow In ficherosAcopiar.Tables(0).Rows
                        ' An error on a single entry does not stop the rest, but makes the result
                        ' False, so callers that move the folder keep the source.
                        Try
                            'si es un directorio
                            If fichero.Item("FICHERO").ToString.Last = "/" Then
                                ' Subfolders recurse with the same bucket and region arguments.
                                If Not CopiarDirectorio(rutaOrigen & fichero.Item("FICHERO"), rutaDestino & fichero.Item("FICHERO"), BucketDestino, RegionDestino) Then bCopiados = False
                                Continue For
                            End If
                            'si es un fichero
                            If Not CopiarFichero(rutaOrigen & fichero.Item("FICHERO"), rutaDestino & fichero.Item("FICHERO"), BucketDestino, RegionDestino) Then bCopiados = False

                        Catch ex As Exception
                            bCopiados = False
                        End Try
                    Next
                End If

            End If
            Return bCopiados
        Catch ex As Exception
            Throw
        End Try

    End Function


    ''' <summary>
    ''' Muestra por consola la información de un fichero del bucket: código de estado, cabeceras y metadatos
    ''' </summary>
    ''' <param name="rutaFichero">La ruta del fichero, con '/' como separadores</param>

    Public Sub GetInfo(ByVal rutaFichero As String)
        Dim rest As New Chilkat.Rest
        rest.Connect("s3-" & http.AwsRegion & ".amazonaws.com", 443, True, True)

        Dim authAws As New Chilkat.AuthAws
        authAws.AccessKey = http.AwsAccessKey
        authAws.SecretKey = http.AwsSecretKey()
        authAws.ServiceName = "s3"
        authAws.Region = http.AwsRegion
        rest.SetAuthAws(authAws)


        rest.Host = _Bucket & ".s3.amazonaws.com"
        ' HEAD has no body, so the request is sent and then only the header is read. The key is
        ' sent unencoded.
        If (rest.SendReqNoBody("HEAD", "/" & rutaFichero) <> True) Then

            Console.WriteLine(rest.LastErrorText)
            Exit Sub
        End If

        ' A negative value means the header could not be read.
        Dim statusCode As Integer = rest.ReadResponseHeader()
        If (statusCode < 0) Then

            Console.WriteLine(rest.LastErrorText)
            Exit Sub
        End If

        Console.WriteLine("Response status code = " & statusCode)

        If (statusCode <> 200) Then

            Console.WriteLine(rest.ResponseHeader)
            Console.WriteLine("Object does not exist.")
            Exit Sub
        End If

        Console.WriteLine("Response header:")
        Console.WriteLine(rest.ResponseHeader)

        Console.WriteLine("--")

        ' These three names are printed whether present or not, and a missing header prints an
        ' empty value.
        Console.WriteLine("x-amz-meta-species: " & rest.ResponseHdrByName("x-amz-meta-species"))
        Console.WriteLine("x-amz-meta-genus: " & rest.ResponseHdrByName("x-amz-meta-genus"))
        Console.WriteLine("x-amz-meta-habitat: " & rest.ResponseHdrByName("x-amz-meta-habitat"))

        Console.WriteLine("--")

        ' All the user-metadata is in the x-amz-meta header fields.
        ' Iterate over the response header fields to find the meta fields:
        Dim i As Integer = 0
        Dim count_i As Integer = rest.NumResponseHeaders
        Dim sbName As New Chilkat.StringBuilder
        ' Prints every header whose name starts with x-amz-meta, ignoring case.
        While (i < count_i)
            sbName.SetString(rest.ResponseHdrName(i))
            If (sbName.StartsWith("x-amz-meta", False) = True) Then
                Console.WriteLine(sbName.GetAsString() & ": " & rest.ResponseHdrValue(i))
            End If
            i = i + 1
        End While
    End Sub

    ''' <summary>
    ''' Obtiene el tamaño total en bytes de un fichero en el bucket
    ''' </summary>
    ''' <param name="rutaFichero">La ruta del fichero cuyo tamaño se va a obtener</param>
    ''' <returns>Devuelve el tamaño en Bytes del fichero</returns>
    Public Function GetFileSizeBytes(ByVal rutaFichero As String) As Long
        Dim rest As New Chilkat.Rest

        Try
            rutaFichero = ParseRutaAmazon(rutaFichero)

            ' SendReqNoBody uses the path as given, so the encoded key needs its leading "/".
            If rutaFichero.First <> "/" Then
                rutaFichero = "/" & rutaFichero
            End If

            rest.Connect("s3-" & http.AwsRegion & ".amazonaws.com", 443, True, True)

            Dim authAws As New Chilkat.AuthAws
            authAws.AccessKey = http.AwsAccessKey
            authAws.SecretKey = http.AwsSecretKey()
            authAws.ServiceName = "s3"
            authAws.Region = http.AwsRegion
            rest.SetAuthAws(authAws)

            rest.Host = _Bucket & ".s3.amazonaws.com"
            If (rest.SendReqNoBody("HEAD", rutaFichero) <> True) Then

                Console.WriteLine(rest.LastErrorText)
                ' When the request cannot be sent, the error goes to the console and the function
                ' returns 0.
                Exit Function
            End If
            Dim statusCode As Integer = rest.ReadResponseHeader()
            If (statusCode < 0) Then

                Throw New Exception(rest.LastErrorText)
            End If




            ' A missing object gives a non-200 status and throws.
            If (statusCode <> 200) Then

                Throw New Exception(rest.LastErrorText)
            End If
            ' The Content-Length header text is converted to Long on return.
            rest.Disconnect(500)
            'El valor Content-Length es el tamaño del contenido en bytes
            Return rest.ResponseHdrByName("Content-Length")
        Catch ex As Exception
            rest.Disconnect(500)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Descarga el fichero solicitado en Bytes
    ''' </summary>
    ''' <param name="rutaOrigen">Ruta del archivo del bucket</param>
    ''' <returns>Devuelve un array de bytes que contiene el fichero solicitado</returns>
    Public Function DescargarFichero(ByVal rutaOrigen As String) As Byte()

        rutaOrigen = rutaOrigen.Replace("\", "/")
 
        ' The size is fetched first, so a missing object throws before the download starts. It
        ' also gives the total used for progress.
        Dim nBytes As Long = GetFileSizeBytes(rutaOrigen)

        ' Here the key is not URL-encoded, only given a leading "/".
        chilkatTask = http.S3_DownloadBytesAsync(_Bucket, "/" & rutaOrigen)
        chilkatTask.Run()

        Dim lastProgress As Int32 = 0

        While (chilkatTask.Finished = False)
            If chilkatTask.PercentDone <> lastProgress Then
                lastProgress = chilkatTask.PercentDone

                'En un explorador, al pasar fichero por fichero, el evento aquí lanzado pertenece a cada fichero
                RaiseEvent Progreso(1, 1, CInt((lastProgress * nBytes) / 100), nBytes)

            End If
            chilkatTask.SleepMs(50)
        End While
        If Not chilkatTask.TaskSuccess Then
            Throw New Exception(chilkatTask.ResultErrorText)
        End If

        ' This runs only after the loop sees Finished, so the task's result is complete.
        Dim contenido As Byte() = chilkatTask.GetResultBytes()

        Return contenido

    End Function

    ''' <summary>
    ''' Descarga el fichero solicitado en disco local
    ''' </summary>
    ''' <param name="rutaOrigen">Ruta del archivo del bucket</param>
    ''' <param name="rutaDestinoLocal">Ruta local en la que se va a descargar el fichero</param>
    ''' <returns>Devuelve la ruta local del fichero</returns>
    Public Function DescargarFichero(ByVal rutaOrigen As String, ByVal rutaDestinoLocal As String) As String
        ' The size is looked up with the unencoded path because GetFileSizeBytes encodes it
        ' itself.
        Dim nBytes As Long = GetFileSizeBytes(rutaOrigen)

        rutaOrigen = ParseRutaAmazon(rutaOrigen)

        If rutaOrigen.First <> "/" Then
            rutaOrigen = "/" & rutaOrigen
        End If

        chilkatTask = http.S3_DownloadFileAsync(_Bucket, rutaOrigen, rutaDestinoLocal)
        chilkatTask.Run()

        Dim lastProgress As Int32 = 0

        While (chilkatTask.Finished = False)
            If chilkatTask.PercentDone <> lastProgress Then
                lastProgress = chilkatTask.PercentDone

                'En un explorador, al pasar fichero por fichero, el evento aquí lanzado pertenece a cada fichero
                RaiseEvent Progreso(1, 1, CLng((lastProgress * nBytes) / 100), nBytes)

            End If
            chilkatTask.SleepMs(50)

        End While
        If Not chilkatTask.TaskSuccess Then
            Throw New Exception(chilkatTask.ResultErrorText)
        End If
        ' Returns the local path it was given.
        Return rutaDestinoLocal
    End Function

    ''' <summary>
    ''' nos devuelve un dataset con el contenido de un directorio
    ''' </summary>
    Public Function getDir(ByVal ruta As String, _
                           ByVal filter As String, Optional ByVal includeSubDirectorios As Boolean = False) As DataSet

        ' FICHERO holds the name relative to ruta, and folder names end in "/". Callers tell
        ' folders from files only by that trailing slash.
        Dim ds As New DataSet("Documentos")
        Dim dtDirectorio As DataTable = ds.Tables.Add("DOCUMENTOS")
        With dtDirectorio
            .Columns.Add("FICHERO", Type.GetType("System.String"))
            .Columns.Add("FECHA_CREACION", Type.GetType("System.DateTime"))
            .Columns.Add("FECHA_MODIFICACION", Type.GetType("System.DateTime"))
            .Columns.Add("EXTENSION", Type.GetType("System.String"))
            .Columns.Add("TAMAÑO", Type.GetType("System.Int64"))
            .Columns.Add("ID", Type.GetType("System.String"))
        End With

        Dim authAws As New Chilkat.AuthAws
        authAws.AccessKey = http.AwsAccessKey
        authAws.SecretKey = http.AwsSecretKey()
        authAws.ServiceName = "s3"
        authAws.Region = http.AwsRegion


        ruta = ruta.Replace("\", "/")
        ' An empty ruta stays empty, so the listing starts at the bucket's top level.
        If ruta <> "" Then
            If ruta.Substring(ruta.Length - 1, 1) <> "/" Then
                ruta = ruta & "/"
            End If
        End If


        Dim filtroInicio As String = ""
        Dim filtroFinal As String = ""

        ' el filtro admite opcionalmente el comodin "*" para separar el inicio y el final del nombre
        If filter.Contains("*") Then
            ' Example: the filter "fac*.pdf" gives filtroInicio "fac" and filtroFinal ".pdf". Any
            ' text after a second "*" is dropped.
            filtroInicio = filter.Split("*")(0)
            filtroFinal = filter.Split("*")(1)
        Else
            filtroInicio = filter
        End If

        Dim repetirPeticion As Boolean = True
        Dim nuevoRepetir As String = ""

        While repetirPeticion

            ' Each page opens a new connection, so the query parameters start empty for every
            ' request.
            Dim rest As New Chilkat.Rest
            rest.Connect("s3-" & http.AwsRegion & ".amazonaws.com", 443, True, True)
            rest.SetAuthAws(authAws)
            rest.Host = _Bucket & ".s3.amazonaws.com"
            rest.AddQueryParam("Bucket", _Bucket)
            rest.AddQueryParam("Host", rest.Host)
            rest.AddQueryParam("x-amz-request-payer", "requester")

            ' With an empty ruta no prefix is sent, so filtroInicio has no effect.
            If ruta <> "" Then
                ' Example: ruta "Docs/" with the filter "fac*.pdf" sends the prefix "Docs/fac".
                rest.AddQueryParam("prefix", ruta & filtroInicio)
            End If

            ' Si no se piden subdirectorios se usa el separador de rutas para que solo devuelva los elementos del primer nivel, pero añadirá el directorio
            If includeSubDirectorios = False Then
                ' With "/" as delimiter, S3 groups deeper keys under CommonPrefixes, and the loop
                ' below reads those as folder rows.
                rest.AddQueryParam("delimiter", "/")
            End If

            ' Each page holds at most 500 keys. Larger folders take several requests, linked by
            ' the continuation token.
            rest.AddQueryParam("max-keys", 500)
            If nuevoRepetir <> "" Then
                rest.AddQueryParam("continuation-token", nuevoRepetir)
            End If
            If filtroFinal <> "" Then
                rest.AddQueryParam("suffix", filtroFinal)
            End If


            Dim sbXml As New Chilkat.StringBuilder
            If (rest.FullRequestNoBodySb("GET", "/?list-type=2&Bucket=" & _Bucket, sbXml) <> True) Or ((rest.ResponseStatusCode <> 200) And (rest.ResponseStatusCode <> 204)) Then
                Throw New Exception(rest.LastErrorText)
            End If
            Dim responsexml As New Chilkat.Xml
            responsexml.LoadSb(sbXml, True)

            ' IsTruncated arrives as the text "true" or "false" and is converted to Boolean. When
            ' it is true, the next page starts from NextContinuationToken.
            repetirPeticion = responsexml.GetChildContent("IsTruncated")
            If repetirPeticion Then
                nuevoRepetir = responsexml.GetChildContent("NextContinuationToken")
            Else
                nuevoRepetir = ""
            End If
            ' NumChildrenHavingTag minus one is the last index. With no Contents the loop runs
            ' zero times.
            Dim numberOfInternalFiles As Integer = responsexml.NumChildrenHavingTag("Contents") - 1
            For i As Integer = 0 To numberOfInternalFiles

                ' Chilkat replaces "[i]" in the paths below with the value of I.
                responsexml.I = i

                Try
                    Dim fila As String = responsexml.GetChildContent("Contents[i]|Key")
                    ' The folder's own marker key equals ruta, so it is left out of its own
                    ' listing.
                    If fila <> ruta Then
                        If fila.Last = "/" Then
                            Dim fila1 As DataRow = dtDirectorio.Rows.Add
                            If ruta <> "" Then
                                fila = fila.Substring(ruta.Length)
                            End If
                            fila1("FICHERO") = fila
                        ElseIf fila.EndsWith(filtroFinal) Then
                            ' S3 lists by prefix only, so the filter's ending is checked here.
                            Dim fila1 As DataRow = dtDirectorio.Rows.Add
                            If ruta <> "" Then
                                fila = fila.Substring(ruta.Length)
                            End If

                            fila1("FICHERO") = fila
                            fila1("FECHA_MODIFICACION") = CDate(responsexml.GetChildContent("Contents[i]|LastModified"))
                            ' The column type converts the size text to Int64.
                            fila1("TAMAÑO") = responsexml.GetChildContent("Contents[i]|Size")
                            ' A file name with no "." throws here. The empty Catch keeps the row
                            ' already added, with name, date and size filled but EXTENSION and ID
                            ' empty.
                            fila1("EXTENSION") = fila.Substring(fila.LastIndexOf("."))
                            fila1("ID") = responsexml.GetChildContent("Contents[i]|ETag")
                        End If

                    End If

                Catch ex As Exception

                End Try

            Next

            If includeSubDirectorios = False Then
                ' CommonPrefixes only appear when the delimiter was sent. Each prefix becomes a
                ' row whose name ends in "/".
                For i As Integer = 0 To responsexml.NumChildrenHavingTag("CommonPrefixes") - 1

                    responsexml.I = i


                    Dim fila As String = responsexml.GetChildContent("CommonPrefixes[i]|Prefix")


                    Dim fila1 As DataRow = dtDirectorio.Rows.Add

                    If ruta <> "" Then
                        fila = fila.Substring(ruta.Length)
                    End If
                    fila1("FICHERO") = fila
                Next
            End If

            rest.Disconnect(500)

        End While


        Return ds
    End Function

    Public Function GetBuckets() As String()
        Try
            Dim Cliente2 As New Chilkat.Http
            Cliente2.AwsAccessKey = http.AwsAccessKey
            Cliente2.AwsSecretKey = http.AwsSecretKey
            Dim responseBody As String = Cliente2.S3_ListBuckets
            If Cliente2.LastMethodSuccess <> True Then
                ' A failed listing returns Nothing rather than throwing.
                Return Nothing
            End If
            Dim xml As New Chilkat.Xml
            xml.LoadXml(responseBody)
            ' This is the last index, not the count. With no buckets, retorno is an empty array.
            Dim buckets As Integer = xml.NumChildrenHavingTag("Buckets|Bucket") - 1
            Dim retorno(buckets) As String

            For i As Integer = 0 To retorno.Length - 1
                xml.I = i
                retorno(i) = xml.GetChildContent("Buckets|Bucket[i]|Name")
                ' Each entry is "name_region", e.g. "docs_eu-west-1", at the cost of one extra
                ' region request per bucket.
                retorno(i) += "_" & GetBucketRegion(retorno(i))
            Next
            Return retorno
        Catch ex As Exception
            Throw New Exception(http.LastErrorText)
        End Try
    End Function

    ''' <summary>
    ''' Asks S3 for the bucket location. Returns "" when the request fails, and disconnects before
    ''' rethrowing any exception.
    ''' </summary>
    Public Function GetBucketRegion(Bucket As String)
        Dim rest As New Chilkat.Rest
        Try
            rest.Connect("s3." & Bucket & ".s3.amazonaws.com", 443, True, True)

            Dim authAws As New Chilkat.AuthAws
            authAws.AccessKey = http.AwsAccessKey
            authAws.SecretKey = http.AwsSecretKey()
            authAws.ServiceName = "s3"
            ' The signer gets no region here, since the region is what this call looks up.
            rest.SetAuthAws(authAws)


            rest.Host = Bucket & ".s3.amazonaws.com"

            Dim responseXmlSb As New Chilkat.StringBuilder
            Dim successCall2 As Boolean
            successCall2 = rest.FullRequestNoBodySb("GET", "/?location", responseXmlSb)
            If successCall2 <> True Then
                Return ""
            End If
            Dim respXml As New Chilkat.Xml
            respXml.LoadSb(responseXmlSb, True)
            Dim contenido As String = ""
            Try
                ' The region is the text content of the root element of the reply.
                contenido = respXml.Content
            Catch ex As Exception
                contenido = ""
            End Try
            rest.Disconnect(500)
            Return contenido
        Catch ex As Exception
            rest.Disconnect(500)
            Throw
        End Try
    End Function
  

    Public Function ExisteBucket(Bucket As String) As Boolean
        Dim rest As New Chilkat.Rest
        Try
            rest.Connect("s3." & Bucket & ".s3.amazonaws.com", 443, True, True)

            Dim authAws As New Chilkat.AuthAws
            authAws.AccessKey = http.AwsAccessKey
            authAws.SecretKey = http.AwsSecretKey()
            authAws.ServiceName = "s3"
            rest.SetAuthAws(authAws)


            rest.Host = Bucket & ".s3.amazonaws.com"

            Dim responseXmlSb As New Chilkat.StringBuilder

            If rest.FullRequestNoBodySb("GET", "/?location", responseXmlSb) <> True Then

                Return False
            End If
            Dim respXml As New Chilkat.Xml
            respXml.LoadSb(responseXmlSb, True)
            Dim contenido As String = ""
            Try
                contenido = respXml.Content
            Catch ex As Exception
                contenido = ""
            End Try
            rest.Disconnect(500)
            ' Returns True only when the location reply carries non-empty text.
            If contenido = "" Then
                Return False
            End If
            Return True
        Catch ex As Exception
            rest.Disconnect(500)
            Throw
        End Try
    End Function


    Public Sub CrearBucket(Nombre As String, Optional ByVal Region As String = "")
        Dim rest As New Chilkat.Rest
        ' Without a region argument, the new bucket goes to the region of this instance's bucket.
        If Region = "" Then
            Region = http.AwsRegion
        End If

        Try
            rest.Connect("s3.amazonaws.com", 443, True, True)


            Dim authAws As New Chilkat.AuthAws
            authAws.AccessKey = http.AwsAccessKey
            authAws.SecretKey = http.AwsSecretKey()
            authAws.ServiceName = "s3"
            rest.SetAuthAws(authAws)

            Dim requestBodyXml As New Chilkat.Xml
            requestBodyXml.Tag = "CreateBucketConfiguration"
            requestBodyXml.AddAttribute("xmlns", "http://s3.amazonaws.com/doc/2006-03-01/")
            ' The LocationConstraint body tells S3 which region to create the bucket in.
            requestBodyXml.UpdateChildContent("LocationConstraint", Region)

            rest.Host = Nombre & ".s3.amazonaws.com"
            rest.FullRequestString("PUT", "/", requestBodyXml.GetXml())

            If (rest.LastMethodSuccess = False) Or (rest.ResponseStatusCode <> 200) Then
                ' A 409 means the name is already taken, so it gets its own message.
                If (rest.ResponseStatusCode = 409) Then
                    Throw New Exception("El nombre del Bucket ya se encuentra registrado para otro usuario")
                Else
                    Throw New Exception(rest.LastErrorText)
                End If
            End If
            rest.Disconnect(500)

        Catch ex As Exception
            rest.Disconnect(500)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' ESTA FUNCIÓN BORRARÁ FORZOSAMENTE el bucket actual y todo el contenido accesible que estuviera en su interior.
    ''' </summary>
    ''' <param name="nombre">El nombre del Bucket</param>
    ''' <param name="ForzarBorradoContenido">Fuerza el borrado del contenido del bucket si es true, si false y hay contenido da error indicando que no está vacío.</param>
    ''' <returns>Devuelve si se ha borrado o no</returns>
    Public Function BorrarBucket(ByVal nombre As String, Optional ByVal ForzarBorradoContenido As Boolean = True) As Boolean
        Try
            ' Policy errors are ignored, and the delete goes ahead either way.
            EstablecerPermisosBucket("s3:DeleteBucket", True)
        Catch ex As Exception

        End Try
        ' The content is removed first because S3 refuses to delete a bucket that is not empty.
        If ForzarBorradoContenido Then
            BorrarDirectorio("root")
        End If
        Dim rest As New Chilkat.Rest
        Try

            rest.Connect("s3-" & http.AwsRegion & ".amazonaws.com", 443, True, True)

            Dim authAws As New Chilkat.AuthAws
            authAws.AccessKey = http.AwsAccessKey
            authAws.SecretKey = http.AwsSecretKey()
            authAws.ServiceName = "s3"
            authAws.Region = http.AwsRegion
            rest.SetAuthAws(authAws)


            ' The request targets this instance's bucket.
            rest.Host = _Bucket & ".s3.amazonaws.com"
            rest.FullRequestNoBody("DELETE", "/")
            If rest.LastMethodSuccess = False Then
                Return False
            End If
            ' S3 answers 409 for a bucket that is not empty. The dedicated exception sets this
            ' case apart from other failures, which return False.
            If rest.ResponseStatusCode = 409 Then
                Throw New ExcepcionBucketConDatos("El Bucket no está vacío. Error Code 409")
            End If
            If (rest.ResponseStatusCode <> 200) And (rest.ResponseStatusCode <> 204) Then
                Return False
            End If
            rest.Disconnect(500)
            Return True
        Catch ex As Exception
            rest.Disconnect(500)
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Altera los permisos del bucket actual, aplicándolos a todo el contenido del bucket.
    ''' Este método no permite asignar permisos específicos a un usuario.
    ''' Ejemplo sin tabs a la izquierda
    '''Private Sub EstablecerPermisosBucket()
    '''Dim Bucket As New clsAmazonCloud(con.s3_accessKey, con.s3_secret, con.s3_Bucket)
    '''EstablecerPermisosBucket("s3:DeleteBucket", true)
    '''End Sub
    ''' </summary>
    ''' <param name="Permiso">Texto que indica un permiso en concreto o uno general.</param>
    ''' <param name="Permitir">Si se permiten los permisos indicados. Si false, no autoriza</param>
    ''' <returns>Devuelve true o false informando si se ha establecido el permiso indicado</returns>
    ''' <remarks>http://docs.aws.amazon.com/AmazonS3/latest/API/s3-api.pdf</remarks>
    Public Function EstablecerPermisosBucket(ByVal Permiso As String, ByVal Permitir As Boolean) As Boolean
        Dim rest As New Chilkat.Rest
        Try
            rest.Connect("s3-" & http.AwsRegion & ".amazonaws.com", 443, True, True)
            Dim authAws As New Chilkat.AuthAws
            authAws.AccessKey = http.AwsAccessKey
            authAws.SecretKey = http.AwsSecretKey()
            authAws.ServiceName = "s3"
            authAws.Region = http.AwsRegion
            rest.SetAuthAws(authAws)
            rest.Host = _Bucket & ".s3.amazonaws.com"
            ' The policy has a single statement. JSON paths create the Statement and Action arrays
            ' as needed.
            Dim grant As New Chilkat.JsonObject

            grant.UpdateString("Version", "2012-10-17")
            grant.UpdateString("Statement[0].Action[0]", Permiso)
            grant.UpdateString("Statement[0].Effect", IIf(Permitir, "Allow", "Deny"))
            grant.UpdateString("Statement[0].Resource", "arn:aws:s3:::" & _Bucket & "/*")
            ' Principal "*" makes the statement apply to any requester.
            grant.UpdateString("Statement[0].Principal", "*")
            ' The "?policy" path sends this JSON as the bucket policy, replacing any existing one.
            rest.FullRequestString("PUT", "/?policy", grant.Emit())
            If rest.LastMethodSuccess = False Then
                Return False
            End If
            If (rest.ResponseStatusCode <> 200) And (rest.ResponseStatusCode <> 204) Then
                Return False
            End If
            rest.Disconnect(500)
            Return True
        Catch ex As Exception
            rest.Disconnect(500)
            Return False
        End Try
    End Function

End Class
