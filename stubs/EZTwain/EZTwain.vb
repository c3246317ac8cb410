' Stand-in for the EZTwain scanner wrapper (Eztwain4.dll): its "scanner" yields the image files of the folder named by the EZTWAIN_SOURCE environment variable, one page per file in name order.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Public Class EZTwain

    Public Class Picture
        Public Handle As Long
    End Class

    Private Shared mLicenciaValida As String = Nothing
    Private Shared mLicenciada As Boolean = False
    Private Shared mPaginas As New Queue(Of String)
    Private Shared mAbierta As Boolean = False
    Private Shared mFeeder As Boolean = False
    Private Shared mFormato As Integer = 0
    Private Shared mFichero As String = Nothing
    Private Shared mDoc As PdfDocument = Nothing
    Private Shared mDibs As New Dictionary(Of Integer, Bitmap)
    Private Shared mUltimoDib As Integer = 0

    ''' <summary>The licence the library accepts; none is known unless a test's own call sets it.</summary>
    Public Shared Sub SetValidLicense(ByVal cName As String, ByVal nCode As Integer)
        mLicenciaValida = cName & "|" & nCode
    End Sub

    Public Shared Sub TWAIN_ApplicationLicense(ByVal cName As String, ByVal nCode As Integer)
        mLicenciada = mLicenciaValida IsNot Nothing AndAlso mLicenciaValida = cName & "|" & nCode
    End Sub

    Private Shared ReadOnly Property Carpeta As String
        Get
            Return Environment.GetEnvironmentVariable("EZTWAIN_SOURCE")
        End Get
    End Property

    ''' <summary>
    ''' No source dialog is shown and hwnd is ignored, unlike the real call, which lets the user
    ''' pick a device. Here 1 means only that EZTWAIN_SOURCE names an existing folder.
    ''' </summary>
    Public Shared Function TWAIN_SelectImageSource(ByVal hwnd As IntPtr) As Integer
        Return If(Carpeta <> "" AndAlso Directory.Exists(Carpeta), 1, 0)
    End Function

    Public Shared Sub TWAIN_GetDefaultSourceName(ByRef cName As String)
        cName = If(Carpeta <> "", Path.GetFileName(Carpeta.TrimEnd(Path.DirectorySeparatorChar)), "")
    End Sub

    Public Shared Function TWAIN_OpenDefaultSource() As Integer
        If Not mLicenciada OrElse TWAIN_SelectImageSource(IntPtr.Zero) = 0 Then Return 0
        Dim aFicheros = Directory.GetFiles(Carpeta)
        Array.Sort(aFicheros, StringComparer.Ordinal)
        mPaginas.Clear()
        For Each f In aFicheros
            Select Case Path.GetExtension(f).ToLowerInvariant()
                Case ".png", ".jpg", ".jpeg", ".bmp", ".gif", ".tif", ".tiff"
                    mPaginas.Enqueue(f)
            End Select
        Next
        mAbierta = True
        Return 1
    End Function

    Public Shared Sub TWAIN_SetMultiTransfer(ByVal n As Integer)
    End Sub

    Public Shared Function TWAIN_SelectFeeder(ByVal n As Integer) As Integer
        mFeeder = (n <> 0)
        Return 1
    End Function

    Public Shared Function TWAIN_IsFeederSelected() As Integer
        Return If(mFeeder, 1, 0)
    End Function

    Public Shared Function TWAIN_SetAutoScan(ByVal n As Integer) As Integer
        ' Nothing changes and 1 is returned for any n, where the real call reports whether the
        ' source took the setting; TWAIN_EnableDuplex does the same.
        Return 1
    End Function

    Public Shared Function TWAIN_EnableDuplex(ByVal n As Integer) As Integer
        Return 1
    End Function

    ''' <summary>0 = TIFF, 1 = PDF; only PDF is written here.</summary>
    Public Shared Sub TWAIN_SetMultipageFormat(ByVal n As Integer)
        mFormato = n
    End Sub

    ''' <summary>
    ''' The PDF/A level is ignored, so the saved file is a plain PDFsharp document.
    ''' </summary>
    Public Shared Sub PDF_SetPDFACompliance(ByVal n As Integer)
    End Sub

    Public Shared Function TWAIN_BeginMultipageFile(ByVal cFile As String) As Integer
        If mFormato <> 1 Then Return -1
        mFichero = cFile
        mDoc = New PdfDocument()
        Return 0
    End Function

    Public Shared Function TWAIN_State() As Integer
        ' Gives state 6, transfer ready, while files remain queued even though no acquisition has
        ' begun. The real call follows the session through its actual states.
        If Not mAbierta Then Return 3
        Return If(mPaginas.Count > 0, 6, 4)
    End Function

    Public Shared Function TWAIN_Acquire(ByVal hwnd As IntPtr) As Integer
        ' Nothing is scanned and hwnd is ignored: the next queued file, in ordinal name order,
        ' becomes a new handle.
        If Not mAbierta OrElse mPaginas.Count = 0 Then Return 0
        Using img = Image.FromFile(mPaginas.Dequeue())
            ' A copy made by libgdiplus (Mono) has resolution 0; the page keeps the picture's.
            Dim bmp As New Bitmap(img)
            bmp.SetResolution(img.HorizontalResolution, img.VerticalResolution)
            Return NuevoDib(bmp)
        End Using
    End Function

    Private Shared Function NuevoDib(ByVal bmp As Bitmap) As Integer
        mUltimoDib += 1
        mDibs(mUltimoDib) = bmp
        Return mUltimoDib
    End Function

    Public Shared Function DIB_Width(ByVal hdib As Integer) As Integer
        Return mDibs(hdib).Width
    End Function

    Public Shared Function DIB_Height(ByVal hdib As Integer) As Integer
        Return mDibs(hdib).Height
    End Function

    Public Shared Function DIB_Depth(ByVal hdib As Integer) As Integer
        Return Image.GetPixelFormatSize(mDibs(hdib).PixelFormat)
    End Function

    ''' <summary>TWAIN pixel types: 0 black and white, 1 grey, 2 RGB.</summary>
    Public Shared Function DIB_PixelType(ByVal hdib As Integer) As Integer
        Select Case DIB_Depth(hdib)
            Case 1 : Return 0
            Case 8 : Return 1
            Case Else : Return 2
        End Select
    End Function

    Public Shared Function DIB_XResolution(ByVal hdib As Integer) As Integer
        Return CInt(mDibs(hdib).HorizontalResolution)
    End Function

    Public Shared Function DIB_YResolution(ByVal hdib As Integer) As Integer
        Return CInt(mDibs(hdib).VerticalResolution)
    End Function

    Public Shared Function DIB_Copy(ByVal hdib As Integer) As Integer
        Return NuevoDib(CType(mDibs(hdib).Clone(), Bitmap))
    End Function

    Public Shared Function DIB_ToPicture(ByVal hdib As Integer) As Picture
        Return New Picture With {.Handle = mDibs(hdib).GetHbitmap().ToInt64()}
    End Function

    Public Shared Sub DIB_Free(ByVal hdib As Integer)
        If mDibs.ContainsKey(hdib) Then
            mDibs(hdib).Dispose()
            mDibs.Remove(hdib)
        End If
    End Sub

    ''' <summary>Adds the image as a page of the open multipage file, at its own resolution; 0 = done.</summary>
    Public Shared Function TWAIN_DibWritePage(ByVal hdib As Integer) As Integer
        If mDoc Is Nothing Then Return -1
        Dim bmp = mDibs(hdib)
        Dim oPage = mDoc.AddPage()
        oPage.Width = XUnit.FromPoint(bmp.Width * 72.0 / bmp.HorizontalResolution)
        oPage.Height = XUnit.FromPoint(bmp.Height * 72.0 / bmp.VerticalResolution)
        Using ms As New MemoryStream(), g = XGraphics.FromPdfPage(oPage)
            bmp.Save(ms, Imaging.ImageFormat.Png)
            Dim x = XImage.FromStream(ms)
            g.DrawImage(x, 0, 0, oPage.Width.Point, oPage.Height.Point)
            x.Dispose()
        End Using
        Return 0
    End Function

    Public Shared Function TWAIN_EndMultipageFile() As Integer
        If mDoc Is Nothing Then Return -1
        Try
            If mDoc.PageCount = 0 Then Return -1
            mDoc.Save(mFichero)
            Return 0
        Finally
            mDoc.Dispose()
            mDoc = Nothing
        End Try
    End Function

    Public Shared Sub TWAIN_CloseSource()
        mAbierta = False
        mPaginas.Clear()
    End Sub

End Class
