''' <summary>
''' Shows a list of signature certificate records as formatted text and lets the user close the
''' view. The caller fills pCertificados (and pApplication) before showing the form, because the
''' Load handler reads the list once and appends one text block per entry to rtCertificados. Both
''' the OK button and the title bar's close event just close the form.
''' </summary>
Public Class frmInfoCertificados
    '
    ' declaración de variables privadas 
    '
    Private mApplication As ellaLia.Application
    ''' <summary>
    ''' Starts as an empty list, so a form shown without setting pCertificados displays only its
    ''' title.
    ''' </summary>
    Private m_oclsInfoCertificado As New List(Of ellaLia.clsInfoCertificado)

    '
    ' declaración de propiedades
    '
    Public Property pApplication() As ellaLia.Application
        Get
            pApplication = mApplication
        End Get
        Set(ByVal value As ellaLia.Application)
            mApplication = value
        End Set
    End Property

    Public Property pCertificados() As List(Of ellaLia.clsInfoCertificado)
        Get
            pCertificados = m_oclsInfoCertificado
        End Get
        Set(ByVal value As List(Of ellaLia.clsInfoCertificado))
            m_oclsInfoCertificado = value
        End Set
    End Property

    Private Sub bkOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bkOK.Click
        Me.Close()
    End Sub

    Private Sub frmInfoCertificados_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        LtTitleBar1.Titulo = My.Resources.resTitleInfoCertificados

        ' With no entries the text box keeps whatever text it had.
        If pCertificados.Count > 0 Then
            Dim i As Integer
            ' Signatures are numbered from 1 in list order.
            i = 1
            For Each Certificado In pCertificados
                ' The date appears in parentheses only when pDateSign is non-empty. For example,
                ' the second entry with a date gives "resTitleFirma 2 - (date):" followed by the
                ' valid or invalid label chosen by pVerify.
                rtCertificados.Text += My.Resources.resTitleFirma & " " & i.ToString & IIf(Certificado.pDateSign <> "", " - (" & Certificado.pDateSign & ")", "") & ":                            " & IIf(Certificado.pVerify, My.Resources.resTitleValida, My.Resources.resTitleNoValida) & vbNewLine
                rtCertificados.Text += "-------------------------------------------------------------------" & vbNewLine
                rtCertificados.Text += Certificado.pSubject & vbNewLine
                ' Reason and location lines are left out when empty rather than printed blank.
                If Certificado.pReason <> "" Then
                    rtCertificados.Text += Certificado.pReason & vbNewLine
                End If
                If Certificado.pLocation <> "" Then
                    rtCertificados.Text += Certificado.pLocation & vbNewLine
                End If

                ' The extra line break separates one signature block from the next.
                rtCertificados.Text += "-------------------------------------------------------------------" & vbNewLine & vbNewLine

                i += 1
            Next

        End If

    End Sub

    Private Sub LtTitleBar1_btnCerrar(ByVal sender As Object, ByVal e As EventArgs) Handles LtTitleBar1.btnCerrar
        Me.Close()
    End Sub

End Class
