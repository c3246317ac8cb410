' Replacement for the Patagames Pdfium.Net WinForms PdfViewer control: shows the pages of a PdfDocument, one or all.
Imports System.Drawing
Imports System.Windows.Forms
Imports Patagames.Pdf.Net

Namespace Patagames.Pdf.Net.Controls.WinForms
    Public Enum ViewModes
        Vertical = 0
        SinglePage = 2
    End Enum

    Public Class PdfViewer
        Inherits FlowLayoutPanel
        Private mDocument As PdfDocument
        Private mViewMode As ViewModes = ViewModes.Vertical
        Private mCurrentIndex As Integer

        Public Sub New()
            FlowDirection = FlowDirection.TopDown
            WrapContents = False
            AutoScroll = True
        End Sub

        Public Property Document As PdfDocument
            Get
                Return mDocument
            End Get
            Set(value As PdfDocument)
                mDocument = value
                mCurrentIndex = 0
                ShowPages()
            End Set
        End Property

        Public Property ViewMode As ViewModes
            Get
                Return mViewMode
            End Get
            Set(value As ViewModes)
                mViewMode = value
                ShowPages()
            End Set
        End Property

        ''' <summary>The page shown (0-based): the only one in SinglePage, scrolled to in Vertical.</summary>
        Public Property CurrentIndex As Integer
            Get
                Return mCurrentIndex
            End Get
            Set(value As Integer)
                mCurrentIndex = value
                If mViewMode = ViewModes.SinglePage Then ShowPages() Else ScrollControlIntoView(Controls(value))
            End Set
        End Property

        Public Sub CloseDocument()
            Document = Nothing
        End Sub

        Private Sub ShowPages()
            For Each oCtrl As Control In Controls.Cast(Of Control).ToList()
                oCtrl.Dispose()
            Next
            If mDocument Is Nothing Then Return
            For Each oPage In If(mViewMode = ViewModes.SinglePage, {mDocument.Pages(mCurrentIndex)}, mDocument.Pages.ToArray())
                Using oBmp As New PdfBitmap(CInt(oPage.Width), CInt(oPage.Height), False)
                    oPage.Render(oBmp, New Rectangle(0, 0, oBmp.Image.Width, oBmp.Image.Height), Enums.PageRotate.Normal, Enums.RenderFlags.FPDF_LCD_TEXT)
                    Controls.Add(New PictureBox With {.Image = New Bitmap(oBmp.Image), .SizeMode = PictureBoxSizeMode.AutoSize, .BorderStyle = BorderStyle.FixedSingle})
                End Using
            Next
        End Sub
    End Class
End Namespace
