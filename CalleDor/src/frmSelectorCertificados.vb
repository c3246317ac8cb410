' A modal dialog where the user chooses a signing certificate, a hash type, whether to lock the
' PDF and, optionally, a visible signature with its position and image. On load it fills the
' certificate combo from a new clsSigner and sets a default signature rectangle from the document
' size given to the constructor. The position combo or the design dialog then rewrite that
' rectangle, and the handwritten-signature and image buttons replace the signature image. OK
' copies the control values into fields and closes; the caller reads them through the read-only
' properties after checking pSeguir, which Cancel and the title-bar close set to False.
Imports System.Security.Cryptography.X509Certificates
Imports System.Drawing
Imports System.Windows.Forms

Public Class frmSelectorCertificados

#Region "Variables privadas"
    Private mApplication As ellaLia.Application
    Private mCertificate As X509Certificate2
    ''' <summary>
    ''' Starts as the enum member whose value is zero, which matches the first hash combo entry
    ''' selected by CargaCertificados.
    ''' </summary>
    Private mTipoHash As ellaLia.clsSigner.eHash = CType(0, ellaLia.clsSigner.eHash)
    ''' <summary>
    ''' True until Cancel or the title-bar close clears it, so callers must check it before using
    ''' the other results.
    ''' </summary>
    Private mSeguir As Boolean = True
    Private mLockPdf As Boolean = False
    Private mFirmaVisible As Boolean = False
#End Region

#Region "Propiedades públicas"

    Public ReadOnly Property pSeguir() As Boolean
        Get
            Return mSeguir
        End Get
    End Property
    Public Property pApplication() As ellaLia.Application
        Get
            Return mApplication
        End Get
        Set(ByVal value As ellaLia.Application)
            mApplication = value
        End Set
    End Property
    ''' <summary>
    ''' Certificado seleccionado por el usuario
    ''' </summary>
    ''' <returns>Certificado seleccionado</returns>
    Public ReadOnly Property pCertificate() As X509Certificate2
        Get
            Return mCertificate
        End Get
    End Property
    Public ReadOnly Property pLockPdf As Boolean
        Get
            Return mLockPdf
        End Get
    End Property
    Public ReadOnly Property pFirmaVisible As Boolean
        Get
            Return mFirmaVisible
        End Get
    End Property
    ''' <summary>
    ''' Hash seleccionado por el usuario
    ''' </summary>
    ''' <returns>Hash utilizado por el documento</returns>
    Public ReadOnly Property pHash() As ellaLia.clsSigner.eHash
        Get
            Return mTipoHash
        End Get
    End Property

    ''' <summary>
    ''' These four fields hold the visible signature rectangle as lower-left and upper-right
    ''' corners, in the same units as the document width and height passed to the constructor.
    ''' </summary>
    Private m_nLowerLeftX As Long = 0
    Public Property LowerLeftX As Long
        Get
            Return m_nLowerLeftX
        End Get
        Set
            m_nLowerLeftX = Value
        End Set
    End Property
    Private m_nLowerLeftY As Long = 0
    Public Property LowerLeftY As Long
        Get
            Return m_nLowerLeftY
        End Get
        Set
            m_nLowerLeftY = Value
        End Set
    End Property
    Private m_nUpperRightX As Long = 0
    Public Property UpperRightX As Long
        Get
            Return m_nUpperRightX
        End Get
        Set
            m_nUpperRightX = Value
        End Set
    End Property
    Private m_nUpperRightY As Long = 0
    Public Property UpperRightY As Long
        Get
            Return m_nUpperRightY
        End Get
        Set
            m_nUpperRightY = Value
        End Set
    End Property
