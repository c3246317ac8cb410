' Dialog where the user builds an ordered list of PDF paths to merge. Files are added through a
' multi-select file dialog, removed, or moved up and down in the list box, and that order is the
' merge order. OK copies the list box into m_oListPDFsUnion and closes, but only when there are at
' least two files. Cancel and the title bar close button set the flag to False, so the caller
' checks pSeguir before reading pListPDFsUnion.
Option Strict Off
Option Explicit On

Public Class frmUnirPDFs
    ''' <summary>
    ''' Starts True and only the cancel and title-bar handlers set it False, so it tells the caller
    ''' after closing whether to go ahead.
    ''' </summary>
    Private m_bSeguir As Boolean = True
    Private mApplication As ellaLia.Application
    Private m_oclsSolroLiaSharp As ellaLia.SOLROLIASharp
    ''' <summary>
    ''' Cleared and refilled only on OK, so after acceptance it holds exactly the list box items in
    ''' display order.
    ''' </summary>
    Private m_oListPDFsUnion As List(Of String) = New List(Of String)


    ReadOnly Property pSeguir() As Boolean
        Get
            pSeguir = m_bSeguir
        End Get
    End Property

    Property pApplication() As ellaLia.Application
        Get
            pApplication = mApplication
        End Get
        Set(ByVal value As ellaLia.Application)
            mApplication = value
        End Set
    End Property

    ReadOnly Property pListPDFsUnion() As List(Of String)
        Get
            pListPDFsUnion = m_oListPDFsUnion
        End Get
    End Property

    Public Sub New(oApplication As ellaLia.Application, mclsSolroLiaSharp As ellaLia.SOLROLIASharp, mParent As frmDocumentos)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        mApplication = oApplication
        m_oclsSolroLiaSharp = mclsSolroLiaSharp

        ' Limpiar la lista de PDFs a unir
        Me.lstPDFs.Items.Clear()

    End Sub

    Private Sub bkCancel_Click(sender As Object, e As EventArgs) Handles bkCancel.Click
        m_bSeguir = False
        Me.Close()
    End Sub

    Private Sub bkOK_Click(sender As Object, e As EventArgs) Handles bkOK.Click
        ' Cargar todos los items de la lista
        m_oListPDFsUnion.Clear()
        ' Rellenar la lista de PDFs a unir
        If Me.lstPDFs.Items.Count > 1 Then
            ' Items are stored as Object; Option Strict Off lets each convert implicitly to
            ' String.
            For Each sL As String In Me.lstPDFs.Items
                m_oListPDFsUnion.Add(sL)
            Next
            m_bSeguir = True
            Me.Close()
        Else
            MsgBox(My.Resources.resAcercaDeMsgBox1, MsgBoxStyle.Exclamation, My.Resources.resTitleAviso)
        End If ' documentos a unir superior a 1

    End Sub

    Private Sub LtTitleBar1_btnCerrar(sender As Object, e As EventArgs) Handles LtTitleBar1.btnCerrar
        m_bSeguir = False
        Me.Close()
    End Sub

    Private Sub btoAnadir_Click(sender As Object, e As EventArgs) Handles btoAnadir.Click
        Dim i As Integer

        With Me.opFile
            .Title = "Add PDF file"
            .Filter = "PDF files|*.pdf"
            .Multiselect = True

            ' FileNames holds every selected path; they are appended in order with no duplicate
            ' check, so one file can be listed twice.
            If .ShowDialog(Me) = DialogResult.OK AndAlso .FileName <> "" Then
                For i = 0 To .FileNames.Count() - 1
                    Me.lstPDFs.Items.Add(.FileNames(i))
                Next
            End If
        End With
    End Sub

    Private Sub btoQuitar_Click(sender As Object, e As EventArgs) Handles btoQuitar.Click
        ' SelectedIndex is -1 when nothing is selected.
        If Me.lstPDFs.SelectedIndex >= 0 Then
            Me.lstPDFs.Items.RemoveAt(Me.lstPDFs.SelectedIndex)
        End If
    End Sub

    Private Sub btoSubir_Click(sender As Object, e As EventArgs) Handles btoSubir.Click
        Dim sL As String
        Dim iL As Integer
        If Me.lstPDFs.SelectedIndex >= 0 Then
            ' The index is saved before removal, because SelectedIndex stops pointing at the item
            ' once it is removed; reinserting at iL - 1 swaps it with the one above, e.g. index 2
            ' becomes 1.
            iL = Me.lstPDFs.SelectedIndex
            If iL > 0 Then
                sL = Me.lstPDFs.SelectedItem
                Me.lstPDFs.Items.RemoveAt(Me.lstPDFs.SelectedIndex)
                Me.lstPDFs.Items.Insert(iL - 1, sL)
                ' Reselecting lets repeated clicks keep moving the same file.
                Me.lstPDFs.SetSelected(iL - 1, True)
            End If
        End If
    End Sub

    Private Sub btoBajar_Click(sender As Object, e As EventArgs) Handles btoBajar.Click
        Dim sL As String
        Dim iL As Integer
        If Me.lstPDFs.SelectedIndex >= 0 Then
            iL = Me.lstPDFs.SelectedIndex
            ' The last item cannot move down; with 4 items, index 3 is ignored and index 1 moves
            ' to 2.
            If iL < Me.lstPDFs.Items.Count - 1 Then
                sL = Me.lstPDFs.SelectedItem
                Me.lstPDFs.Items.RemoveAt(Me.lstPDFs.SelectedIndex)
                Me.lstPDFs.Items.Insert(iL + 1, sL)
                Me.lstPDFs.SetSelected(iL + 1, True)
            End If
        End If
    End Sub

    Private Sub frmUnirPDFs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.LtTitleBar1.Titulo = My.Resources.resTitleUnirPDFs
    End Sub
End Class
