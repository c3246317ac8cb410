Imports System.IO

Public Class frmSello

#Region "Propiedades"

    ''' <summary>
    ''' False when the user cancels, closes the form or cancels the position dialog. True after a
    ''' stamp was placed.
    ''' </summary>
    Public ReadOnly Property pSeguir As Boolean
        Get
            Return m_bSeguir
        End Get
    End Property

    ''' <summary>
    ''' Enables OK. It is read only in Load, so set it before the form is shown.
    ''' </summary>
    Public Property pInsertar As Boolean
        Get
            Return m_bInsertarActivo
        End Get
        Set(value As Boolean)
            m_bInsertarActivo = value
        End Set
    End Property

    ''' <summary>
    ''' Set after a stamp is saved or the stamp folder is changed, and reset to False on load.
    ''' </summary>
    Public Property pGuardado As Boolean
        Get
            Return m_bGuardado
        End Get
        Set(value As Boolean)
            m_bGuardado = value
        End Set
    End Property

    ''' <summary>
    ''' Set after a stamp file is deleted.
    ''' </summary>
    Public Property pEliminado As Boolean
        Get
            Return m_bEliminado
        End Get
        Set(value As Boolean)
            m_bEliminado = value
        End Set
    End Property

    Public Property pApplication As ellaLia.Application
        Get
            Return mApplication
        End Get
        Set(Value As ellaLia.Application)
            mApplication = Value
        End Set
    End Property

    Public Property pApplicationDlg As Application
        Get
            Return mApplicationDlg
        End Get
        Set(Value As Application)
            mApplicationDlg = Value
        End Set
    End Property

    ''' <summary>
    ''' Set by AceptarSello, and Nothing when placement was cancelled.
    ''' </summary>
    Public ReadOnly Property pImageGenerated As System.Drawing.Image
        Get
            Return m_oImg
        End Get
    End Property

    ''' <summary>
    ''' The position chosen in frmDesignSello. It is only set when pSeguir is True.
    ''' </summary>
    Public ReadOnly Property pPoint As System.Drawing.PointF
        Get
            Return m_oPoint
        End Get
    End Property

    ''' <summary>
    ''' When True, the Predeterminado copy is loaded and accepted automatically once the form is
    ''' shown.
    ''' </summary>
    Public Property pPredeterminado As Boolean
        Get
            Return m_bPredeterminado
        End Get
        Set(Value As Boolean)
            m_bPredeterminado = Value
        End Set
    End Property

    ''' <summary>
    ''' Name of the default stamp, used to tick chkPredeterminado when that stamp is loaded.
    ''' </summary>
    Public Property pSelloPred As String
        Get
            Return m_cSelloPred
        End Get
        Set(Value As String)
            m_cSelloPred = Value
        End Set
    End Property

    ''' <summary>
    ''' Stamp name loaded after the initial selection. Empty means none.
    ''' </summary>
    Public Property pSelloOpen As String
        Get
            Return m_cSelloOpen
        End Get
        Set(Value As String)
            m_cSelloOpen = Value
        End Set
    End Property
#End Region

#Region "Declaraciones"

    ''' <summary>
    ''' Which border band of the image control the pointer is over. None means the interior, where a
    ''' press drags instead of resizing.
    ''' </summary>
    Private Enum EdgeEnum As Integer

        None
        Right
        Left
        Top
        Bottom
        TopLeft
        BottomRight

    End Enum

    Private mApplication As ellaLia.Application
    Private mApplicationDlg As Application
    Private mclsSello As ellaLia.clsSello
    Private m_oImg As System.Drawing.Image = Nothing
    Private m_oPoint As PointF
    Private m_bSeguir As Boolean = False             'Propiedad que almacena si le damos a aceptar cerraremos o no el formulario del sello.
    Private m_cRutaImg As String = ""
    Private oPositionText As New Point(0, 0)
    Private m_oColorTexto As Color = Color.Black
    Private m_oFont As Drawing.Font = New Drawing.Font("Arial", 10)
    Private m_oImagePDF As Image
    Private m_nDocHeightPDF As Integer
    Private m_nDocWidthPDF As Integer
    Private m_cRutaSellos As String = ""
    Private m_oColor As Color = Color.White 'Color del sello.
    Private m_bPredeterminado As Boolean = False 'Propiedad que almacena si el sello debe ser añadido predeterminadamente.
    Private m_bInsertarActivo As Boolean = False 'Propiedad que almacena si el botón de Insertar estará activado.
    Private m_cSelloPred As String = "" 'Propiedad que almacena el nombre del sello que se va a seleccionar predeterminadamente.
    Private m_cSelloOpen As String = "" 'Propiedad que almacena el nombre del sello que se va a seleccionar al cargar el formulario.
    Private m_bGuardado As Boolean = False
    Private m_bEliminado As Boolean = False

    Private Off As Point
    Private mMouseDown As Boolean = False
    Private mEdge As EdgeEnum = EdgeEnum.None
    ''' <summary>
    ''' Width of the edge bands. The top-left corner zone is four times this.
    ''' </summary>
    Private mWidth As Integer = 2 ' 2 pixels wide
    Private mOutlineDrawn As Boolean = False

#End Region


