Imports System.Text

''' <summary>
''' xUnit builds a new instance for every test and calls Dispose after it. That keeps the Chilkat
''' unlock set in the constructor limited to a single test.
''' </summary>
Public Class NubeTests
    Implements IDisposable

    ''' <summary>
    ''' There are two uploads with the same role: a byte array holding "primero", and b, the path of
    ''' a file holding "segundo". Together they exercise both the array and path overloads.
    ''' </summary>
    Private ReadOnly a As Byte() = Encoding.UTF8.GetBytes("primero")
    Private ReadOnly b As String

    Public Sub New()
        ' A GUID in the name keeps each test's local source file apart.
        b = Path.Combine(Nube.Datos(), "b_" & Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllText(b, "segundo")
        Chilkat.Global.UnlockedByTest = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Chilkat.Global.UnlockedByTest = False
    End Sub

    ''' <summary>
    ''' The FICHERO column of the DOCUMENTOS table is returned sorted with the culture-aware default
    ''' comparer. This is why "Archivo" falls between "a.txt" and "b.txt" rather than first.
    ''' </summary>
    Private Shared Function Ficheros(ds As DataSet) As String()
        Return ds.Tables("DOCUMENTOS").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("FICHERO"))).OrderBy(Function(x) x).ToArray()
    End Function

    ''' <summary>The bucket, made by CrearBucket when missing (the region is read when the instance is made).</summary>
    Private Shared Function NuevoS3() As clsAmazonCloud
        Dim s3 As New clsAmazonCloud("AKIDPRUEBA", "secreto", Nube.Bucket)
        If s3.ExisteBucket(Nube.Bucket) Then Return s3
        s3.CrearBucket(Nube.Bucket, "eu-west-1")
        Return New clsAmazonCloud("AKIDPRUEBA", "secreto", Nube.Bucket)
    End Function

    <Fact>
    Public Sub AmazonS3()
        Dim s3 = NuevoS3()
        ' Buckets are listed as name plus region, for example "torlaria-pruebas_eu-west-1".
        Assert.Contains(Nube.Bucket & "_eu-west-1", s3.GetBuckets())
        Assert.True(s3.CrearDirectorio("", "Docs"))
        s3.GuardarFichero(a, "Docs\a.txt")
        s3.GuardarFichero(b, "Docs\b.txt")
        ' A subfolder named as its folder, holding a file that a filter's ending leaves out.
        s3.GuardarFichero(a, "Docs\Docs\a.pdf")
        ' The listing covers one level only: the two files and the subfolder key "Docs/". The
        ' nested a.pdf is not included.
        Assert.Equal({"a.txt", "b.txt", "Docs/"}, Ficheros(s3.getDir("Docs", "")))
        ' Docs\Docs holds only a.pdf, so the "*.txt" filter leaves nothing.
        Assert.Empty(Ficheros(s3.getDir("Docs\Docs", "*.txt")))
        Assert.Equal(a, s3.DescargarFichero("Docs\a.txt"))
        Dim local = Path.Combine(Nube.Datos(), "b_bajado.txt")
        ' This overload writes the object to a local path instead of returning bytes.
        s3.DescargarFichero("Docs\b.txt", local)
        Assert.Equal("segundo", File.ReadAllText(local))
        Assert.True(s3.CopiarFichero("Docs\a.txt", "Docs\copia de a.txt"))
        ' The listing below proves the rename: b.txt is gone, and both c.txt and the copy are
        ' present.
        s3.CambiarNombreFichero("Docs\b.txt", "Docs\c.txt")
        Assert.Equal({"a.txt", "c.txt", "copia de a.txt", "Docs/"}, Ficheros(s3.getDir("Docs", "")))
        ' Renaming the folder also carries nested keys along, as the download of
        ' Archivo\Docs\a.pdf below shows.
        s3.RenombrarCarpeta("Docs", "Archivo")
        Assert.False(s3.ExisteDirectorio("Docs"))
        Assert.Equal(a, s3.DescargarFichero("Archivo\copia de a.txt"))
        Assert.Equal(a, s3.DescargarFichero("Archivo\Docs\a.pdf"))
        ' A missing key: the size lookup (HEAD) gets 404 and throws before any download.
        Assert.Throws(Of Exception)(Function() s3.DescargarFichero("Archivo\b.txt"))
        s3.BorrarFichero("Archivo\a.txt")
        ' Deleting the folder takes all its remaining keys with it, including the copy and the
        ' nested a.pdf, so the root listing ends up empty.
        s3.BorrarDirectorio("Archivo")
        Assert.Empty(Ficheros(s3.getDir("", "")))
        Assert.True(s3.EstablecerPermisosBucket("s3:GetObject", False))
    End Sub

    ''' <summary>A folder moved to another bucket lands there; while that bucket is missing, uploads to it fail and the move keeps the source.</summary>
    <Fact>
    Public Sub AmazonS3MueveCarpetaAOtroBucket()
        Dim s3 = NuevoS3()
        s3.GuardarFichero(a, "Mover\a.txt")
        Dim otro As New clsAmazonCloud("AKIDPRUEBA", "secreto", Nube.OtroBucket)
        ' OtroBucket does not exist yet, so the upload throws.
        Assert.ThrowsAny(Of Exception)(Sub() otro.GuardarFichero(a, "a.txt"))
        ' The move reports False and leaves the source object in place, as the next download
        ' checks.
        Assert.False(s3.MoverDirectorio("Mover", "Mover", Nube.OtroBucket))
        Assert.Equal(a, s3.DescargarFichero("Mover\a.txt"))
        otro.CrearBucket(Nube.OtroBucket, "eu-west-1")
        ' Once the target bucket exists, the move succeeds, and the folder can take a new name on
        ' the way.
        Assert.True(s3.MoverDirectorio("Mover", "Movido", Nube.OtroBucket))
        Assert.False(s3.ExisteDirectorio("Mover"))
        ' A fresh instance is used because the region is read when the instance is made, after the
        ' bucket now exists.
        Assert.Equal(a, New clsAmazonCloud("AKIDPRUEBA", "secreto", Nube.OtroBucket).DescargarFichero("Movido\a.txt"))
        s3.BorrarDirectorio("Movido")
    End Sub

    <Fact>
    Public Sub GoogleDrive()
        Chilkat.Global.UnlockedByTest = False
        ' With the library locked, the constructor throws before any request is made.
        Assert.Throws(Of clsGDrive.ExcepcionSinConexion)(Function() New clsGDrive("", "Google_AuthToken", "ana@example.com", "token", False))
        Chilkat.Global.UnlockedByTest = True
        Dim g As New clsGDrive("", "Google_AuthToken", "ana@example.com", "token", False)
        g.CrearDirectorio("", "Docs")
        Assert.NotEqual("", g.CrearDirectorio("", "Archivo"))
        g.GuardarFichero(a, "Docs\a.txt")
        ' The returned id is kept for sharing the file later, after it has moved.
        Dim idB = g.GuardarFichero(b, "Docs\b.txt")
        Assert.Equal({"a.txt", "b.txt"}, Ficheros(g.GetDir("Docs", "")))
        Assert.Equal(a, g.DescargarFichero("Docs\a.txt"))
        g.MoverFichero("Docs\b.txt", "Archivo\b.txt")
        Assert.Equal({"b.txt"}, Ficheros(g.GetDir("Archivo", "")))
        ' Sharing is by id and not by path. The returned document carries that id and a link
        ' containing it.
        Dim doc = g.CompartirFichero(idB, "luis@example.com")
        Assert.Equal(idB, doc.pIdFile)
        Assert.Contains(idB, doc.pLink)
        g.BorrarFichero("Docs\a.txt")
        ' Deleting the folder also removes b.txt inside it. Since a.txt was deleted just before,
        ' Docs ends up empty.
        g.BorrarDirectorio("Archivo")
        Assert.Empty(Ficheros(g.GetDir("Docs", "")))
        Assert.False(g.ExisteDirectorio("Archivo"))
    End Sub

    <Fact>
    Public Sub OneDrive()
        Chilkat.Global.UnlockedByTest = False
        ' OneDrive refuses the same way as Google Drive while the library is locked.
        Assert.Throws(Of clsOneDrive.ExcepcionSinConexion)(Function() New clsOneDrive("token"))
        Chilkat.Global.UnlockedByTest = True
        Dim o As New clsOneDrive("token")
        ' No folder is created first: uploading to Docs/a.txt is enough for Docs to appear. Paths
        ' here use forward slashes.
        o.GuardarFichero(a, "Docs/a.txt")
        o.GuardarFichero(b, "Docs/b.txt")
        Assert.NotEqual("", o.CrearDirectorio("Docs", "Archivo"))
        ' "/" stands for the root, and the item is then addressed as "/Raiz" with a leading slash.
        o.CrearDirectorio("/", "Raiz")
        Assert.True(o.BorrarDirOrFile("/Raiz"))
        Dim lista = o.LTDir("Docs", "")
        ' Folders are listed along with files. For OneDrive the EXTENSION column holds a MIME
        ' type, as the next check shows.
        Assert.Equal({"a.txt", "Archivo", "b.txt"}, Ficheros(lista))
        Assert.Equal("text/plain", lista.Tables(0).Select("FICHERO = 'a.txt'")(0)("EXTENSION"))
        Assert.Equal(a, o.DescargarFichero("Docs/a.txt"))
        ' MoverItem takes the complete destination path, file name included, and returns True on
        ' success.
        Assert.True(o.MoverItem("Docs/b.txt", "Docs/Archivo/b.txt"))
        Assert.Equal({"b.txt"}, Ficheros(o.LTDir("Docs/Archivo", "")))
        Assert.StartsWith("https://", o.CompartirFichero("Docs/Archivo/b.txt").pLink)
        Assert.True(o.BorrarDirOrFile("Docs/a.txt"))
        Assert.True(o.BorrarDirOrFile("Docs/Archivo"))
        Assert.Empty(Ficheros(o.LTDir("Docs", "")))
    End Sub

    <Fact>
    Public Sub FicherosGrandesEnTrozos()
        Dim grande = Path.Combine(Nube.Datos(), "grande.bin")
        ' The file is 5 MiB plus 1 byte (5,242,881 bytes), so its size is not a whole number of
        ' MiB. The Mod 253 pattern exposes any misplaced chunk.
        File.WriteAllBytes(grande, Enumerable.Range(0, 5 * 1024 * 1024 + 1).Select(Function(i) CByte(i Mod 253)).ToArray())
        Dim bajado = grande & ".bajado"
        Dim s3 = NuevoS3()
        s3.GuardarFicheroStream(grande, "Grandes\g.bin")
        Assert.Equal(File.ReadAllBytes(grande), s3.DescargarFichero("Grandes\g.bin"))
        Dim g As New clsGDrive("", "Google_AuthToken", "ana@example.com", "token", False)
        g.CrearDirectorio("", "Grandes")
        ' The upload returns the file id. The streamed download needs both the path and that id,
        ' and returns the local path it wrote.
        Dim id = g.GuardarFicheroStream(grande, "Grandes\g.bin")
        Assert.Equal(bajado, g.DescargarFicheroStream(bajado, "Grandes\g.bin", id))
        Assert.Equal(File.ReadAllBytes(grande), File.ReadAllBytes(bajado))
        Dim o As New clsOneDrive("token")
        Assert.NotEqual("", o.GuardarFicheroStream(grande, "Grandes/g.bin"))
        ' The earlier Drive download is removed so that this download must create the file itself.
        File.Delete(bajado)
        o.DescargarFicheroStream(bajado, "Grandes/g.bin")
        Assert.Equal(File.ReadAllBytes(grande), File.ReadAllBytes(bajado))
        ' An array over 4000 KiB goes through the upload session too.
        o.GuardarFichero(File.ReadAllBytes(grande), "Grandes/g2.bin")
        Assert.Equal(File.ReadAllBytes(grande), o.DescargarFichero("Grandes/g2.bin"))
    End Sub
End Class
