' Builds an input control from a label, a text box and a button that edits one field according to
' TipoDato: text, NIF, dates, times, numbers, money, IBAN or mail. KeyPress and KeyDown filter
' keystrokes for each type. Entering the text box strips thousands dots, and leaving the control
' runs ValidaDato and then FormateaDato. ValidaDato records any problem in the public mError
' field; the Leave and button handlers show it through Box3AError, reset it to SinError and take
' the focus back. Value turns the text into a typed value through fnValor, and the button opens a
' pop-up calendar, starts a mailto link or validates the field.
Imports System.Threading
Public Class LTBox
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' KeyPress, ValidaDato, FormateaDato and fnValor branch on these values. Web and NumeroTexto
    ''' have no branch of their own in this class, so they get no key filtering and fnValor returns
    ''' their text unchanged.
    ''' </summary>
    Public Enum enumTipoDato
        'Tipo de datos
        Texto = 0
        NIF = 1
        Fecha = 2
        Moneda = 3
        Numero = 4
        Web = 5
        Mail = 6
        NumeroTexto = 7
        Hora = 8
        FechaCalendario = 9
        IBAN = 10
        Entero = 11
        TipoNumeric = 12
    End Enum

    '-----Enumeración de errores-----
    Public Enum Err3ABox
        SinError = 0
        FechaNoValida = -2147221304
        NifNoValido
        BajoMinimo
        SobreMaximo
        LongitudMinima
        CaracterNoValido
        ErrorExterno
        CodigoInexistente = -2147221297
        HoraNoValida
        IBANNoValido
    End Enum

    ''' <summary>
    ''' LTButton_Click fills Calendario and FormCalendar with the pop-up calendar.
    ''' CambioFechaCalendario, SalirFechaCalendario and the Escape key close the pop-up through
    ''' these fields.
    ''' </summary>
    Dim mCalendarioVisible As Boolean = False
    Dim Calendario As MonthCalendar
    Dim FormCalendar As Form