#End Region

    Private Sub bkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bkCancel.Click

        mSeguir = False
        Me.Close()

    End Sub

    Private m_oImageFirma As Image
    Public ReadOnly Property pImageFirma() As Image
        Get
            Return m_oImageFirma
        End Get
    End Property

    Private Sub bkOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bkOK.Click

        mSeguir = True
        ' The cast relies on the combo holding only miItemCertificates. OK is enabled only after
        ' CargaCertificados has added items and selected the first one, so SelectedItem is set
        ' here.
        mCertificate = CType(cbCertificados.SelectedItem, ellaLia.miItemCertificates).Value
        ' The combo index is stored directly as the enum value, so the order of cbHash items must
        ' match the enum's numeric values.
        mTipoHash = cbHash.SelectedIndex
        mLockPdf = chkAllowPdf.Checked()
        mFirmaVisible = chkFirmaVisible.Checked

        ' Cerramos el formulario
        Me.Close()

    End Sub


    Private mParent As frmDocumentos
    Private m_oImage As Drawing.Image
    Private m_nDocWidth As Integer
    Private m_nDocHeight As Integer

    ''' <summary>
    ''' The image and document size are kept for the preset positions and for the design dialog;
    ''' pApplication must be set before the form loads because the error path in CargaCertificados
    ''' reads its configuration.
    ''' </summary>
    Public Sub New(ByVal Parent As frmDocumentos, ByVal oImage As Drawing.Image, ByVal nDocWidth As Integer, ByVal nDocHeight As Integer)
        MyBase.New()

        '-----------------------------------------------------
        ' Inicializamos los componentes 
        '-----------------------------------------------------
        InitializeComponent()
        mParent = Parent
        m_oImage = oImage
        m_nDocHeight = nDocHeight
        m_nDocWidth = nDocWidth
        '-----------------------------------------------------

    End Sub

    Private Sub frmLangs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        LtTitleBar1.Titulo = My.Resources.resTitleSelectorCertificados
        CargaCertificados()

        ' Selecting index 2 normally raises cbPosicionFirma_SelectedIndexChanged. The lines below
        ' set the same case 2 values explicitly, so the rectangle is filled even if that event
        ' does not run.
        cbPosicionFirma.SelectedIndex = 2
        ' Hacemos la llamada al evento de cambio de posicion del certificado para guardar las coordenadas
        ' y que las posea el objeto aunque el usuario no haga ningun cambio.
        m_nLowerLeftX = m_nDocWidth - 150
        m_nLowerLeftY = 100
        m_nUpperRightX = m_nDocWidth - 50
        m_nUpperRightY = 200

    End Sub

    Private Sub btoRecarga_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoRecarga.Click
        CargaCertificados()
    End Sub

    ''' <summary>
    ''' Rebuilds the certificate list on load and on each reload click, resetting the hash combo to
    ''' its first entry as well.
    ''' </summary>
    Private Sub CargaCertificados()
        Try
            'carga el combo de hash
            cbHash.SelectedIndex = 0

            cbCertificados.Items.Clear()
            ' Cargamos los certificados
            Dim oSigner As New ellaLia.clsSigner
            Dim Certificados As List(Of ellaLia.miItemCertificates)
            Certificados = oSigner.GetCertificateList()
            ' With no certificates, the combo stays empty and OK is disabled, so bkOK_Click can
            ' never cast an empty selection.
            If Certificados.Count <= 0 Then
                ' No tiene certificados instalado en el equipo.
                MsgBox(My.Resources.resSelectorCertificadosMsgBox1, MsgBoxStyle.Information, My.Resources.resTitleInformacion)
                bkOK.Enabled = False
                Return
            End If

            ' Los introducimos en el combo
            For Each oCert As ellaLia.miItemCertificates In Certificados
                cbCertificados.Items.Add(oCert)
            Next

            ' Seleccionamos el primero
            cbCertificados.SelectedIndex = 0
            bkOK.Enabled = True

        Catch ex As Exception

            ' Ha ocurrido un error buscando los certificados.
            bkOK.Enabled = False
            ' Failures are written to the log under the configured path before the user sees a
            ' generic message, and OK stays disabled.
            ellaLia.clsUtils.Logs(ex.Message, mApplication.Config.Ruta)
            MsgBox(My.Resources.resSelectorCertificadosMsgBox2, MsgBoxStyle.Exclamation, My.Resources.resTitleError)

        End Try

    End Sub


    Private Sub LtTitleBar1_btnCerrar(ByVal sender As Object, ByVal e As System.EventArgs) Handles LtTitleBar1.btnCerrar

        ' Mantenemos el documento anterior en el escaneo
        mSeguir = False
        Me.Close()

    End Sub

    Private Sub btoPosicionFirma_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btoPosicionFirma.Click
        ' The design dialog gets the same page image and document size, so the rectangle it
        ' returns uses the same units as the preset positions.
        Dim frmDesign As New frmDesignSing(m_oImage, m_nDocWidth, m_nDocHeight)
        frmDesign.pApplication = pApplication
        frmDesign.ShowDialog(Me)

        ' The rectangle changes only when the design dialog was confirmed; cancelling it keeps the
        ' previous coordinates.
        If frmDesign.pSeguir Then
                m_nLowerLeftX = frmDesign.LowerLeftX
                m_nLowerLeftY = frmDesign.LowerLeftY
                m_nUpperRightX = frmDesign.UpperRightX
                m_nUpperRightY = frmDesign.UpperRightY
        End If

    End Sub


    Private Sub rbSemiAutomatica_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbSemiAutomatica.CheckedChanged
        ' The handler acts only while the signature options are enabled, so unchecking
        ' chkFirmaVisible leaves both position controls disabled. It switches between the preset
        ' combo and the free design button.
        If rbFirmaManual.Enabled Then
            If rbSemiAutomatica.Checked Then
                cbPosicionFirma.Enabled = True
                btoPosicionFirma.Enabled = False
            Else
                cbPosicionFirma.Enabled = False
                btoPosicionFirma.Enabled = True

            End If
        End If
    End Sub

    Private Sub cbPosicionFirma_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbPosicionFirma.SelectedIndexChanged
        ' Each preset is a 100 by 100 box placed 50 to 150 units from two edges. For example, with
        ' width 600 and height 800, case 1 gives lower-left (450, 650) and upper-right (550, 750),
        ' and case 3 gives (100, 100) to (200, 200). Any other index leaves the rectangle
        ' unchanged.
        Select Case cbPosicionFirma.SelectedIndex
            Case 0
                m_nLowerLeftX = 100
                m_nLowerLeftY = m_nDocHeight - 150
                m_nUpperRightX = 200
                m_nUpperRightY = m_nDocHeight - 50
            Case 1
                m_nLowerLeftX = m_nDocWidth - 150
                m_nLowerLeftY = m_nDocHeight - 150
                m_nUpperRightX = m_nDocWidth - 50
                m_nUpperRightY = m_nDocHeight - 50
            Case 2
                m_nLowerLeftX = m_nDocWidth - 150
                m_nLowerLeftY = 100
                m_nUpperRightX = m_nDocWidth - 50
                m_nUpperRightY = 200
            Case 3
                m_nLowerLeftX = 100
                m_nLowerLeftY = 100
                m_nUpperRightX = 200
                m_nUpperRightY = 200
        End Select


    End Sub

    Private Sub chkFirmaVisible_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkFirmaVisible.CheckedChanged
        If chkFirmaVisible.Checked Then
            ' rbFirmaManual is enabled before rbSemiAutomatica is checked so that the
            ' CheckedChanged guard passes. Each time the visible signature is turned on, the
            ' dialog returns to preset mode with the design button off.
            rbFirmaManual.Enabled = True
            rbSemiAutomatica.Checked = True
            rbSemiAutomatica.Enabled = True
            cbPosicionFirma.Enabled = True
            btoPosicionFirma.Enabled = False
            btoImagenFirma.Enabled = True
            btoFirmaHolografica.Enabled = True
        Else
            rbFirmaManual.Enabled = False
            rbSemiAutomatica.Enabled = False
            cbPosicionFirma.Enabled = False
            btoPosicionFirma.Enabled = False
            btoImagenFirma.Enabled = False
            btoFirmaHolografica.Enabled = False
        End If
    End Sub

    Private Sub btoFirmaHolografica_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btoFirmaHolografica.Click
        Dim frmFirma As New frmFirmaHolografica
        frmFirma.pApplication = pApplication
        frmFirma.ShowDialog(Me)
        If frmFirma.pSeguir Then
            ' The previous image is disposed only when the new one is accepted; cancelling the
            ' handwritten-signature dialog keeps the current image.
            If m_oImageFirma IsNot Nothing Then m_oImageFirma.Dispose()
            m_oImageFirma = frmFirma.pImage
        End If
    End Sub

    Private Sub btoImagenFirma_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btoImagenFirma.Click
        opFile.Title = My.Resources.resTitleImagenFondo
        opFile.Filter = "Image Files(*.BMP;*.JPG;*.JPEG;*.GIF;*.PNG)|*.BMP;*.JPG;*.JPEG;*.GIF;*.PNG"
        If opFile.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If Not opFile.FileName = "" Then
                Try
                    ' The old image is disposed before the file is read. If the bitmap cannot be
                    ' created, the field is cleared, leaving no image rather than a disposed one.
                    If m_oImageFirma IsNot Nothing Then m_oImageFirma.Dispose()
                    m_oImageFirma = New Bitmap(opFile.FileName)
                Catch ex As Exception
                    m_oImageFirma = Nothing
                End Try
            End If
        End If
    End Sub
End Class
