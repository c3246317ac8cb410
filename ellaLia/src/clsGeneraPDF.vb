' Wraps an OCR engine and an office suite reached over COM to OCR scanned or in-memory images into
' PDF output, convert documents to PDF, extract text and write multi-frame TIFF files. The
' constructor licenses and initializes the engine and keeps the configuration, OCR, image and
' scanner handles in private fields that the methods share. Dispose destroys the image and saver
' handles, so after a save call Inicialize must create a new image before another image is loaded.
' Engine options come from mParent.Config and are pushed into the configuration handle by
' LoadProperties or AsignaDefaultProperties. Engine calls return codes where a value above
' &H70000000 means failure; GetError turns such a code into text and ShowError logs it and shows
' it.
Imports System.IO
Imports System.Drawing.Imaging

Public Class clsGeneraPDF
    ''' <summary>
    ''' Office service manager set by CreateUnoService; MakePropertyValue reads it, so a service
    ''' must be created before any property value is built.
    ''' </summary>
    Private m_oObjOffice As Object = Nothing
    ''' <summary>
    ''' Owning application whose Config supplies the temp paths, the log path, the language list and
    ''' every OCR option value.
    ''' </summary>
    Private mParent As Application
    ''' <summary>
    ''' Raised once per page by Save_PDFtoOCRPdf_A with a 1-based page number, so a two-page image
    ''' raises (1, 2) and then (2, 2).
    ''' </summary>
    Public Event OCR_PageInit(ByVal nPage As Integer, ByVal nTotalPages As Integer)
    ''' <summary>
    ''' Fixed temp TIFF path built in the constructor; LoadTiff loads it into the image handle and
    ''' RemoveImgScan deletes it.
    ''' </summary>
    Public m_cRutaTiffTemp As String = ""
    Public ReadOnly Property pApplication()
        Get
            Return mParent
        End Get
    End Property
    ''' <summary>
    ''' Engine instance behind every handle below; all OCR, scan and save calls in this class go
    ''' through it.
    ''' </summary>
    Private mNsOCR As NSOCRLib.NSOCRClass

    ''' <summary>
    ''' Handles used by the engine calls: configuration, OCR, image, saver and scanner, in that
    ''' order of declaration.
    ''' </summary>
    Private mCfgObj As Integer
    Private mOcrObj As String
    Private mImgObj As Integer
    Private mSvrObj As Integer
    Private mScanObj As Integer
    ''' <summary>
    ''' Order matters here: the license key is set before initialization, and Scan_Create needs the
    ''' configuration handle that initialization provides.
    ''' </summary>
    Friend Sub New(ByVal p_parent As Application, ByVal p_cLicenceKey As String)
        mParent = p_parent
        ' RutaTemp is joined by plain concatenation, so it is expected to end with a path
        ' separator.
        m_cRutaTiffTemp = mParent.Config.RutaTemp & "ScanTiffTemp.tiff"

        mParent.Config.InitLang()
        mNsOCR = New NSOCRLib.NSOCRClass

        mNsOCR.Engine_SetLicenseKey(p_cLicenceKey)


        ' The configuration, OCR and image fields are passed here, and later calls use them as the
        ' engine handles.
        mNsOCR.Engine_InitializeAdvanced(mCfgObj, mOcrObj, mImgObj)

        mNsOCR.Scan_Create(mCfgObj, mScanObj)
        ' If the stored OCR properties cannot be loaded, defaults are built from Config and saved,
        ' so the next load finds them.
        Try
            mParent.Config.CargaPropiedadesOCR()
        Catch ex As Exception
            AsignaDefaultProperties()
            mParent.Config.GuardaPropiedadesOCR()

        End Try

    End Sub

    ''' <summary>
    ''' Creates a new image object from the OCR handle; this is what restores a usable image after
    ''' Dispose has destroyed it.
    ''' </summary>
    Public Sub Inicialize()
        mNsOCR.Img_Create(mOcrObj, mImgObj)

        ' Same fallback as the constructor: stored properties first, otherwise defaults are
        ' applied and saved.
        Try
            mParent.Config.CargaPropiedadesOCR()
        Catch ex As Exception
            AsignaDefaultProperties()
            mParent.Config.GuardaPropiedadesOCR()
        End Try

    End Sub
    ''' <summary>
    ''' Releases every handle and then the engine; the instance cannot run engine calls afterwards.
    ''' </summary>
    Public Sub Uninicialize()
        ' All five destroys share one Try, so an exception in one skips the ones after it.
        Try

            mNsOCR.Scan_Destroy(mScanObj)
            mNsOCR.Ocr_Destroy(mOcrObj)
            mNsOCR.Cfg_Destroy(mCfgObj)
            mNsOCR.Img_Destroy(mImgObj)
            mNsOCR.Svr_Destroy(mSvrObj)
        Catch ex As Exception

        End Try
        ' Kept in its own Try so the engine is uninitialized even when a destroy call above
        ' failed.
        Try
            mNsOCR.Engine_Uninitialize()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Called at the end of both save methods; it leaves mImgObj destroyed, so Inicialize is
    ''' required before the next image load.
    ''' </summary>
    Public Sub Dispose()
        Try
            mNsOCR.Svr_Destroy(mSvrObj)
        Catch ex As Exception
        End Try
        Try
            mNsOCR.Img_Unload(mImgObj)
        Catch ex As Exception
        End Try

        ' Outside any Try, so an exception here reaches the caller.
        mNsOCR.Img_Destroy(mImgObj)
    End Sub

    ''' <summary>
    ''' Creates the office service manager over COM, keeps it in m_oObjOffice and asks it for the
    ''' named service.
    ''' </summary>
    Private Function CreateUnoService(ByVal strServiceName As String)
        m_oObjOffice = CreateObject("com.sun.star.ServiceManager")
        CreateUnoService = m_oObjOffice.createInstance(strServiceName)
    End Function
    ''' <summary>
    ''' Builds a property value structure through the service manager stored by CreateUnoService,
    ''' with the given name and value.
    ''' </summary>
    Private Function MakePropertyValue(ByVal cName, ByVal uValue)
        Dim oStruct
        oStruct = m_oObjOffice.Bridge_GetStruct("com.sun.star.beans.PropertyValue")
        oStruct.Name = cName
        oStruct.Value = uValue
        MakePropertyValue = oStruct
    End Function
    'Indica la ruta donde esta el fichero que se quiere convertir a PDF/A.
    'RETORNA EN PDF_A EL FICHERO CONVERTIDO A PDF/A 
    'SI RETORNA NOTHING ES QUE HA FALLADO LA CONVERSION
    Public Function ConverterToPDF_A(ByVal cRutaFichero As String) As String
        ' Exceptions raised before the inner Try (reading the source, creating folders, creating
        ' the office service) are logged by the outer handler, which then returns Nothing.
        Try
            ' The source is copied to a randomly named file in the temp folder, so the original
            ' file is never opened by the office suite.
            Dim oBytes As Byte() = File.ReadAllBytes(cRutaFichero)
            Dim RutaFicheroExt As String = mParent.Config.RutaTemp
            Dim RutaFichero As String = IO.Path.GetRandomFileName
            If Not Directory.Exists(RutaFicheroExt) Then
                Directory.CreateDirectory(RutaFicheroExt)
            End If
            ' Output folder for the exported file; storeToURL writes into it.
            If Not Directory.Exists(RutaFicheroExt & "PDF_A") Then
                Directory.CreateDirectory(RutaFicheroExt & "PDF_A")
            End If
            Dim Odesktop = CreateUnoService("com.sun.star.frame.Desktop")

            File.WriteAllBytes(RutaFicheroExt & RutaFichero, oBytes)
            Dim oDoc As Object = Nothing

            Try

                ' Filter options for the export: a quality of 100 and a PDF version selector.
                Dim args2(1)

                args2(0) = MakePropertyValue("Quality", 100)
                args2(1) = MakePropertyValue("SelectPdfVersion", 1)

                ' Load options: the document is opened hidden.
                Dim args1(0)
                args1(0) = MakePropertyValue("Hidden", True)


                ' Store options: the export filter name plus the filter options above as its
                ' FilterData.
                Dim args3(1)
                args3(0) = MakePropertyValue("FilterName", "writer_pdf_Export")
                args3(1) = MakePropertyValue("FilterData", args2)


                oDoc = Odesktop.loadComponentFromURL("file:///" + RutaFicheroExt.Replace("\", "/") + RutaFichero.Replace("\", "/"), "_blank", 0, args1)
                Dim nFich As String = (RutaFicheroExt & RutaFichero)

                Dim nOFich As New FileInfo(nFich)
                ' Output name is the temp name without its first character and extension, plus
                ' "pdf"; for "k3j2f9xa.qwe" the name is 12 long and the extension 4, so
                ' Substring(1, 8) gives "3j2f9xa." and the file becomes PDF_A/3j2f9xa.pdf.
                oDoc.storeToURL("file:///" + nOFich.DirectoryName.Replace("\", "/") & "/PDF_A/" & nOFich.Name.Substring(1, nOFich.Name.Length - nOFich.Extension.Length).Replace("\", "/") & "pdf", args3)
                oDoc.Close(True)
                ' A failure to delete the temp copy is only logged; the conversion still succeeds.
                Try
                    File.Delete(RutaFicheroExt & RutaFichero)
                Catch ex As Exception
                    clsUtils.Logs(ex.Message, mParent.Config.Ruta)
                End Try


                ' Rebuilds the same output path as the storeToURL call so the exported file can be
                ' read back.
                nOFich = New FileInfo(nOFich.DirectoryName.Replace("\", "/") & "/PDF_A/" & nOFich.Name.Substring(1, nOFich.Name.Length - nOFich.Extension.Length).Replace("\", "/") & "pdf")

                ' The PDF is read into memory before the file is deleted, and the method returns
                ' its bytes as a Base64 string rather than a path.
                Dim nPDF_A() As Byte = File.ReadAllBytes(nOFich.FullName)
                Try
                    nOFich.Delete()
                Catch ex As Exception
                    clsUtils.Logs(ex.Message, mParent.Config.Ruta)
                End Try
                ' The office desktop is terminated here on success. On a failure the handler
                ' below closes the document, terminates it and deletes the temp copy.
                Odesktop.terminate()
                Return Convert.ToBase64String(nPDF_A)
            Catch ex As Exception
                ' Each cleanup step has its own Try so one failing step does not stop the others,
                ' and the method then returns Nothing.
                clsUtils.Logs(ex.Message, mParent.Config.Ruta)
                Try
                    If oDoc IsNot Nothing Then oDoc.Close(True)
                Catch
                End Try
                Try
                    Odesktop.terminate()
                Catch
                End Try
                Try
                    File.Delete(RutaFicheroExt & RutaFichero)
                Catch
                End Try
                Return Nothing
            End Try

        Catch ex As Exception
            ' Logging is retried once with the message of the logging failure itself.
            Try
                clsUtils.Logs(ex.Message, mParent.Config.Ruta)
            Catch ex2 As Exception
                clsUtils.Logs(ex2.Message, mParent.Config.Ruta)

            End Try
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns 0 on success or the first failing engine code; the page count counts as failure only
    ''' when it is above &amp;H70000000.
    ''' </summary>
    Public Function DoImageLoaded() As Integer
        Dim nCode As Integer
        ' Text block analysis
        nCode = mNsOCR.Img_GetPageCount(mImgObj)
        If (nCode > &H70000000) Then
            Return nCode
        End If
        ' OCR runs on the current page of the loaded image only.
        nCode = mNsOCR.Img_OCR(mImgObj, 0, 255, 0)
        If (nCode > &H70000000) Then
            Return nCode
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Returns the page count as text, and "0" when no image is loaded.
    ''' </summary>
    Public Function Img_GetPageCount() As String
        If Not IsImgLoaded() Then Return 0
        Return mNsOCR.Img_GetPageCount(mImgObj).ToString
    End Function

    ''' <summary>
    ''' Selects the page of the loaded image used by later image calls.
    ''' </summary>
    Public Sub Img_SetPage(ByRef n As Integer)
        mNsOCR.Img_SetPage(mImgObj, n)
    End Sub


    ''' <summary>
    ''' Fills w and h with the loaded image size in pixels.
    ''' </summary>
    Public Sub Img_GetSize(ByRef w As Integer, ByRef h As Integer)
        mNsOCR.Img_GetSize(mImgObj, w, h)
    End Sub

    ''' <summary>
    ''' Runs OCR on the current page with a different flag value from the save methods, and returns
    ''' the engine code.
    ''' </summary>
    Public Function Img_OCR()
        Return mNsOCR.Img_OCR(mImgObj, 0, 111, 0)
    End Function

    ''' <summary>
    ''' Block count of the current image; valid indexes for Img_GetBlock run from 0 to this count
    ''' minus 1.
    ''' </summary>
    Public Function Img_GetBlockCnt() As Integer
        Return mNsOCR.Img_GetBlockCnt(mImgObj)
    End Function


    ''' <summary>
    ''' Returns in BlkObj the handle of block i of the current image.
    ''' </summary>
    Public Sub Img_GetBlock(ByVal i As Integer, ByRef BlkObj As Integer)
        mNsOCR.Img_GetBlock(mImgObj, i, BlkObj)
    End Sub

    ''' <summary>
    ''' Fills the position and size of a block handle obtained from Img_GetBlock.
    ''' </summary>
    Public Sub Blk_GetRect(ByVal BlkObj As Integer, ByRef Xpos As Integer, ByRef Ypos As Integer, ByRef Width As Integer, ByRef Height As Integer)
        mNsOCR.Blk_GetRect(BlkObj, Xpos, Ypos, Width, Height)
    End Sub

    Public Function Blk_GetType(ByVal BlkObj) As Integer
        Return mNsOCR.Blk_GetType(BlkObj)
    End Function

    '(display raster image)
    Public Sub Img_DrawToDC(ByVal dc As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal ww As Integer, ByVal hh As Integer)
        ' Draws the current image page into the given device context at x, y with size ww by hh.
        mNsOCR.Img_DrawToDC(mImgObj, dc, x, y, ww, hh, 0)
    End Sub

    ''' <summary>
    ''' An image counts as loaded only if Img_GetSize succeeds and both sides are positive, so a
    ''' failed call or a zero-sized image gives False.
    ''' </summary>
    Public Function IsImgLoaded() As Boolean
        Dim w As Integer, h As Integer
        Dim res As Boolean = False
        If (mNsOCR.Img_GetSize(mImgObj, w, h) <= &H70000000) Then
            res = (w > 0) And (h > 0)
        End If
        Return res
    End Function


    ''' <summary>
    ''' Reloads the stored OCR properties into Config; the engine options are not changed until
    ''' LoadProperties or AsignaDefaultProperties runs.
    ''' </summary>
    Public Sub CargaPropieties()
        mParent.Config.CargaPropiedadesOCR()
    End Sub
    ''' <summary>
    ''' Persists the current Config OCR properties.
    ''' </summary>
    Public Sub SaveProperties()
        mParent.Config.GuardaPropiedadesOCR()
    End Sub
    ''' <summary>
    ''' Loads the options file first, then overrides each option with the Config value; the mapping
    ''' matches LoadProperties and must be kept in step with it.
    ''' </summary>
    Public Sub AsignaDefaultProperties()
        mNsOCR.Cfg_LoadOptions(mCfgObj, "Config.dat")
        ' Each on/off Config value becomes "1" or "0", except Inversion, which becomes "2", and
        ' SkewAngle, which becomes "360" when active.
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Zoning/FindBarcodes", CStr(IIf(mParent.Config.FindBarcodes = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "ImgAlizer/Inversion", CStr(IIf(mParent.Config.Inversion = clsConfig.eValues.Activo, 2, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Zoning/DetectInversion", CStr(IIf(mParent.Config.DetectInversion = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "ImgAlizer/SkewAngle", CStr(IIf(mParent.Config.SkewAngle = clsConfig.eValues.Activo, 360, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "ImgAlizer/AutoRotate", CStr(IIf(mParent.Config.AutoRotate = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "ImgAlizer/NoiseFilter", CStr(IIf(mParent.Config.NoiseFilter = clsConfig.eValues.Activo, 1, 0)))
        ' The RemoveLines setting drives all three line options, so horizontal and vertical line
        ' finding follow line removal.
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "PixLines/RemoveLines", CStr(IIf(mParent.Config.RemoveLines = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "PixLines/FindHorLines", CStr(IIf(mParent.Config.RemoveLines = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "PixLines/FindVerLines", CStr(IIf(mParent.Config.RemoveLines = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Main/GrayMode", CStr(IIf(mParent.Config.GrayMode = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Main/FastMode", CStr(IIf(mParent.Config.FastMode = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Binarizer/BinTwice", CStr(IIf(mParent.Config.BinTwice = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "WordAlizer/CorrectMixed", CStr(IIf(mParent.Config.CorrectMixed = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Dictionaries/UseDictionary", CStr(IIf(mParent.Config.UseDictionary = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Zoning/OneColumn", CStr(IIf(mParent.Config.OneColumn = clsConfig.eValues.Activo, 1, 0)))
        ' Character sets, threshold, quality, DPI and scaling values are passed through from
        ' Config unchanged.
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Main/EnabledChars", mParent.Config.EnabledChars)
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Main/DisabledChars", mParent.Config.DisabledChars)
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Binarizer/SimpleThr", mParent.Config.SimpleThr)
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "WordAlizer/TextQual", mParent.Config.TextQual)
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Main/PdfDPI", mParent.Config.PdfDPI)
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "ImgAlizer/AutoScale", mParent.Config.AutoScale)
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "ImgAlizer/ScaleFactor", mParent.Config.ScaleFactor)


    End Sub
    ''' <summary>
    ''' Pushes the Config values into the engine configuration without reloading the options file;
    ''' both save methods call it after reloading Config.
    ''' </summary>
    Public Sub LoadProperties()
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Zoning/FindBarcodes", CStr(IIf(mParent.Config.FindBarcodes = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "ImgAlizer/Inversion", CStr(IIf(mParent.Config.Inversion = clsConfig.eValues.Activo, 2, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Zoning/DetectInversion", CStr(IIf(mParent.Config.DetectInversion = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "ImgAlizer/SkewAngle", CStr(IIf(mParent.Config.SkewAngle = clsConfig.eValues.Activo, 360, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "ImgAlizer/AutoRotate", CStr(IIf(mParent.Config.AutoRotate = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "ImgAlizer/NoiseFilter", CStr(IIf(mParent.Config.NoiseFilter = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "PixLines/RemoveLines", CStr(IIf(mParent.Config.RemoveLines = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "PixLines/FindHorLines", CStr(IIf(mParent.Config.RemoveLines = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "PixLines/FindVerLines", CStr(IIf(mParent.Config.RemoveLines = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Main/GrayMode", CStr(IIf(mParent.Config.GrayMode = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Main/FastMode", CStr(IIf(mParent.Config.FastMode = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Binarizer/BinTwice", CStr(IIf(mParent.Config.BinTwice = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "WordAlizer/CorrectMixed", CStr(IIf(mParent.Config.CorrectMixed = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Dictionaries/UseDictionary", CStr(IIf(mParent.Config.UseDictionary = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Zoning/OneColumn", CStr(IIf(mParent.Config.OneColumn = clsConfig.eValues.Activo, 1, 0)))
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Main/EnabledChars", mParent.Config.EnabledChars)
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Main/DisabledChars", mParent.Config.DisabledChars)
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Binarizer/SimpleThr", mParent.Config.SimpleThr)
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "WordAlizer/TextQual", mParent.Config.TextQual)
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "Main/PdfDPI", mParent.Config.PdfDPI)
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "ImgAlizer/AutoScale", mParent.Config.AutoScale)
        mNsOCR.Cfg_SetOption(mCfgObj, 0, "ImgAlizer/ScaleFactor", mParent.Config.ScaleFactor)
    End Sub
    ''' <summary>
    ''' Loads the temp TIFF at m_cRutaTiffTemp into the image handle, replacing the image loaded
    ''' before.
    ''' </summary>
    Public Sub LoadTiff()
        mNsOCR.Img_LoadFile(mImgObj, m_cRutaTiffTemp)
    End Sub
    'Genera un PDF/A , con imagen y OCR
    Public Sub Save_PDFtoOCRPdf_A(ByVal cRutaSave As String, Optional ByVal bPedirNombre As Boolean = False,
                                  Optional ByVal bColocarImagen As Boolean = False, Optional ByVal bOCR As Boolean = False)
        ' Works on the image already loaded in mImgObj, for example by LoadTiff or a scan; errors
        ' are reported but never returned to the caller.
        Try
            ' With OCR on, each language gets its configured value; with OCR off, every language
            ' is set to 0.
            For j As Integer = 0 To mParent.Config.pLanguages.Count - 1
                If bOCR Then
                    mNsOCR.Cfg_SetOption(mCfgObj, 0, "Languages/" & CType(mParent.Config.pLanguages(j), miItem).Nombre, CType(mParent.Config.pLanguages(j), miItem).Value)
                Else
                    mNsOCR.Cfg_SetOption(mCfgObj, 0, "Languages/" & CType(mParent.Config.pLanguages(j), miItem).Nombre, 0)
                End If

            Next
            ' Config is reloaded from storage and pushed into the engine before the image layer
            ' option is chosen.
            mParent.Config.CargaPropiedadesOCR()
            LoadProperties()

            ' Without bColocarImagen the user is asked whether the image layer goes into the PDF;
            ' a Yes adds it.
            If bColocarImagen Then
                mNsOCR.Cfg_SetOption(mCfgObj, 0, "Saver/PDF/ImageLayer", "1")
            Else
                If MsgBox(My.Resources.resclsGeneraOCRPDFMsgBox1, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    mNsOCR.Cfg_SetOption(mCfgObj, 0, "Saver/PDF/ImageLayer", "1")
                Else
                    mNsOCR.Cfg_SetOption(mCfgObj, 0, "Saver/PDF/ImageLayer", "0")
                End If
            End If

            mNsOCR.Svr_Create(mCfgObj, 6, mSvrObj)
            mNsOCR.Svr_NewDocument(mSvrObj)

            Dim i As Integer
            Dim nPage As Integer
            Dim nCode As Integer

            ' Page count is read once before the loop; pages after the first are selected
            ' explicitly and page 0 is used as currently selected.
            nPage = mNsOCR.Img_GetPageCount(mImgObj)
            For i = 0 To (nPage - 1)


                RaiseEvent OCR_PageInit(i + 1, nPage)

                If (i > 0) Then
                    mNsOCR.Img_SetPage(mImgObj, i)
                End If
                ' On an OCR or add-page failure the saver is destroyed and the method exits
                ' without calling Dispose, so the image handle stays usable.
                nCode = mNsOCR.Img_OCR(mImgObj, 0, 255, 0)
                If (nCode > &H70000000) Then
                    If nCode > 0 Then
                        mNsOCR.Svr_Destroy(mSvrObj)
                        ShowError(nCode)
                        Exit Sub
                    End If
                End If
                nCode = mNsOCR.Svr_AddPage(mSvrObj, mImgObj, 1)
                If (nCode > &H70000000) Then
                    If nCode > 0 Then
                        mNsOCR.Svr_Destroy(mSvrObj)
                        ShowError(nCode)
                        Exit Sub
                    End If
                End If
            Next
            ' With bPedirNombre the engine writes cRutaSave itself; otherwise the document is
            ' built in memory and written only when the save code is below &H70000000.
            If bPedirNombre Then
                nCode = mNsOCR.Svr_SaveToFile(mSvrObj, cRutaSave)
            Else
                Dim nBuf() As Byte = New Byte() {}
                nCode = mNsOCR.Svr_SaveToMemory(mSvrObj, nBuf)
                If (nCode < &H70000000) Then
                    File.WriteAllBytes(cRutaSave, nBuf)

                End If
                nBuf = Nothing
            End If
            ' Dispose runs whether or not the save succeeded, and the error, if any, is shown
            ' afterwards.
            Dispose()
            If (nCode > &H70000000) Then
                If nCode > 0 Then
                    ShowError(nCode)
                    Exit Sub
                End If

                Exit Sub
            End If
        Catch ex As Exception
            clsUtils.Logs(ex.Message, mParent.Config.Ruta)
        End Try
    End Sub


    ''' <summary>
    ''' Encodes the image as PNG, OCRs it with the configured languages and returns its text, or
    ''' Nothing on an engine error or exception.
    ''' </summary>
    Public Function GetTextToImg(ByVal oImg As System.Drawing.Image) As String
        Try
            Dim cText As String = ""
            Dim strm As New System.IO.MemoryStream
            oImg.Save(strm, System.Drawing.Imaging.ImageFormat.Png)
            Dim nBuf As Byte() = strm.ToArray()
            Dim nCode As Integer
            For i As Integer = 0 To mParent.Config.pLanguages.Count - 1
                mNsOCR.Cfg_SetOption(mCfgObj, 0, "Languages/" & CType(mParent.Config.pLanguages(i), miItem).Nombre, CType(mParent.Config.pLanguages(i), miItem).Value)
            Next
            ' Saves the Config OCR properties before recognition.
            SaveProperties()
            nCode = mNsOCR.Img_LoadFromMemory(mImgObj, nBuf, nBuf.Length)
            nCode = mNsOCR.Img_OCR(mImgObj, 0, 255, 0)
            If (nCode > &H70000000) Then ShowError(nCode) : Exit Function
            ' Text is taken in exact-copy mode.
            cText = ShowText(True)
            If (nCode > &H70000000) Then ShowError(nCode) : Exit Function
            System.Threading.Thread.Sleep(2000)
            Return cText
        Catch ex As Exception
            clsUtils.Logs(ex.Message & vbNewLine, mParent.Config.Ruta)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads the recognized text of the current image; bExactCopy selects mode 1 in the engine
    ''' call, otherwise mode 0.
    ''' </summary>
    Private Function ShowText(ByVal bExactCopy As Boolean) As String
        Dim strText As String = ""
        Dim n As Integer
        If bExactCopy Then
            n = 1
        Else
            n = 0
        End If
        mNsOCR.Img_GetImgText(mImgObj, strText, n)
        Return strText
    End Function
    ''' <summary>
    ''' Returns the generated PDF as bytes, or Nothing on any failure; an engine failure also shows
    ''' a message box.
    ''' </summary>
    Public Function Save_IMGtoOCRPdf_A(ByRef oImg As System.Drawing.Image, Optional bSoloTexto As Boolean = False) As Byte()
        Try
            Dim strm As New System.IO.MemoryStream
            oImg.Save(strm, System.Drawing.Imaging.ImageFormat.Png)
            ' oImg is passed ByRef, so the caller's image is disposed and its variable is set to
            ' Nothing once the PNG bytes are taken.
            oImg.Dispose()
            oImg = Nothing
            Dim nBuf As Byte() = strm.ToArray()

            Dim nCode As Integer

            strm.Dispose()
            strm.Close()
            ' Languages, Config reload and LoadProperties run before the image is loaded, so the
            ' OCR below uses the current settings.
            For j As Integer = 0 To mParent.Config.pLanguages.Count - 1
                mNsOCR.Cfg_SetOption(mCfgObj, 0, "Languages/" & CType(mParent.Config.pLanguages(j), miItem).Nombre, CType(mParent.Config.pLanguages(j), miItem).Value)
            Next


            mParent.Config.CargaPropiedadesOCR()
            LoadProperties()
            nCode = mNsOCR.Img_LoadFromMemory(mImgObj, nBuf, nBuf.Length)
            ' When bSoloTexto is True the ImageLayer option is set to 0, so only the text layer
            ' is written.
            If Not bSoloTexto Then
                mNsOCR.Cfg_SetOption(mCfgObj, 0, "Saver/PDF/ImageLayer", "1")
            Else
                mNsOCR.Cfg_SetOption(mCfgObj, 0, "Saver/PDF/ImageLayer", "0")
            End If

            mNsOCR.Svr_Create(mCfgObj, 6, mSvrObj)
            mNsOCR.Svr_NewDocument(mSvrObj)

            Dim i As Integer

            ' The upper bound is read once when the loop starts; every page of the loaded PNG is
            ' OCRed and added to one saver document.
            For i = 0 To (mNsOCR.Img_GetPageCount(mImgObj) - 1)
                If (i > 0) Then
                    mNsOCR.Img_SetPage(mImgObj, i)
                End If
                nCode = mNsOCR.Img_OCR(mImgObj, 0, 255, 0)
                ' On failure the saver is destroyed and the image handle is kept, since Dispose is
                ' reached only on success.
                If (nCode > &H70000000) Then mNsOCR.Svr_Destroy(mSvrObj) : ShowError(nCode) : Return Nothing
                nCode = mNsOCR.Svr_AddPage(mSvrObj, mImgObj, 1)
                If (nCode > &H70000000) Then mNsOCR.Svr_Destroy(mSvrObj) : ShowError(nCode) : Return Nothing
            Next
            Dim nBuf2() As Byte = New Byte() {}
            nCode = mNsOCR.Svr_SaveToMemory(mSvrObj, nBuf2)
            If (nCode > &H70000000) Then mNsOCR.Svr_Destroy(mSvrObj) : ShowError(nCode) : Return Nothing


            nBuf = Nothing
            ' Destroys the image and saver after a success, so Inicialize must run before this
            ' instance loads another image.
            Dispose()

            Return nBuf2


        Catch ex As Exception
            clsUtils.Logs(ex.Message & vbNewLine, mParent.Config.Ruta)
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Fills buf and n from the scanner handle and returns the engine code.
    ''' </summary>
    Public Function Scan_Enumerate(ByRef buf As String, ByRef n As Integer) As Integer
        Return mNsOCR.Scan_Enumerate(mScanObj, buf, n)
    End Function

    ''' <summary>
    ''' Scans into the shared image handle, replacing the current image; the return is the engine
    ''' code.
    ''' </summary>
    Public Function Scan_ScanToImg(ByVal n, ByVal flags) As Integer
        Return mNsOCR.Scan_ScanToImg(mScanObj, mImgObj, n, flags)
    End Function

    ''' <summary>
    ''' Scans straight to the file cRuta without touching the image handle.
    ''' </summary>
    Public Function Scan_ScanToFile(ByVal cRuta, ByVal n, ByVal flags) As Integer
        Return mNsOCR.Scan_ScanToFile(mScanObj, cRuta, n, flags)
    End Function
    ''' <summary>
    ''' Replaces the current image with the given encoded bytes; the engine code is not returned.
    ''' </summary>
    Public Sub Img_LoadImageFromMemory(ByVal oImgBytes As Byte())

        mNsOCR.Img_LoadFromMemory(mImgObj, oImgBytes, oImgBytes.Length)

    End Sub
    ''' <summary>
    ''' Writes the current image into oBytes with the given flags and returns the engine code.
    ''' </summary>
    Public Function Img_SaveToMemory(ByRef oBytes As Byte(), ByVal flags As Integer) As Integer
        Return mNsOCR.Img_SaveToMemory(mImgObj, oBytes, 0, flags)
    End Function
    ''' <summary>
    ''' Logs the message to the configured log path and then shows it in a blocking message box.
    ''' </summary>
    Public Sub ShowError(ByVal nCode As Long)
        Dim strError As String = GetError(nCode, True)
        If My.Application.UICulture.ToString <> "es-ES" Then
            strError = GetError(nCode, True)
        Else
            strError = GetError(nCode, True)
        End If
        clsUtils.Logs(strError, mParent.Config.Ruta)
        MsgBox(strError, MsgBoxStyle.Critical, My.Resources.resclsGeneraOCRPDFTitleError)
    End Sub

    ''' <summary>
    ''' Maps a known engine code to a message, English when bTraducir is True and Spanish otherwise;
    ''' an unlisted code such as &amp;H7000000C gives "Error: 1879048204", its decimal value.
    ''' </summary>
    Private Function GetError(ByVal nCode As Long, Optional ByVal bTraducir As Boolean = True) As String
        Dim strError As String = ""
        If bTraducir Then
            strError = "Error in the application: "
            Select Case (nCode)
                Case &H70000000
                    strError &= "The error code offset. If any function returns a value greater " & _
                           "than this constant, it means that the function failed with " & _
                           "some error code."
                Case &H70000001
                    strError &= "The file was not found."
                Case &H70000002
                    strError &= "Cannot load the file."
                Case &H70000003
                    strError &= "Cannot save the file."
                Case &H70000004
                    strError &= "Cannot find or load the 'NsImgLdr.dll' file in the 'Bin' directory."
                Case &H70000005
                    strError &= "There is no such option in the current configuration."
                Case &H70000006
                    strError &= "The Image object must have at least one text block for this operation."
                Case &H70000007
                    strError &= "Cannot find the specified Block object."
                Case &H70000008
                    strError &= "An invalid index was specified."
                Case &H70000009
                    strError &= "An invalid parameter was specified."
                Case &H7000000A
                    strError &= "A general error."
                Case &H7000000B
                    strError &= "An invalid block type was specified."
                Case &H7000000D
                    strError &= "The text block, line, or character is empty."
                Case &H7000000E
                    strError &= "Cannot load the dictionary file (.lng file) or NsSpell.dll."
                Case &H7000000F
                    strError &= "Cannot load the character templates file."
                Case &H70000010
                    strError &= "Not enough memory for the operation."
                Case &H70000011
                    strError &= "GhostScript is required for PDF support, see the PDF Support " & _
                           "section for details."
                Case &H70000012
                    strError &= "GhostScript was unable to start or process the PDF file."
                Case &H70000013
                    strError &= "No image was loaded for OCR."
                Case &H70000014
                    strError &= "Some OCR steps required for this operation were skipped. Call " & _
                           "Img_OCR before this operation."
                Case &H70000015
                    strError &= "The specified block position is out of the image."
                Case &H70000016
                    strError &= "An unexpected exception! Please contact us if you get this error."
                Case &H70000017
                    strError &= "The operation is prohibited. Refer to the function documentation " & _
                           "for details."
                Case &H70000018
                    strError &= "There is no default scanning device."
                Case &H70000019
                    strError &= "The function is not applicable for this block type."
                Case &H7000001A
                    strError &= "Cannot find or load the 'NsBars.dll' file in the 'Bin' directory."
                Case &H7000001B
                    strError &= "The operation has not been finished yet."
                Case &H7000001C
                    strError &= "The operation was cancelled."
                Case &H7000001D
                    strError &= "Too many languages were selected for recognition (more than 8)."
                Case &H7000001E
                    strError &= "The operation takes too much time. See the 'Main/Timeout' option."
                Case &H7000001F
                    strError &= "Cannot load Asian module 'asian.dll'."
                Case &H70000020
                    strError &= "Cannot load '.lng' file from 'asian' folder."
                Case &H71000000
                    strError &= "An invalid object was specified."
                Case &H71000001
                    strError &= "Too many objects were created. Probably you create new objects " & _
                           "with the XXX_Create function in a loop, but do not release them " & _
                           "with the XXX_Destroy function."
                Case &H71000002
                    strError &= "Cannot find or load the 'NSOCR.dll' file."
                Case &H71000003
                    strError &= "A limitation of the trial version."
                Case Else
                    strError &= "Error: " & nCode.ToString
            End Select
        Else
            strError = "Error en la aplicación: "
            Select Case (nCode)
                Case &H70000000
                    strError &= "The error code offset. If any function returns a value greater " & _
                           "than this constant, it means that the function failed with " & _
                           "some error code."
                Case &H70000001
                    strError &= "El archivo no fue encontrado."
                Case &H70000002
                    strError &= "No se puede cargar el fichero."
                Case &H70000003
                    strError &= "No se puede guardar el fichero."
                Case &H70000004
                    strError &= "No se encontro o se pudo cargar la libreria 'NsImgLdr.dll' en el directorio 'Bin'."
                Case &H70000005
                    strError &= "No existe tal opción en la configuración actual."
                Case &H70000006
                    strError &= "El objeto Image debe tener al menos un bloque de texto para esta operación."
                Case &H70000007
                    strError &= "No se puede encontrar el bloque especificado."
                Case &H70000008
                    strError &= "Se ha especificado un índice no válido."
                Case &H70000009
                    strError &= "Se ha especificado un parametro no válido."
                Case &H7000000A
                    strError &= "Error general."
                Case &H7000000B
                    strError &= "Se ha especificado un tipo de bloque no válido."
                Case &H7000000D
                    strError &= "El bloque de texto, línea o carácter está vacío."
                Case &H7000000E
                    strError &= "No se puede cargar el archivo de diccionario (archivo .lng) o NsSpell.dll."
                Case &H7000000F
                    strError &= "No se puede cargar el archivo de plantillas de caracteres."
                Case &H70000010
                    strError &= "No hay suficiente memoria para la operación."
                Case &H70000011
                    strError &= "GhostScript es necesario para la compatibilidad con PDF, consulte" & _
                           " la sección de soporte de PDF para más detalles."
                Case &H70000012
                    strError &= "GhostScript no pudo iniciar o procesar el archivo PDF."
                Case &H70000013
                    strError &= "No se ha cargado ninguna imagen para OCR."
                Case &H70000014
                    strError &= "Se omitieron algunos pasos de OCR requeridos para esta operación. Llame a " & _
                           "Img_OCR antes de esta operación."
                Case &H70000015
                    strError &= "La posición de bloque especificada está fuera de la imagen."
                Case &H70000016
                    strError &= "¡Una excepción inesperada! Contacte con nosotros por favor si usted recibio este error."
                Case &H70000017
                    strError &= "La operación está prohibida. " & _
                           "Consulte la documentación de la función para obtener más detalles."
                Case &H70000018
                    strError &= "No hay un dispositivo de escaneo predeterminado."
                Case &H70000019
                    strError &= "La función no es aplicable para este tipo de bloque."
                Case &H7000001A
                    strError &= "No se puede encontrar o cargar el archivo 'NsBars.dll' en el directorio 'Bin'."
                Case &H7000001B
                    strError &= "La operación aún no ha terminado."
                Case &H7000001C
                    strError &= "La operación fue cancelada."
                Case &H7000001D
                    strError &= "Demasiados idiomas fueron seleccionados para el reconocimiento " & _
                           "(más de 8)."
                Case &H7000001E
                    strError &= "La operación lleva demasiado tiempo.."
                Case &H7000001F
                    strError &= "No se puede cargar módulo asiático 'asian.dll'."
                Case &H70000020
                    strError &= "No se puede cargar el archivo '.lng' desde la carpeta 'asian'."
                Case &H71000000
                    strError &= "Se ha especificado un objeto no válido."
                Case &H71000001
                    strError &= "Se crearon demasiados objetos. Probablemente cree objetos nuevos " & _
                           "con la función XXX_Create en un bucle, pero no los libere con " & _
                           "la función XXX_Destroy."
                Case &H71000002
                    strError &= "No se puede encontrar o cargar el archivo 'NSOCR.dll'."
                Case &H71000003
                    strError &= "Una limitación de la versión de prueba."
                Case Else
                    strError &= "Error: " & nCode.ToString
            End Select
        End If
        Return strError

    End Function
    ''' <summary>
    ''' Deletes the temp TIFF; FileInfo.Delete does nothing when the file is absent.
    ''' </summary>
    Public Sub RemoveImgScan()
        Dim oImg As New System.IO.FileInfo(m_cRutaTiffTemp)
        oImg.Delete()
    End Sub
    ''' <summary>
    ''' Starts a multi-frame file: the first frame is written with Save using encoder index 3 and
    ''' two parameters; AppendImageTiff and then CloseTiff must follow on the same tiff object.
    ''' </summary>
    Public Sub CreateTiff(ByRef tiff As System.Drawing.Image, ByVal filenameTiff As String)
        Dim info As ImageCodecInfo = ImageCodecInfo.GetImageEncoders()(3)
        Dim enc As Encoder = Encoder.SaveFlag
        Dim ep As EncoderParameters = New EncoderParameters(2)
        ep.Param(0) = New EncoderParameter(enc, 18L)
        ep.Param(1) = New EncoderParameter(Encoder.Compression, 2L)
        tiff.Save(filenameTiff, info, ep)
        ep.Dispose()
        ep = Nothing
        enc = Nothing
        info = Nothing
    End Sub

    ''' <summary>
    ''' Adds oImg as the next frame through SaveAdd on the tiff object opened by CreateTiff; the
    ''' file name is fixed by that first save.
    ''' </summary>
    Public Sub AppendImageTiff(ByRef tiff As System.Drawing.Image, ByVal filenameTiff As String, ByVal oImg As System.Drawing.Image)
        Dim info As ImageCodecInfo = ImageCodecInfo.GetImageEncoders()(3)
        Dim enc As Encoder = Encoder.SaveFlag
        Dim ep As EncoderParameters = New EncoderParameters(2)
        ep.Param(0) = New EncoderParameter(enc, 23L)
        ep.Param(1) = New EncoderParameter(Encoder.Compression, 2L)
        tiff.SaveAdd(oImg, ep)
        ep.Dispose()
        ep = Nothing
        enc = Nothing
        info = Nothing
    End Sub

    ''' <summary>
    ''' Ends the multi-frame file with a final SaveAdd carrying only encoder parameters, then
    ''' disposes the image and, since tiff is ByRef, sets the caller's variable to Nothing.
    ''' </summary>
    Public Sub CloseTiff(ByRef tiff As System.Drawing.Image)
        Dim enc As Encoder = Encoder.SaveFlag
        Dim ep As EncoderParameters = New EncoderParameters(2)
        ep.Param(0) = New EncoderParameter(enc, 20L)
        ep.Param(1) = New EncoderParameter(Encoder.Compression, 2L)
        tiff.SaveAdd(ep)
        ep.Dispose()
        ep = Nothing
        enc = Nothing
        tiff.Dispose()
        tiff = Nothing
    End Sub

End Class