#Region "Declaraciones Propiedades"
    ''' <summary>
    ''' These events relay the inner controls' events so a host form can subscribe to the user
    ''' control. For the txt events, sender is the inner text box, not this control.
    ''' </summary>
    Public Event btnClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event txtLostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event txtTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event txtKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event txtKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Public Event txtDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event txtClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event txtEnter(ByVal sender As Object, ByVal e As System.EventArgs)

    ' Variables para código objeto --------------
    Public mError As Err3ABox = Err3ABox.SinError
    Private mCambFormato As Boolean = False
    ''' <summary>
    ''' Chooses every type-specific branch in the class; left unset it holds Texto (0).
    ''' </summary>
    Private mTipoDato As enumTipoDato
    Private mbotonEnabled As Boolean = False
    Private mbotonVisible As Boolean = False
    Private mbotonText As String = ""
    'Variables de propiedades Etiqueta
    Private mlabel As String = "label"
    ''' <summary>
    ''' A .NET format string applied by FormateaDato to dates and numbers and by fnFormateaHora and
    ''' fnValidaHora to times. When it is empty, dates become dd/MM/yyyy, times HH:mm, and numbers
    ''' are left as typed.
    ''' </summary>
    Private mFormato As String = ""
    ''' <summary>
    ''' Digits allowed after the comma. KeyPress enforces it and EstableceMaxLenght counts it.
    ''' </summary>
    Private mDecimales As Integer = 0
    ''' <summary>
    ''' ValidaDato compares this with the text length, even for an empty field, so a value of 1
    ''' makes the field required ("Debe rellenar el Campo").
    ''' </summary>
    Private mLongMin As Integer = 0
    Private mNegativos As Boolean = False
    Private mMayusculas As Boolean = False
    ''' <summary>
    ''' For text types this is the maximum length. For numeric types it is the maximum number of
    ''' integer digits, and fnCero uses it as the padding width.
    ''' </summary>
    Private mCaracteres As Integer = 0
    Private mCeroVisible As Boolean = False
    ''' <summary>
    ''' The bounds and the default are kept as strings and read per type in ValidaDato: as dates, as
    ''' minutes for Hora, or through fnValor for the other types.
    ''' </summary>
    Private mValMin As String = ""
    Private mValMax As String = ""
    ''' <summary>
    ''' ValidaDato writes this into an empty box. The word "fecha" (any case) is replaced by today's
    ''' date, and the replacement is stored back here.
    ''' </summary>
    Private mValDef As String = ""
    Private mSelStart As Integer
    Private mAutoSalto As Boolean
    Private mImagenLayout As ImageLayout = ImageLayout.Stretch
    Private mImagen As Image
    Private mMultilinea As Boolean = False
    Private mPasswordChar As String = ""

    ''' <summary>
    ''' The Text getter refreshes this from the text box on every read.
    ''' </summary>
    Private mText As String = ""
    ''' <summary>
    ''' Holds the formatted text from the last Value assignment; the Value getter recomputes from
    ''' the text box and does not read it.
    ''' </summary>
    Private mValue As Object
    Private mTextBoxForeColor As Color = Color.Black
    Private mTextBoxBackColor As Color = Color.White
    Private mTextBoxBorderColor As Color = Color.Black
    ''' <summary>
    ''' Used as the text box back colour while Enabled is False or SoloLectura is True.
    ''' </summary>
    Private mTextBoxDisableColor As Color = Color.White
    Private mTextBoxBorderStyle As BorderStyle = BorderStyle.FixedSingle
    Private mTextBoxAlign As HorizontalAlignment = HorizontalAlignment.Left
    Private mTextBoxSelectionStart As Integer
    Private mTextBoxSelectionLength As Integer

    Private mButtonFlatStyle As FlatStyle = FlatStyle.Flat
    ''' <summary>
    ''' Backs the Enabled property that hides the base one. It only changes the label colour and the
    ''' inner text box, and leaves the button and the user control's own Enabled state as they are.
    ''' </summary>
    Private mEnabled As Boolean = True
    Private mField As String = ""
    Private mAdaptaCCC As Boolean = False
    Private mLabelAutoSize As Boolean = True
    Private mLabelWidth As Integer = 100
    Private mSoloLectura As Boolean = False


#End Region
    ''' <summary>
    ''' When set, FormateaDato pads the text with zeros to mCaracteres digits through fnCero before
    ''' any type formatting.
    ''' </summary>
    Private m_Ceros As Boolean
    ''' <summary>
    ''' Raised while FormateaDato and the Hora branch of ValidaDato write into the text box
    ''' themselves, and lowered again afterward.
    ''' </summary>
    Private blnNoChange As Boolean
    ''' <summary>
    ''' fnValor puts a "0" in front of a numeric text that starts with this character; LeeSeparador
    ''' sets it to a comma.
    ''' </summary>
    Private Separator As String
    Private blnChange As Boolean

#Region "Declaraciones"
    ' Indicamos si un cambio se ha iniciado o no 
    Private blnClick As Boolean
    Private blnTecla As Boolean
    ' Controles que se hacen máscara 
    Private m_Locked As Boolean
    Private Const LETNUM As String = _
        "ABCDEFGHIJKLMNÑOPQRSTUVWXYZ" & _
        "0123456789"


#End Region

#Region "Propiedades"

    Private Property Erro3() As Err3ABox
        Get
            Erro3 = mError
        End Get
        Set(ByVal vNewValue As Err3ABox)
            mError = vNewValue
        End Set
    End Property

    Private Property CambFormato() As Boolean
        Get
            CambFormato = mCambFormato
        End Get
        Set(ByVal vNewValue As Boolean)
            mCambFormato = vNewValue
        End Set
    End Property


    ''' <summary>
    ''' RefreshProperties.All makes the designer re-read every property after TipoDato changes.
    ''' </summary>
    <System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.All)>
    <System.ComponentModel.NotifyParentProperty(True)> _
    Public Property TipoDato() As enumTipoDato
        Get
            TipoDato = mTipoDato
        End Get
        'Tipo de datos
        Set(ByVal vNewValue As enumTipoDato)
            mTipoDato = vNewValue
            ' The calendar image is supplied only if the button is already enabled and visible and
            ' has no image. Set botonEnabled and botonVisible before TipoDato, or the icon is not
            ' assigned.
            If mTipoDato = enumTipoDato.FechaCalendario Then
                If botonEnabled And botonVisible And Imagen Is Nothing Then
                    Imagen = My.Resources.imgcalendario
                End If
            End If
        End Set
    End Property
    Public Property botonEnabled() As Boolean
        Get
            botonEnabled = mbotonEnabled
        End Get
        Set(ByVal vNewValue As Boolean)
            mbotonEnabled = vNewValue
            LTButton.Enabled = mbotonEnabled
        End Set
    End Property
    Public Property botonVisible() As Boolean
        Get
            botonVisible = mbotonVisible
        End Get
        Set(ByVal vNewValue As Boolean)
            mbotonVisible = vNewValue
            LTButton.Visible = mbotonVisible
        End Set
    End Property
    Public Property botonTexto() As String
        Get
            botonTexto = mbotonText
        End Get
        Set(ByVal vNewValue As String)
            mbotonText = vNewValue
            LTButton.Text = mbotonText
        End Set
    End Property
    'Establece la etiqueta del campo de entrada 
    <System.ComponentModel.Localizable(True)> _
    Public Property label() As String
        Get
            label = mlabel
        End Get
        Set(ByVal vNewValue As String)
            mlabel = vNewValue
            LTLabel.Text = vNewValue
        End Set
    End Property


    ' Establece el tipo de formato a adoptar 
    <System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
    Public Property Formato() As String
        Get
            Formato = mFormato
        End Get
        Set(ByVal vNewValue As String)
            mFormato = vNewValue
        End Set
    End Property

    ' Establece el número de decimales que se admite 
    <System.ComponentModel.RefreshProperties(System.ComponentModel.RefreshProperties.Repaint)> _
    Public Property Decimales() As Integer
        Get
            Decimales = mDecimales
        End Get
        Set(ByVal vNewValue As Integer)
            mDecimales = vNewValue
            ' Decimales, Negativos and Caracteres all feed EstableceMaxLenght, so the text box
            ' limit follows whichever of them changed last.
            EstableceMaxLenght()
        End Set
    End Property

    ' Establece la longitud mínima del campo 
    Public Property LongMin() As Integer
        Get
            LongMin = mLongMin
        End Get
        Set(ByVal vNewValue As Integer)
            mLongMin = vNewValue
        End Set
    End Property

    ' Establece si el campo admite números negativos 
    Public Property Negativos() As Boolean
        Get
            Negativos = mNegativos
        End Get
        Set(ByVal vNewValue As Boolean)
            mNegativos = vNewValue
            EstableceMaxLenght()
        End Set
    End Property

    ' Indica que al escribir las letras aparecerán en mayúsculas 
    Public Property Mayusculas() As Boolean
        Get
            Mayusculas = mMayusculas
        End Get
        Set(ByVal vNewValue As Boolean)
            mMayusculas = vNewValue
        End Set
    End Property

    ' Establece el máximo número de carácteres que admite el campo.
    '
    ' Notas:
    ' [1] Alfanumérico: Establece el número de máximo de carácteres
    '
    ' [2] Númerico: Establece el número de enteros (No incluir coma,
    '     decimales ni símbolo negativo)           

    <System.ComponentModel.Description("Establece el máximo numero de carácteres que admite el campo. Númerico : Establece el número de enteros (No incluir coma, decimales ni símbolo negativo)")>
    Public Property Caracteres() As Integer
        Get
            Caracteres = mCaracteres
        End Get
        Set(ByVal vNewValue As Integer)
            mCaracteres = vNewValue
            EstableceMaxLenght()
        End Set
    End Property

    ' Indica que los ceros que compongan el campo serán visibles 
    ' (Para la validación SoloCeros debe ser True) 
    Public Property CeroVisible() As Boolean
        Get
            CeroVisible = mCeroVisible
        End Get
        Set(ByVal vNewValue As Boolean)
            mCeroVisible = vNewValue
        End Set
    End Property

    ' Indica el valor mínimo que se admite dentro del control 
    Public Property ValMin() As String
        Get
            ValMin = mValMin
        End Get
        Set(ByVal vNewValue As String)
            mValMin = vNewValue
        End Set
    End Property

    ' Indica el valor máximo que se admite dentro del control 
    Public Property ValMax() As String
        Get
            ValMax = mValMax
        End Get
        Set(ByVal vNewValue As String)
            mValMax = vNewValue
        End Set
    End Property

    ' Indica el valor por defecto que presentará el control 
    Public Property ValDef() As String
        Get
            ValDef = mValDef
        End Get
        Set(ByVal vNewValue As String)
            mValDef = vNewValue
        End Set
    End Property

    Private Property SelStart() As Integer
        Get
            SelStart = mSelStart
        End Get
        Set(ByVal vNewValue As Integer)
            mSelStart = vNewValue
        End Set
    End Property

    ' Activa el salto automático cursor-campo siguiente 
    Public Property AutoSalto() As Boolean
        Get
            AutoSalto = mAutoSalto
        End Get
        Set(ByVal vNewValue As Boolean)
            mAutoSalto = vNewValue
        End Set
    End Property
    Public Property ImagenLayout As ImageLayout
        Get
            ImagenLayout = mImagenLayout
        End Get
        Set(value As ImageLayout)
            mImagenLayout = value
            LTButton.BackgroundImageLayout = value
        End Set
    End Property
    Public Property Imagen As Image
        Get
            Imagen = mImagen
        End Get
        Set(value As Image)
            mImagen = value
            LTButton.BackgroundImage = value
        End Set
    End Property
    Public Property Multilinea As Boolean

        Get
            Multilinea = mMultilinea
        End Get
        Set(value As Boolean)
            mMultilinea = value
            LTTextbox.Multiline = mMultilinea
        End Set
    End Property
    Public Property PasswordChar As String
        Get
            PasswordChar = mPasswordChar
        End Get
        Set(value As String)
            mPasswordChar = value
            ' CChar keeps only the first character of the string.
            LTTextbox.PasswordChar = CChar(mPasswordChar)
        End Set
    End Property
    <System.ComponentModel.Browsable(True)>
    Public Overrides Property Text As String
        Get
            ' Reads the text box every time, so the result is whatever is typed now. Unlike the
            ' Value setter, the setter writes raw text without formatting.
            mText = LTTextbox.Text.ToString
            Text = mText
        End Get
        Set(value As String)
            mText = value
            LTTextbox.Text = mText
        End Set
    End Property
    <System.ComponentModel.Browsable(False)>
    Public Property Value As Object
        Get
            ' Recomputed on each read through fnValor. For dates and times that call can rewrite
            ' the text box while reading. For example, a Moneda text "1.234,50" loses its dots,
            ' and CDec parses "1234,50" with the current culture.
            Value = fnValor(LTTextbox.Text)
        End Get
        Set(NewValue As Object)
            ' DBNull leaves the box untouched. Any other value is written and then formatted at
            ' once by FormateaDato, so assigning Value shows the formatted form, while assigning
            ' Text does not.
            If NewValue IsNot DBNull.Value Then
                LTTextbox.Text = NewValue
                FormateaDato()
                mValue = LTTextbox.Text
            End If
        End Set
    End Property

    Public Property TextBoxForeColor As Color
        Get
            TextBoxForeColor = mTextBoxForeColor
        End Get
        Set(value As Color)
            mTextBoxForeColor = value
            LTTextbox.ForeColor = mTextBoxForeColor
        End Set
    End Property
    Public Property TextBoxBackColor As Color
        Get
            TextBoxBackColor = mTextBoxBackColor
        End Get
        Set(value As Color)
            mTextBoxBackColor = value
            LTTextbox.BackColor = TextBoxBackColor
        End Set
    End Property
    Public Property TextBoxBorderColor As Color
        Get
            TextBoxBorderColor = mTextBoxBorderColor
        End Get
        Set(value As Color)
            mTextBoxBorderColor = value
            LTTextbox.BorderColor = value
        End Set
    End Property
    Public Property TextBoxDisableColor As Color

        Get
            TextBoxDisableColor = mTextBoxDisableColor
        End Get
        Set(value As Color)
            ' Stores the colour only; it appears the next time Enabled or SoloLectura is set.
            mTextBoxDisableColor = value
        End Set
    End Property
    Public Property TextBoxBorderStyle As BorderStyle
        Get
            TextBoxBorderStyle = mTextBoxBorderStyle
        End Get
        Set(value As BorderStyle)
            mTextBoxBorderStyle = value
            LTTextbox.BorderStyle = mTextBoxBorderStyle
        End Set
    End Property
    Public Property TextBoxAlign As HorizontalAlignment
        Get
            TextBoxAlign = mTextBoxAlign
        End Get
        Set(value As HorizontalAlignment)

            mTextBoxAlign = value
            LTTextbox.TextAlign = value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)>
    Public Property TexboxSelectionStart As Integer
        Get
            TexboxSelectionStart = LTTextbox.SelectionStart
        End Get
        Set(value As Integer)
            LTTextbox.SelectionStart = value
        End Set
    End Property
