' A dialog for editing a text object. The constructor either creates a new object with a random
' name or loads an existing object's text, color, font and kind into working fields. The text box,
' the font and color dialogs and the kind combo change only those fields, and each change redraws
' a preview label through MontaEjemplo. Only the OK handler writes the fields back to the object.
' Callers read pSeguir (True after OK, False after Cancel or the title-bar close) and pObjTexto
' once the form has closed.
Imports ellaLia
Imports ellaLia.clsObjTexto


Public Class frmSelloObjTexto
    Private mApplication As ellaLia.Application
    ''' <summary>
    ''' Starts True, and only the OK, Cancel and title-bar handlers here change it.
    ''' </summary>
    Private m_bSeguir As Boolean = True
    ReadOnly Property pSeguir As Boolean
        Get
            Return m_bSeguir
        End Get
    End Property
    Dim m_oclsObjTexto As ellaLia.clsObjTexto
    ReadOnly Property pObjTexto As ellaLia.clsObjTexto
        Get
            Return m_oclsObjTexto
        End Get
    End Property
    Private m_oColor As Color = Color.Black
    Private m_cTexto As String = My.Resources.resEjemplo
    Private m_oFont As Font = New Font("Arial", 10)
    Private m_oTypeObj As ellaLia.clsObjTexto.eTypeObjText = eTypeObjText.Texto_plano

    Property pApplication As ellaLia.Application
        Get
            Return mApplication
        End Get
        Set(value As ellaLia.Application)
            mApplication = value
        End Set
    End Property

    Public Sub New(ByVal oApplication As ellaLia.Application, Optional ByVal oclsObjTexto As ellaLia.clsObjTexto = Nothing)
        InitializeComponent()
        mApplication = oApplication
        If oclsObjTexto Is Nothing Then
            ' Rnd returns a Single in [0,1), so the name looks like "Texto_0.53" written with the
            ' current culture's decimal separator.
            Dim mName As String = "Texto_" & Rnd().ToString
            m_oclsObjTexto = New clsObjTexto(mName, eTypeObjText.Texto_plano, My.Resources.resNuevoTexo, Nothing, System.Drawing.Color.Black.ToArgb, 0, 0)
            m_cTexto = m_oclsObjTexto.pText
        Else
            m_oclsObjTexto = oclsObjTexto
            m_cTexto = m_oclsObjTexto.pText
            ' Setting the text raises TextChanged, which redraws the preview while color and font
            ' still hold their defaults; the assignments below then load the object's values.
            txtTexto.Text = m_cTexto
            m_oColor = Color.FromArgb(m_oclsObjTexto.pColor)
            m_oFont = m_oclsObjTexto.pFont.FontValue
            m_oTypeObj = m_oclsObjTexto.pTypeObjText
            ' The enum name with spaces instead of underscores is matched by GetIndexcbTipo, so
            ' Fecha_Corta gives "fecha corta" and index 1. If the index changes,
            ' SelectedIndexChanged runs GetSelectedText, and for a date kind that replaces the
            ' stored text with today's date.
            cbTipoobj.SelectedIndex = GetIndexcbTipo(m_oTypeObj.ToString.Replace("_", " "))
        End If



    End Sub
    Private Sub bkCancel_Click(sender As System.Object, e As System.EventArgs) Handles bkCancel.Click
        m_bSeguir = False
        Me.Close()
    End Sub
    Private Sub bkOK_Click(sender As System.Object, e As System.EventArgs) Handles bkOK.Click
        ' Commits the working fields; the font goes through pFont.FontValue instead of replacing
        ' the pFont object.
        m_oclsObjTexto.pText = m_cTexto
        m_oclsObjTexto.pColor = m_oColor.ToArgb
        m_oclsObjTexto.pFont.FontValue = m_oFont
        m_oclsObjTexto.pTypeObjText = m_oTypeObj
        m_bSeguir = True
        Me.Close()

    End Sub
    Private Sub LtTitleBar1_btnCerrar(sender As Object, e As System.EventArgs) Handles LtTitleBar1.btnCerrar
        m_bSeguir = False
        Me.Close()
    End Sub


    Private Sub MontaEjemplo()
        '==================
        'Muestra un  texto en el panel con el estilo seleccionado
        '==================        
        If m_oColor.ToArgb = Color.White.ToArgb Then
            lblPreview.BackColor = Color.Black
        Else
            lblPreview.BackColor = Color.White
        End If
        lblPreview.ForeColor = m_oColor
        lblPreview.Font = m_oFont
        lblPreview.Text = m_cTexto
    End Sub
    Private Sub btoFuente_Click(sender As System.Object, e As System.EventArgs) Handles btoFuente.Click
        '================buscar fuente
        FontDialog1.Font = m_oFont
        ' The dialog is seeded with the current font, and its Font is read back whatever
        ' ShowDialog returns.
        FontDialog1.ShowDialog(Me)
        m_oFont = FontDialog1.Font
        Call MontaEjemplo()
    End Sub
    Private Sub btoColor_Click(sender As System.Object, e As System.EventArgs) Handles btoColor.Click
        '=========buscar color
        ColorDialog1.Color = m_oColor
        ColorDialog1.ShowDialog(Me)
        m_oColor = ColorDialog1.Color
        Call MontaEjemplo()
    End Sub


    Private Sub TextBox1_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtTexto.TextChanged
        m_cTexto = txtTexto.Text
        MontaEjemplo()
    End Sub
    Private Sub cbTipoobj_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbTipoobj.SelectedIndexChanged
        GetSelectedText()
        MontaEjemplo()
    End Sub
    ''' <summary>
    ''' Maps a lowercased label to combo index 0, 1 or 2. Any string not listed falls to 0,
    ''' including "texto plano", which is how Texto_plano reaches index 0.
    ''' </summary>
    Private Function GetIndexcbTipo(ByVal strFecha As String) As Integer
        Dim xRet As Integer = 0
        Select Case strFecha.ToLower
            Case "texto", "text", "testo", "texte"
                xRet = 0
            Case "fecha corta", "kurzdatum", "data curta", "date courte", "short date", "data breve", "data abreviada"
                xRet = 1
            Case "fecha larga", "langzeitdatum", "data llarga", "longue date", "long date", "data", "longa data"
                xRet = 2
        End Select
        Return xRet

    End Function
    Private Sub GetSelectedText()
        '1 Texto plano
        '2 Fecha corta
        '3 Fecha larga
        If cbTipoobj.SelectedIndex = GetIndexcbTipo(eTypeObjText.Texto_plano.ToString.Replace("_", " ")) Then
            m_oTypeObj = eTypeObjText.Texto_plano
            txtTexto.Enabled = True
        ElseIf cbTipoobj.SelectedIndex = GetIndexcbTipo(eTypeObjText.Fecha_Corta.ToString.Replace("_", " ")) Then
            m_oTypeObj = eTypeObjText.Fecha_Corta
            txtTexto.Enabled = False
            ' Date kinds lock the text box and fill it with today's date, using the culture's
            ' short "d" or long "D" pattern. Setting txtTexto.Text raises TextChanged, which
            ' copies the same value back and redraws the preview.
            m_cTexto = Now.ToString("d")
            txtTexto.Text = m_cTexto
        ElseIf cbTipoobj.SelectedIndex = GetIndexcbTipo(eTypeObjText.Fecha_Larga.ToString.Replace("_", " ")) Then
            m_oTypeObj = eTypeObjText.Fecha_Larga
            txtTexto.Enabled = False
            m_cTexto = Now.ToString("D")
            txtTexto.Text = m_cTexto
        End If
    End Sub

End Class
