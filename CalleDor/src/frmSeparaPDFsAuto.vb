' Dialog that asks how to split a PDF automatically, either into chunks of a fixed page count or
' by a size limit in MB. The constructor copies the source PDF to a temporary location and shows
' the page count and the size of the parent's temporary file. OK checks the entered value against
' those figures and sets the mode flags before closing. Cancel or the title-bar close sets pSeguir
' to False. The caller reads pSeguir, pManual and pAutomatico after the dialog closes.
Imports LanbeDor
Imports System
Imports System.Collections.Generic
Imports System.IO
Imports ellaLia
Imports System.Threading

Public Class frmSeparaPDFsAuto
    Private mApplication As ellaLia.Application
    Public ReadOnly Property pSeguir() As Boolean
        Get
            Return m_bSeguir
        End Get
    End Property
    Public Property pApplication() As ellaLia.Application
        Get
            Return mApplication
        End Get
        Set(oApplication As ellaLia.Application)
            mApplication = oApplication
        End Set
    End Property
    ''' <summary>
    ''' Starts True, so closing the form any other way than Cancel or the title-bar button leaves
    ''' pSeguir True.
    ''' </summary>
    Private m_bSeguir As Boolean = True
    Private m_oListThread As List(Of Thread)

    Private WithEvents oUCPage As UCPageThumb = Nothing

    Private m_oclsSolroLiaSharp As SOLROLIASharp
    Private m_oTempSource As String = ""
    Private m_oListPagesSepartate As New List(Of Integer)
    Public ReadOnly Property pListPagesSepartate As List(Of Integer)
        Get
            Return m_oListPagesSepartate
        End Get
    End Property
    ''' <summary>
    ''' Stays True until OK succeeds. A page split sets it False with pAutomatico True, and an MB
    ''' split sets both False.
    ''' </summary>
    Private m_bManual As Boolean = True
    Public ReadOnly Property pManual As Boolean
        Get
            Return m_bManual
        End Get
    End Property

    Private m_bAutomatico As Boolean = False
    Public ReadOnly Property pAutomatico As Boolean
        Get
            Return m_bAutomatico
        End Get
    End Property
    Private m_nTotalPages As Integer = 0
    Private m_oParent As frmDocumentos
    Private oPictureZoom As System.Windows.Forms.PictureBox
    Public Sub New(ByVal oApplication As ellaLia.Application, ByVal oSourcePdf As String, ByVal mclsSolroLiaSharp As SOLROLIASharp, ByVal mParent As frmDocumentos, ByVal nTotalPages As Integer, Optional ByVal bMB As Boolean = False)

        InitializeComponent()
        m_oParent = mParent
        mApplication = oApplication
        m_oclsSolroLiaSharp = mclsSolroLiaSharp
        m_oTempSource = clsUtils.CopyToTemp(mApplication, oSourcePdf)
        m_nTotalPages = nTotalPages

        ' Setting a radio button here raises the CheckedChanged handler, so the matching text box
        ' is enabled from the start.
        If bMB Then
            rbAutomaticoMb.Checked = True
        Else
            rbAutomatico.Checked = True
        End If
        m_oParent.pbMitaNo.Progreso = 100
        m_oParent.pbProgreso.Progreso = 100

        ' Pumps pending messages so the parent's progress bars can repaint at 100 before the file
        ' size is read.
        System.Windows.Forms.Application.DoEvents()
        lblTotalPaginas.Text = m_nTotalPages
        ' Bytes are converted to megabytes. For example, 3,145,728 bytes / 1024 / 1024 = 3.0,
        ' which displays as "3.00 MB". The size comes from the parent's temporary file, not from
        ' m_oTempSource.
        Dim dato3 As Double = New FileInfo(mParent.pRutaFicheroTemporal).Length / 1024 / 1024
        lblTotalMbArchivo.Text = Format(dato3, "###,###,##0.00") & " MB"
    End Sub
    Private Sub frmSeparaPDFsAuto_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.LtTitleBar1.Titulo = My.Resources.resTitleSepararPDFsAuto
    End Sub

    Private Sub frmSeparaPDFs_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        m_oParent.Libre()
    End Sub

    Private Sub bkCancel_Click(sender As Object, e As EventArgs) Handles bkCancel.Click
        m_bSeguir = False
        Me.Close()
    End Sub

    Private Sub bkOK_Click(sender As Object, e As EventArgs) Handles bkOK.Click

        ' A split needs at least two pages, read back from the label filled in by the constructor.
        If CInt(lblTotalPaginas.Text) > 1 Then

            If rbAutomatico.Checked = True Then
                ' The page count must be strictly below the total. With 10 pages, 9 is accepted
                ' and 10 is rejected.
                If IsNumeric(txtNPag.Text) AndAlso CInt(txtNPag.Text) < CInt(lblTotalPaginas.Text) Then
                    m_bManual = False
                    m_bAutomatico = True
                    m_bSeguir = True
                    Me.Close()
                Else
                    MsgBox(My.Resources.resSepararPDFsAutoMsgBox2, MsgBoxStyle.Exclamation, My.Resources.resTitleAviso)
                End If
            Else
                ' The limit is compared with the size parsed back from the label text with its "
                ' MB" suffix removed. It must be strictly smaller than that size.
                If IsNumeric(txtMb.Text) AndAlso CDbl(txtMb.Text) < CDbl(lblTotalMbArchivo.Text.ToUpper.Replace(" MB", "")) Then
                    m_bManual = False
                    m_bAutomatico = False
                    m_bSeguir = True
                    Me.Close()
                Else
                    MsgBox(My.Resources.resSepararPDFsAutoMsgBox3, MsgBoxStyle.Exclamation, My.Resources.resTitleAviso)
                End If
            End If

        Else
            MsgBox(My.Resources.resSepararPDFsAutoMsgBox1, MsgBoxStyle.Exclamation, My.Resources.resTitleAviso)
        End If

    End Sub

    Private Sub LtTitleBar1_btnCerrar(sender As Object, e As EventArgs) Handles LtTitleBar1.btnCerrar
        m_bSeguir = False
        Me.Close()
    End Sub

    Private Sub txtPaginas_KeyDown(sender As Object, e As KeyEventArgs)

        ' Every key is blocked unless a later check lets it through. The allowed keys are Delete,
        ' Backspace, comma, minus, numeric-pad subtract and digits.
        e.SuppressKeyPress = True

        If (e.KeyCode = Keys.Delete) Then
            e.SuppressKeyPress = False
            Return
        End If

        If (e.KeyCode = Keys.Back) Then
            e.SuppressKeyPress = False
            Return
        End If

        If (e.KeyCode = Keys.Oemcomma) Then
            e.SuppressKeyPress = False
            Return
        End If

        If (e.KeyCode = Keys.OemMinus) Then
            e.SuppressKeyPress = False
            Return
        End If

        If (e.KeyCode = Keys.Subtract) Then
            e.SuppressKeyPress = False
            Return
        End If

        ' This checks KeyData, unlike the KeyCode checks above, so a digit pressed with a modifier
        ' such as Shift does not match and stays suppressed.
        Select Case e.KeyData
            Case Keys.D0, Keys.D1, Keys.D2, Keys.D3, Keys.D4, Keys.D5, Keys.D6, Keys.D7, Keys.D8, Keys.D9
                e.SuppressKeyPress = False
                Return
            Case Keys.NumPad0, Keys.NumPad1, Keys.NumPad2, Keys.NumPad3, Keys.NumPad4, Keys.NumPad5, Keys.NumPad6, Keys.NumPad7, Keys.NumPad8, Keys.NumPad9
                e.SuppressKeyPress = False
        End Select

    End Sub
    ''' <summary>
    ''' Only one text box is active at a time, matching the split mode chosen by the radio buttons.
    ''' </summary>
    Private Sub rbManual_CheckedChanged(sender As Object, e As EventArgs) Handles rbAutomaticoMb.CheckedChanged, rbAutomatico.CheckedChanged
        If rbAutomatico.Checked = True Then
            txtMb.Enabled = False
            txtNPag.Enabled = True
        ElseIf rbAutomaticoMb.Checked = True Then
            txtMb.Enabled = True
            txtNPag.Enabled = False
        End If
    End Sub
End Class