<System.ComponentModel.Browsable(False)>
    Public Property TextBoxSelectionLength As Integer
        Get
            TextBoxSelectionLength = LTTextbox.SelectionLength
        End Get
        Set(value As Integer)
            LTTextbox.SelectionLength = value
        End Set
    End Property
    Public Property ButtonFlatStyle As FlatStyle
        Get
            ButtonFlatStyle = mButtonFlatStyle
        End Get
        Set(value As FlatStyle)
            mButtonFlatStyle = value
            LTButton.FlatStyle = mButtonFlatStyle
        End Set
    End Property
    ''' <summary>
    ''' Overloads hides Control.Enabled, so code holding this control as a plain Control still
    ''' reaches the base property, not this one.
    ''' </summary>
    Public Overloads Property Enabled As Boolean
        Get
            Enabled = mEnabled
        End Get
        Set(ByVal value As Boolean)
            mEnabled = value
            lexbox_EnabledChanged()
        End Set
    End Property


    Public Property Field As String
        Get
            Field = mField
        End Get
        Set(ByVal value As String)
            mField = value
        End Set
    End Property


    <System.ComponentModel.Browsable(False)>
    Public Property AdaptaCCC As Boolean
        Get
            AdaptaCCC = mAdaptaCCC
        End Get
        Set(value As Boolean)
            mAdaptaCCC = value
            ' False docks the text box to fill the control and brings it to the front.
            If value = True Then
                AdaptarControlCCC()
            Else
                LTTextbox.BringToFront()
                LTTextbox.Dock = DockStyle.Fill
            End If
        End Set

    End Property
    Public Property LabelAutoSize As Boolean
        Get
            LabelAutoSize = mLabelAutoSize
        End Get
        Set(value As Boolean)
            mLabelAutoSize = value
            LTLabel.AutoSize = mLabelAutoSize
        End Set
    End Property
    Public Property LabelWidth As Integer
        Get
            LabelWidth = mLabelWidth
        End Get
        Set(value As Integer)
            mLabelWidth = value
            LTLabel.Width = mLabelWidth
        End Set
    End Property
    Public Property SoloLectura As Boolean
        Get
            SoloLectura = mSoloLectura
        End Get
        Set(value As Boolean)
            mSoloLectura = value
            ' Read-only also makes ValidaDato return at once, and makes the button ignore clicks
            ' when the type is FechaCalendario.
            LTTextbox.ReadOnly = value
            If value Then
                LTTextbox.BackColor = TextBoxDisableColor

            Else
                LTTextbox.BackColor = TextBoxBackColor

            End If
        End Set
    End Property
    Private Sub LTTextbox_Click(sender As Object, e As EventArgs) _
Handles LTTextbox.Click
        ' Each click strips the thousands dots that FormateaDato added, so numeric editing always
        ' works on the bare number.
        QuitaFormato()
        RaiseEvent txtClick(sender, e)
    End Sub

    Private Sub LTTextbox_Enter(sender As Object, e As EventArgs) _
Handles LTTextbox.Enter
        ' The dots are removed before SelectAll, so the whole bare value is selected and the next
        ' typed key replaces it.
        QuitaFormato()
        LTTextbox.SelectAll()
        RaiseEvent txtEnter(sender, e)
    End Sub


    ''' <summary>
    ''' Filters each typed character by TipoDato. Clearing e.Handled lets the key through, setting
    ''' it drops the key, and assigning e.KeyChar replaces the character before the box receives it.
    ''' Types with no Case branch receive every key unchanged.
    ''' </summary>
    Private Sub LTTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) _
Handles LTTextbox.KeyPress
        Dim Cadena() As String, EnteroDecimal() As String, Enteros As Integer

        Dim txtBox As TextBox

        ' The handler is wired only to LTTextbox, so sender is always that text box. Both sender
        ' and txtBox are used below.
        txtBox = CType(sender, TextBox)

        Select Case mTipoDato
            ' Numeric input allows digits up to mCaracteres before the comma and mDecimales after
            ' it, one decimal comma, and a leading minus sign only when Negativos is set.
            Case enumTipoDato.Numero, enumTipoDato.Moneda, enumTipoDato.Entero, enumTipoDato.TipoNumeric
                If Char.IsDigit(e.KeyChar) Then
                    'Es numérico'
                    e.Handled = False
                    ' El valor tecleado es un número'
                    ' Verificamos que hay decimales y contamos
                    If sender.text.ToString.Contains(",") And sender.text.tostring.indexof(",") < txtBox.SelectionStart Then
                        Dim Longitud As Integer
                        Cadena = sender.text.ToString.Split(",")
                        Longitud = Cadena(1).ToString.Length
                        If Longitud = mDecimales And TextBoxSelectionLength = 0 Then
                            e.KeyChar = ""
                            Exit Sub
                        End If
                    Else
                        '  Verificamos el número de enteros
                        EnteroDecimal = sender.text.ToString.Split(",")
                        Enteros = mCaracteres
                        If mNegativos And sender.text.ToString.Contains("-") Then Enteros = Enteros + 1
                        If mCaracteres > 0 And EnteroDecimal(0).ToString.Length = Enteros And TextBoxSelectionLength = 0 Then
                            e.KeyChar = ""
                            Exit Sub
                        End If
                    End If
                ElseIf Char.IsControl(e.KeyChar) Then
                    e.Handled = False
                ElseIf mDecimales > 0 And mCaracteres > 0 And (Char.ToString(e.KeyChar) = "." Or Char.ToString(e.KeyChar) = ",") And (Not sender.text.ToString.Contains(",") Or txtBox.SelectedText.Contains(",")) Then
                    ' The comma is allowed at the end, or where at most mDecimales characters
                    ' follow the caret. Example: "12345" with mDecimales 2 and the caret at 3
                    ' leaves 2 characters after it, so the result is "123,45".
                    If sender.text.length = sender.selectionstart Or sender.text.length - sender.selectionstart <= mDecimales Then
                        ' El número de decimales aún no han llegado a su límite'
                        e.KeyChar = ","
                        e.Handled = False
                    Else
                        e.Handled = True
                    End If
                ElseIf mNegativos And Char.ToString(e.KeyChar) = "-" And (Not sender.text.ToString.Contains("-") Or txtBox.SelectedText.Contains("-")) Then
                    If txtBox.SelectionStart <> 0 Then
                        ' El signo no puede estar en otra posición distinta a la inicial'
                        e.Handled = True
                    Else
                        e.KeyChar = "-"
                        e.Handled = False
                    End If
                Else
                    ' No es numérico, es una letra, u otro carácter'
                    e.Handled = True
                End If

            ' Dates accept digits plus "/", "." or "\", and all three separators are stored as
            ' "/".
            Case enumTipoDato.Fecha, enumTipoDato.FechaCalendario
                If Char.IsDigit(e.KeyChar) Then
                    ' El valor tecleado es un número'
                    e.Handled = False
                ElseIf Char.IsControl(e.KeyChar) Then
                    e.Handled = False
                ElseIf Char.ToString(e.KeyChar) = "/" Or Char.ToString(e.KeyChar) = "." Or Char.ToString(e.KeyChar) = "\" Then
                    ' El valor tecleado es una / ó . ó \'
                    e.KeyChar = "/"
                    ' Split gives 3 parts once two slashes exist: "12/05" splits in 2 and accepts
                    ' a slash, while "12/05/" splits in 3 and refuses a third one.
                    If LTTextbox.Text.Split("/").Length = 3 Then
                        e.KeyChar = ""
                        e.Handled = True
                    Else
                        e.KeyChar = "/"
                        e.Handled = False
                    End If
                Else
                    ' No permitimos la entrada
                    e.Handled = True
                End If

            Case enumTipoDato.Hora
                If Char.IsDigit(e.KeyChar) Then
                    e.Handled = False
                ElseIf Char.IsControl(e.KeyChar) Then
                    e.Handled = False
                ElseIf Char.ToString(e.KeyChar) = ":" And CType(sender.text.ToString.Contains(":"), Boolean) = False Then
                    e.Handled = False
                Else
                    ' No permitimos la entrada
                    e.Handled = True
                End If
            Case enumTipoDato.NIF
                If Char.IsDigit(e.KeyChar) Then
                    e.Handled = False
                    ' Caracteres must be positive for NIF input. Commas are removed before the
                    ' length is compared with mCaracteres, so with 0 a digit is refused whenever
                    ' nothing is selected.
                    If sender.text.ToString.Replace(",", "").Length >= mCaracteres And sender.Selectionlength = 0 Then
                        e.Handled = True
                    End If
                ElseIf Char.IsControl(e.KeyChar) Then
                    e.Handled = False
                ElseIf Me.LTTextbox.Text.Length = 8 And Char.ToString(e.KeyChar) = "-" Then
                    e.Handled = False
                    e.KeyChar = Chr(fnLetraNIF(Me.LTTextbox.Text)).ToString
                ElseIf sender.text.ToString.Replace(",", "").Length >= mCaracteres And sender.Selectionlength = 0 Then
                    e.Handled = True
                ElseIf Char.ToString(e.KeyChar) = "-" Then
                    e.Handled = True
                    e.KeyChar = ""
                Else
                    ' Convertimos en mayúscula para letras
                    e.KeyChar = e.KeyChar.ToString.ToUpper
                End If

            ' Text and IBAN upper-case letters only when Mayusculas is set. The length limit
            ' applies only with no selection and a positive Caracteres, and control keys always
            ' pass.
            Case enumTipoDato.Texto, enumTipoDato.IBAN
                ' Convertimos en mayúscula para letras
                If mMayusculas Then e.KeyChar = CType(e.KeyChar.ToString.ToUpper, Char)
                ' Permitimos solo un determinado número de carácteres
                If Me.LTTextbox.SelectionLength = 0 Then
                    If sender.Text.ToString.Length >= mCaracteres And mCaracteres > 0 And Not Char.IsControl(e.KeyChar) Then
                        e.Handled = True
                        Exit Sub
                    End If
                End If

                ' txtKeyPress is raised only for Texto and IBAN, and only after the key passed the
                ' length check. Every other type filters keys without raising it.
                RaiseEvent txtKeyPress(sender, e)

        End Select

    End Sub

    ''' <summary>
    ''' Both branches set the label colour from the control's ForeColor; only the text box colour
    ''' and its Enabled state differ.
    ''' </summary>
    Private Sub lexbox_EnabledChanged()
        ' Evento Change

        If Enabled = False Then
            LTLabel.ForeColor = Me.ForeColor
            LTTextbox.BackColor = mTextBoxDisableColor
            LTTextbox.Enabled = False
        Else
            LTLabel.ForeColor = Me.ForeColor
            LTTextbox.BackColor = mTextBoxBackColor
            LTTextbox.Enabled = True
        End If
    End Sub

    '''---------------------
    ''' KeyDown
    '''---------------------
    Private Sub LTTextbox_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) _
