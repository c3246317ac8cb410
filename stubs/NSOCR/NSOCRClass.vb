' Replacement for the Nicomsoft OCR engine's COM interop (NSOCRLib, not served): images, TIFF pages and the PDF saver do real work; recognition is a plain stand-in that finds no text; no scanner.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports PdfSharp.Drawing

Namespace NSOCRLib
    ''' <summary>
    ''' Handles are Integers; every function returns 0 or an engine error code (above &amp;H70000000).
    ''' </summary>
    Public Class NSOCRClass
        Private Const ERR_FILE_NOT_FOUND As Integer = &H70000001
        Private Const ERR_CANNOT_LOAD As Integer = &H70000002
        Private Const ERR_INVALID_INDEX As Integer = &H70000008
        Private Const ERR_INVALID_PARAMETER As Integer = &H70000009
        Private Const ERR_NO_IMAGE As Integer = &H70000013
        Private Const ERR_OCR_NOT_DONE As Integer = &H70000014
        Private Const ERR_NO_DEVICE As Integer = &H70000018
        Private Const ERR_INVALID_OBJECT As Integer = &H71000000
        Private Const ERR_TRIAL As Integer = &H71000003

        ''' <summary>The only licence key Engine_SetLicenseKey accepts: none, unless a test sets it.</summary>
        Public Shared AcceptedLicenseKey As String = Nothing
        Private mLicensed As Boolean

        Private Class ImgObj
            Public Image As Image
            Public Page As Integer
            Public Recognized As Boolean
        End Class

        Private Class SvrObj
            Public Cfg As Dictionary(Of String, String)
            Public Pages As New List(Of Bitmap)
        End Class

        Private ReadOnly mObjects As New Dictionary(Of Integer, Object)
        Private mNext As Integer = 1

        Private Function Add(o As Object) As Integer
            mObjects(mNext) = o
            mNext += 1
            Return mNext - 1
        End Function

        Private Function [Get](Of T As Class)(h As Integer) As T
            Dim o As Object = Nothing
            mObjects.TryGetValue(h, o)
            Return TryCast(o, T)
        End Function

        Private Function Destroy(h As Integer) As Integer
            Return If(mObjects.Remove(h), 0, ERR_INVALID_OBJECT)
        End Function

        Public Function Engine_SetLicenseKey(cKey As String) As Integer
            mLicensed = Not String.IsNullOrEmpty(cKey) AndAlso cKey = AcceptedLicenseKey
            Return If(mLicensed, 0, ERR_TRIAL)
        End Function

        Public Function Engine_InitializeAdvanced(ByRef Cfg As Integer, ByRef Ocr As Integer, ByRef Img As Integer) As Integer
            Cfg = Add(New Dictionary(Of String, String))
            Ocr = Add(New Object)
            Img = Add(New ImgObj)
            Return 0
        End Function

        Public Function Engine_Uninitialize() As Integer
            mObjects.Clear()
            Return 0
        End Function

        Public Function Cfg_LoadOptions(Cfg As Integer, cFile As String) As Integer
            ' cFile is never read, so options stay as set through Cfg_SetOption; the real call
            ' loads that option file into the configuration.
            Return If([Get](Of Dictionary(Of String, String))(Cfg) Is Nothing, ERR_INVALID_OBJECT, 0)
        End Function

        Public Function Cfg_SetOption(Cfg As Integer, BlockType As Integer, cPath As String, cValue As String) As Integer
            ' BlockType is ignored and any path is stored as given. Of all the options, only
            ' Saver/PDF/ImageLayer is ever read back, by Svr_SaveToMemory.
            Dim oCfg = [Get](Of Dictionary(Of String, String))(Cfg)
            If oCfg Is Nothing Then Return ERR_INVALID_OBJECT
            oCfg(cPath) = cValue
            Return 0
        End Function

        Public Function Cfg_Destroy(Cfg As Integer) As Integer
            Return Destroy(Cfg)
        End Function

        Public Function Ocr_Destroy(Ocr As Integer) As Integer
            Return Destroy(Ocr)
        End Function

        Public Function Img_Create(Ocr As Integer, ByRef Img As Integer) As Integer
            If Not mObjects.ContainsKey(Ocr) Then Return ERR_INVALID_OBJECT
            Img = Add(New ImgObj)
            Return 0
        End Function

        Public Function Img_Destroy(Img As Integer) As Integer
            Return Destroy(Img)
        End Function

        Public Function Img_Unload(Img As Integer) As Integer
            Dim o = [Get](Of ImgObj)(Img)
            If o Is Nothing Then Return ERR_INVALID_OBJECT
            o.Image = Nothing
            Return 0
        End Function

        Public Function Img_LoadFile(Img As Integer, cPath As String) As Integer
            If Not File.Exists(cPath) Then Return ERR_FILE_NOT_FOUND
            Dim aBytes = File.ReadAllBytes(cPath)
            Return Img_LoadFromMemory(Img, aBytes, aBytes.Length)
        End Function

        Public Function Img_LoadFromMemory(Img As Integer, aBytes As Byte(), nLength As Integer) As Integer
            Dim o = [Get](Of ImgObj)(Img)
            If o Is Nothing Then Return ERR_INVALID_OBJECT
            Try
                o.Image = Image.FromStream(New MemoryStream(aBytes, 0, nLength))
            Catch ex As Exception
                Return ERR_CANNOT_LOAD
            End Try
            o.Page = 0
            o.Recognized = False
            Return 0
        End Function

        ''' <summary>The current page as a BMP file in memory.</summary>
        Public Function Img_SaveToMemory(Img As Integer, ByRef aBytes As Byte(), nFormat As Integer, nFlags As Integer) As Integer
            ' nFormat and nFlags are ignored, so a caller asking for another format still gets BMP
            ' bytes, unlike the real engine.
            Dim o = [Get](Of ImgObj)(Img)
            If o Is Nothing Then Return ERR_INVALID_OBJECT
            If o.Image Is Nothing Then Return ERR_NO_IMAGE
            Using oStream As New MemoryStream()
                o.Image.Save(oStream, ImageFormat.Bmp)
                aBytes = oStream.ToArray()
            End Using
            Return 0
        End Function

        Public Function Img_GetPageCount(Img As Integer) As Integer
            Dim o = [Get](Of ImgObj)(Img)
            If o Is Nothing Then Return ERR_INVALID_OBJECT
            If o.Image Is Nothing Then Return ERR_NO_IMAGE
            Return If(o.Image.FrameDimensionsList.Contains(FrameDimension.Page.Guid), o.Image.GetFrameCount(FrameDimension.Page), 1)
        End Function

        Public Function Img_SetPage(Img As Integer, nPage As Integer) As Integer
            Dim nCount = Img_GetPageCount(Img)
            If nCount > &H70000000 Then Return nCount
            If nPage < 0 OrElse nPage >= nCount Then Return ERR_INVALID_INDEX
            Dim o = [Get](Of ImgObj)(Img)
            If nCount > 1 Then o.Image.SelectActiveFrame(FrameDimension.Page, nPage)
            o.Page = nPage
            o.Recognized = False
            Return 0
        End Function

        Public Function Img_GetSize(Img As Integer, ByRef nWidth As Integer, ByRef nHeight As Integer) As Integer
            Dim o = [Get](Of ImgObj)(Img)
            If o Is Nothing Then Return ERR_INVALID_OBJECT
            If o.Image Is Nothing Then Return ERR_NO_IMAGE
            nWidth = o.Image.Width
            nHeight = o.Image.Height
            Return 0
        End Function

        ''' <summary>Recognition stand-in: one text block over the whole page, no text. Needs the licence.</summary>
        Public Function Img_OCR(Img As Integer, nFirstStep As Integer, nLastStep As Integer, nFlags As Integer) As Integer
            ' The step range and flags are ignored. No step runs and the image is only marked as
            ' recognised, whereas the real engine performs the requested steps.
            If Not mLicensed Then Return ERR_TRIAL
            Dim o = [Get](Of ImgObj)(Img)
            If o Is Nothing Then Return ERR_INVALID_OBJECT
            If o.Image Is Nothing Then Return ERR_NO_IMAGE
            o.Recognized = True
            Return 0
        End Function

        Public Function Img_GetBlockCnt(Img As Integer) As Integer
            Dim o = [Get](Of ImgObj)(Img)
            If o Is Nothing Then Return ERR_INVALID_OBJECT
            Return If(o.Recognized, 1, ERR_OCR_NOT_DONE)
        End Function

        Public Function Img_GetBlock(Img As Integer, nIndex As Integer, ByRef Blk As Integer) As Integer
            Dim nCount = Img_GetBlockCnt(Img)
            If nCount > &H70000000 Then Return nCount
            If nIndex <> 0 Then Return ERR_INVALID_INDEX
            Dim o = [Get](Of ImgObj)(Img)
            Blk = Add(New Rectangle(0, 0, o.Image.Width, o.Image.Height))
            Return 0
        End Function

        Public Function Blk_GetRect(Blk As Integer, ByRef X As Integer, ByRef Y As Integer, ByRef W As Integer, ByRef H As Integer) As Integer
            Dim o As Object = Nothing
            If Not mObjects.TryGetValue(Blk, o) OrElse Not TypeOf o Is Rectangle Then Return ERR_INVALID_OBJECT
            Dim r = DirectCast(o, Rectangle)
            X = r.X : Y = r.Y : W = r.Width : H = r.Height
            Return 0
        End Function

        Public Function Blk_GetType(Blk As Integer) As Integer
            Return If(mObjects.ContainsKey(Blk), 0, ERR_INVALID_OBJECT)
        End Function

        Public Function Img_DrawToDC(Img As Integer, hDC As IntPtr, X As Integer, Y As Integer, ByRef W As Integer, ByRef H As Integer, nFlags As Integer) As Integer
            Dim o = [Get](Of ImgObj)(Img)
            If o Is Nothing Then Return ERR_INVALID_OBJECT
            If o.Image Is Nothing Then Return ERR_NO_IMAGE
            Using g = Graphics.FromHdc(hDC)
                g.DrawImage(o.Image, X, Y, W, H)
            End Using
            Return 0
        End Function

        Public Function Img_GetImgText(Img As Integer, ByRef cText As String, nFlags As Integer) As Integer
            Dim o = [Get](Of ImgObj)(Img)
            If o Is Nothing Then Return ERR_INVALID_OBJECT
            If Not o.Recognized Then Return ERR_OCR_NOT_DONE
            cText = ""
            Return 0
        End Function

        Public Function Scan_Create(Cfg As Integer, ByRef Scan As Integer) As Integer
            Scan = Add(New Object)
            Return 0
        End Function

        Public Function Scan_Destroy(Scan As Integer) As Integer
            Return Destroy(Scan)
        End Function

        ''' <summary>No scanning device here: the list is empty and there is no default device.</summary>
        Public Function Scan_Enumerate(Scan As Integer, ByRef cNames As String, nFlags As Integer) As Integer
            cNames = ""
            Return If(nFlags = 0, 0, ERR_NO_DEVICE)
        End Function

        Public Function Scan_ScanToImg(Scan As Integer, Img As Integer, nDevice As Integer, nFlags As Integer) As Integer
            ' Fails for every device index and leaves the image untouched, where the real call
            ' acquires a page from the chosen scanner.
            Return ERR_NO_DEVICE
        End Function

        Public Function Scan_ScanToFile(Scan As Integer, cPath As String, nDevice As Integer, nFlags As Integer) As Integer
            Return ERR_NO_DEVICE
        End Function

        ''' <summary>Saver; only format 6 (PDF) is supported.</summary>
        Public Function Svr_Create(Cfg As Integer, nFormat As Integer, ByRef Svr As Integer) As Integer
            Dim oCfg = [Get](Of Dictionary(Of String, String))(Cfg)
            If oCfg Is Nothing Then Return ERR_INVALID_OBJECT
            If nFormat <> 6 Then Return ERR_INVALID_PARAMETER
            Svr = Add(New SvrObj With {.Cfg = oCfg})
            Return 0
        End Function

        Public Function Svr_Destroy(Svr As Integer) As Integer
            Return Destroy(Svr)
        End Function

        Public Function Svr_NewDocument(Svr As Integer) As Integer
            Dim o = [Get](Of SvrObj)(Svr)
            If o Is Nothing Then Return ERR_INVALID_OBJECT
            o.Pages.Clear()
            Return 0
        End Function

        Public Function Svr_AddPage(Svr As Integer, Img As Integer, nFlags As Integer) As Integer
            Dim oSvr = [Get](Of SvrObj)(Svr)
            Dim oImg = [Get](Of ImgObj)(Img)
            If oSvr Is Nothing OrElse oImg Is Nothing Then Return ERR_INVALID_OBJECT
            If Not oImg.Recognized Then Return ERR_OCR_NOT_DONE
            Dim oPage As New Bitmap(oImg.Image)
            ' libgdiplus (Mono) reads some pictures with resolution 0; those count as 96 dpi.
            If oImg.Image.HorizontalResolution > 0 Then oPage.SetResolution(oImg.Image.HorizontalResolution, oImg.Image.VerticalResolution) Else oPage.SetResolution(96, 96)
            oSvr.Pages.Add(oPage)
            Return 0
        End Function

        Public Function Svr_SaveToFile(Svr As Integer, cPath As String) As Integer
            Dim aBytes As Byte() = Nothing
            Dim nCode = Svr_SaveToMemory(Svr, aBytes)
            If nCode = 0 Then File.WriteAllBytes(cPath, aBytes)
            Return nCode
        End Function

        ''' <summary>One PDF page per added image, at the image's resolution; "Saver/PDF/ImageLayer" 0 leaves the image out.</summary>
        Public Function Svr_SaveToMemory(Svr As Integer, ByRef aBytes As Byte()) As Integer
            ' No text layer is written, so the PDF is never searchable, while the real saver puts
            ' the recognised text on each page.
            Dim o = [Get](Of SvrObj)(Svr)
            If o Is Nothing Then Return ERR_INVALID_OBJECT
            Dim cLayer As String = Nothing
            o.Cfg.TryGetValue("Saver/PDF/ImageLayer", cLayer)
            Using oDoc As New PdfSharp.Pdf.PdfDocument(), oStream As New MemoryStream()
                For Each oBmp In o.Pages
                    Dim oPage = oDoc.AddPage()
                    oPage.Width = oBmp.Width * 72 / oBmp.HorizontalResolution
                    oPage.Height = oBmp.Height * 72 / oBmp.VerticalResolution
                    If cLayer <> "0" Then
                        Dim oPng As New MemoryStream()
                        oBmp.Save(oPng, ImageFormat.Png)
                        Using g = XGraphics.FromPdfPage(oPage)
                            g.DrawImage(XImage.FromStream(oPng), 0, 0, oPage.Width.Point, oPage.Height.Point)
                        End Using
                    End If
                Next
                oDoc.Save(oStream, False)
                aBytes = oStream.ToArray()
            End Using
            Return 0
        End Function
    End Class
End Namespace
