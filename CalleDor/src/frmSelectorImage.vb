' A dialog that asks the user to confirm and to pick an image type between the normal image and
' the holographic signature. The radio handler keeps the chosen type in a field, and each closing
' path sets the accept flag first, so the caller reads pSeguir and pTipoImagen once the form has
' closed.
Imports ellaLia



Public Class frmSelectorImage

#Region " Propiedades publicas "
    '//Apuntador a para acceder al nucleo de la DLL
    Public Property pApplication() As ellaLia.Application
        Get
            pApplication = mApplication
        End Get
        Set(ByVal value As ellaLia.Application)
            mApplication = value
        End Set
    End Property
    Dim mApplication As ellaLia.Application

    ' TRUE si el usuario acepta, FALSE si cancela
    Private m_bSeguir As Boolean = True
    Public ReadOnly Property pSeguir() As Boolean
        Get
            Return m_bSeguir
        End Get
    End Property

    Enum enumTipoImagen
        Imagen
        FirmaHolografica
    End Enum
    ''' <summary>
    ''' Starts as Imagen, so the result is Imagen if the radio button never changes state.
    ''' </summary>
    Private m_eTipoImagen As enumTipoImagen = enumTipoImagen.Imagen

    Public ReadOnly Property pTipoImagen() As enumTipoImagen
        Get
            Return m_eTipoImagen
        End Get
    End Property
#End Region

    Private Function ThumAbort() As Boolean
        Return False
    End Function


    Private Sub bkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bkCancel.Click
        m_bSeguir = False
        Me.Close()
    End Sub

    Private Sub bkOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bkOK.Click
        m_bSeguir = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing from the title bar counts as a cancel, the same as bkCancel.
    ''' </summary>
    Private Sub LtTitleBar1_btnCerrar(ByVal sender As Object, ByVal e As System.EventArgs) Handles LtTitleBar1.btnCerrar
        m_bSeguir = False
        Me.Close()
    End Sub

    Sub New()

        ' Llamada necesaria para inicializar el diseñador. 
        InitializeComponent()


    End Sub

    ''' <summary>
    ''' Any state other than rbImagen checked maps to FirmaHolografica. The event fires only on a
    ''' change, so the initial value stands until the user toggles.
    ''' </summary>
    Private Sub rbImagen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbImagen.CheckedChanged
        If rbImagen.Checked Then
            m_eTipoImagen = enumTipoImagen.Imagen
        Else
            m_eTipoImagen = enumTipoImagen.FirmaHolografica
        End If
    End Sub

    Private Sub frmSelectorImage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LtTitleBar1.Titulo = My.Resources.resTitleSelectorImage
    End Sub
End Class