#Region "Constructor"

    ''' <summary>
    ''' pApplicationDlg is not set here and must be assigned before the form loads.
    ''' </summary>
    Public Sub New(ByVal oApplication As ellaLia.Application, ByVal oImagePDF As Image, ByVal nDocWidthPDF As Integer, ByVal nDocHeightPDF As Integer, ByVal mParent As frmDocumentos)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Me.mApplication = oApplication

        Me.m_oImagePDF = oImagePDF
        Me.m_nDocHeightPDF = nDocHeightPDF
        Me.m_nDocWidthPDF = nDocWidthPDF

    End Sub

#End Region

#Region "Eventos"

    ''' <summary>
    ''' Order matters here. The default name must be known before the combo is filled and a stamp
    ''' selected, and pSelloOpen is loaded last so it overrides the initial choice. pApplicationDlg
    ''' must be set before the form is shown, since logging and AceptarSello use it.
    ''' </summary>
    Private Sub frmSello_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.LtTitleBar1.Titulo = My.Resources.resTitleSello
        Me.m_bGuardado = False

        ' Obtenemos la ruta de los sellos.
        m_cRutaSellos = mApplication.Config.RutaSellos

        txtRutaSellos.Text = m_cRutaSellos

        ' Activamos el botón de inserción, solo si hemos seleccionado ese botón.
        If (Me.pInsertar) Then
            ' pInsertar is read only here, so it must be set before the form loads.
            Me.bkOK.Enabled = True
        Else
            Me.bkOK.Enabled = False
        End If

        ' Otórgamos valores al candidato al objeto Sello predeterminado.
        CargaSelloPredetermiando()

        ' Rellenamos el combo con los sellos guardados.
        RellenaComboSellos()

        ' Seleccionar el sello predeterminado o el primero de la lista para mostrar sus objetos. Si no existe ninguno, se creará uno.
        Try
            SeleccionaSelloInicial()
        Catch ex As Exception
            ellaLia.clsUtils.Logs(ex.Message, mApplicationDlg.pRuta)
        End Try

        'Cargar el sello especialmente seleccionado del formulario de Búsqueda
        If (m_cSelloOpen <> "") Then
            CargaSello(m_cSelloOpen)
        End If

    End Sub

    Private Sub RellenaComboSellos()

        ' Limpiamos el combo
        Me.cbMisSellos.Items.Clear()

        ' Obtenemos los sellos existentes si los hay.
        Try
            ' A missing or unreadable folder is swallowed and leaves the combo empty.
            ' SeleccionaSelloInicial then creates a Default stamp.
            Dim lstArchivos() As String = Directory.GetFiles(m_cRutaSellos, "*.xml", SearchOption.TopDirectoryOnly)
            For i As Integer = 0 To lstArchivos.Count - 1 Step 1
                Dim oFichero As New FileInfo(lstArchivos(i))
                ' Predeterminado.xml is the copy written for the default stamp, so it is not
                ' listed as a stamp of its own.
                If (oFichero.Name <> "Predeterminado.xml") Then
                    Me.cbMisSellos.Items.Add(oFichero.Name.Replace(oFichero.Extension, ""))
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub SeleccionaSelloInicial()

        ' Comprobamos si existe alguno.
        If (Me.cbMisSellos.Items.Count > 0) Then
            ' Selecting index 0 loads the first stamp through the combo's SelectedIndexChanged.
            Me.cbMisSellos.SelectedIndex = 0
        Else

            ' Como no existe ninguno, crearemos el primero.
            Me.lbObjetos.Items.Clear()
            ' 200x200 matches the slider maxima.
            mclsSello = New ellaLia.clsSello("Default", False, 0, Me.oPicContenedor, 200, 200)

            ' Create the imagen container.
            Dim oItemImage As ellaLia.miItem2
            Dim mStream As New MemoryStream()
            My.Resources.Vacio.Save(mStream, System.Drawing.Imaging.ImageFormat.Png)
            Dim byteImage() As Byte = mStream.ToArray()

            ' Instanciamos un pictureBox de la colección y rellenamos sus valores
            mclsSello.ImageAdd(byteImage, 0, 0)
            mStream.Close()

            ' Find(...)(0) throws if ImageAdd did not place a control with that name in the
            ' container.
            Dim templistaImagen As PictureBox = oPicContenedor.Controls.Find(mclsSello.GetImage().pName, True)(0)
            AñadirHandler(templistaImagen)

            ' Lo añadimos a la ListBox generando un objeto de tipo miItem
            oItemImage = New ellaLia.miItem2(0, 0, My.Resources.resImageSello)
            lbObjetos.Items.Add(oItemImage)
            Me.cbMisSellos.Items.Add("Default")
            ' Setting SelectedIndex raises SelectedIndexChanged, which runs CargaSello. With no
            ' Default.xml on disk, that falls back to CargaDefault.
            Me.cbMisSellos.SelectedIndex = 0

        End If

    End Sub

    Private Sub bkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bkCancel.Click

        m_bSeguir = False
        Me.Close()

    End Sub

    Private Sub bkOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bkOK.Click

        AceptarSello()

    End Sub

    Private Sub AceptarSello()

        ' One calendar form is reused and shown once for each date object in the stamp.
        Dim oCalendario As frmCalendario = pApplicationDlg.newfrmCalendario

        ' Busca las listas y si encuentra algún elemento de tipo fecha, lanzaremos el control de elección de fecha según el formato que corresponda.
        For Each oListaTexto In mclsSello.m_oCollectionText

            If (oListaTexto.pTypeObjText = ellaLia.clsObjTexto.eTypeObjText.Fecha_corta) Then
                oCalendario.ShowDialog()
                oListaTexto.pText = oCalendario.pFecha.ToString("d")
            ElseIf (oListaTexto.pTypeObjText = ellaLia.clsObjTexto.eTypeObjText.Fecha_larga) Then
                oCalendario.ShowDialog()
                oListaTexto.pText = oCalendario.pFecha.ToString("D")
            End If
        Next

        ' Devolvemos el Sello.
        m_oImg = mclsSello.GetThumbnailSello(oPicContenedor)

        ' The rendered stamp goes to frmDesignSello, which places it on the PDF page. The point is
        ' kept only when that form returns pSeguir.
        Dim objParent As New frmDesignSello(m_oImagePDF, m_oImg, m_nDocWidthPDF, m_nDocHeightPDF)
        objParent.pApplication = pApplication
        objParent.ShowDialog(Me)

        If (objParent.pSeguir) Then
            m_oPoint = New PointF(objParent.pX, objParent.pY)
            m_bSeguir = True
            Me.Close()
        Else
            ' On cancel the image is cleared, so callers reading pImageGenerated get Nothing along
            ' with pSeguir False.
            m_oImg = Nothing
            m_bSeguir = False
            Me.Close()
        End If

    End Sub

    Private Sub LtTitleBar1_btnCerrar(ByVal sender As Object, ByVal e As System.EventArgs) Handles LtTitleBar1.btnCerrar

        m_bSeguir = False
        Me.Close()

    End Sub

    Private Sub btoNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoNuevo.Click

        ' AÑADIMOS TEXTO.

        ' Generamos el texto a introducir.
        Dim cText As String = "Texto_" & Guid.NewGuid().ToString("N")

        ' Introducimos el texto en al colección.
        mclsSello.TextAdd(cText, ellaLia.clsObjTexto.eTypeObjText.Texto, My.Resources.resNuevoTexo, Nothing, Nothing, 0, 0)

        ' Creamos un nuevo objeto Label.
        Dim templistTexto As Label = oPicContenedor.Controls.Find(mclsSello.GetText(lbObjetos.Items.Count - 1).pName, True)(0)
        ' Before the new row is added, Items.Count equals the index of the text just added. With
        ' the image and two older texts the count is 3, GetText(2) is the new text, and its row is
        ' labelled with 3.
        AñadirHandler(templistTexto)

        ' Añadimos el item a la listBox.
        Dim oItemString As New ellaLia.miItem2(lbObjetos.Items.Count, cText, My.Resources.resObjeto & " " & lbObjetos.Items.Count.ToString)
        lbObjetos.Items.Add(oItemString)

    End Sub

    Private Sub btoQuitar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoQuitar.Click

        ' Row 0 holds the image and is marked by Value "0". It is never removed but replaced with
        ' the empty placeholder, so the stamp always has one image.
        If (lbObjetos.SelectedIndex <> -1) Then

            ' Comprobamos si es la imagen la que quiere eliminar.
            If (CType(lbObjetos.Items(lbObjetos.SelectedIndex), ellaLia.miItem2).Value = "0") Then

                ' Creamos el objeto grafico.
                mclsSello.GetImage()
                ' Lo borramos de la colección.
                mclsSello.ImageDelete()

                ' Recuperamos el logo por defecto.
                Dim mStream As New MemoryStream()
                My.Resources.Vacio.Save(mStream, System.Drawing.Imaging.ImageFormat.Png)
                Dim byteImage() As Byte = mStream.ToArray()
                mStream.Close()

                ' Instanciamos un pictureBox de la colección y rellenamos sus valores
                mclsSello.ImageAdd(byteImage, 0, 0)

                Dim templistaImagen As PictureBox = oPicContenedor.Controls.Find(mclsSello.GetImage().pName, True)(0)
                AñadirHandler(templistaImagen)

            Else

                ' Borramos de la colecciòn.
                Try

                    ' The same row-to-index rule applies here. The collection entry is removed
                    ' first, so if it throws the list row stays and both stay aligned.
                    mclsSello.TextDelete(lbObjetos.SelectedIndex - 1)

                    ' Borramos de la ListBox.
                    lbObjetos.Items.RemoveAt(lbObjetos.SelectedIndex)

                Catch ex As Exception
                    ellaLia.clsUtils.Logs(ex.Message, mApplicationDlg.pRuta)
                End Try


            End If

        End If

    End Sub

    Private Sub btoSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoSave.Click

        Try

            ' Serializamos el sello.
            Dim cSerializer As String = mclsSello.Serializer()

            If (Not System.IO.Directory.Exists(m_cRutaSellos)) Then
                System.IO.Directory.CreateDirectory(m_cRutaSellos)
            End If

            ' Si es predeterminado, lo grabamos y eliminamos cualquiera que estuviera asignado.
            If (chkPredeterminado.Checked) Then
                ' StreamWriter overwrites an existing file, so ticking the box replaces whichever
                ' stamp was default before. The same XML is then also saved under the stamp's own
                ' name.
                Dim FileWrite As New StreamWriter(m_cRutaSellos & "Predeterminado.xml")
                FileWrite.WriteLine(cSerializer)
                FileWrite.Close()
                Me.pSelloPred = mclsSello.pNameSello
            End If

            ' Grabamos el nuevo sello.
            Dim cNombreFichero As String = m_cRutaSellos & mclsSello.pNameSello & ".xml"
            Dim FileWrite2 As New StreamWriter(cNombreFichero)
            FileWrite2.WriteLine(cSerializer)
            FileWrite2.Close()

            MsgBox(My.Resources.resSelloMsgBox1, MsgBoxStyle.Information, My.Resources.resTitleGuardado)

            Me.m_bGuardado = True

        Catch ex As Exception

            ellaLia.clsUtils.Logs(ex.Message, mApplicationDlg.pRuta)

            MsgBox(My.Resources.resSelloMsgBox2, MsgBoxStyle.Critical, My.Resources.resTitleError)

        End Try

    End Sub

    Private Sub ckTransparencia_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckTransparencia.CheckedChanged

        ' When checked, the stamp background takes the colour shown in oPanelColor. When
        ' unchecked, Color.Transparent is stored as the stamp colour.
        If (ckTransparencia.Checked) Then
            Me.btoColorTransparent.Enabled = True
            Me.mclsSello.pTransparent = True
            Me.mclsSello.pColor = oPanelColor.BackColor.ToArgb
            Me.m_oColor = Color.FromArgb(Me.mclsSello.pColor)
            oPicContenedor.BackColor = Color.FromArgb(Me.mclsSello.pColor)
        Else
            Me.btoColorTransparent.Enabled = False
            Me.mclsSello.pTransparent = False
            Me.mclsSello.pColor = Color.Transparent.ToArgb
            oPicContenedor.BackColor = Color.Transparent
        End If

        Me.RefreshLabels()

    End Sub

    Private Sub btoColorTransparent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoColorTransparent.Click

        Me.ColorDialog1.Color = m_oColor
        ' The dialog result is not checked. On Cancel the dialog keeps the colour it was preset
        ' with, so m_oColor does not change.
        Me.ColorDialog1.ShowDialog(Me)
        Me.m_oColor = Me.ColorDialog1.Color
        ' A fully transparent white (alpha 0) is turned into opaque white, so the panel and
        ' preview show a visible colour.
        If (m_oColor = Color.FromArgb(0, 255, 255, 255)) Then
            Me.m_oColor = Color.White
        End If

        Me.oPanelColor.BackColor = Me.m_oColor
        Me.mclsSello.pColor = Me.m_oColor.ToArgb
        If (ckTransparencia.Checked) Then
            oPicContenedor.BackColor = Me.m_oColor
        End If

        Me.RefreshLabels()

    End Sub

    Private Sub obj1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        'First set the picturebox contents to nothing as demo of moving
        'a control not its content and to make it easier to see the control
        Me.oPicContenedor.Image = Nothing
        'Record the currents X and Y offset from the pointer to the Image Control

        Off.X = Control.MousePosition.X - sender.Left
        ' Off is the distance from the pointer, in screen coordinates, to the control's Left and
        ' Top. Dragging subtracts it again so the grab point stays under the pointer. With the
        ' pointer at screen X 500 and Left 40, Off.X is 460; moving to 510 sets Left to 50.
        Off.Y = Control.MousePosition.Y - sender.Top

        If (e.Button = Windows.Forms.MouseButtons.Left) Then
            mMouseDown = True
        End If

    End Sub

    Private Sub obj1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim ctl As Control = sender

        If (sender.GetType = GetType(PictureBox)) Then


            ' The outline is painted straight onto the control and is lost on its next repaint.
            ' mOutlineDrawn makes the None case refresh only once to erase it.
            Dim g As Graphics = ctl.CreateGraphics
            Select Case mEdge
                Case EdgeEnum.TopLeft
                    g.FillRectangle(Brushes.Black, 0, 0, mWidth * 4, mWidth * 4)
                    mOutlineDrawn = True
                Case EdgeEnum.Left
                    g.FillRectangle(Brushes.Black, 0, 0, mWidth, ctl.Height)
                    mOutlineDrawn = True
                Case EdgeEnum.Right
                    g.FillRectangle(Brushes.Black, ctl.Width - mWidth, 0, ctl.Width, ctl.Height)
                    mOutlineDrawn = True
                Case EdgeEnum.Top
                    g.FillRectangle(Brushes.Black, 0, 0, ctl.Width, mWidth)
                    mOutlineDrawn = True
                Case EdgeEnum.Bottom
                    g.FillRectangle(Brushes.Black, 0, ctl.Height - mWidth, ctl.Width, mWidth)
                    mOutlineDrawn = True
                Case EdgeEnum.BottomRight
                    g.FillRectangle(Brushes.Black, ctl.Width - mWidth, 0, ctl.Width, ctl.Height)
                    g.FillRectangle(Brushes.Black, 0, ctl.Height - mWidth, ctl.Width, mWidth)
                    mOutlineDrawn = True
                Case EdgeEnum.None
                    If mOutlineDrawn Then
                        ctl.Refresh()
                        mOutlineDrawn = False
                    End If
            End Select
            g.Dispose()

            ' mEdge is only recomputed while no resize is in progress. Once the button is down on
            ' an edge, that edge keeps resizing even after the pointer leaves the band.
            If mMouseDown And mEdge <> EdgeEnum.None Then
                'If the mouse button is down and we are on an edge then resize
                'First stop the control from repainting whilst we resize to stop flicker
                ctl.SuspendLayout()

                Select Case mEdge
                    ' Width and height are kept, so this corner only shifts the control by the
                    ' pointer offset.
                    Case EdgeEnum.TopLeft
                        'resize from top left

                        ctl.SetBounds(ctl.Left + e.X, ctl.Top + e.Y, ctl.Width, ctl.Height)

                    ' The left edge moves by e.X and the width shrinks by the same amount, which
                    ' keeps the right edge fixed. e.X is negative when the pointer is left of the
                    ' control.
                    Case EdgeEnum.Left
                        'Resize from Left
                        ctl.SetBounds(ctl.Left + e.X, ctl.Top, ctl.Width - e.X, ctl.Height)


                    ' Width - (Width - e.X) is just e.X, so the right edge follows the pointer.
                    ' Bottom does the same with e.Y.
                    Case EdgeEnum.Right
                        'Resize from Right
                        ctl.SetBounds(ctl.Left, ctl.Top, ctl.Width - (ctl.Width - e.X), ctl.Height)

                    Case EdgeEnum.Top
                        'Resize from top
                        ctl.SetBounds(ctl.Left, ctl.Top + e.Y, ctl.Width, ctl.Height - e.Y)

                    Case EdgeEnum.Bottom
                        'Resize from bottom
                        ctl.SetBounds(ctl.Left, ctl.Top, ctl.Width, ctl.Height - (ctl.Height - e.Y))

                    Case EdgeEnum.BottomRight

                        'Resize from Right

                        ctl.SetBounds(ctl.Left, ctl.Top, ctl.Width - (ctl.Width - e.X), ctl.Height)

                        'Resize from bottom

                        ctl.SetBounds(ctl.Left, ctl.Top, ctl.Width, ctl.Height - (ctl.Height - e.Y))

                End Select
                ' Only the image control resizes. The new size is copied to the stamp object so it
                ' is saved and rendered.
                mclsSello.GetImage().pSize = New System.Drawing.Size(ctl.Width, ctl.Height)
                ctl.ResumeLayout()
            Else
                'We are not resizing now but we are checking to see if we can resize so we check

                Select Case True
                    ' The cases are tested in order, so corners win over edges. On a 100x50
                    ' control, (99, 49) is BottomRight while (99, 20) is Right. The top-left zone
                    ' is 8x8 pixels and the edge bands are 2 to 3 pixels.
                    Case (e.X <= mWidth * 4) And (e.Y <= mWidth * 4)
                        'if the mouse is on the top left corner
                        ctl.Cursor = Cursors.SizeAll
                        mEdge = EdgeEnum.TopLeft
                    Case (e.Y > ctl.Height - (mWidth + 1)) AndAlso (e.X > ctl.Width - (mWidth + 1))
                        'if the mouse is on the bottom right corner
                        ctl.Cursor = Cursors.SizeNWSE
                        mEdge = EdgeEnum.BottomRight

                    Case (e.X <= mWidth)
                        'If the mouse is on the left edge then we can expand from this edge)
                        ctl.Cursor = Cursors.VSplit
                        mEdge = EdgeEnum.Left

                    Case e.X > ctl.Width - (mWidth + 1)
                        'If the mouse is on the right side
                        ctl.Cursor = Cursors.VSplit
                        mEdge = EdgeEnum.Right
                    Case e.Y <= mWidth
                        'If the mouse is on the top of the control
                        ctl.Cursor = Cursors.HSplit
                        mEdge = EdgeEnum.Top
                    Case e.Y > ctl.Height - (mWidth + 1)
                        'If the mouse is near the bottom of the control
                        ctl.Cursor = Cursors.HSplit
                        mEdge = EdgeEnum.Bottom
                    Case Else
                        If e.Button = MouseButtons.Left Then
                            Me.oPicContenedor.Image = Nothing
                            'user is dragging the control
                            sender.left = Control.MousePosition.X - Off.X
                            sender.Top = Control.MousePosition.Y - Off.Y
                            mclsSello.GetImage.pPoint = New System.Drawing.Point(sender.Left, sender.Top)

                        End If
                        ctl.Cursor = Cursors.SizeAll
                        mEdge = EdgeEnum.None

                End Select
            End If

        Else

            ctl.Cursor = Cursors.SizeAll

            If e.Button = MouseButtons.Left Then
                Me.oPicContenedor.Image = Nothing
                'user is dragging the control
                sender.left = Control.MousePosition.X - Off.X
                sender.Top = Control.MousePosition.Y - Off.Y
                ' Labels are looked up in the stamp by Name, which has to match the text object's
                ' pName.
                mclsSello.GetText(CType(sender, Label).Name).pPoint = New System.Drawing.Point(sender.Left, sender.Top)
            End If

        End If

    End Sub

    Private Sub obj1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        mMouseDown = False
        If (e.Button = Windows.Forms.MouseButtons.Left) Then
            ' Only a left-button release rebuilds the container background.
            mclsSello.CreaImageFondo()
        End If

    End Sub

    Private Sub obj1_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub obj1_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)

        Dim ctl As Control = sender
        ' Repainting on leave erases any edge outline drawn during MouseMove.
        ctl.Refresh()

    End Sub

    ''' <summary>
    ''' The image selects row 0, and a label selects the row whose Value equals its Name.
    ''' </summary>
    Private Sub obj1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If (sender.GetType = GetType(PictureBox)) Then
            Me.lbObjetos.SelectedIndex = 0
            Exit Sub
        Else

            For c As Integer = 0 To lbObjetos.Items.Count - 1 Step 1
                If (CType(lbObjetos.Items(c), ellaLia.miItem2).Value = CType(sender, Label).Name.ToString) Then
                    Me.lbObjetos.SelectedIndex = c
                    Exit Sub
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Selects the matching row, then opens its editor.
    ''' </summary>
    Private Sub obj1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)

        If (sender.GetType = GetType(PictureBox)) Then
            Me.lbObjetos.SelectedIndex = 0
            CargaAccionItem()
            Exit Sub
        Else

            For c As Integer = 0 To lbObjetos.Items.Count - 1 Step 1
                If (CType(lbObjetos.Items(c), ellaLia.miItem2).Value = CType(sender, Label).Name.ToString) Then
                    Me.lbObjetos.SelectedIndex = c
                    Exit For
                End If
            Next

        End If

        CargaAccionItem()

    End Sub

    Private Sub btoAddSello_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoAddSello.Click

        Dim cNameSello As String = InputBox(My.Resources.resImputNombreSello, My.Resources.resNombreSello)
        ' InputBox returns "" both on Cancel and on an empty entry.
        If (cNameSello <> "") Then

            ' Names are compared case-sensitively against the combo list.
            For i As Integer = 0 To cbMisSellos.Items.Count - 1 Step 1
                If (cbMisSellos.Items(i).ToString = cNameSello) Then
                    MsgBox(My.Resources.resSelloMsgBox3, MsgBoxStyle.Exclamation, My.Resources.resTitleAviso)
                    Exit Sub
                End If
            Next
            cbMisSellos.Items.Add(cNameSello)
            ' Selecting the new name loads it through CargaSello. No file exists yet, so
            ' CargaDefault gives an empty 200x200 stamp under that name.
            cbMisSellos.SelectedItem = cNameSello
        Else
            MsgBox(My.Resources.resSelloMsgBox4, MsgBoxStyle.Exclamation, My.Resources.resTitleAviso)
        End If

    End Sub

    Private Sub btoRemoveSello_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btoRemoveSello.Click

        If (MsgBox(My.Resources.resSelloMsgBox5, MsgBoxStyle.Exclamation + vbYesNo, My.Resources.resTitleEliminar) = MsgBoxResult.Yes) Then
            Dim cNameFichero As String = m_cRutaSellos & Me.cbMisSellos.SelectedItem & ".xml"
            If (System.IO.File.Exists(cNameFichero)) Then
                System.IO.File.Delete(cNameFichero)
            End If

            ' After the file is gone, the combo is rebuilt from disk and the first stamp selected.
            ' A Default stamp is created when none remain.
            Me.cbMisSellos.Items.RemoveAt(Me.cbMisSellos.SelectedIndex)

            RellenaComboSellos()

            ' Seleccionar el sello predeterminado o el primero de la lista para mostrar sus objetos. Si no existe ninguno, se creará uno.
            SeleccionaSelloInicial()

            m_bEliminado = True
        End If

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMisSellos.SelectedIndexChanged

        CargaSello(Me.cbMisSellos.SelectedItem)

    End Sub

    Private Sub lbObjetos_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbObjetos.DoubleClick

        Try
            If (lbObjetos.SelectedIndex <> -1) Then
                CargaAccionItem()
            End If

        Catch ex As Exception
            ellaLia.clsUtils.Logs(ex.Message, mApplicationDlg.pRuta)
        End Try

    End Sub

    Private Sub CargaAccionItem()

        ' Comprobamos si es la imagen la que quiere modificar.
        If (CType(lbObjetos.Items(lbObjetos.SelectedIndex), ellaLia.miItem2).Value = "0") Then

            'Creamos una imagen.
            Dim oFormSelector As New frmSelectorImage
            oFormSelector.pApplication = pApplication
            oFormSelector.ShowDialog(Me)

            If (oFormSelector.pSeguir) Then

                If (oFormSelector.pTipoImagen = frmSelectorImage.enumTipoImagen.FirmaHolografica) Then

                    Dim frmFirmaHolo As New frmFirmaHolografica
                    frmFirmaHolo.pApplication = pApplication
                    frmFirmaHolo.ShowDialog(Me)

                    If (frmFirmaHolo.pSeguir) AndAlso (frmFirmaHolo.pImage IsNot Nothing) Then

                        ' Borramos el objeto grafico.
                        Me.mclsSello.GetImage()
                        ' Lo borramos de la colección.
                        Me.mclsSello.ImageDelete()

                        Dim converter As New ImageConverter()
                        ' ImageAdd takes the picture as bytes, so the signature image is converted
                        ' first.
                        Dim byteImage() As Byte = CType(converter.ConvertTo(frmFirmaHolo.pImage, GetType(Byte())), Byte())

                        ' Instanciamos un pictureBox de la colección y rellenamos sus valores
                        mclsSello.ImageAdd(byteImage, 0, 0)

                        Dim templistaImagen As PictureBox = oPicContenedor.Controls.Find(mclsSello.GetImage().pName, True)(0)
                        AñadirHandler(templistaImagen)

                    End If


                Else

                    Me.opFile.InitialDirectory = mApplication.Config.RutaImgSellos
                    Me.opFile.Title = My.Resources.resTitleImagenFondo
                    Me.opFile.Filter = "Image Files(*.BMP;*.JPG;*.JPEG;*.GIF;*.PNG)|*.BMP;*.JPG;*.JPEG;*.GIF;*.PNG"

                    If (Me.opFile.ShowDialog(Me) = DialogResult.OK AndAlso Me.opFile.FileName <> "") Then

                        ' Borramos el objeto grafico.
                        Me.mclsSello.GetImage()
                        ' Lo borramos de la colección.
                        Me.mclsSello.ImageDelete()

                        ' Cargamos la imagen.
                        mclsSello.ImageAdd(Me.opFile.FileName, 0, 0)

                        Dim templistaImagen As PictureBox = oPicContenedor.Controls.Find(mclsSello.GetImage().pName, True)(0)
                        AñadirHandler(templistaImagen)

                    End If
                End If

            End If

        Else

            ' Creamos un objeto al que será vaciado según el elemento que busquemos.
            Dim oObjetoTexto As ellaLia.clsObjTexto = Nothing

            Try
                ' List row 0 is always the image, so text row n maps to collection index n - 1.
                oObjetoTexto = mclsSello.GetText(lbObjetos.SelectedIndex - 1)

            Catch ex As Exception
                oObjetoTexto = Nothing
            End Try

            ' Lanzamos el formulario que desarrollará la acción principal.
            Dim frmSelloObjText As New frmSelloObjTexto(pApplication, oObjetoTexto)
            ' oObjetoTexto may be Nothing if the index lookup failed, and it is passed on as it
            ' is.
            frmSelloObjText.ShowDialog(Me)

            ' Si se acepta, actualizamos los valores del control.
            If (frmSelloObjText.pSeguir) Then

                oObjetoTexto = frmSelloObjText.pObjTexto

                Try

                    ' The label is matched by the object's pName. If no label has that name, the
                    ' update is skipped without notice.
                    Dim labelText As Label = oPicContenedor.Controls.Find(oObjetoTexto.pName, True)(0)
                    With labelText
                        .Text = oObjetoTexto.pText
                        .Font = oObjetoTexto.pFont.FontValue
                        .ForeColor = Color.FromArgb(oObjetoTexto.pColor)
                    End With

                Catch ex As Exception


                End Try

            End If

        End If

    End Sub

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Every control placed in the container needs these handlers, or it cannot be dragged,
    ''' resized, selected or edited from the preview.
    ''' </summary>
    Private Sub AñadirHandler(ByVal cControl As Control)

        Try

            AddHandler cControl.MouseDown, AddressOf obj1_MouseDown
            AddHandler cControl.MouseMove, AddressOf obj1_MouseMove
            AddHandler cControl.MouseUp, AddressOf obj1_MouseUp
            AddHandler cControl.MouseLeave, AddressOf obj1_MouseLeave
            AddHandler cControl.MouseEnter, AddressOf obj1_MouseEnter
            AddHandler cControl.Click, AddressOf obj1_Click
            AddHandler cControl.DoubleClick, AddressOf obj1_DoubleClick

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reads the default stamp's name from Predeterminado.xml into pSelloPred. Any failure,
    ''' including a missing file, is swallowed.
    ''' </summary>
    Private Sub CargaSelloPredetermiando()

        Try

            'Cargamos el serializer.
            Dim cNameFichero As String = m_cRutaSellos & "Predeterminado.xml"
            Dim oSello As ellaLia.clsSello
            Dim cSerializer As String = ""
            Dim FileRead As New StreamReader(cNameFichero)
            cSerializer = FileRead.ReadToEnd
            FileRead.Close()
            oSello = ellaLia.clsSello.Deserializer(cSerializer)
            Me.pSelloPred = oSello.pNameSello

            Me.tbAncho.Value = mclsSello.m_nSelloWidth
            Me.tbAlto.Value = mclsSello.m_nSelloHeight * -1
            mclsSello.pWidthSello = tbAncho.Value
            mclsSello.pHeightSello = tbAlto.Value * -1
            Me.oPicContenedor.Size = New System.Drawing.Size(mclsSello.m_nSelloWidth, mclsSello.m_nSelloHeight)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the preview and the object list from the stamp's XML file. The list keeps the image
    ''' at row 0 and text i at row i + 1.
    ''' </summary>
    Private Sub CargaSello(ByVal cNameSello As String)

        Try
            'Borramos los objetos del control picture.
            Me.oPicContenedor.Controls.Clear()
            ' The folder path must end in a backslash, because the file is the stamp name plus
            ' .xml placed directly in it.
            Dim cNameFichero As String = m_cRutaSellos & cNameSello & ".xml"
            Dim cSerializer As String = ""
            Dim FileRead As New StreamReader(cNameFichero)
            cSerializer = FileRead.ReadToEnd

            FileRead.Close()

            mclsSello = ellaLia.clsSello.Deserializer(cSerializer)

            ' IMPORTANTE: Se la asignamos al nuevo clase, ya que acaba de ser destruido el que fue serializado, código de arriba.
            mclsSello.pContainer = oPicContenedor


            ' Introducimos los valores del Ancho y Alto en los slider

            Me.tbAncho.Value = mclsSello.m_nSelloWidth
            ' The height slider holds the negated height over -200 to -1, so a 150-pixel stamp
            ' sits at -150. A stored width or height outside 1 to 200 makes the TrackBar setter
            ' throw, and the catch below then replaces the stamp through CargaDefault.
            Me.tbAlto.Value = mclsSello.m_nSelloHeight * -1
            Me.oPicContenedor.Size = New System.Drawing.Size(mclsSello.m_nSelloWidth, mclsSello.m_nSelloHeight)

            ' Marcamos el CheckBox, si era el predeterminado
            If (Me.pSelloPred = mclsSello.pNameSello) Then
                Me.chkPredeterminado.Checked = True
            Else
                Me.chkPredeterminado.Checked = False
            End If

            ' Damos color al Panel.
            Me.oPanelColor.BackColor = Color.FromArgb(Me.mclsSello.pColor)

            ' Damos color del fondo al PictureControl.
            oPicContenedor.BackColor = Color.FromArgb(Me.mclsSello.pColor)

            ' Checkeamos el CheckBox del Transparente.
            Me.ckTransparencia.Checked = Me.mclsSello.pTransparent

            Dim oItemImage As ellaLia.miItem2

            ' Añadimos la imagen al ListBox de Objetos.
            ' Limpiamos el ListBox.
            Me.lbObjetos.Items.Clear()

            ' CREAR LOS OBJETOS GRAFICOS.

            ' IMAGEN.
            Dim templistaImagen As New PictureBox
            templistaImagen.Name = mclsSello.m_oImage.pName

            Dim ms2 As New MemoryStream(mclsSello.m_oImage.pByteArray)

            Using oImgTmp As Image = Image.FromStream(ms2)
                templistaImagen.Image = New Bitmap(oImgTmp)
            End Using
            ms2.Close()

            templistaImagen.Location = mclsSello.m_oImage.pPoint
            templistaImagen.Size = mclsSello.m_oImage.pSize
            templistaImagen.SizeMode = PictureBoxSizeMode.StretchImage
            oPicContenedor.Controls.Add(templistaImagen)
            ' The image is sent to the back and every label is brought to the front, so texts
            ' always draw over the image.
            templistaImagen.SendToBack()
            AñadirHandler(templistaImagen)
            mclsSello.CreaImageFondo()

            ' Añadimos el Item de la imagen al ListBox.
            oItemImage = New ellaLia.miItem2(0, 0, My.Resources.resImageSello)
            lbObjetos.Items.Add(oItemImage)

            ' TEXTOS.
            For i As Integer = 0 To mclsSello.m_oCollectionText.Count - 1 Step 1

                Dim templistLabel As New Label
                templistLabel.Name = mclsSello.m_oCollectionText(i).pName
                templistLabel.AutoSize = True
                templistLabel.Location = mclsSello.m_oCollectionText(i).pPoint
                templistLabel.Font = mclsSello.m_oCollectionText(i).pFont.FontValue

                ' Comprobamos que Objeto de Texto es, para ver si cargamos el Texto correcto..
                If (mclsSello.m_oCollectionText(i).pTypeObjText.ToString.Replace("_", " ") = ellaLia.clsObjTexto.eTypeObjText.Texto.ToString.Replace("_", " ")) Then
                    templistLabel.Text = mclsSello.m_oCollectionText(i).pText
                ElseIf (mclsSello.m_oCollectionText(i).pTypeObjText.ToString.Replace("_", " ") = ellaLia.clsObjTexto.eTypeObjText.Fecha_corta.ToString.Replace("_", " ")) Then
                    ' Date objects are reset to today on every load, in the current culture's
                    ' short ("d") or long ("D") date format.
                    mclsSello.m_oCollectionText(i).pText = Now.ToString("d")
                    templistLabel.Text = mclsSello.m_oCollectionText(i).pText
                ElseIf (mclsSello.m_oCollectionText(i).pTypeObjText.ToString.Replace("_", " ") = ellaLia.clsObjTexto.eTypeObjText.Fecha_larga.ToString.Replace("_", " ")) Then
                    mclsSello.m_oCollectionText(i).pText = Now.ToString("D")
                    templistLabel.Text = mclsSello.m_oCollectionText(i).pText
                End If
                templistLabel.ForeColor = Color.FromArgb(mclsSello.m_oCollectionText(i).pColor)
                templistLabel.BackColor = Color.Transparent
                oPicContenedor.Controls.Add(templistLabel)
                templistLabel.BringToFront()
                AñadirHandler(templistLabel)

                ' Lo añadimos a la ListBox.
                oItemImage = New ellaLia.miItem2(1, mclsSello.m_oCollectionText(i).pName, My.Resources.resObjeto & " " & (i + 1).ToString)
                lbObjetos.Items.Add(oItemImage)

            Next

        Catch ex As Exception
            ' Any failure, such as a missing or unreadable file or a size outside the slider
            ' range, replaces the stamp with an empty default.
            CargaDefault()
        End Try

    End Sub

    ''' <summary>
    ''' Builds an empty stamp with the placeholder image. It is used whenever a stamp file cannot be
    ''' loaded.
    ''' </summary>
    Private Sub CargaDefault()
        Me.oPicContenedor.Controls.Clear()

        'Cargamos un nuevo clase Default.
        lbObjetos.Items.Clear()
        ' With no selected item, Nothing compares equal to "", so the stamp is named Default.
        If (Me.cbMisSellos.SelectedItem <> "") Then
            mclsSello = New ellaLia.clsSello(Me.cbMisSellos.SelectedItem, False, 0, oPicContenedor, 200, 200)
        Else
            mclsSello = New ellaLia.clsSello("Default", False, 0, oPicContenedor, 200, 200)
        End If

        ' Introducimos los valores del Ancho y Alto en los slider
        Me.tbAncho.Value = mclsSello.m_nSelloWidth
        Me.tbAlto.Value = mclsSello.m_nSelloHeight * -1
        mclsSello.pWidthSello = tbAncho.Value
        mclsSello.pHeightSello = tbAlto.Value * -1
        Me.oPicContenedor.Size = New System.Drawing.Size(mclsSello.m_nSelloWidth, mclsSello.m_nSelloHeight)

        ' Checkeamos el CheckBox del Transparente como falso.
        Me.ckTransparencia.Checked = False

        ' Damos color al Panel como transparente.
        Me.oPanelColor.BackColor = Color.Transparent

        ' Create the imagen container.
        Dim oItemImage As ellaLia.miItem2
        Dim mStream As New MemoryStream()
        My.Resources.Vacio.Save(mStream, System.Drawing.Imaging.ImageFormat.Png)
        Dim byteImage() As Byte = mStream.ToArray()

        ' Instanciamos un pictureBox de la colección y rellenamos sus valores
        mclsSello.ImageAdd(byteImage, 0, 0)
        mStream.Close()

        Dim templistaImagen As PictureBox = oPicContenedor.Controls.Find(mclsSello.GetImage().pName, True)(0)
        AñadirHandler(templistaImagen)

        ' Lo añadimos a la ListBox generando un objeto de tipo miItem
        oItemImage = New ellaLia.miItem2(0, 0, My.Resources.resImageSello)
        lbObjetos.Items.Add(oItemImage)

    End Sub

    Private Sub RefreshLabels()

        mclsSello.CreaImageFondo()

    End Sub

    Private Sub frmSello_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Evaluamos si es el sello predeterminado
        If (Me.pPredeterminado) Then

            ' Cargamos el sello predeterminado
            Try
                ' This loads the Predeterminado copy itself, not the stamp it was saved from.
                CargaSello("Predeterminado")

            Catch ex As Exception

            End Try

            ' Desactivamos todos los objetos del formulario
            btoAddSello.Enabled = False
            ' In default mode the stamp is accepted without edits, so the editing controls are
            ' disabled first. DoEvents below lets the form paint before AceptarSello opens its
            ' modal dialogs.
            btoColorTransparent.Enabled = False
            btoNuevo.Enabled = False
            btoQuitar.Enabled = False
            btoRemoveSello.Enabled = False
            bkCancel.Enabled = False
            bkOK.Enabled = False
            lbObjetos.Enabled = False
            cbMisSellos.Enabled = False
            ckTransparencia.Enabled = False

            ' Refrescamos el formulario.
            System.Windows.Forms.Application.DoEvents()

            ' Aceptamos el sello
            AceptarSello()

        End If

    End Sub

    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbAlto.Scroll, tbAncho.Scroll

        Me.oPicContenedor.Width = Me.tbAncho.Value
        ' Both sliders share this handler. The height slider is negative, so a value of -120 gives
        ' a container and stamp 120 pixels high.
        Me.oPicContenedor.Height = Me.tbAlto.Value * -1
        mclsSello.pWidthSello = tbAncho.Value
        mclsSello.pHeightSello = tbAlto.Value * -1

    End Sub

    Private Sub btoSeleccionarCarpeta_Click(sender As Object, e As EventArgs) Handles btoSeleccionarCarpeta.Click

        ' Desplegamos el formulario.
        fbdRutaSellos.SelectedPath = m_cRutaSellos
        If (fbdRutaSellos.ShowDialog() <> DialogResult.OK) Then
            Exit Sub
        End If

        ' Asignación del directorio.
        txtRutaSellos.Text = fbdRutaSellos.SelectedPath & "\"
        ' The path is stored with a trailing backslash everywhere, because file names are appended
        ' to it directly.
        mApplicationDlg.pCredenciales.pRutaSellos = fbdRutaSellos.SelectedPath & "\"
        mApplicationDlg.mApplication.Config.RutaSellos = fbdRutaSellos.SelectedPath & "\"
        mApplication.Config.RutaSellos = fbdRutaSellos.SelectedPath & "\"
        m_cRutaSellos = fbdRutaSellos.SelectedPath & "\"

        ' Serializamos los cambios hechos en las credenciales.xml porque las ha cargado Default.
        Dim cSerializer As String = mApplicationDlg.pCredenciales.Serializer()

        ' Comprobamos si es wcf para cambiar obtener el fichero
        Dim cFile As String = ""
        ' The credentials go to ConfigService.xml under WCF and to Config.xml otherwise, both in
        ' the config folder.
        If (mApplicationDlg.pWcfServer) Then
            cFile = "ConfigService.xml"
        Else
            cFile = "Config.xml"
        End If

        ' Y grabamos.
        File.WriteAllBytes(mApplicationDlg.mApplication.Config.Ruta & cFile, New System.Text.UTF8Encoding(True).GetBytes(cSerializer))

        ' Marcamos la propiedad que los autenticará y los guardará, en caso de pulsar Aceptar.
        m_bGuardado = True

        ' Cargamos los valores de nuevo.
        mApplication.Config = New ellaLia.clsConfig(mApplicationDlg.pRuta, mApplicationDlg.pNET)

        ' Otórgamos valores al candidato al objeto Sello predeterminado.
        CargaSelloPredetermiando()

        ' Rellenamos el combo con los sellos guardados.
        RellenaComboSellos()

        ' Seleccionar el sello predeterminado o el primero de la lista para mostrar sus objetos. Si no existe ninguno, se creará uno.
        Try
            ' From here the Load sequence is repeated for the new folder, with the same ordering
            ' rule.
            SeleccionaSelloInicial()

        Catch ex As Exception
            ellaLia.clsUtils.Logs(ex.Message, mApplicationDlg.pRuta)
        End Try

        'Cargar el sello especialmente seleccionado del formulario de Búsqueda
        If (m_cSelloOpen <> "") Then
            CargaSello(m_cSelloOpen)
        End If


    End Sub

#End Region

End Class
