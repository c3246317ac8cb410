''' <summary>
''' The library's entry object: the configuration under a folder, and the helpers built on it.
''' </summary>
Public Class Application
    Public Property Config As clsConfig

    ''' <summary>
    ''' cRuta ends in "\"; clsConfig creates its folders and templates there. The OCR options saved
    ''' in Config.dat are read back; without the file (the first start) the defaults stay.
    ''' </summary>
    Public Sub New(ByVal cRuta As String, ByVal bWcfServer As Boolean)
        Config = New clsConfig(cRuta, bWcfServer)
        If IO.File.Exists(cRuta & "Config.dat") Then Config.CargaPropiedadesOCR()
    End Sub

    Public Function newUpdates() As clsUpdates
        Return New clsUpdates(Me)
    End Function

    Public Function newPdfViewer(ByVal oApplication As Application, ByVal cRutaFichero As String) As clsPdfViewer
        Return New clsPdfViewer(oApplication, cRutaFichero)
    End Function

    ''' <summary>
    ''' The OCR engine with the caller's licence key; the engine checks the key.
    ''' </summary>
    Public Function newGeneraPDF(ByVal cLicenceKey As String) As clsGeneraPDF
        Return New clsGeneraPDF(Me, cLicenceKey)
    End Function
End Class
