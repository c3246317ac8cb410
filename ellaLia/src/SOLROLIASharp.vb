Imports System.IO
Imports PdfSharp
Imports PdfSharp.Drawing
Imports System.Drawing
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' Clase para usar la libreria PdfSharp
''' </summary>
Public Class SOLROLIASharp

    ''' <summary>
    ''' Progress for SeparaPorTamano: pages placed so far and the total page count.
    ''' </summary>
    Public Delegate Sub ActuValueEventHandler(ByVal nActualPage As Integer, ByVal nTotalPage As Integer) 'Delegado que indica que se creo un value
    Public Event ActuValue As ActuValueEventHandler

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Metodo para crear un nuevo Pdf a partir de una ruta
    ''' </summary>
    ''' <param name="cRutaTemp"> Ruta del Archivo</param>
    ''' <remarks></remarks>
    Public Sub NuevoPdf(ByVal cRutaTemp As String)
        Dim cDoc As New PdfDocument

    End Sub

    ''' <summary>
    ''' Metodo para obtener un arreglo de bytes apartir de una ruta
    ''' </summary>
    ''' <param name="cFile">Ruta del File</param>
    ''' <returns>Arreglo de Bytes</returns>
    ''' <remarks></remarks>
    Public Function GetFileBytes(ByVal cFile As String) As Byte()
        Dim cDoc As New PdfDocument
        Dim oNewPdf As MemoryStream
        Dim cData As Byte()
        ' Import mode is needed so PdfSharp can add these pages to another document. The file is
        ' rebuilt from its pages, not read as raw bytes.
        Dim xDoc As PdfDocument = PdfReader.Open(cFile, PdfDocumentOpenMode.Import)
        For idx As Integer = 0 To xDoc.PageCount - 1
            Dim oPage As PdfPage = xDoc.Pages(idx)
            cDoc.AddPage(oPage)
        Next

        oNewPdf = New MemoryStream()
        cDoc.Save(oNewPdf)
        cDoc.Close()

        ReDim cData(oNewPdf.ToArray.Length - 1)
        oNewPdf.ToArray.CopyTo(cData, 0)
        oNewPdf.Dispose()
        oNewPdf.Close()

        Return cData
    End Function

    ''' <summary>
    ''' Metodo para grabar un pdf a traves de una ruta
    ''' </summary>
    ''' <param name="cInputFile">Ruta de Entrada</param>
    ''' <param name="cRutaFile">Ruta de Salida</param>
    ''' <param name="mQuality">Calidad de Salida</param>
    ''' <param name="cAuthor">Autor</param>
    ''' <remarks></remarks>
    Public Sub SaveFile(ByVal cInputFile As String, ByVal cRutaFile As String, Optional ByVal mQuality As clsLTSavePDF.eQuality = clsLTSavePDF.eQuality.Ninguna, Optional ByVal cAuthor As String = "", Optional ByVal mTypePDF As clsLTSavePDF.eTypePdf = clsLTSavePDF.eTypePdf.PDF1A)
        Dim mclsLTSavePDF As New clsLTSavePDF(cInputFile, cRutaFile, mQuality, mTypePDF, cAuthor)

        mclsLTSavePDF.ExecuteLTSavePDF()
    End Sub

    ''' <summary>
    ''' Metodo para seccionar un pdf a traves de una ruta
    ''' </summary>
    ''' <param name="cInputFile">Ruta de Entrada</param>
    ''' <param name="nTotalPages">Numero total de paginas</param>
    ''' <param name="pageFrom">Pagina desde</param>
    ''' <param name="pageTo">Pagina hasta</param>
    ''' <remarks></remarks>
    Public Function SaveFileBytes(ByVal cInputFile As String, ByVal nTotalPages As Integer, Optional ByVal pageFrom As Integer = 1, Optional ByVal pageTo As Integer = -1) As Byte()
        Dim oDoc As New PdfDocument ' create an empty PDF document
        Dim oPages As PdfPage ' define PdfSharp object that represent the page
        Dim cDoc As PdfDocument = PdfReader.Open(cInputFile, PdfDocumentOpenMode.Import)
        Dim oNewPdf As MemoryStream
        Dim cData As Byte()

        ' Page numbers are 1-based and inclusive. Example: pageFrom 2 with pageTo 4 takes indexes
        ' 1 to 3. pageFrom -1 takes every page.
        For idx As Integer = 0 To cDoc.PageCount - 1
            If pageFrom <> -1 Then
                If pageFrom - 1 <= idx AndAlso (pageTo = -1 OrElse pageTo - 1 >= idx) Then
                    oPages = cDoc.Pages(idx)
                    oDoc.AddPage(oPages)
                    oPages = Nothing
                End If
            Else
                oPages = cDoc.Pages(idx)
                oDoc.AddPage(oPages)
                oPages = Nothing
            End If
        Next
        cDoc.Close()

        oNewPdf = New MemoryStream()
        oDoc.Save(oNewPdf)
        oDoc.Close()

        ReDim cData(oNewPdf.ToArray.Length - 1)
        oNewPdf.ToArray.CopyTo(cData, 0)
        oNewPdf.Dispose()
        oNewPdf.Close()

        Return cData
    End Function

    ''' <summary>
    ''' Metodo que me genera un bitmap a partir de la un PageView
    ''' </summary>
    ''' <param name="mclsPdfViewer">Objeto que representa el PageView</param>
    ''' <param name="nPage">Pagina</param>
    ''' <param name="oImg">Objeto imagen</param>
    ''' <returns>Bitmap</returns>
    ''' <remarks></remarks>
    Public Function RasterizePage(ByVal mclsPdfViewer As clsPdfViewer, ByVal nPage As Integer, ByRef oImg As Patagames.Pdf.Net.PdfBitmap) As Bitmap
        ' The result of the viewer is copied into a new Bitmap.
        Return New Bitmap(mclsPdfViewer.RasterizePage(nPage, oImg))
    End Function

    ''' <summary>
    ''' Metodo que me une una lista de pdf a partir de una lista de  arreglo de bytes
    ''' </summary>
    ''' <param name="oListPdfBytes">Lista de Bytes</param>
    ''' <returns>Arreglo de bytes con la nueva union</returns>
    ''' <remarks></remarks>
    Public Function Combine(ByVal oListPdfBytes As List(Of Byte())) As Byte()
        Dim oDoc As New PdfDocument ' create an empty PDF document
        Dim oNewPdf As MemoryStream
        Dim cData As Byte()
        Dim xDoc As PdfDocument
        Dim oPage As PdfPage

        ' Documents are joined in list order. Each source is closed once its pages have been
        ' added.
        For nOrigen As Integer = 0 To oListPdfBytes.Count - 1
            xDoc = PdfReader.Open(New MemoryStream(oListPdfBytes(nOrigen)), PdfDocumentOpenMode.Import)

            For idx As Integer = 0 To xDoc.PageCount - 1
                oPage = xDoc.Pages(idx)
                oDoc.AddPage(oPage)
                oPage = Nothing
            Next
            xDoc.Close()
        Next

        oNewPdf = New MemoryStream()
        oDoc.Save(oNewPdf)
        oDoc.Close()

        ReDim cData(oNewPdf.ToArray.Length - 1)
        oNewPdf.ToArray.CopyTo(cData, 0)
        oNewPdf.Dispose()
        oNewPdf.Close()

        Return cData
    End Function

    ''' <summary>
    ''' Metodo que me une a traverss de una ruta
    ''' </summary>
    ''' <param name="cRutaPrinciapal">Ruta Entrada1</param>
    ''' <param name="cRutaAdd">Ruta Entrada2</param>
    ''' <param name="bCreate">Booleano</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Combine(ByVal cRutaPrinciapal As String, ByVal cRutaAdd() As Byte, Optional ByVal bCreate As Boolean = False) As Byte()
        Dim cRutaReparada As String = ""
        Dim oNewPdf As MemoryStream
        Dim cData As Byte()
        Dim oDoc As New PdfDocument ' create an empty PDF document
        Dim xDoc As PdfDocument
        Dim oPage As PdfPage

        ' bCreate True skips the main file, so the result holds only the pages of the added
        ' document.
        If Not bCreate Then
            Try
                xDoc = PdfReader.Open(cRutaPrinciapal, PdfDocumentOpenMode.Import)
            Catch ex As Exception
                cRutaReparada = GuardarCopiaReparada(cRutaPrinciapal)

                xDoc = PdfReader.Open(cRutaReparada, PdfDocumentOpenMode.Import)
            End Try
            For idx As Integer = 0 To xDoc.PageCount - 1
                oPage = xDoc.Pages(idx)
                oDoc.AddPage(oPage)
                oPage = Nothing
            Next
            ' Pages are copied before the source is closed. A repaired copy is deleted afterwards,
            ' and a failed delete does not stop the join.
            xDoc.Close()

            If cRutaReparada <> "" Then
                Try
                    File.Delete(cRutaReparada)
                Catch ex As Exception

                End Try
            End If
        End If

        ' The path is cleared so the cleanup for the second file cannot delete the first file's
        ' repaired copy.
        cRutaReparada = ""
        'Segundo archivo
        xDoc = PdfReader.Open(New MemoryStream(cRutaAdd), PdfDocumentOpenMode.Import)

        For idx As Integer = 0 To xDoc.PageCount - 1
            oPage = xDoc.Pages(idx)
            oDoc.AddPage(oPage)
            oPage = Nothing
        Next
        xDoc.Close()


        oNewPdf = New MemoryStream()
        oDoc.Save(oNewPdf)
        oDoc.Close()

        ReDim cData(oNewPdf.ToArray.Length - 1)
        oNewPdf.ToArray.CopyTo(cData, 0)

        oNewPdf.Dispose()
        oNewPdf.Close()

        Return cData
    End Function

    ''' <summary>
    ''' Metodo que me une a traverss de una ruta
    ''' </summary>
    ''' <param name="cRutaPrinciapal">Ruta Entrada1</param>
    ''' <param name="cRutaAdd">Ruta Entrada2</param>
    ''' <param name="cRutaFinal">Ruta Salida</param>
    ''' <param name="bCreate">Booleano</param>
    ''' <remarks></remarks>
    Public Sub Combine(ByVal cRutaPrinciapal As String, ByVal cRutaAdd As String, ByVal cRutaFinal As String, Optional ByVal bCreate As Boolean = False)
        Dim cRutaReparada As String = ""
        Dim oNewPdf As MemoryStream
        Dim oDoc As New PdfDocument ' create an empty PDF document
        Dim xDoc As PdfDocument
        Dim oPage As PdfPage

        ' Same steps as the byte overload, except that the second file also falls back to a
        ' repaired copy and the result overwrites cRutaFinal.
        If Not bCreate Then
            Try
                xDoc = PdfReader.Open(cRutaPrinciapal, PdfDocumentOpenMode.Import)
            Catch ex As Exception
                cRutaReparada = GuardarCopiaReparada(cRutaPrinciapal)

                xDoc = PdfReader.Open(cRutaReparada, PdfDocumentOpenMode.Import)
            End Try
            For idx As Integer = 0 To xDoc.PageCount - 1
                oPage = xDoc.Pages(idx)
                oDoc.AddPage(oPage)
                oPage = Nothing
            Next
            xDoc.Close()

            If cRutaReparada <> "" Then
                Try
                    File.Delete(cRutaReparada)
                Catch ex As Exception

                End Try
            End If
        End If

        cRutaReparada = ""
        'Segundo archivo
        Try
            xDoc = PdfReader.Open(cRutaAdd, PdfDocumentOpenMode.Import)
        Catch ex As Exception
            cRutaReparada = GuardarCopiaReparada(cRutaAdd)

            xDoc = PdfReader.Open(cRutaReparada, PdfDocumentOpenMode.Import)
        End Try
        For idx As Integer = 0 To xDoc.PageCount - 1
            oPage = xDoc.Pages(idx)
            oDoc.AddPage(oPage)
            oPage = Nothing
        Next
        xDoc.Close()

        If cRutaReparada <> "" Then
            Try
                File.Delete(cRutaReparada)
            Catch ex As Exception

            End Try
        End If

        oNewPdf = New MemoryStream()
        oDoc.Save(oNewPdf)
        oDoc.Close()

        File.WriteAllBytes(cRutaFinal, oNewPdf.ToArray)

        oNewPdf.Dispose()
        oNewPdf.Close()
    End Sub

    ''' <summary>
    ''' Agregar un stamp a un pdf 
    ''' </summary>
    ''' <param name="mApplication">Objeto que representa la estructura de la apliacion</param>
    ''' <param name="nSelectedPage">Pagina selecionada</param>
    ''' <param name="oImg">Imagen</param>
    ''' <param name="oPosition">Posicion dentro del pdf</param>
    ''' <param name="cInputFile">Ruta de Entrada</param>
    ''' <param name="cRutaFile">Ruta de Salida</param>
    ''' <param name="nTotalPages">Numero total de paginas</param>
    ''' <param name="pageFrom">Pagina desde</param>
    ''' <param name="pageTo">Pagina hasta</param>
    ''' <remarks></remarks>
    Public Sub AddSellotoPage(ByVal mApplication As Application, ByVal nSelectedPage As Integer, ByVal oImg As Image, ByVal oPosition As PointF, ByVal cInputFile As String, ByVal cRutaFile As String, ByVal nTotalPages As Integer, Optional ByVal pageFrom As Integer = 1, Optional ByVal pageTo As Integer = -1)
        Dim cDoc As PdfDocument
        Dim oNewPdf As MemoryStream
        Dim oPages As PdfPage ' define PdfSharp object that represent the page
        cDoc = PdfReader.Open(cInputFile, PdfDocumentOpenMode.[Modify])
        ' nSelectedPage is a zero-based page index.
        oPages = cDoc.Pages(nSelectedPage)
        Dim xgr As XGraphics = XGraphics.FromPdfPage(oPages, XGraphicsPdfPageOptions.Append)
        Dim auxR As Double
        Dim auxS As Double
        ' On pages rotated 90 or 270, width and height are swapped, so the position math below
        ' uses the swapped values.
        If oPages.Rotate = 270 Or oPages.Rotate = 90 Then
            auxR = oPages.Width
            auxS = oPages.Height
            oPages.Width = auxS
            oPages.Height = auxR

        End If
        'revisar ancho
        If oPages.Width.Value < 0 Then
            oPages.Width = oPages.Width.Value * -1
        End If

        'revisar alto
        If oPages.Height.Value < 0 Then
            oPages.Height = oPages.Height.Value * -1
        End If

        ' The image is encoded as PNG into memory so XImage can read it. Position is reset to 0 so
        ' reading starts at the first byte.
        oNewPdf = New MemoryStream()
        oImg.Save(oNewPdf, Imaging.ImageFormat.Png)
        oNewPdf.Position = 0
        Dim cLogo As XImage = XImage.FromStream(oNewPdf)
        ' set the position of the sello in the pdf
        Dim YH As Single = oPosition.X
        Dim XW As Single = oPosition.Y
        Dim st = oPages.Rotate
        ' The stamp point is mapped into the rotated page, and the drawing is turned back by the
        ' page rotation around that point. Example: with Rotate 270, Width 612 and position (100,
        ' 50), the image goes to (562, 100).
        If oPages.Rotate = 270 Or oPages.Rotate = -270 Then
            YH = oPages.Width.Value - oPosition.Y
            XW = oPosition.X
            xgr.RotateAtTransform(oPages.Rotate * -1, New XPoint(YH, XW))
        ElseIf oPages.Rotate = 90 Or oPages.Rotate = -90 Then
            YH = oPosition.Y
            XW = oPages.Height.Value - oPosition.X
            xgr.RotateAtTransform(oPages.Rotate * -1, New XPoint(YH, XW))
        ElseIf oPages.Rotate = 180 Or oPages.Rotate = -180 Then
            YH = oPages.Width.Value - oPosition.X
            XW = oPages.Height.Value - oPosition.Y
            xgr.RotateAtTransform(oPages.Rotate * -1, New XPoint(YH, XW))
        End If
        ' The image is drawn with its pixel count as its size in page units.
        xgr.DrawImage(cLogo, CDbl(YH), CDbl(XW), cLogo.PixelWidth, cLogo.PixelHeight)
        Dim idxFor As Integer = 0
        ' bucle with all the pdf page
        For Each oPages In cDoc.Pages


            'rotar pagina si es inverza
            If idxFor <> nSelectedPage Then

                If oPages.Rotate = 270 Or oPages.Rotate = 90 Then
                    Dim nNewWidth As Double = oPages.Width
                    Dim nNewHeight As Double = oPages.Height
                    oPages.Width = nNewHeight
                    oPages.Height = nNewWidth
                End If
                'revisar ancho
                If oPages.Width.Value < 0 Then
                    oPages.Width = oPages.Width.Value * -1
                End If

                'revisar alto
                If oPages.Height.Value < 0 Then
                    oPages.Height = oPages.Height.Value * -1
                End If
            End If
            idxFor = idxFor + 1

        Next ' end the bucle of all pdf pages

        Dim oFil As FileInfo = New FileInfo(cRutaFile.ToLower.ToString)
        ' The temporary file goes in the configured temp folder, named after the lowercased output
        ' name plus _mark.
        Dim cRutaAux As String = mApplication.Config.RutaTemp & oFil.Name.Replace(oFil.Extension, "") & "_mark" & oFil.Extension
        ' save and close the pdf document
        cDoc.Save(cRutaAux)
        cDoc.Close()

        'Guardamos con la funcion de SaveFile para que apliquen los estilos
        SaveFile(cRutaAux, cRutaFile, clsLTSavePDF.eQuality.Ninguna, , clsLTSavePDF.eTypePdf.PDF1A)

        Try
            File.Delete(cRutaAux)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Metodo para seccionar un pdf por tamaño
    ''' </summary>
    ''' <param name="mApplication">Objeto que representa la estructura de la apliacion </param>
    ''' <param name="cImputFile">Ruta de Entrada</param>
    ''' <param name="cOutputFile">Ruta de Salida</param>
    ''' <param name="pageFrom">Pagina de Salida</param>
    ''' <param name="nMbFile">Tamaño en MB del archivo</param>
    ''' <remarks></remarks>
    Public Sub SeparaPorTamano(ByVal mApplication As Application, ByVal cImputFile As String, ByVal cOutputFile As String, ByRef pageFrom As Integer, ByVal nMbFile As Double)
        Dim oCalcFiles As New List(Of Double)
        Dim oDoc As PdfDocument = PdfReader.Open(cImputFile, PdfDocumentOpenMode.Import)
        Dim cDoc As PdfDocument
        Dim mnPages As Integer = oDoc.PageCount

        Dim oPage As PdfPage

        Dim nMaxLenght As Double = nMbFile
        Dim oStream As MemoryStream
        ' Each page is saved alone to learn its size in MB. The loop index is 1-based, so the page
        ' index is idx - 1.
        For idx As Integer = 1 To mnPages

            cDoc = New PdfDocument
            oStream = New MemoryStream()

            oPage = oDoc.Pages(idx - 1)
            cDoc.AddPage(oPage)
            oPage = Nothing

            cDoc.Save(oStream)

            oCalcFiles.Add(ConvertBytesToMegabytes(oStream.ToArray.Length))

            If ConvertBytesToMegabytes(oStream.ToArray.Length) > nMaxLenght Then
                nMaxLenght = ConvertBytesToMegabytes(oStream.ToArray.Length)
            End If

            cDoc.Close()

            oStream.Dispose()
            oStream.Close()
        Next

        ' The first pass sets nMaxLenght to the larger of the limit and the biggest single page.
        ' If any page alone is over the limit, the user is asked. No exits without writing any
        ' file. Yes raises the limit to that page's size so every page fits in a part of its own.
        ' Example: limit 2.0 with pages of 0.5, 3.0 and 1.0 MB asks with 3.00 Mb.
        If nMbFile < nMaxLenght Then
            If MsgBox(My.Resources.resSOLROLIASharpMsgBox1 & " " & Format(nMaxLenght, "###,###,##0.00") & " Mb, " & My.Resources.resSOLROLIASharpMsgBox2, MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Resources.resTitleAviso) = MsgBoxResult.No Then
                GoTo Exit_
            Else
                nMbFile = nMaxLenght
            End If
        End If


        Dim nSumaSalir As Double = 0
        Dim cDocSalida As PdfDocument = New PdfDocument
        Dim oNewPdf As MemoryStream = New MemoryStream()
        Dim lSepara As Boolean = False
        Dim nPaginas As Integer = 1
        Dim i As Integer = 0
        Dim cData As Byte()
        While i < oCalcFiles.Count

            If lSepara Then
                cDocSalida = New PdfDocument
                oNewPdf = New MemoryStream()
                lSepara = False
            End If

            ' When adding page i would pass the limit, the open part is written and i is not
            ' advanced. The same page is then tried again in a fresh document, which lSepara asks
            ' for on the next turn.
            If nMbFile < (nSumaSalir + oCalcFiles(i)) Then
                nSumaSalir = 0
                cDocSalida.Close()

                ReDim cData(oNewPdf.ToArray.Length - 1)
                oNewPdf.ToArray.CopyTo(cData, 0)
                oNewPdf.Dispose()
                oNewPdf.Close()

                ' Parts are named after cOutputFile with _1.pdf, _2.pdf and so on, in page order.
                File.WriteAllBytes(cOutputFile & "_" & nPaginas.ToString & ".pdf", cData)

                lSepara = True
                nPaginas = nPaginas + 1
            Else
                oPage = oDoc.Pages(i)
                cDocSalida.AddPage(oPage)
                oPage = Nothing

                cDocSalida.Save(oNewPdf)


                ' The running size is the measured size of the saved stream, not the sum of the
                ' single-page sizes, because pages in one document can share resources. Example:
                ' limit 2.0 with pages of 0.8, 0.9 and 0.7 MB gives about 1.7 after two pages, so
                ' the third page starts part 2.
                nSumaSalir = ConvertBytesToMegabytes(oNewPdf.ToArray.Length)

                i = i + 1
            End If

            ' Progress reports how many pages have been placed so far out of the total. On a turn
            ' that only closes a part, the count does not move.
            RaiseEvent ActuValue(i, oCalcFiles.Count)

        End While

        ' When the document has pages, the loop ends only right after a page is added, so lSepara
        ' is False here and this writes the last part.
        If lSepara = False Then
            cDocSalida.Close()

            ReDim cData(oNewPdf.ToArray.Length - 1)
            oNewPdf.ToArray.CopyTo(cData, 0)
            oNewPdf.Dispose()
            oNewPdf.Close()

            File.WriteAllBytes(cOutputFile & "_" & nPaginas.ToString & ".pdf", cData)
        End If

        oDoc.Close()
Exit_:

    End Sub

    ''' <summary>
    ''' Divides twice by 1024. Example: 1,048,576 bytes gives 1.0 and 524,288 bytes gives 0.5.
    ''' </summary>
    Public Function ConvertBytesToMegabytes(ByVal bytes As Double) As Double
        Return (bytes / 1024) / 1024
    End Function


    ''' <summary>
    ''' Metodo que repara un file pdf
    ''' </summary>
    ''' <param name="cRuta">Ruta </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GuardarCopiaReparada(ByVal cRuta As String) As String
        Dim cRutaReparada As String = ""
        'Existe el archivo, vamos a reparar por que puedo tener mas de uno
        Dim fil As FileInfo = New FileInfo(cRuta)
        Dim oRnd As Random = New Random
        Dim cNumeroConsecutivo As String = ""

        ' If the base name is longer than 5 characters and its last five characters are numeric,
        ' those digits are removed before a new number is added. Otherwise the new number is only
        ' appended.
        If fil.Name.Replace(fil.Extension, "").Length > 5 Then cNumeroConsecutivo = fil.Name.Replace(fil.Extension, "").Substring(fil.Name.Replace(fil.Extension, "").Length - 5, fil.Name.Replace(fil.Extension, "").Length - (fil.Name.Replace(fil.Extension, "").Length - 5))
        If IsNumeric(cNumeroConsecutivo) Then
            ' The copy stays in the folder of the source. The random number is padded to five
            ' digits, so a name ending in 00042 gets those digits replaced by another five-digit
            ' number.
            cRutaReparada = fil.FullName.Substring(0, fil.FullName.LastIndexOf("\") + 1) & clsUtils.NormaliceName(fil.Name).Replace(cNumeroConsecutivo, "").Replace(fil.Extension, oRnd.Next("99999").ToString("00000") & fil.Extension)
        Else
            cRutaReparada = fil.FullName.Substring(0, fil.FullName.LastIndexOf("\") + 1) & clsUtils.NormaliceName(fil.Name).Replace(fil.Extension, oRnd.Next("99999").ToString("00000") & fil.Extension)
        End If

        ' The source is copied over the target first, with overwrite on. SaveFile then rewrites it
        ' from the original. The caller gets the path and deletes the file.
        fil.CopyTo(cRutaReparada, True)
        fil = Nothing

        SaveFile(cRuta, cRutaReparada, clsLTSavePDF.eQuality.Ninguna, , clsLTSavePDF.eTypePdf.PDF1A)

        Return cRutaReparada
    End Function

End Class

''' <summary>
''' Clase miItemCertificates
''' </summary>
''' <remarks></remarks>
<Serializable()>
Public Class miItemCertificates
    Private mId As Long = 0
    Private mValue As X509Certificate2 = Nothing
    Private mNombre As String = ""

    ''' <summary>
    ''' Propiedad Value
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Value() As X509Certificate2
        Get
            Return mValue
        End Get
        Set(ByVal value As X509Certificate2)
            mValue = value
        End Set
    End Property

    ''' <summary>
    ''' Propiedad Id
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property id() As Long
        Get
            Return mId
        End Get
        Set(ByVal value As Long)
            mId = value
        End Set
    End Property

    ''' <summary>
    ''' Propiedad Nombre
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Nombre() As String
        Get
            Return mNombre
        End Get
        Set(ByVal value As String)
            mNombre = value
        End Set
    End Property

    ''' <summary>
    ''' Propiedad ToString
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        Return Nombre
    End Function

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        mId = 0
        mNombre = ""
        mValue = Nothing
    End Sub

    ''' <summary>
    ''' Constructor con params
    ''' </summary>
    ''' <param name="p_lngID">Llave de la tabla</param>
    ''' <param name="p_cValue">Valor</param>
    ''' <param name="p_strNombre">Nombre</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal p_lngID As Long, ByVal p_cValue As X509Certificate2, ByVal p_strNombre As String)
        mId = p_lngID
        mValue = p_cValue
        mNombre = p_strNombre
    End Sub
End Class

''' <summary>
''' Clase miItem2
''' </summary>
''' <remarks></remarks>
Public Class miItem2
    Private mId As Long = 0
    Private mValue As String = "0"
    Private mNombre As String = ""

    ''' <summary>
    ''' Propiedad Value
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Value() As String
        Get
            Return mValue
        End Get
        Set(ByVal value As String)
            mValue = value
        End Set
    End Property

    ''' <summary>
    ''' Propiedad Id
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property id() As Long
        Get
            Return mId
        End Get
        Set(ByVal value As Long)
            mId = value
        End Set
    End Property

    ''' <summary>
    ''' Propiedad Nombre
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Nombre() As String
        Get
            Return mNombre
        End Get
        Set(ByVal value As String)
            mNombre = value
        End Set
    End Property

    ''' <summary>
    ''' Propiedad ToString
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        Return Nombre
    End Function

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        mId = 0
        mNombre = ""
        ' Value defaults to "0", not an empty string.
        mValue = "0"
    End Sub

    ''' <summary>
    ''' Constructor con params
    ''' </summary>
    ''' <param name="p_lngID">Llave de la tabla</param>
    ''' <param name="p_cValue">Valor</param>
    ''' <param name="p_strNombre">Nombre</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal p_lngID As Long, ByVal p_cValue As String, ByVal p_strNombre As String)
        mId = p_lngID
        mValue = p_cValue
        mNombre = p_strNombre
    End Sub
End Class

''' <summary>
''' Clase miItem
''' </summary>
''' <remarks></remarks>
<Serializable()>
Public Class miItem
    Private mId As Long = 0
    Private mValue As String = "0"
    Private mNombre As String = ""

    ''' <summary>
    ''' Propiedad Value
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Value() As String
        Get
            Return mValue
        End Get
        Set(ByVal value As String)
            mValue = value
        End Set
    End Property

    ''' <summary>
    ''' Propiedad Id
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property id() As Long
        Get
            Return mId
        End Get
        Set(ByVal value As Long)
            mId = value
        End Set
    End Property

    ''' <summary>
    ''' Propiedad Nombre
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Nombre() As String
        Get
            Return mNombre
        End Get
        Set(ByVal value As String)
            mNombre = value
        End Set
    End Property

    ''' <summary>
    ''' Propiedad ToString
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        Return Nombre
    End Function

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        mId = 0
        mNombre = ""
        mValue = "0"
    End Sub

    ''' <summary>
    ''' Constructor con params
    ''' </summary>
    ''' <param name="p_lngID">Llave de la tabla</param>
    ''' <param name="p_cValue">Valor</param>
    ''' <param name="p_strNombre">Nombre</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal p_lngID As Long, ByVal p_cValue As Long, ByVal p_strNombre As String)
        ' The Long value is stored as its text form. Example: 42 becomes "42".
        mId = p_lngID
        mValue = p_cValue
        mNombre = p_strNombre
    End Sub
End Class
