Imports System.IO

''' <summary>
''' Document storage front-end: lists a folder of the chosen storage as the DOCUMENTOS table.
''' </summary>
Public Class clsDocumentos
    ''' <summary>
    ''' Only stored in _TipoServidor through the constructors; the explicit 0, 1 and 2 fix each
    ''' member's integer value.
    ''' </summary>
    Public Enum EnumTipoServidor
        SQLServer = 0
        SQLInternet = 1
        Access = 2
    End Enum
    ''' <summary>
    ''' Picks LTDir's backend: Local lists the file system, GDrive hands the listing to clsGDrive,
    ''' and RemotoSQL throws.
    ''' </summary>
    Public Enum EnumTipoAlmacenamiento
        Local
        RemotoSQL
        GDrive
    End Enum

    Private _TipoServidor As EnumTipoServidor = EnumTipoServidor.SQLServer
    Private _ConnectionString As String = ""
    Private _PathTemp As String = ""
    ''' <summary>
    ''' Local by default, so instances built with the parameterless or three-argument constructor
    ''' list the local file system.
    ''' </summary>
    Private _TipoAlmacenamiento As EnumTipoAlmacenamiento = EnumTipoAlmacenamiento.Local
    Private _CtaGoogle As String = ""
    Private _Token As String = ""
    Private _CacheActivo As Boolean = False
    ''' <summary>
    ''' Default Drive unit, kept unless the eight-argument constructor supplies another; passed as
    ''' the last argument to clsGDrive.
    ''' </summary>
    Private _UnidadDrive As String = "root"

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Leaves the storage as Local and every Google field at its default.
    ''' </summary>
    Public Sub New(p_TipoServidor As EnumTipoServidor, p_ConnectionString As String, p_PathTemp As String)
        _TipoServidor = p_TipoServidor
        _ConnectionString = p_ConnectionString
        _PathTemp = p_PathTemp
    End Sub
    Public Sub New(p_TipoServidor As EnumTipoServidor, p_ConnectionString As String, p_PathTemp As String, p_TipoAlmacenamiento As EnumTipoAlmacenamiento, p_CtaGoogle As String, p_Token As String, p_CacheActivo As Boolean, p_UnidadDrive As String)
        ' Chained first so the server, connection string and temp path are set before the storage
        ' and Google fields.
        Me.New(p_TipoServidor, p_ConnectionString, p_PathTemp)
        _TipoAlmacenamiento = p_TipoAlmacenamiento
        _CtaGoogle = p_CtaGoogle
        _Token = p_Token
        _CacheActivo = p_CacheActivo
        _UnidadDrive = p_UnidadDrive
    End Sub

    ''' <summary>
    ''' Files of strRuta, a folder or a folder plus a wildcard pattern ("C:\Membretes\*.docx").
    ''' EXTENSION is stored without its dot.
    ''' </summary>
    Public Function LTDir(strRuta As String, Optional idFolderParent As String = "", Optional Patron As String = "", Optional showTrashed As Boolean = False) As DataSet
        ' Only Local falls through to the code below. idFolderParent and showTrashed are used only
        ' by the GDrive branch, and the local listing ignores them.
        Select Case _TipoAlmacenamiento
            Case EnumTipoAlmacenamiento.GDrive
                ' A new clsGDrive is built on each call from the stored connection, account,
                ' token, cache flag and unit, plus the fixed name "Google_AuthToken". Its DataSet
                ' is returned as it comes.
                Return New clsGDrive(_ConnectionString, "Google_AuthToken", _CtaGoogle, _Token, _CacheActivo, _UnidadDrive).GetDir(strRuta, idFolderParent, Patron, showTrashed)
            Case EnumTipoAlmacenamiento.RemotoSQL
                Throw New NotSupportedException("El almacenamiento RemotoSQL no está disponible en clsDocumentos.")
        End Select

        Dim oDataSet As New DataSet("Documentos")
        Dim oTabla As DataTable = oDataSet.Tables.Add("DOCUMENTOS")
        oTabla.Columns.Add("FICHERO", GetType(String))
        oTabla.Columns.Add("FECHA_CREACION", GetType(DateTime))
        oTabla.Columns.Add("FECHA_MODIFICACION", GetType(DateTime))
        oTabla.Columns.Add("EXTENSION", GetType(String))
        oTabla.Columns.Add("TAMAÑO", GetType(Long))

        Dim strCarpeta As String = strRuta
        ' An empty Patron becomes "*", which lists every file in the folder.
        Dim strPatron As String = If(Patron = "", "*", Patron)
        ' A wildcard in strRuta overrides Patron. For "C:\Membretes\*.docx" the last separator is
        ' at index 12, so the folder is "C:\Membretes" and the pattern "*.docx". The path must
        ' hold a separator before the pattern, because with none nPos is -1 and Substring throws.
        If strRuta.Contains("*") Or strRuta.Contains("?") Then
            Dim nPos As Integer = strRuta.LastIndexOfAny({"\"c, "/"c})
            strCarpeta = strRuta.Substring(0, nPos)
            strPatron = strRuta.Substring(nPos + 1)
        End If
        ' Directory.GetFiles returns only the folder's own files, not subfolders, and throws if
        ' the folder does not exist.
        For Each strFichero As String In Directory.GetFiles(strCarpeta, strPatron)
            Dim oFi As New FileInfo(strFichero)
            ' Stores the name without folder, the local creation and write times, and the size in
            ' bytes. TrimStart turns ".docx" into "docx", and a file with no extension gets "".
            oTabla.Rows.Add(oFi.Name, oFi.CreationTime, oFi.LastWriteTime, oFi.Extension.TrimStart("."c), oFi.Length)
        Next
        Return oDataSet
    End Function

    ''' <summary>
    ''' Converts to UTC first; a Date whose Kind is Unspecified is treated as local. The invariant
    ''' culture and fixed format keep the separators and digits independent of the thread culture. A
    ''' local time of 14:30:05.123 in a UTC+1 zone is written as 13:30:05.123 followed by Z.
    ''' </summary>
    Public Shared Function ToRfc3339String(dFecha As Date) As String
        Return dFecha.ToUniversalTime.ToString("yyyy-MM-dd'T'HH:mm:ss.fff'Z'", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' One entry of a paged listing. pTipo tells a file from a folder, and the dates are typed
    ''' Object, so they are not limited to Date.
    ''' </summary>
    Public Class LTPath
        Public Enum eTipo
            Fichero
            Directorio
        End Enum
        Public Property pFichero As String
        Public Property pFechaCreacion As Object
        Public Property pFechaModificacion As Object
        Public Property pExtension As String
        Public Property pTamaño As Long
        Public Property pId As String
        Public Property pTipo As eTipo
        Public Sub New(Fichero As String, FechaCreacion As Object, FechaModificacion As Object, Extension As String, Tamaño As Long, Id As String, Tipo As eTipo)
            pFichero = Fichero
            pFechaCreacion = FechaCreacion
            pFechaModificacion = FechaModificacion
            pExtension = Extension
            pTamaño = Tamaño
            pId = Id
            pTipo = Tipo
        End Sub
    End Class

    ''' <summary>One page of a paged listing; pToken is the token of the next page.</summary>
    Public Class LTDirPage
        Public Property pToken As String
        ''' <summary>
        ''' The initializer gives each page its own empty list, so AddLTPath works right after
        ''' construction.
        ''' </summary>
        Public Property pLTPathArray As New List(Of LTPath)
        Public Sub New(Token As String)
            pToken = Token
        End Sub
        Public Sub AddLTPath(oLTPath As LTPath)
            pLTPathArray.Add(oLTPath)
        End Sub
    End Class

    ''' <summary>
    ''' One change entry. The date is kept as text, not as a Date, and the parents as a single
    ''' string.
    ''' </summary>
    Public Class LTChange
        Public Property pNombre As String
        Public Property pFecha As String
        Public Property pId As String
        Public Property pTipo As LTPath.eTipo
        Public Property pEliminado As Boolean
        Public Property pPadres As String
        Public Sub New(Nombre As String, Fecha As String, Id As String, Tipo As LTPath.eTipo, Eliminado As Boolean, Padres As String)
            pNombre = Nombre
            pFecha = Fecha
            pId = Id
            pTipo = Tipo
            pEliminado = Eliminado
            pPadres = Padres
        End Sub
    End Class

    Public Class LTDirPageChanges
        Public Property pToken As String
        ''' <summary>
        ''' Each instance starts with its own empty list, which AddLTChanges appends to.
        ''' </summary>
        Public Property pLTChangesArray As New List(Of LTChange)
        Public Sub New(Token As String)
            pToken = Token
        End Sub
        Public Sub AddLTChanges(oLTChange As LTChange)
            pLTChangesArray.Add(oLTChange)
        End Sub
    End Class

    ''' <summary>A shared document: its link, the permission id and the file id.</summary>
    Public Class miDocumento
        Public Property pLink As String
        Public Property pIdPermiso As String
        Public Property pIdFile As String
        Public Sub New(Link As String, IdPermiso As String, IdFile As String)
            pLink = Link
            pIdPermiso = IdPermiso
            pIdFile = IdFile
        End Sub
    End Class
End Class
