''' <summary>
''' Lets the user view and edit the OCR settings held in the Config of a shared application object.
''' On load, each numeric flag is shown as a checkbox that is ticked only when the value reads as
''' "1". Five text boxes show string settings unchanged. OK writes every control back into Config,
''' with each checkbox stored as 1 or 0 and the text copied as typed, then saves and closes. Cancel
''' and the title bar close button close the form without writing anything. The caller must assign
''' pApplication before the form loads.
''' </summary>
Public Class frmOptions
    ''' <summary>
    ''' Holds the application whose Config this form reads and writes. It is Nothing until
    ''' pApplication is set, and Load would then fail on its first Config access.
    ''' </summary>
    Private mApplication As ellaLia.Application

    ''' <summary>
    ''' Must be set by the caller before the form is shown, because the Load handler reads
    ''' mApplication.Config right away.
    ''' </summary>
    Public Property pApplication() As ellaLia.Application
        Get
            Return mApplication
        End Get
        Set(ByVal value As ellaLia.Application)
            mApplication = value
        End Set
    End Property

    ''' <summary>
    ''' Copies Config into the controls so the form opens showing the current settings.
    ''' </summary>
    Private Sub frmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        LtTitleBar1.Titulo = My.Resources.resTitleOpcionesOCR

        ' Reused for every setting: flags go through CStr, and string settings are placed in it
        ' before being copied to their text boxes.
        Dim myString As String = ""

        'find barcodes
        myString = CStr(mApplication.Config.FindBarcodes)
        ' Only a value that converts to exactly "1" ticks the box. For example, a stored 2 or -1
        ' gives "2" or "-1" and leaves it unchecked, so pressing OK later saves it back as 0.
        If myString = "1" Then
            cbFindBarcodes.Checked = True
        Else
            cbFindBarcodes.Checked = False
        End If

        'image inversion
        myString = CStr(mApplication.Config.Inversion)
        If myString = "1" Then
            cbImgInversion.Checked = True
        Else
            cbImgInversion.Checked = False
        End If

        'detect inversion
        myString = CStr(mApplication.Config.DetectInversion)
        If myString = "1" Then
            cbZonesInversion.Checked = True
        Else
            cbZonesInversion.Checked = False
        End If

        'deskew
        myString = CStr(mApplication.Config.SkewAngle)
        ' SkewAngle is handled as an on/off flag here, like the other flags: 1 ticks the deskew
        ' box and anything else clears it.
        If myString = "1" Then
            cbDeskew.Checked = True
        Else
            cbDeskew.Checked = False
        End If

        'auto rotation
        myString = CStr(mApplication.Config.AutoRotate)
        If myString = "1" Then
            cbRotation.Checked = True
        Else
            cbRotation.Checked = False
        End If

        'noise filtering
        myString = CStr(mApplication.Config.NoiseFilter)
        If myString = "1" Then
            cbImgNoiseFilter.Checked = True
        Else
            cbImgNoiseFilter.Checked = False
        End If

        'line removal
        myString = CStr(mApplication.Config.RemoveLines)
        If myString = "1" Then
            cbRemoveLines.Checked = True
        Else
            cbRemoveLines.Checked = False
        End If

        'gray mode
        myString = CStr(mApplication.Config.GrayMode)
        If myString = "1" Then
            cbGrayMode.Checked = True
        Else
            cbGrayMode.Checked = False
        End If

        'fast mode
        myString = CStr(mApplication.Config.FastMode)
        If myString = "1" Then
            cbFastMode.Checked = True
        Else
            cbFastMode.Checked = False
        End If

        'bin twice
        myString = CStr(mApplication.Config.BinTwice)
        If myString = "1" Then
            cbBinTwice.Checked = True
        Else
            cbBinTwice.Checked = False
        End If

        'correct mixed
        myString = CStr(mApplication.Config.CorrectMixed)
        If myString = "1" Then
            cbCorrectMixed.Checked = True
        Else
            cbCorrectMixed.Checked = False
        End If

        'use dictionary
        myString = CStr(mApplication.Config.UseDictionary)
        If myString = "1" Then
            cbDictionary.Checked = True
        Else
            cbDictionary.Checked = False
        End If

        'one column
        myString = CStr(mApplication.Config.OneColumn)
        If myString = "1" Then
            cbOneColumn.Checked = True
        Else
            cbOneColumn.Checked = False
        End If

        'enabled chars
        myString = mApplication.Config.EnabledChars
        ' String settings skip the "1" test and appear exactly as stored, so the user sees and
        ' edits the raw text.
        edEnabledChars.Text = myString

        'disabled chars
        myString = mApplication.Config.DisabledChars
        edDisabledChars.Text = myString

        'simple threshold
        myString = mApplication.Config.SimpleThr
        ' The threshold, text quality and PDF DPI values are also shown as raw text. Nothing
        ' checks them here or in bkOK_Click.
        edBinThreshold.Text = myString

        'text quality
        myString = mApplication.Config.TextQual
        edTextQual.Text = myString

        'pdf dpi
        myString = mApplication.Config.PdfDPI
        edPDFDPI.Text = myString

    End Sub

    ''' <summary>
    ''' Writes every control back into Config, then saves and closes the form. All assignments
    ''' finish before GuardaPropiedadesOCR runs, so the save sees the complete set of new values.
    ''' </summary>
    Private Sub bkOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bkOK.Click
        Dim myString As String

        'find barcodes
        If (cbFindBarcodes.Checked = True) Then
            myString = "1"
        Else
            myString = "0"
        End If
        ' myString is always "1" or "0" at this point, so CInt stores 1 or 0 and the conversion
        ' cannot fail. The same holds for each flag below.
        mApplication.Config.FindBarcodes = CInt(myString)

        'image inversion
        If (cbImgInversion.Checked = True) Then
            myString = "1"
        Else
            myString = "0"
        End If
        mApplication.Config.Inversion = CInt(myString)

        'detect inversion
        If (cbZonesInversion.Checked = True) Then
            myString = "1"
        Else
            myString = "0"
        End If
        mApplication.Config.DetectInversion = CInt(myString)

        'deskew
        If (cbDeskew.Checked = True) Then
            myString = "1"
        Else
            myString = "0"
        End If
        ' Unticking deskew stores 0 in SkewAngle and ticking it stores 1. This matches the test in
        ' the Load handler, so the value survives a reopen.
        mApplication.Config.SkewAngle = CInt(myString)

        'auto rotation
        If (cbRotation.Checked = True) Then
            myString = "1"
        Else
            myString = "0"
        End If
        mApplication.Config.AutoRotate = CInt(myString)

        'noise filtering
        If (cbImgNoiseFilter.Checked = True) Then
            myString = "1"
        Else
            myString = "0"
        End If
        mApplication.Config.NoiseFilter = CInt(myString)

        'line removal
        If (cbRemoveLines.Checked = True) Then
            myString = "1"
        Else
            myString = "0"
        End If
        mApplication.Config.RemoveLines = CInt(myString)

        'gray mode
        If (cbGrayMode.Checked = True) Then
            myString = "1"
        Else
            myString = "0"
        End If
        mApplication.Config.GrayMode = CInt(myString)

        'fast mode
        If (cbFastMode.Checked = True) Then
            myString = "1"
        Else
            myString = "0"
        End If
        mApplication.Config.FastMode = CInt(myString)

        'bin twice
        If (cbBinTwice.Checked = True) Then
            myString = "1"
        Else
            myString = "0"
        End If
        mApplication.Config.BinTwice = CInt(myString)

        'correct mixed
        If (cbCorrectMixed.Checked = True) Then
            myString = "1"
        Else
            myString = "0"
        End If
        mApplication.Config.CorrectMixed = CInt(myString)

        'use dictionary
        If (cbDictionary.Checked = True) Then
            myString = "1"
        Else
            myString = "0"
        End If
        mApplication.Config.UseDictionary = CInt(myString)

        'one column
        If (cbOneColumn.Checked = True) Then
            myString = "1"
        Else
            myString = "0"
        End If
        mApplication.Config.OneColumn = CInt(myString)

        'enabled chars
        mApplication.Config.EnabledChars = edEnabledChars.Text

        'disabled chars
        mApplication.Config.DisabledChars = edDisabledChars.Text

        'simple threshold
        mApplication.Config.SimpleThr = edBinThreshold.Text

        'text quality
        mApplication.Config.TextQual = edTextQual.Text

        'pdf dpi
        mApplication.Config.PdfDPI = edPDFDPI.Text

        'guarda las propiedades OCR
        mApplication.Config.GuardaPropiedadesOCR()

        ' Closing only after the save means the form goes away even if the typed text values were
        ' never validated.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Closes the form without touching Config, so every edit made in the form is discarded.
    ''' </summary>
    Private Sub bkCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bkCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The custom title bar's close button acts like Cancel and leaves Config unchanged.
    ''' </summary>
    Private Sub LtTitleBar1_btnCerrar(ByVal sender As Object, ByVal e As EventArgs) Handles LtTitleBar1.btnCerrar
        Me.Close()
    End Sub
End Class
