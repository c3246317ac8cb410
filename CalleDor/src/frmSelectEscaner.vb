' Runs a scanning dialog with two engines: EZTwain, through TWAIN, and a second engine reached
' through the clsGeneraPDF object. Pages are collected into a temporary TIFF, either as a plain
' multipage file or as a PDF/A with optional OCR, and the result is loaded into the parent form's
' PDF viewer. Load picks the engine from the parent's credentials and fills the device list. The
' scan button saves that choice to a config file and then runs ScanMultiPageEZTwain or
' ScanNicomsoft. Both paths continue through ProcesaDocumento, UnirDocumentos (only when
' multiscanning) and AbrirDocumentoEscaneado, with Ocupado and Libre showing and hiding the busy
' panel around each long step.
Imports ellaLia
''' <summary>
''' Scanner dialog. The caller must set pParent, pApplication, pclsGeneraOCRPDF and, when joining,
''' pclsSolroLiaSharp before showing it, because Load already uses them.
''' </summary>
Public Class frmSelectEscaner
    Private mApplication As ellaLia.Application
    Private mParent As frmDocumentos
    Private mclsGeneraOCRPDF As clsGeneraPDF
    ''' <summary>
    ''' When True, Load records the parent's current temporary file, and each successful scan is
    ''' then combined into that file.
    ''' </summary>
    Private m_bMultiEscaneo As Boolean = False
    ''' <summary>
    ''' Path taken at Load. UnirDocumentos overwrites this same file with the combined result, so
    ''' later merges keep adding to it.
    ''' </summary>
    Private m_cDocumentoUnir As String = ""
    Private m_oclsSolroLiaSharp As SOLROLIASharp
    ''' <summary>
    ''' Chooses which config file name bkScan_Click writes the serialized credentials to.
    ''' </summary>
    Private m_bWcfServer As Boolean = False
    Public Property pParent As frmDocumentos
        Get
            pParent = mParent
        End Get
        Set(value As frmDocumentos)
            mParent = value
        End Set
    End Property
    Public Property pWcfServer As Boolean
        Get
            pWcfServer = m_bWcfServer
        End Get
        Set(value As Boolean)
            m_bWcfServer = value
        End Set
    End Property
    Public Property pMultiescaneo As Boolean
        Get
            pMultiescaneo = m_bMultiEscaneo
        End Get
        Set(value As Boolean)
            m_bMultiEscaneo = value
        End Set
    End Property


    Public Property pclsSolroLiaSharp As SOLROLIASharp
        Get
            pclsSolroLiaSharp = m_oclsSolroLiaSharp
        End Get
        Set(value As SOLROLIASharp)
            m_oclsSolroLiaSharp = value
        End Set
    End Property

    Public Property pclsGeneraOCRPDF As clsGeneraPDF
        Get
            pclsGeneraOCRPDF = mclsGeneraOCRPDF
        End Get
        Set(value As clsGeneraPDF)
            mclsGeneraOCRPDF = value
        End Set
    End Property

    Public Property pApplication As ellaLia.Application
        Get
            pApplication = mApplication
        End Get
        Set(value As ellaLia.Application)
            mApplication = value
        End Set
    End Property

    Private Sub frmSelectEscaner_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        LtTitleBar1.Titulo = My.Resources.resTitleSelectEscaner

        Dim cLastLicensed As String
        cLastLicensed = "MitaNo.Exe"
        ' License code placeholder
        EZTwain.TWAIN_ApplicationLicense(cLastLicensed, 0)
        ' If a temporary TIFF from an earlier run exists, the user is asked about it. Answering No
        ' deletes the file. Answering Yes keeps it, and both scan paths then skip saving the first
        ' page to that path. Errors are only logged, so the dialog still opens.
        Try
            Dim oFileInfo As New System.IO.FileInfo(mclsGeneraOCRPDF.m_cRutaTiffTemp)
            If oFileInfo.Exists Then
                If MsgBox(My.Resources.resSelectEscanerMsgBox1, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    oFileInfo.Delete()
                End If
            End If
            oFileInfo = Nothing
        Catch ex As Exception
            clsUtils.Logs(ex.Message, mApplication.Config.Ruta)
        End Try
        ' Only the value set before Show counts, because the merge target is captured here once.
        If pMultiescaneo Then
            m_cDocumentoUnir = pParent.pRutaFicheroTemporal
        End If

        ' A stored value of 1 selects EZTwain and any other value selects the second engine.
        ' Changing Checked also raises rbEztwain_CheckedChanged, so the device loader can run
        ' twice; both loaders clear the list first.
        If mParent.pCredenciales.pOpEscaner = 1 Then
            Me.rbEztwain.Checked = True
        Else
            Me.rbNicomsoft.Checked = True
        End If

        If rbEztwain.Checked Then
            CargaEzTwainScanners()
        Else
            CargaNicomsoftScanners()
        End If
    End Sub
    ''' <summary>
    ''' TWAIN sources are picked with the system selector button, so the device combo is hidden and
    ''' emptied.
    ''' </summary>
    Private Sub CargaEzTwainScanners()
        Me.cbScanners.Visible = False
        cbScanners.Items.Clear()
        Me.cbSrc.SelectedIndex = 2
        btScannerSelector.Visible = True
    End Sub
    Private Sub CargaNicomsoftScanners()
        Me.cbScanners.Visible = True
        btScannerSelector.Visible = False
        Me.cbSrc.SelectedIndex = 2
        cbScanners.Items.Clear()
        Dim Devs As String = ""
        ' Mode 0 returns the device names as one comma-separated string in Devs. Any result above
        ' &H70000000 is treated as an error code.
        Dim ret As Integer = mclsGeneraOCRPDF.Scan_Enumerate(Devs, 0)
        If ret > &H70000000 Then
            mclsGeneraOCRPDF.ShowError(ret)
            Return
        End If
        ' The string is split by hand. For "A,B", "A" is added when the comma is reached and "B"
        ' is added after the loop ends. Two commas in a row add an empty entry.
        Dim name As String = ""
        For i As Integer = 0 To Devs.Length - 1
            If Not Devs(i) = "," Then
                name = name & Devs(i)
            Else
                Me.cbScanners.Items.Add(name)
                name = ""
            End If
        Next
        If Not name = "" Then
            Me.cbScanners.Items.Add(name)
        End If
        ' Mode 1 returns a device index. The code &H70000018 is passed over without a message. Any
        ' other non-error value below the item count selects that device.
        ret = mclsGeneraOCRPDF.Scan_Enumerate(Devs, 1)
        If ret > &H70000000 Then
            If Not ret = &H70000018 Then
                mclsGeneraOCRPDF.ShowError(ret)
                Return
            End If
        ElseIf ret < Me.cbScanners.Items.Count Then
            Me.cbScanners.SelectedIndex = ret
        End If

        ' Scanning is allowed only when at least one device is listed.
        If cbScanners.Items.Count > 0 Then
            bkScan.Enabled = True
        Else
            bkScan.Enabled = False
        End If

    End Sub


    Private Sub bkCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bkCancel.Click
        Me.Close()
    End Sub

    Private Sub bkSetDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bkSetDefault.Click
        If rbEztwain.Checked Then
            EZTwain.TWAIN_SelectImageSource(Me.Handle)
        Else
            ' For the second engine, the mode passed is &H100 plus the selected index; for
            ' example, index 2 gives &H102. The return value is not checked.
            Dim Si As Integer = cbScanners.SelectedIndex
            If Si >= 0 Then
                Dim Name As String = ""
                mclsGeneraOCRPDF.Scan_Enumerate(Name, &H100 + CInt(Si))
            End If
        End If
    End Sub

    ''' <summary>
    ''' The engine choice is saved as 1 or 2 into the credentials before scanning, so the next Load
    ''' selects the same engine.
    ''' </summary>
    Private Sub bkScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bkScan.Click

        mParent.OpFirma.Visible = False

        If rbEztwain.Checked Then
            mParent.pCredenciales.pOpEscaner = 1
        Else
            mParent.pCredenciales.pOpEscaner = 2
        End If

        Dim CParam As String = mParent.pCredenciales.Serializer
        Dim fic As String = ""

        If pWcfServer Then
            fic = "ConfigService.xml"
        Else
            fic = "Config.xml"
        End If

        ' The XML is written as UTF-8 bytes into the config folder, replacing any existing file.
        System.IO.File.WriteAllBytes(mApplication.Config.Ruta & fic, New System.Text.UTF8Encoding(True).GetBytes(CParam))

        ' This is computed before scanning. If the second engine has no device selected,
        ' ScanNicomsoft only warns, and the dialog stays open so a device can be chosen.
        Dim bSinEscaner As Boolean = Not rbEztwain.Checked AndAlso cbScanners.SelectedIndex < 0
        If rbEztwain.Checked Then
            ScanMultiPageEZTwain(chkOCR.Checked)
        Else
            ScanNicomsoft()
        End If

        If Not bSinEscaner Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Uses the second engine. Only source index 0 builds the TIFF page by page here. The other
    ''' sources scan once and pass bMulti True, so ProcesaDocumento skips LoadTiff.
    ''' </summary>
    Private Sub ScanNicomsoft()
        Ocupado("Escaneando ....")

        Dim Si As Integer = cbScanners.SelectedIndex
        If Si < 0 Then
            MsgBox(My.Resources.resSelectEscanerMsgBox2, MsgBoxStyle.Exclamation, My.Resources.resTitleAviso)
            Libre()
            Return
        End If
        ' The flags are built from the controls. Source index 1 adds 2, index 2 adds 4, and the
        ' no-UI box adds 1. For example, index 2 with no UI gives 5, and index 0 gives 0 or 1.
        Dim flags As Integer = 0
        If cbSrc.SelectedIndex = 1 Then
            flags = flags + 2
        ElseIf cbSrc.SelectedIndex = 2 Then
            flags = flags + 4
        End If
        If cbNoUI.Checked Then
            flags = flags + 1
        End If

        Dim nPage As Integer = 1
        Dim TiffImage As System.Drawing.Image = Nothing
        Dim TiffStream As System.IO.MemoryStream = Nothing
        ' The loop repeats only for source index 0, and only while the user answers Yes to
        ' scanning another page.
        Do
            Dim ret As Integer = mclsGeneraOCRPDF.Scan_ScanToImg(Si, flags)

            If ret > &H70000000 Then
                mclsGeneraOCRPDF.ShowError(ret)
                Libre()
                Return
            End If
            If cbSrc.SelectedIndex = 0 Then
                Dim array As Byte() = Nothing
                ret = mclsGeneraOCRPDF.Img_SaveToMemory(array, flags)
                Dim ms As New System.IO.MemoryStream(array)

                Dim imgNew As System.Drawing.Image = System.Drawing.Image.FromStream(ms)

                ' The first page becomes the base image for the TIFF. Its stream is kept open as
                ' TiffStream because an Image made by FromStream needs its stream for as long as
                ' the image lives.
                If nPage = 1 Then
                    TiffImage = imgNew
                    TiffStream = ms
                    If Not System.IO.File.Exists(mclsGeneraOCRPDF.m_cRutaTiffTemp) Then
                        imgNew.Save(mclsGeneraOCRPDF.m_cRutaTiffTemp, System.Drawing.Imaging.ImageFormat.Tiff)
                    End If

                    mclsGeneraOCRPDF.CreateTiff(TiffImage, mclsGeneraOCRPDF.m_cRutaTiffTemp)

                Else
                    mclsGeneraOCRPDF.AppendImageTiff(TiffImage, mclsGeneraOCRPDF.m_cRutaTiffTemp, imgNew)
                End If
                nPage += 1

                ' Streams of later pages are released once the page has been appended. The first
                ' page's stream stays open until after CloseTiff.
                If ms IsNot TiffStream Then
                    ms.Dispose()
                    ms.Close()
                End If
            End If

        Loop While (Not (cbSrc.SelectedIndex <> 0) AndAlso (MsgBox(My.Resources.resSelectEscanerMsgBox3, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes))

        ' Finishes the multipage TIFF. Any exception here is swallowed, and processing continues
        ' with whatever was written.
        If cbSrc.SelectedIndex = 0 Then
            Try
                If System.IO.File.Exists(mclsGeneraOCRPDF.m_cRutaTiffTemp) Then
                    mclsGeneraOCRPDF.CloseTiff(TiffImage)
                End If
            Catch ex As Exception

            End Try
        End If

        If TiffStream IsNot Nothing Then
            TiffStream.Dispose()
        End If

        ' IIf returns an Object that becomes the Boolean bMulti: False for source 0 and True
        ' otherwise. If processing fails, the message has already been shown and the dialog does
        ' not close here.
        If ProcesaDocumento(chkOCR.Checked, IIf(cbSrc.SelectedIndex = 0, False, True)) Then

            If (pMultiescaneo) Then
                UnirDocumentos(m_cDocumentoUnir, pParent.pRutaFicheroTemporal)

            End If

            AbrirDocumentoEscaneado()
            mParent.Libre()
            Libre()
            ' Clears the parent's main file path and open-dialog name, so the scanned document is
            ' treated as new rather than tied to a file on disk.
            pParent.pRutaFicheroPrincipal = ""
            pParent.opImg.FileName = ""
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Uses TWAIN. Without OCR, pages go straight into the multipage file at strTiffTemp. With OCR,
    ''' each page is copied into m_cRutaTiffTemp and then converted by ProcesaDocumento.
    ''' </summary>
    Private Sub ScanMultiPageEZTwain(ByVal bOCR As Boolean)


        Ocupado("Escaneando ....")
        Dim img As System.Drawing.Image
        Dim iWidth, iHeight, iDepth, iPixelType, hDib As Long
        Dim lHan As Long

        Dim bRes As Boolean = False
        Dim resp As Long
        ' A fresh temporary path from the parent, which becomes the document itself in the non-OCR
        ' branch.
        Dim strTiffTemp As String = mParent.ScanToTemp
        Dim TiffImage As System.Drawing.Image = Nothing

        'Selecciona y abre el dispostivo Twain.
        lHan = EZTwain.TWAIN_OpenDefaultSource()

        ' A result of 1 means the default source opened. Any other result skips the whole scan.
        If lHan = 1 Then

            ' bUsarFeeder is True only if the source accepted automatic scanning. It decides below
            ' whether the user is asked after each page.
            Dim bUsarFeeder As Boolean = False
            'Establece que puede usar el feeder
            EZTwain.TWAIN_SetMultiTransfer(1)
            'Selecciona cargador de papeles 

            EZTwain.TWAIN_SelectFeeder(1)
            'Establece que el pasamanos debe ser automatico.
            bUsarFeeder = IIf(EZTwain.TWAIN_SetAutoScan(1) = 1, True, False)
            'Escaneo a dúplex
            EZTwain.TWAIN_EnableDuplex(1)
            resp = 0
            Dim nPage As Integer = 1


            ' A nonzero result from BeginMultipageFile is kept in resp. It stops the loop after
            ' the first acquire and selects the error branch at the end.
            If Not bOCR Then
                'Establece que el multipaginación sea TIFF
                EZTwain.TWAIN_SetMultipageFormat(1)
                'Inicia el documento multipágina
                resp = EZTwain.TWAIN_BeginMultipageFile(strTiffTemp)
                'Compilacion PDFA
                EZTwain.PDF_SetPDFACompliance(1)

            End If
            ' A returned handle of 0 means nothing was acquired, for example because the user
            ' cancelled, and it ends the loop.
            Do
                'Establece el dispositivo twain active en el handle del form y traslada la imagen.
                hDib = EZTwain.TWAIN_Acquire(Me.Handle)
                If hDib = 0 Then
                    Exit Do
                End If
                iWidth = EZTwain.DIB_Width(CInt(hDib))
                iHeight = EZTwain.DIB_Height(CInt(hDib))
                iDepth = EZTwain.DIB_Depth(CInt(hDib))
                iPixelType = EZTwain.DIB_PixelType(CInt(hDib))
                EZTwain.DIB_XResolution(CInt(hDib))
                EZTwain.DIB_YResolution(CInt(hDib))

                If Not bOCR Then
                    bRes = EZTwain.TWAIN_DibWritePage(CInt(hDib))
                Else
                    ' Works on a copy of the DIB, so the original handle can be freed on every
                    ' exit path below. The copy is freed after the page is stored.
                    Dim DibTemp As Long = EZTwain.DIB_Copy(CInt(hDib))
                    Dim ImgB = EZTwain.DIB_ToPicture(CInt(DibTemp))
                    img = Image.FromHbitmap(New IntPtr(ImgB.Handle))

                    ' The first page is kept as TiffImage and stays alive until CloseTiff. Later
                    ' pages are disposed right after they are appended.
                    If nPage = 1 Then
                        TiffImage = img

                        If Not System.IO.File.Exists(mclsGeneraOCRPDF.m_cRutaTiffTemp) Then
                            img.Save(mclsGeneraOCRPDF.m_cRutaTiffTemp, System.Drawing.Imaging.ImageFormat.Tiff)
                        End If

                        mclsGeneraOCRPDF.CreateTiff(TiffImage, mclsGeneraOCRPDF.m_cRutaTiffTemp)

                    Else
                        mclsGeneraOCRPDF.AppendImageTiff(TiffImage, mclsGeneraOCRPDF.m_cRutaTiffTemp, img)
                        img.Dispose()
                    End If
                    nPage += 1
                    EZTwain.DIB_Free(CInt(DibTemp))

                End If

                ' Every branch that leaves the loop frees hDib first, so no acquired DIB is left
                ' allocated.
                If resp <> 0 Then
                    EZTwain.DIB_Free(CInt(hDib))
                    Exit Do
                End If

                ' When the feeder is not in automatic use, the user is asked before each further
                ' page, and No ends the loop. With the feeder active, there is no prompt.
                If (Not (EZTwain.TWAIN_IsFeederSelected = 1) Or Not bUsarFeeder) AndAlso MsgBox(My.Resources.resSelectEscanerMsgBox3, MsgBoxStyle.YesNo + MsgBoxStyle.Question) <> MsgBoxResult.Yes Then
                    EZTwain.DIB_Free(CInt(hDib))
                    Exit Do
                End If
                EZTwain.DIB_Free(CInt(hDib))
            Loop While (EZTwain.TWAIN_State > 5 Or Not (EZTwain.TWAIN_IsFeederSelected = 1) Or Not bUsarFeeder)
            ' resp keeps the first nonzero code. An error from EndMultipageFile is reported only
            ' if the file began correctly.
            If Not bOCR Then
                Dim respFin As Long = EZTwain.TWAIN_EndMultipageFile()
                If resp = 0 Then
                    resp = respFin
                End If
            End If
            ' img stays Nothing when no OCR page was made, and the inner Catch absorbs the failure
            ' of disposing it.
            Try
                If System.IO.File.Exists(mclsGeneraOCRPDF.m_cRutaTiffTemp) Then
                    mclsGeneraOCRPDF.CloseTiff(TiffImage)

                    Try
                        img.Dispose()
                        img = Nothing
                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception

            End Try


            ' Turns multi-transfer back off and closes the source before anything is handed to the
            ' parent, so the device is released even when the scan failed.
            EZTwain.TWAIN_SetMultiTransfer(0)
            EZTwain.TWAIN_CloseSource()
            If bOCR = False Then


                ' Without OCR, the TIFF written by TWAIN becomes the parent's temporary document
                ' directly, without going through ProcesaDocumento.
                If resp = 0 Then

                    mParent.pRutaFicheroTemporal = strTiffTemp
                    Ocupado(My.Resources.resTitleCargando)


                    If (pMultiescaneo) Then
                        UnirDocumentos(m_cDocumentoUnir, pParent.pRutaFicheroTemporal)

                    End If

                    ' AbrirDocumentoEscaneado returns True only when loading pages threw, and in
                    ' that case it has already marked the parent as saved. Otherwise the parent is
                    ' marked unsaved.
                    Dim bReOpen As Boolean = AbrirDocumentoEscaneado()
                    mParent.Libre()
                    ' Only this branch keeps the parent's main path while multiscanning. The other
                    ' outcomes clear it every time.
                    If Not pMultiescaneo Then
                        pParent.pRutaFicheroPrincipal = ""
                        pParent.opImg.FileName = ""
                    End If
                    If Not bReOpen Then
                        mParent.m_bGuardado = False
                    End If

                    Libre()
                    Me.Close()
                Else
                    ' Str puts a leading space before a non-negative code, so the message shows
                    ' the resource text, two spaces, then the number.
                    MsgBox(My.Resources.resSelectEscanerMsgBox4 & " " & Str(resp), MsgBoxStyle.Exclamation)
                    mParent.Libre()
                    pParent.pRutaFicheroPrincipal = ""
                    pParent.opImg.FileName = ""
                    Libre()
                    Me.Close()
                End If
            Else


                If resp = 0 Then

                    ' bMulti keeps its default of False here, so ProcesaDocumento calls LoadTiff
                    ' before saving.
                    If ProcesaDocumento(chkOCR.Checked) Then
                        If (pMultiescaneo) Then
                            UnirDocumentos(m_cDocumentoUnir, pParent.pRutaFicheroTemporal)

                        End If
                        AbrirDocumentoEscaneado()
                    End If
                    mParent.Libre()
                    pParent.pRutaFicheroPrincipal = ""
                    pParent.opImg.FileName = ""
                    Libre()
                    Me.Close()
                Else
                    MsgBox(My.Resources.resSelectEscanerMsgBox4 & " " & Str(resp), MsgBoxStyle.Exclamation)
                    mParent.Libre()
                    pParent.pRutaFicheroPrincipal = ""
                    pParent.opImg.FileName = ""
                    Libre()
                    Me.Close()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts the loaded image into a PDF/A at a new temporary path, with OCR when bOCR is True.
    ''' Returns False and shows a message when no image is loaded.
    ''' </summary>
    Private Function ProcesaDocumento(Optional ByVal bOCR As Boolean = False, Optional ByVal bMulti As Boolean = False) As Boolean
        Ocupado(My.Resources.resTitleProcesando)

        mParent.pbMitaNo.Progreso = 0.0
        mParent.pbProgreso.Progreso = 0.0
        mParent.lblFicheroEdicion.Text = My.Resources.resTitleDocumentoEscaneado
        mParent.pbMitaNo.Progreso = 25
        mParent.pbProgreso.Progreso = 25
        ' The output goes to a new temporary path, which replaces the parent's current one.
        ' UnirDocumentos and AbrirDocumentoEscaneado then read from it.
        mParent.pRutaFicheroTemporal = mParent.ScanToTemp

        ' bMulti True means the engine already holds the scanned image, so loading the TIFF from
        ' disk is skipped.
        If Not bMulti Then
            mclsGeneraOCRPDF.LoadTiff()
        End If


        If mclsGeneraOCRPDF.IsImgLoaded Then
            ' Each call adds a further handler to this event, so per-page progress reaches
            ' ActualizaProgreso during the save.
            AddHandler mclsGeneraOCRPDF.OCR_PageInit, AddressOf Me.ActualizaProgreso
            mclsGeneraOCRPDF.Save_PDFtoOCRPdf_A(mParent.pRutaFicheroTemporal, False, True, bOCR)
            mParent.pbMitaNo.Progreso = 50
            mParent.pbProgreso.Progreso = 50

            mParent.pbMitaNo.Progreso = 100
            mParent.pbProgreso.Progreso = 100
            mParent.Libre()
            ' Marks the parent's document as unsaved. mParent.Libre is the parent's own method,
            ' separate from this form's Libre.
            pParent.m_bGuardado = False
            ProcesaDocumento = True
        Else
            MsgBox(My.Resources.resSelectEscanerMsgBox5, MsgBoxStyle.Exclamation, My.Resources.resTitleError)
            ProcesaDocumento = False
        End If
    End Function

    ''' <summary>
    ''' Handler for OCR page progress. For page 3 of 10, it shows the processing text with 3, the
    ''' "to" text and 10. The DoEvents inside Ocupado lets the label repaint during the long save.
    ''' </summary>
    Sub ActualizaProgreso(ByVal nPage As Integer, ByVal nTotalPages As Integer)
        Ocupado(My.Resources.resProcesando + " " + nPage.ToString + " " + My.Resources.resTo + " " + nTotalPages.ToString)
    End Sub

    ''' <summary>
    ''' Hides the dialog, resets the PDF generator, opens the temporary PDF in the parent's viewer
    ''' and loads its pages. Returns True only when LoadPages throws.
    ''' </summary>
    Private Function AbrirDocumentoEscaneado() As Boolean

        AbrirDocumentoEscaneado = False
        mParent.lblFicheroEdicion.Text = My.Resources.resTitleDocumentoEscaneado
        Me.Hide()
        ' Dispose followed by Inicialize leaves the same generator object ready for the parent's
        ' next use.
        mclsGeneraOCRPDF.Dispose()
        mclsGeneraOCRPDF.Inicialize()
        mParent.mclsPdfViewer = mApplication.newPdfViewer(mApplication, mParent.pRutaFicheroTemporal)
        ' The viewer may report its own temporary path, and the parent takes that path so later
        ' steps use the file the viewer opened.
        mParent.pRutaFicheroTemporal = mParent.mclsPdfViewer.pRutaFicheroTemporal

        mParent.PdfViewer1.Document = mParent.mclsPdfViewer.OpenDocument
        mParent.PdfViewer1.ViewMode = Patagames.Pdf.Net.Controls.WinForms.ViewModes.SinglePage
        mParent.PdfViewer1.ViewMode = Patagames.Pdf.Net.Controls.WinForms.ViewModes.Vertical

        ' A failure in LoadPages is not reported. Instead, the parent is marked as saved and the
        ' function returns True.
        Try
            mParent.LoadPages(True, -1)
        Catch ex As Exception
            mParent.m_bGuardado = True
            AbrirDocumentoEscaneado = True
        End Try

        mParent.PdfViewer1.ViewMode = Patagames.Pdf.Net.Controls.WinForms.ViewModes.SinglePage

        mParent.PdfViewer1.ViewMode = Patagames.Pdf.Net.Controls.WinForms.ViewModes.Vertical
    End Function

    Private Sub LtTitleBar1_btnCerrar(ByVal sender As Object, ByVal e As System.EventArgs) Handles LtTitleBar1.btnCerrar
        Me.Close()
    End Sub

    ''' <summary>
    ''' Centers the busy panel with floating-point division that rounds into a Point. For example, a
    ''' form 400 wide and a panel 200 wide give x = 100.
    ''' </summary>
    Private Sub Ocupado(Optional ByVal cMsg As String = "Escaneando ....")
        oPanelLoading.Location = New Point((Me.Width / 2) - (oPanelLoading.Width / 2), (Me.Height / 2) - (oPanelLoading.Height / 2))
        oPanelLoading.Visible = True
        oPanelLoading.BringToFront()

        ' The default argument acts as a marker that is replaced by the localized scanning text.
        ' Callers passing the same literal get the same replacement.
        If cMsg = "Escaneando ...." Then
            cMsg = My.Resources.resTitleEscaneando
        End If

        Me.lblOcupado.Text = cMsg
        ' Both action buttons are disabled because DoEvents below processes pending clicks, which
        ' could otherwise start a second scan.
        Me.bkScan.Enabled = False
        Me.bkSetDefault.Enabled = False
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Re-enables both buttons even when the device list is empty, so this overrides the state set
    ''' by CargaNicomsoftScanners.
    ''' </summary>
    Private Sub Libre()
        oPanelLoading.Visible = False
        oPanelLoading.SendToBack()
        Me.bkScan.Enabled = True
        Me.bkSetDefault.Enabled = True
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Handles both radio buttons, so one switch raises it twice, and the device list is reloaded
    ''' each time. EZTwain mode clears no-UI and disables the source choice because it does not use
    ''' them.
    ''' </summary>
    Private Sub rbEztwain_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbNicomsoft.CheckedChanged, rbEztwain.CheckedChanged
        If rbEztwain.Checked Then
            cbSrc.Enabled = False
            Me.cbNoUI.Enabled = False
            Me.cbNoUI.Checked = False
            bkSetDefault.Visible = False
            CargaEzTwainScanners()

        Else
            cbSrc.Enabled = True
            bkSetDefault.Visible = True
            Me.cbNoUI.Enabled = True
            CargaNicomsoftScanners()

        End If
    End Sub

    ''' <summary>
    ''' Acts only in EZTwain mode, where the combo is hidden and emptied. The return value is
    ''' ignored.
    ''' </summary>
    Private Sub cbScanners_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbScanners.SelectedIndexChanged
        If rbEztwain.Checked Then
            EZTwain.TWAIN_GetDefaultSourceName(cbScanners.Text)
        End If
    End Sub

    ''' <summary>
    ''' The TWAIN source chosen in this dialog is the one TWAIN_OpenDefaultSource opens in
    ''' ScanMultiPageEZTwain.
    ''' </summary>
    Private Sub btScannerSelector_Click(sender As System.Object, e As System.EventArgs) Handles btScannerSelector.Click
        EZTwain.TWAIN_SelectImageSource(Me.Handle)
    End Sub
    ''' <summary>
    ''' Combines strDoc1 and strDoc2 and writes the result over strDoc1, the document captured at
    ''' Load. Requires pclsSolroLiaSharp to be set whenever multiscanning.
    ''' </summary>
    Private Sub UnirDocumentos(ByVal strDoc1 As String, ByVal strDoc2 As String)

        'Concatenanos el nuevo documento con el documento final.
        m_oclsSolroLiaSharp.Combine(strDoc1, strDoc2, strDoc1, False)
        ' Runs a collection and waits for pending finalizers, so that unreferenced objects still
        ' holding the files release them before the viewer reopens the path.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        System.Windows.Forms.Application.DoEvents()
        pParent.pRutaFicheroTemporal = strDoc1

    End Sub

End Class
