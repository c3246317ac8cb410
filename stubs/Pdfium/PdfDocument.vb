' Replacement for Patagames Pdfium.Net SDK (commercial, not served): the members SolroLia calls; pages render through Docnet.Core (PDFium).
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Docnet.Core
Imports Docnet.Core.Models

Namespace Patagames.Pdf.Enums
    Public Enum PageRotate
        Normal = 0
        Rotate90 = 1
        Rotate180 = 2
        Rotate270 = 3
    End Enum

    <Flags()>
    Public Enum RenderFlags
        FPDF_ANNOT = 1
        FPDF_LCD_TEXT = 2
    End Enum
End Namespace

Namespace Patagames.Pdf.Net
    ''' <summary>A PDF document held in memory (the file is not kept open).</summary>
    Public Class PdfDocument
        Implements IDisposable
        Friend ReadOnly Bytes As Byte()
        Public ReadOnly Property Pages As New List(Of PdfPage)

        Private Sub New(oBytes As Byte())
            Bytes = oBytes
            Using oReader = DocLib.Instance.GetDocReader(oBytes, New PageDimensions(1.0))
                For i As Integer = 0 To oReader.GetPageCount() - 1
                    Using oPage = oReader.GetPageReader(i)
                        Pages.Add(New PdfPage(Me, i, oPage.GetPageWidth(), oPage.GetPageHeight()))
                    End Using
                Next
            End Using
        End Sub

        Public Shared Function Load(cPath As String) As PdfDocument
            Return New PdfDocument(IO.File.ReadAllBytes(cPath))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Pages.Clear()
        End Sub
    End Class

    ''' <summary>One page; Width and Height in PDF points.</summary>
    Public Class PdfPage
        Implements IDisposable
        Private ReadOnly mDoc As PdfDocument
        Private ReadOnly mIndex As Integer
        Public ReadOnly Property Width As Double
        Public ReadOnly Property Height As Double

        Friend Sub New(oDoc As PdfDocument, nIndex As Integer, nWidth As Double, nHeight As Double)
            mDoc = oDoc : mIndex = nIndex : Width = nWidth : Height = nHeight
        End Sub

        ''' <summary>Draws the page scaled into oRect of the bitmap.</summary>
        Public Sub Render(oBitmap As PdfBitmap, oRect As Rectangle, eRotate As Enums.PageRotate, eFlags As Enums.RenderFlags)
            Using oReader = DocLib.Instance.GetDocReader(mDoc.Bytes, New PageDimensions(oRect.Width, oRect.Height)), oPage = oReader.GetPageReader(mIndex)
                Dim w = oPage.GetPageWidth(), h = oPage.GetPageHeight()
                ' FPDF_ANNOT is always added to the flags, so annotations are drawn even when the
                ' caller leaves that flag out, whereas PDFium draws annotations only when
                ' FPDF_ANNOT is passed.
                Dim aBgra = oPage.GetImage(CType(eFlags Or Enums.RenderFlags.FPDF_ANNOT, RenderFlags))
                Using oPageBmp As New Bitmap(w, h, PixelFormat.Format32bppArgb)
                    Dim oData = oPageBmp.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
                    For y As Integer = 0 To h - 1
                        Marshal.Copy(aBgra, y * w * 4, oData.Scan0 + y * oData.Stride, w * 4)
                    Next
                    oPageBmp.UnlockBits(oData)
                    oPageBmp.RotateFlip(CType(eRotate, RotateFlipType))
                    Using g = Graphics.FromImage(oBitmap.Image)
                        g.DrawImage(oPageBmp, oRect)
                    End Using
                End Using
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A bitmap to render into, white to begin with.</summary>
    Public Class PdfBitmap
        Implements IDisposable
        Public ReadOnly Property Image As Bitmap

        Public Sub New(nWidth As Integer, nHeight As Integer, bUseAlpha As Boolean)
            Image = New Bitmap(nWidth, nHeight, If(bUseAlpha, PixelFormat.Format32bppArgb, PixelFormat.Format32bppRgb))
            Using g = Graphics.FromImage(Image)
                g.Clear(Color.White)
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Image.Dispose()
        End Sub
    End Class
End Namespace
