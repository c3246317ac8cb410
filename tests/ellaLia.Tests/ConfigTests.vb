Imports ellaLia

''' <summary>
''' Each test builds its Application over a new temporary folder through NewApp, which hands the
''' folder back through its ByRef argument so the test can inspect what start-up wrote.
''' </summary>
Public Class ConfigTests
    <Fact>
    Public Sub Application_creates_folders_templates_and_images()
        Dim cDir As String = Nothing
        Dim oApp = NewApp(cDir)

        For Each cFolder In {"Updates", "Temp"}
            Assert.True(Directory.Exists(Path.Combine(cDir, cFolder)))
        Next
        ' Starting the application is expected to write four stamp templates into the Sellos
        ' folder, and each must deserialize into a stamp with a non-empty text collection.
        Dim aSellos = Directory.GetFiles(Path.Combine(cDir, "Sellos"), "*.xml")
        Assert.Equal(4, aSellos.Length)
        Assert.All(aSellos, Sub(c) Assert.NotEmpty(clsSello.Deserializer(File.ReadAllText(c)).m_oCollectionText))
        Assert.True(Directory.Exists(Path.Combine(cDir, "Imagenes sellos")))
    End Sub

    <Fact>
    Public Sub Config_keeps_the_stamp_folder_of_the_credentials_file()
        Dim cDir = NewDir()
        Dim cSellos = Path.Combine(cDir, "MisSellos")
        ' The credentials file is written before the Application is built, so its stamp folder is
        ' the one start-up reads.
        File.WriteAllText(Path.Combine(cDir, "Config.xml"), New clsCredenciales() With {.pRutaSellos = cSellos}.Serializer())

        Dim oApp As New Application(cDir & "\", False)

        ' The folder comes back with a trailing backslash appended, and the four templates land
        ' there instead of in the default Sellos folder.
        Assert.Equal(cSellos & "\", oApp.Config.RutaSellos)
        Assert.Equal(4, Directory.GetFiles(cSellos, "*.xml").Length)
    End Sub

    <Fact>
    Public Sub OCR_settings_round_trip_through_Config_dat()
        Dim cDir As String = Nothing
        Dim oApp = NewApp(cDir)
        oApp.Config.FindBarcodes = clsConfig.eValues.Desactivado
        oApp.Config.GrayMode = clsConfig.eValues.Activo
        oApp.Config.FastMode = clsConfig.eValues.Activo
        oApp.Config.PdfDPI = "150"
        oApp.Config.EnabledChars = "0123456789"
        oApp.Config.InitLang()
        ' Only the item at index 1 is switched on here; the three names expected after the reload
        ' are that item plus any that InitLang already marked with "1".
        CType(oApp.Config.pLanguages(1), miItem).Value = "1"
        oApp.Config.GuardaPropiedadesOCR()

        ' A new start reads Config.dat back.
        Dim oOther As New Application(cDir & "\", False)

        Assert.Equal(clsConfig.eValues.Desactivado, oOther.Config.FindBarcodes)
        Assert.Equal(clsConfig.eValues.Activo, oOther.Config.GrayMode)
        Assert.Equal(clsConfig.eValues.Activo, oOther.Config.FastMode)
        ' Assert.Equal compares the sequences in order, so the reloaded list must keep Catalan,
        ' English and Spanish in that relative order.
        Assert.Equal({"Catalan", "English", "Spanish"}, oOther.Config.pLanguages.Cast(Of miItem).Where(Function(l) l.Value = "1").Select(Function(l) l.Nombre))
        Assert.Equal("150", oOther.Config.PdfDPI)
        Assert.Equal("0123456789", oOther.Config.EnabledChars)
    End Sub

    <Fact>
    Public Sub Credentials_round_trip_through_XML()
        ' The non-ASCII surname checks that the XML serialization keeps such letters intact.
        Dim oCred As New clsCredenciales() With {.pIdCliente = 42, .pNombre = "Ana", .pApellidos = "Núñez", .pLogin = "ana", .pOpEscaner = 2, .pOpZoom = "100"}

        Dim oBack = clsCredenciales.Deserializer(oCred.Serializer())

        Assert.Equal(42, oBack.pIdCliente)
        Assert.Equal("Núñez", oBack.pApellidos)
        Assert.Equal("ana", oBack.pLogin)
        Assert.Equal(2, oBack.pOpEscaner)
        Assert.Equal("100", oBack.pOpZoom)
    End Sub

    <Fact>
    Public Sub Updates_finds_the_newest_download_and_verifies_its_hash()
        Dim cDir As String = Nothing
        Dim oApp = NewApp(cDir)
        Dim cUpdates = Path.Combine(cDir, "Updates")
        For Each cName In {"SOLROLIA_1_0_0_9.exe", "SOLROLIA_1_2_0_0.exe", "SOLROLIA_0_9_0_0.exe", "otro.exe"}
            ' Each file holds its own name as text, so its SHA-1 equals the hash of the name's
            ' UTF-8 bytes computed below.
            File.WriteAllText(Path.Combine(cUpdates, cName), cName)
        Next
        Dim oUpdates = oApp.newUpdates()

        Dim cFile = oUpdates.ComprobateDownloadedUpdate("1.0.0.0")

        Assert.Equal("SOLROLIA_1_2_0_0.exe", cFile)
        ' Once the current version equals the newest download, nothing newer is found and an empty
        ' string comes back.
        Assert.Equal("", oUpdates.ComprobateDownloadedUpdate("1.2.0.0"))
        Assert.True(oUpdates.FileExistVersion(cFile))
        Dim cHash = BitConverter.ToString(Security.Cryptography.SHA1.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(cFile))).Replace("-", "")
        Assert.True(oUpdates.VerifyHash(Security.Cryptography.SHA1.Create(), cFile, cHash))
        Assert.False(oUpdates.VerifyHash(Security.Cryptography.SHA1.Create(), "SOLROLIA_1_0_0_9.exe", cHash))
    End Sub
End Class