Handles LTTextbox.KeyDown
        ' Exceptions from the code below, including those thrown by a host's txtKeyDown handler,
        ' end in the empty Catch.
        Try
            Dim args As EventArgs
            ''  Cuidado Con el Selection.  No contempla efecto espejo'
            If e.KeyCode = Keys.Delete And EsTipoNumerico() Then
                If Me.LTTextbox.Text.Contains(",") Then
                    ' Delete pressed right before the comma removes the comma and all decimals at
                    ' once. Example: "12,50" with the caret at 2 becomes "12".
                    If sender.SelectionStart < Me.LTTextbox.TextLength AndAlso Me.LTTextbox.Text.Chars(sender.SelectionStart) = "," Then
                        Me.LTTextbox.Text = Me.LTTextbox.Text.Remove(sender.SelectionStart, sender.text.ToString.Length - sender.SelectionStart)
                        Me.LTTextbox.SelectionStart = Me.LTTextbox.TextLength
                        e.Handled = True
                    End If
                End If
            End If
            If e.KeyCode = Keys.Back And EsTipoNumerico() Then
                If sender.selectionstart > 0 Then
                    If Me.LTTextbox.Text.Chars(sender.SelectionStart - 1) = "," Then
                        ' Backspace right after the comma cuts everything from the caret to the
                        ' end but keeps the comma, then moves the caret to the end. Example:
                        ' "12,50" with the caret at 3 becomes "12,".
                        Me.LTTextbox.Text = Me.LTTextbox.Text.Remove(sender.SelectionStart, sender.text.ToString.Length - sender.SelectionStart)
                        Me.LTTextbox.SelectionStart = Me.LTTextbox.TextLength
                        e.Handled = True
                    End If
                End If
            End If

            ' F3 runs the button handler as if the button were clicked, with the text box as
            ' sender.
            If e.KeyCode = Keys.F3 Then
                args = New System.EventArgs()
                LTButton_Click(sender, args)

            End If
            ' Escape closes the pop-up calendar only while mCalendarioVisible is True.
            If e.KeyCode = Keys.Escape Then
                If mCalendarioVisible Then
                    FormCalendar.Close()
                End If


            End If
            RaiseEvent txtKeyDown(sender, e)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' NIF and IBAN values are shown with spaces by fnFormateaNif and fnFormateaIBAN. The spaces
    ''' are stripped when focus enters the control, so editing starts from the plain value.
    ''' </summary>
    Private Sub lexbox_Enter(sender As Object, e As EventArgs) _
            Handles MyBase.Enter
        If mTipoDato = enumTipoDato.NIF Or mTipoDato = enumTipoDato.IBAN Then
            If Not Me.LTTextbox.Text = "" Then
                Me.LTTextbox.Text = Me.LTTextbox.Text.Replace(" ", "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Although named for the text box, this handles the user control's own Leave event.
    ''' </summary>
    Private Sub LTTextbox_Leave(sender As Object, e As EventArgs) _
            Handles MyBase.Leave
        ' Validation must run before formatting: ValidaDato can rewrite digit-only dates and
        ' times, clear bad values and set mError, and FormateaDato then formats whatever remains.
        ValidaDato()
        FormateaDato()
        ' The code keeps a copy of the error before it resets mError. Focus then pulls the user
        ' back into the control.
        Dim Err As Err3ABox = mError
        If mError <> Err3ABox.SinError Then

            Box3AError(Err)
            mError = Err3ABox.SinError
            Me.Focus()

        End If
    End Sub

    Private Sub LTButton_Click(sender As Object, e As EventArgs) _
    Handles LTButton.Click
        ' In read-only mode a calendar field ignores the button. Other types still run their
        ' action.
        If SoloLectura And TipoDato = enumTipoDato.FechaCalendario Then Exit Sub
        Dim Timer As Windows.Forms.Timer
        Dim Err As Err3ABox

        ' Builds a borderless form just below the text box, opens it 24 pixels tall and lets
        ' TimerAux_Tick grow it. ShowDialog blocks until a date is chosen, the mouse leaves the
        ' form, or Escape closes it; then the timer and form are disposed.
        If mTipoDato = enumTipoDato.FechaCalendario Then


            ' Creamos el Formulario
            If mCalendarioVisible = False Then
                Calendario = New MonthCalendar
                FormCalendar = New Form
                FormCalendar.Height = 1
                FormCalendar.Width = 200
                FormCalendar.BackColor = Me.Parent.BackColor
                FormCalendar.FormBorderStyle = Windows.Forms.FormBorderStyle.None
                FormCalendar.ShowInTaskbar = False
                FormCalendar.StartPosition = FormStartPosition.Manual
                ' The text box location is relative to this control, and PointToScreen turns it
                ' into screen coordinates for the pop-up form.
                FormCalendar.Location = Me.PointToScreen(LTTextbox.Location)
                FormCalendar.Top = FormCalendar.Top + 24
                AddHandler FormCalendar.MouseLeave, AddressOf SalirFechaCalendario
                ' Creamos el Calendario 
                Calendario.MaxSelectionCount = 1
                ' A valid existing date is formatted first and then preselected, so the calendar
                ' opens on the current value.
                If Not Me.LTTextbox.Text = "" Then
                    If fnValidaFecha(Me.LTTextbox.Text) = True Then
                        FormateaDato()
                        Calendario.SetSelectionRange(DateTime.Parse(Me.LTTextbox.Text), DateTime.Parse(Me.LTTextbox.Text))
                    End If
                End If
                AddHandler Calendario.DateSelected, AddressOf CambioFechaCalendario
                ' Lo añadimos sobre el formulario
                FormCalendar.Controls.Add(Calendario)
                ' Creamos el Timer
                Timer = New Windows.Forms.Timer
                Timer.Interval = 2
                Timer.Enabled = True
                Timer.Start()
                AddHandler Timer.Tick, AddressOf TimerAux_Tick
                ' Mostramos el resultado
                FormCalendar.Height = 24 '1 + 22
                FormCalendar.ShowDialog()
                Timer.Stop()
                Timer.Dispose()
                FormCalendar.Dispose()
            Else
                mCalendarioVisible = False
                Calendario.Dispose()
                FormCalendar.Height = 1
                FormCalendar = Nothing
                FormCalendar.Close()
                FormCalendar.Dispose()

            End If
        ElseIf mTipoDato = enumTipoDato.Mail Then
            ' Passes a mailto URI with the typed address to the shell, which opens the registered
            ' mail handler.
            Process.Start("mailto:" & Me.LTTextbox.Text)
        Else
            ' Other types get the same validate, format and report sequence as leaving the
            ' control. btnClick is raised afterward whether or not an error was shown.
            ValidaDato()
            FormateaDato()
            Err = mError
            If mError <> Err3ABox.SinError Then

                Box3AError(Err)
                mError = Err3ABox.SinError
                Me.Focus()

            End If
            RaiseEvent btnClick(sender, e)

        End If
    End Sub

    Private Sub LTTextbox_LostFocus(sender As Object, e As EventArgs) _
            Handles LTTextbox.LostFocus


        RaiseEvent txtLostFocus(sender, e)
    End Sub

    Private Sub LTTextbox_TextChanged(sender As Object, e As EventArgs) _
    Handles LTTextbox.TextChanged

        ' Any exception thrown by a host's txtTextChanged handler ends in the empty Catch.
        Try

            RaiseEvent txtTextChanged(sender, e)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LTTextbox_DoubleClick(sender As Object, e As EventArgs) _
Handles LTTextbox.DoubleClick
        Try

            RaiseEvent txtDoubleClick(sender, e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Checks the typed value by TipoDato and against ValMin and ValMax. A rejected value is
    ''' cleared and the reason is left in mError for the caller to report.
    ''' </summary>
    Public Sub ValidaDato()
        Dim varDato As Object
        Dim intLetra As Integer
        Try
            varDato = LTTextbox.Text
            ' Read-only fields are never defaulted, checked or cleared.
            If mSoloLectura Then Exit Sub
            ' Valor por defecto si el campo está vacío
            If Len(mValDef) > 0 And Len(LTTextbox.Text) = 0 And Not m_Locked Then
                ' Because mValDef is overwritten here, later reads of ValDef return the date text,
                ' not the word "fecha".
                If StrComp(mValDef, "fecha", CompareMethod.Text) = 0 Then
                    mValDef = Date.Now.Date
                End If
                LTTextbox.Text = mValDef
            End If
            ' The length check uses the text after the default was applied.
            If Len(LTTextbox.Text) < mLongMin Then
                mError = Err3ABox.LongitudMinima
            End If
            ' varDato was captured before the default was applied, so a default written into an
            ' empty box skips the type and range checks.
            If Len(CStr(varDato)) > 0 Then
                Select Case mTipoDato
                    Case enumTipoDato.Fecha, enumTipoDato.FechaCalendario
                        If varDato <> "" And Not fnValidaFecha(varDato) Then
                            LTTextbox.Text = ""
                            varDato = ""
                            mError = Err3ABox.FechaNoValida
                        Else
                            ' fnValidaFecha may have rewritten the box, for example adding
                            ' slashes, so the current text is read back.
                            varDato = LTTextbox.Text
                            blnNoChange = False
                        End If
                    Case enumTipoDato.Hora
                        If varDato <> "" And Not fnValidaHora(varDato) Then
                            LTTextbox.Text = ""
                            mError = Err3ABox.HoraNoValida
                        Else
                            ' fnValidaHora has already written a normalised time. The code writes
                            ' the original typed text back over it, and FormateaDato normalises it
                            ' again afterward.
                            blnNoChange = True
                            LTTextbox.Text = varDato
                            blnNoChange = False
                        End If
                    Case enumTipoDato.NIF
                        ' fnLetraNIF returns 0 when the value cannot be checked, so no prompt
                        ' appears. It returns -1 for a wrong length, which never matches a
                        ' character code, so a wrong length always prompts.
                        intLetra = fnLetraNIF(varDato)
                        ' The user may keep a NIF whose check character does not match. No is the
                        ' default button, and choosing it clears the field.
                        If Not intLetra = 0 And Not intLetra = Asc(varDato.ToString.Substring(varDato.ToString.Length - 1, 1)) Then
                            If MsgBox("El NIF introducido puede no ser valido, ¿desea usarlo de todas formas?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "NIF Invalido") = MsgBoxResult.No Then
                                mError = Err3ABox.NifNoValido
                                LTTextbox.Text = ""
                                varDato = LTTextbox.Text
                            End If
                        End If
                    Case enumTipoDato.IBAN
                        ' fnValidaIBAN may offer to convert a domestic account number to IBAN, and
                        ' may replace the box contents through Value before this test.
                        If varDato <> "" And Not fnValidaIBAN(varDato) Then
                            If MsgBox("El IBAN introducido no es valido, ¿desea usarlo de todas formas?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "IBAN Invalido") = MsgBoxResult.No Then
                                mError = Err3ABox.IBANNoValido
                                LTTextbox.Text = ""
                                varDato = LTTextbox.Text
                            End If
                        End If
                End Select
                ' Comprobamos los límites mínimo y máximo
                If mError = Err3ABox.SinError Then
                    ' Dates are compared as dates through CDate, and times as minutes. Other types
                    ' compare the bound, converted by fnValor, with the current text. A value out of
                    ' range clears the field.
                    If Not mTipoDato = enumTipoDato.Fecha And Not mTipoDato = enumTipoDato.FechaCalendario Then
                        ' For Hora both sides become minutes. Example: ValMin "8:30" gives 510 and
                        ' a typed "0815" gives 495, so BajoMinimo is set and the field cleared.
                        If mValMin <> "" AndAlso If(mTipoDato = enumTipoDato.Hora, fnMinutosHora(mValMin) > fnMinutosHora(varDato), CBool(fnValor(mValMin) > varDato)) Then
                            mError = Err3ABox.BajoMinimo
                            LTTextbox.Text = ""
                            varDato = LTTextbox.Text
                        ElseIf mValMax <> "" AndAlso If(mTipoDato = enumTipoDato.Hora, fnMinutosHora(mValMax) < fnMinutosHora(varDato), CBool(fnValor(mValMax) < varDato)) Then
                            LTTextbox.Text = ""
                            varDato = LTTextbox.Text
                            mError = Err3ABox.SobreMaximo
                        End If
                    ElseIf mValMin <> "" AndAlso DateTime.Compare(CDate(mValMin), CDate(varDato)) > 0 Then
                        mError = Err3ABox.BajoMinimo
                        LTTextbox.Text = ""
                        varDato = LTTextbox.Text
                    ElseIf mValMax <> "" AndAlso DateTime.Compare(CDate(mValMax), CDate(varDato)) < 0 Then
                        LTTextbox.Text = ""
                        varDato = LTTextbox.Text
                        mError = Err3ABox.SobreMaximo
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception, such as an unparsable bound, ends here as ErrorExterno. Box3AError
            ' shows nothing for ErrorExterno, but the Leave handler still resets it and takes the
            ' focus back.
            mError = Err3ABox.ErrorExterno
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the displayed text in the shape for its type. An empty box is left as it is.
    ''' </summary>
    Private Sub FormateaDato()
        Dim strDato As String
        blnNoChange = True
        strDato = LTTextbox.Text
        If Len(strDato) <> 0 Then
            ' Zero padding runs before any type formatting, so a date or time padded here is then
            ' checked in its padded form.
            If m_Ceros Then
                strDato = fnCero(strDato, mCaracteres)
            End If
            Select Case mTipoDato
                Case enumTipoDato.Fecha, enumTipoDato.FechaCalendario
                    ' DateTime.Parse below reads strDato as it was before fnValidaFecha. A
                    ' digit-only date therefore must already contain slashes, which ValidaDato
                    ' does when it runs first.
                    If Not fnValidaFecha(strDato) Then
                        strDato = ""
                    End If
                Case enumTipoDato.Hora
                    If Not fnValidaHora(strDato) Then
                        strDato = ""
                    Else
                        strDato = fnFormateaHora(strDato)
                    End If
                Case enumTipoDato.NIF
                    strDato = fnFormateaNif(strDato)
                Case enumTipoDato.IBAN
                    strDato = fnFormateaIBAN(strDato)
            End Select
            ' Formato applies to dates and numeric types. Times use it inside fnFormateaHora
            ' instead.
            If mFormato <> "" Then
                If (mTipoDato = enumTipoDato.Fecha Or mTipoDato = enumTipoDato.FechaCalendario) And strDato <> "" Then
                    Dim datFecha As DateTime = DateTime.Parse(strDato)
                    strDato = datFecha.ToString(mFormato)
                ElseIf EsTipoNumerico() Then
                    ' Double.Parse uses the current culture, and a lone "-" is read as 0. Example:
                    ' Formato "#,##0.00" and "1234,5" give "1.234,50" under a culture with comma
                    ' decimals and dot groups; QuitaFormato strips those dots again on Enter.
                    strDato = Double.Parse(IIf(strDato = "-", 0, strDato)).ToString(mFormato)
                End If
            ElseIf (mTipoDato = enumTipoDato.Fecha Or mTipoDato = enumTipoDato.FechaCalendario) And strDato <> "" Then
                ' Without Formato, dates are always shown as dd/MM/yyyy.
                strDato = DateTime.Parse(strDato).ToString("dd/MM/yyyy")
            End If
            LTTextbox.Text = strDato
        End If
        blnNoChange = False
    End Sub

    ' Numero, Moneda, Entero and TipoNumeric share the numeric editing and formatting rules.
    Private Function EsTipoNumerico() As Boolean
        Select Case mTipoDato
            Case enumTipoDato.Numero, enumTipoDato.Moneda, enumTipoDato.Entero, enumTipoDato.TipoNumeric
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Every "." in numeric text is a group separator, because KeyPress turns a typed "." into ",".
    ''' </summary>
    Private Sub QuitaFormato()
        ' Quitamos los separadores de miles
        If EsTipoNumerico() Then
            LTTextbox.Text = LTTextbox.Text.Replace(".", "")
        End If
    End Sub

    ''' <summary>
    ''' Runs on DateSelected with the date in the current culture's short form. Closing the form
    ''' returns control to ShowDialog in LTButton_Click, which disposes the form.
    ''' </summary>
    Public Sub CambioFechaCalendario()
        Me.LTTextbox.Text = Calendario.SelectionEnd.ToShortDateString
        FormCalendar.Close()
    End Sub
    ''' <summary>
    ''' Runs when the mouse leaves the pop-up form and closes it without changing the text.
    ''' </summary>
    Public Sub SalirFechaCalendario()
        FormCalendar.Close()
    End Sub
    ''' <summary>
    ''' Adds a space wherever a digit and a non-digit meet. For example, "X1234567L" becomes "X
    ''' 1234567 L". The last character is compared with an empty string, which is not numeric, so a
    ''' final digit is followed by a space.
    ''' </summary>
    Private Function fnFormateaNif(NIF As String) As String
        ' Formatea la cadena introducida para que aparezca'
        ' separada según un determinado patrón'
        Dim strNif As String
        Dim lngContador As Integer
        strNif = ""
        For lngContador = 1 To Len(NIF)
            strNif = strNif & Mid(NIF, lngContador, 1)
            If IsNumeric(Mid(NIF, lngContador, 1)) <> IsNumeric(Mid(NIF, lngContador + 1, 1)) Then
                strNif = strNif & " "
            End If
        Next
        fnFormateaNif = strNif
    End Function

    ''' <summary>
    ''' Accepts "H", "HH", "HMM", "HHMM" or "H:M" forms. The last two digits are minutes when there
    ''' is no colon: "930" gives 9 and 30 and becomes "09:30", and "8" becomes "08:00".
    ''' </summary>
    Private Function fnFormateaHora(ByVal strHora As String) As String
        Dim fecha As DateTime
        Dim lngPos As Integer
        Dim intHoras, intMinutos As Integer
        Try
            fnFormateaHora = ""
            lngPos = InStr(strHora, ":")
            If lngPos > 0 Then
                intHoras = Val((strHora.ToString.Substring(0, lngPos - 1)))
                intMinutos = Val((Mid(strHora, lngPos + 1)))
            Else
                If Len(strHora) <= 2 Then
                    intHoras = Val(strHora)
                    intMinutos = 0
                Else
                    intHoras = Val(Mid(strHora, 1, Len(strHora) - 2))
                    intMinutos = Val(strHora.ToString.Substring(strHora.ToString.Length - 2, 2))
                End If
            End If
            ' Hours above 24, minutes above 59, or 24 with any minutes give an empty result.
            If intHoras > 24 Or intMinutos > 59 Or (intHoras = 24 And intMinutos > 0) Then
                ' Is Not date'
                fnFormateaHora = ""
                Exit Function
            End If

            ' Times are rebuilt from the parsed numbers, so leading zeros and spacing come only
            ' from Formato or HH:mm.
            fecha = DateTime.Parse(intHoras.ToString + ":" + intMinutos.ToString)
            ' Es correcto.  Formateamos la fecha a nuestro formato'
            If Formato <> "" Then
                fnFormateaHora = fecha.ToString(Formato)
            Else
                fnFormateaHora = fecha.ToString("HH:mm")
            End If

        Catch ex As Exception
            fnFormateaHora = ""
        End Try
    End Function
    ''' <summary>
    ''' Splits the value into groups of four characters, left to right. A 24-character value gives
    ''' six full groups. A 22-character value gives five groups and a final group of two, since Len
    ''' drops 22, 18, 14, 10, 6, 2.
    ''' </summary>
    Private Function fnFormateaIBAN(ByVal IBAN As String) As String
        ' Values shorter than four characters are returned as given, without removing spaces or
        ' upper-casing.
        If IBAN.Length < 4 Then
            fnFormateaIBAN = IBAN
            Exit Function
        End If
        If CObj(IBAN) Is DBNull.Value Or IBAN = "" Then fnFormateaIBAN = "" : Exit Function

        Dim Len As Integer
        Dim Iban2 As String
        Dim Result As String
        Iban2 = IBAN.Replace(" ", "").ToUpper
        Len = Iban2.Length
        Result = ""

        For i As Integer = 0 To Len - 1

            If (i = 0) Then

                Result += Iban2.Substring(i, 4)
                Len = Len - 4
            Else

                If (i Mod 4 = 0) Then

                    If (Len < 4) Then
                        Result = Result + " " + Iban2.Substring(i, Len)
                        Exit For
                    End If
                    Result = Result + " " + Iban2.Substring(i, 4)
                    Len = Len - 4
                End If
            End If
        Next
        fnFormateaIBAN = Result
    End Function
    ''' <summary>
    ''' Returns the character code of the expected check character: 0 when no check applies, and -1
    ''' when the length after an "ES" prefix is not 8, 9 or 10.
    ''' </summary>
    Private Function fnLetraNIF(ByVal NIF As String) As Integer
        ' Devuelve el código asc de la letra del NIF'
        Dim strCadena, strNif As String
        Dim intSuma As Integer
        Dim lngResto As Long
        Dim lngContador As Integer
        If NIF.Substring(0, 2) = "ES" Then NIF = Mid(NIF, 3)

        ' A second character that is not a digit means the check is not computed, so callers
        ' accept the value.
        If Len(NIF) >= 2 And IsNumeric(Mid(NIF, 2, 1)) = False Then
            fnLetraNIF = 0
            Exit Function
        End If
        If Len(NIF) <> 8 And Len(NIF) <> 9 And Len(NIF) <> 10 Then
            ' La longitud del NIF es incorrecta.
            fnLetraNIF = -1
            Exit Function
        End If
        ' Control para Saber Si es Empresa o particular'
        If (Asc(NIF) < 88 Or Asc(NIF) > 90) And Not IsNumeric(NIF.Substring(0, 1)) Then
            ' Calculamos la suma de pares'
            strNif = Mid(NIF, 2, 7)
            ' Entity branch, for a leading letter other than X, Y or Z: the seven digits after the
            ' letter are summed, the digits in even positions as they are.
            For lngContador = 2 To 6 Step 2
                intSuma = intSuma + Val(Mid(strNif, lngContador, 1))
            Next
            ' Calculamos la suma de impares'
            For lngContador = 1 To 7 Step 2
                ' Odd-position digits are doubled and the digits of the result are added, read
                ' from Str's output, which starts with a space. For example, 7 doubled is " 14",
                ' adding 1 + 4 = 5. A first letter after O takes letter 64 plus the result, so 1
                ' gives A.
                intSuma = intSuma + _
                    Val(Mid(Str(Val(Mid(strNif, lngContador, 1)) * 2), 2, 1)) + _
                    Val(Mid(Str(Val(Mid(strNif, lngContador, 1)) * 2), 3, 1))
            Next
            ' Los unimos y calculamos el resto
            intSuma = 10 - Val(Str(intSuma).Substring(Str(intSuma).Length - 1, 1))
            ' Establecemos la letra del NIF
            If Asc(NIF) > 79 Then
                ' Letra'
                fnLetraNIF = 64 + intSuma
            Else
                ' Número'
                If intSuma = 10 Then intSuma = 0
                ' The result is 10 minus the last digit of the sum, so a sum of 23 gives 7, and a
                ' sum ending in 0 gives 10, turned into 0 here. 48 plus the digit is that digit's
                ' character code.
                fnLetraNIF = 48 + intSuma
            End If
        Else
            ' Calculamos el resto de NIF'
            If Asc(NIF) >= 88 And Asc(NIF) <= 90 Then
                lngResto = Val((Asc(NIF) - 88) & Mid(NIF, 2))
            Else
                ' A personal NIF uses its first eight characters as the number.
                lngResto = Val(NIF.ToString.Substring(0, 8))
            End If
            If lngResto <> 0 Then
                ' This is lngResto mod 23. The remainder plus one picks a letter from the table.
                ' Example: 12345678 mod 23 = 14, and position 15 of the table is "Z". An "X", "Y"
                ' or "Z" prefix is read as 0, 1 or 2, and Val reads the digits after it and stops
                ' at the first non-digit.
                lngResto = lngResto - 23 * Int(lngResto / 23)
                strCadena = "TRWAGMYFPDXBNJZSQVHLCKE"
                fnLetraNIF = Asc(Mid(strCadena, lngResto + 1, 1))
            Else
                fnLetraNIF = 0
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns whether the text is a date, and may write an expanded form into the text box as a
    ''' side effect. A digit-only entry becomes dd/mm/rest, and a five-character entry such as
    ''' "01/05" gets "/" and the two-digit current year appended.
    ''' </summary>
    Private Function fnValidaFecha(ByVal strFecha As Object) As Boolean
        ' Devuelve TRUE si la cadena es una fecha correcta'
        ' Si tiene formato 1 caracter de fecha ó 0 + fecha se asume como fecha'
        ' del día actual'
        ' Fecha 6 dígitos (DDMMAA): Convierte la cadena a un formato fecha'
        fnValidaFecha = False
        ' Four digits gain the two-digit current year, and five digits gain a leading zero, so
        ' both reach six digits in DDMMAA order.
        If IsNumeric(strFecha) Then
            ' Caso que la fecha sea numérica'
            If Len(strFecha) = 4 Then
                ' Si tiene 4 dígitos: DDMM, formato corto (DDMMAA). Añadimos año en curso'
                ' Se Trunca el año tomando los dos últimos dígitos (DDMMAA)'
                strFecha = strFecha & Date.Now.Year.ToString.Substring(2, 2)
            End If
            If Len(strFecha) = 5 Then
                ' Si tiene 5 dígitos: DMMAA, formato corto (DDMMAA). Añadimos un 0 delante
                strFecha = "0" & strFecha
            End If
        Else
            ' No es numérico. Verificamos que es 31/3 ó 31/03 ó 31/03/ ó 31/03/9 ó 31/03/99'
            If Len(strFecha) = 5 Then
                ' Si longitud = 5 añadimos el año en curso'
                ' Añadimos separador / y el año en curso.  Prevemos la entrada: dd/M/ (6 Dígitos)'
                ' La fecha viene formateada a día/mes'
                ' Se Trunca el año tomando los dos últimos dígitos'
                strFecha = strFecha & "/" & Date.Now.Year.ToString.Substring(2, 2)
                ' Volvemos a Actualizar el cuadro'
                LTTextbox.Text = strFecha

            End If

        End If

        ' Fewer than five characters, such as "1/5", is never a date.
        If Len(strFecha) >= 5 Then ' Número mínimo de dígitos'

            If IsNumeric(strFecha) Then

                ' Example: "0105" plus a year of "YY" becomes "0105YY" and then "01/05/YY".
                strFecha = Mid(strFecha, 1, 2) & "/" & Mid(strFecha, 3, 2) & "/" & Mid(strFecha, 5)
                LTTextbox.Text = strFecha
            End If
            ' The final decision is IsDate, which reads the text with the current culture.
            If IsDate(strFecha) Then
                fnValidaFecha = True
            Else
                fnValidaFecha = False
            End If
        Else
            fnValidaFecha = False
        End If

    End Function
    ''' <summary>
    ''' Parses the time the same way as fnFormateaHora. When the range test passes, it writes the
    ''' formatted time into the text box and then tests that box text with IsDate.
    ''' </summary>
    Private Function fnValidaHora(ByVal strHora As Object) As Boolean
        Dim fecha As DateTime
        Dim lngPos As Integer
        Dim intHoras, intMinutos As Integer
        fnValidaHora = False
        lngPos = InStr(strHora, ":")
        If lngPos > 0 Then
            intHoras = Val((strHora.ToString.Substring(0, lngPos - 1)))
            intMinutos = Val((Mid(strHora, lngPos + 1)))
        Else
            If Len(strHora) <= 2 Then
                intHoras = Val(strHora)
                intMinutos = 0
            Else
                intHoras = Val(Mid(strHora, 1, Len(strHora) - 2))
                intMinutos = Val(strHora.ToString.Substring(strHora.ToString.Length - 2, 2))
            End If
        End If
        If intHoras > 24 Or intMinutos > 59 Or (intHoras = 24 And intMinutos > 0) Then
            ' Is Not date'
            fnValidaHora = False
        Else
            ' This write into the text box happens even when the function is only asked to
            ' validate, as it is from fnValor.
            fecha = DateTime.Parse(intHoras.ToString + ":" + intMinutos.ToString)
            ' Es correcto.  Formateamos la fecha a nuestro formato'
            If Formato <> "" Then
                LTTextbox.Text = fecha.ToString(Formato)
            Else
                LTTextbox.Text = fecha.ToString("HH:mm")
            End If
            If IsDate(LTTextbox.Text) Then
                fnValidaHora = True
            Else
                fnValidaHora = False
            End If
        End If
    End Function

    Private Function fnMinutosHora(ByVal strHora As String) As Integer
        ' Devuelve la hora en minutos sin modificar el cuadro de texto
        Dim lngPos As Integer = InStr(strHora, ":")
        ' Examples: "9:5" gives 545, "9" gives 540, and "1230" gives 12 × 60 + 30 = 750.
        If lngPos > 0 Then
            Return CInt(Val(strHora.Substring(0, lngPos - 1)) * 60 + Val(Mid(strHora, lngPos + 1)))
        ElseIf Len(strHora) <= 2 Then
            Return CInt(Val(strHora) * 60)
        Else
            Return CInt(Val(Mid(strHora, 1, Len(strHora) - 2)) * 60 + Val(strHora.Substring(strHora.Length - 2, 2)))
        End If
    End Function

    ''' <summary>
    ''' Returns True for an empty value. Otherwise it validates with IbanNet after possibly turning
    ''' a domestic account number into an IBAN.
    ''' </summary>
    Private Function fnValidaIBAN(ByVal CuentaIBAN As String) As Boolean
        ' Valida el número completo de cuenta
        ' Si el número tiene el formato CCC, muestra un mensaje y convierte a IBAn
        Dim strcadena As String
        Dim myIBan As IbanNet.IbanValidator
        Dim Result As IbanNet.ValidationResult
        If CuentaIBAN.Length > 0 Then
            strcadena = Replace(CuentaIBAN, " ", "")
            myIBan = New IbanNet.IbanValidator
            ' Twenty digits are read as a domestic account and split into the 4/4/2/10 form that
            ' fnValidaCCC expects.
            If Len(strcadena) = 20 Then
                If IsNumeric(strcadena) Then
                    ' Si es numérico, miramos si es CCC.
                    If fnValidaCCC(Mid(strcadena, 1, 4) & "/" & Mid(strcadena, 5, 4) & "/" & Mid(strcadena, 9, 2) & "/" & Mid(strcadena, 11)) Then
                        ' The built IBAN replaces strcadena before the user is asked. Validation
                        ' below therefore checks the built IBAN even if the user declines to put
                        ' it in the box.
                        strcadena = New IbanNet.Builders.IbanBuilder().WithCountry(IbanNet.Registry.IbanRegistry.Default("ES")).WithBankAccountNumber(strcadena).Build()
                        If MsgBox("El valor introducido corresponde a un valor CCC , ¿Desea convertirlo automáticamente a IBAN?", MsgBoxStyle.YesNo, "Pregunta") = MsgBoxResult.Yes Then
                            CuentaIBAN = strcadena
                            Me.Value = CuentaIBAN
                        End If
                    End If
                End If
            End If
            ' Validation runs on the space-free text.
            Result = myIBan.Validate(strcadena)
            If Result.IsValid = False Then
                Return False
            Else
                Return True
            End If
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Expects "entity/office/check/account" with 4, 4, 2 and 10 digits, 23 characters in all
    ''' including the slashes.
    ''' </summary>
    Private Function fnValidaCCC(ByVal CuentaCompleta As String) As Boolean
        Dim strEntidad, strOficina, strDC, strCuenta As String
        Dim strdc1, strdc2 As String
        fnValidaCCC = False
        If CuentaCompleta.ToString.Length < 23 Then Exit Function
        strEntidad = CuentaCompleta.ToString.Split("/")(0)
        strOficina = CuentaCompleta.ToString.Split("/")(1)
        strDC = CuentaCompleta.ToString.Split("/")(2)
        strCuenta = CuentaCompleta.ToString.Split("/")(3)
        ' The first check digit covers "00" plus entity and office (ten digits), and the second
        ' covers the ten account digits. Both must match the two-digit check part, in that order.
        strdc1 = fnCalculaDigitoControl("00" + strEntidad + strOficina)
        strdc2 = fnCalculaDigitoControl(strCuenta)
        If strdc1 + strdc2 = strDC Then fnValidaCCC = True
    End Function
    ''' <summary>
    ''' Weighs the first ten digits by position and returns one digit. The input must have at least
    ''' ten characters.
    ''' </summary>
    Private Function fnCalculaDigitoControl(ByVal CadenaNumerica As String) As String
        Dim Pesos As Integer()
        Dim Result, Suma, Contador As Integer
        Dim SumandoContar As Integer
        'pesos: 1,2,4,8,5,10,9,7,3,6
        Pesos = {1, 2, 4, 8, 5, 10, 9, 7, 3, 6}
        Suma = 0
        For Contador = 0 To Pesos.Length - 1
            SumandoContar = CInt(Integer.Parse(Pesos(Contador)) * Integer.Parse(CadenaNumerica.Substring(Contador, 1)))
            Suma = Suma + SumandoContar
        Next
        ' Example: "0000000001" gives 1 × 6 = 6, and 11 − 6 = 5, so the result is "5". A remainder
        ' of 1 gives 10, mapped to 1, and a remainder of 0 gives 11, mapped to 0.
        Result = 11 - (Suma Mod 11)
        If Result = 10 Then Result = 1
        If Result = 11 Then Result = 0
        Return Result.ToString("0")

    End Function
    ''' <summary>
    ''' Example: txt "42" and x 5 give "00000" &amp; "42" = "0000042", whose last five characters
    ''' are "00042".
    ''' </summary>
    Private Function fnCero(ByVal txt As String, ByVal x As Integer) As String
        Dim cad1 As String, cad2 As String
        Dim cadnum As String
        cadnum = New String("0", x)
        ' Str puts a space or minus sign before the number, and Mid from position 2 removes it, so
        ' a negative value loses its sign here.
        cad1 = cadnum & Mid(Str(Val(txt)), 2)
        cad2 = cad1.ToString.Substring(cad1.ToString.Length - x, x)
        Return cad2
    End Function
    ''' <summary>
    ''' Converts text to the value type for TipoDato. Only Fecha is turned into a Date;
    ''' FechaCalendario falls to Case Else and comes back as text.
    ''' </summary>
    Private Function fnValor(ByVal strValor As String) As Object
        ' On any conversion error the function ends through L0 without assigning, so it returns
        ' Nothing.
        On Error GoTo L0
        Select Case mTipoDato
            ' fnValidaFecha may rewrite the text box while the value is only being read.
            Case enumTipoDato.Fecha
                If fnValidaFecha(strValor) Then
                    fnValor = CDate(strValor)
                Else
                    fnValor = DBNull.Value
                End If
            Case enumTipoDato.Hora
                If fnValidaHora(strValor) = True Then
                    fnValor = fnFormateaHora(strValor)
                Else
                    fnValor = DBNull.Value
                End If
            Case enumTipoDato.Moneda
                ' Group dots are removed before CDec, and an empty text gives 0 as Decimal.
                strValor = Replace(strValor, ".", "")
                If strValor <> "" Then
                    fnValor = CDec(strValor)
                Else
                    fnValor = CDec("0")
                End If
            Case enumTipoDato.Numero, enumTipoDato.Entero, enumTipoDato.TipoNumeric
                ' An empty text gives 0. With no decimals the result is a Long, otherwise a
                ' Double, and a leading separator such as ",5" gets a "0" in front.
                If strValor = "" Then strValor = "0"
                strValor = Replace(strValor, ".", "") ' Para formato alemán
                If mDecimales = 0 Then
                    ' No hay decimales'
                    fnValor = CLng(strValor)
                Else
                    ' Con decimales'
                    If strValor.Substring(0, 1) = Separator Then strValor = "0" + strValor
                    fnValor = CDbl(strValor)
                End If
            Case enumTipoDato.NIF
                fnValor = Replace(strValor, " ", "")
            Case enumTipoDato.IBAN
                fnValor = Replace(strValor, " ", "")
            ' Concatenating with "" turns Nothing into an empty string.
            Case Else
                fnValor = "" & strValor
        End Select
        Exit Function

L0:
        Err.Clear()

    End Function


#End Region


#Region "Utilidades"
    ''' <summary>
    ''' The parameter shadows the mError field, so the message uses the value passed in, which
    ''' callers take before they reset the field.
    ''' </summary>
    Private Sub Box3AError(mError As Err3ABox)
        Dim Texto As String
        ' ErrorExterno is never shown to the user.
        If mError = Err3ABox.ErrorExterno Then Exit Sub
        Select Case mError
            Case Err3ABox.FechaNoValida
                Texto = "El dato introducido no es una fecha válida."
            Case Err3ABox.HoraNoValida
                Texto = "El dato introducido no es una hora válida."
            Case Err3ABox.NifNoValido
                Texto = "El Nif introducido no es válido."
            Case Err3ABox.BajoMinimo
                Texto = "El campo debe ser mayor o igual a " & mValMin
            Case Err3ABox.SobreMaximo
                Texto = "El campo debe ser menor o igual a " & mValMax
            Case Err3ABox.LongitudMinima
                Texto = "Debe rellenar el Campo."
            Case Err3ABox.CaracterNoValido
                Texto = "Hay caracteres no validos en el texto"
            Case Err3ABox.CodigoInexistente
                Texto = "Codigo Inexistente"
            Case Err3ABox.IBANNoValido
                Texto = "El IBAN introducido no es válido."

            Case Else
                ' Codes not listed above show the number and the description from VB's Err object.
                Texto = "Error SytatiaBox " & Str(mError) & ". " & Err.Description
        End Select
        If Texto <> "" Then
            MsgBox(Texto, MsgBoxStyle.Exclamation, "Información")
        End If
    End Sub

    ''' <summary>
    ''' The separator is always a comma, not read from the culture.
    ''' </summary>
    Private Sub LeeSeparador()
        Separator = ","
    End Sub

    Private Sub AdaptarControlCCC()

    End Sub
#End Region
    ''' <summary>
    ''' Grows the pop-up calendar form on each tick until it reaches 162 pixels. The Static mAux
    ''' keeps the last tick's millisecond between calls, for this instance.
    ''' </summary>
    Private Sub TimerAux_Tick()
        Static mAux As Double
        Dim Incremento As Double
        If mAux = 0 Then
            Incremento = 0.5

        Else
            ' Growth is half the milliseconds elapsed since the previous tick, so the pop-up opens
            ' at about the same speed whatever the timer's real interval.
            Incremento = (Now.Millisecond - mAux) * 0.5

        End If
        If FormCalendar.Height <= 162 Then
            FormCalendar.Height = FormCalendar.Height + Incremento
        End If
        If FormCalendar.Height >= 162 Then
            mAux = 0
        End If
        mAux = Now.Millisecond
    End Sub
#Region "EstableceLongitud"

    Private Sub EstableceMaxLenght()
        Try
            ' Example: Caracteres 5, Decimales 2 and Negativos set give 5 + 2 + 1 for the comma +
            ' 1 for the sign = 9. The limit applies to every TipoDato, including text.
            Me.LTTextbox.MaxLength = Caracteres + IIf(Decimales > 0, Decimales + 1, 0)
            If Negativos Then
                Me.LTTextbox.MaxLength += 1
            End If

        Catch ex As Exception

        End Try

    End Sub


#End Region

End Class
