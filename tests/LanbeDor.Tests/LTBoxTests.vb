Imports System.Globalization
Imports System.Threading
Imports LanbeDor
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' xUnit builds a new instance for each test, so the constructor and Dispose set and restore the
''' culture around every test. The assembly attribute stops tests from running in parallel while
''' they change it.
''' </summary>
Public Class LTBoxTests
    Implements IDisposable

    ''' <summary>
    ''' Field initialisers run before the constructor body, so this keeps the culture as it was
    ''' before es-ES is set.
    ''' </summary>
    Private ReadOnly mCultura As CultureInfo = Thread.CurrentThread.CurrentCulture

    Public Sub New()
        ' The program runs on Spanish Windows: "," is the decimal separator and dates are dd/MM/yyyy.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("es-ES")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Thread.CurrentThread.CurrentCulture = mCultura
    End Sub

    Private Shared Function NuevaCaja(Tipo As LTBox.enumTipoDato, Optional Caracteres As Integer = 0, Optional Decimales As Integer = 0) As LTBox
        ' Set in the order 003's designers use: Caracteres and Decimales before TipoDato.
        Dim b As New LTBox With {.Width = 300, .Caracteres = Caracteres, .Decimales = Decimales, .PasswordChar = ""}
        b.TipoDato = Tipo
        Return b
    End Function

    ''' <summary>
    ''' The values are checked when the box is left, so leaving it collects any dialogs that
    ''' validation opens.
    ''' </summary>
    Private Shared Function Sale(b As LTBox, Responde As Action(Of Form)) As List(Of String)
        Return ConDialogos(Sub() Llama(b, "OnLeave", EventArgs.Empty), Responde)
    End Function

    <Fact>
    Public Sub NumerosAceptanSoloLoQueSuTipoAdmite()
        Dim Numero = NuevaCaja(LTBox.enumTipoDato.Numero, 4, 2)
        Dim Entero = NuevaCaja(LTBox.enumTipoDato.Entero, 5)
        Dim Mb = NuevaCaja(LTBox.enumTipoDato.TipoNumeric, 4, 2)
        Mb.ValMin = "1"
        Dim SinLimite = NuevaCaja(LTBox.enumTipoDato.Numero)
        Using f As New frmHost(Numero, Entero, Mb, SinLimite)
            Teclea(Caja(Numero), "-12a3.456")
            ' The "-" and "a" are refused and "." becomes ",". The third decimal, 6, is dropped
            ' because the limit is 2.
            Assert.Equal("123,45", Numero.Text)
            Assert.Equal(123.45, Numero.Value)
            Teclea(Caja(Entero), "08,5x0012")
            ' The "," and "x" are refused, and the 1 and 2 are refused once 5 digits are reached.
            ' The leading zero stays in the text, while Value is 8500.
            Assert.Equal("08500", Entero.Text)
            Assert.Equal(8500L, Entero.Value)
            Teclea(Caja(Mb), "0,5")
            ' The value 0,5 is below ValMin 1, so leaving shows one Información dialog and clears
            ' the box.
            Assert.Equal({"Información"}, Sale(Mb, Sub(d) d.DialogResult = DialogResult.OK))
            Assert.Equal("", Mb.Text)
            ' Caracteres 0, the default, sets no limit on the integer digits.
            Teclea(Caja(SinLimite), "1234567")
            Assert.Equal("1234567", SinLimite.Text)
        End Using
    End Sub

    <Fact>
    Public Sub FechasSeCompletanSeRechazanYSeEligenEnElCalendario()
        Dim Fecha = NuevaCaja(LTBox.enumTipoDato.Fecha)
        Dim Cal As New LTBox With {.Width = 300, .botonEnabled = True, .botonVisible = True}
        Cal.TipoDato = LTBox.enumTipoDato.FechaCalendario
        Using f As New frmHost(Fecha, Cal)
            Teclea(Caja(Fecha), "31a12")
            Assert.Empty(Sale(Fecha, Sub(d) d.Close()))
            ' The "a" is refused and the day and month are completed with the current year, with
            ' no dialog.
            Assert.Equal("31/12/" & Date.Now.Year, Fecha.Text)
            Fecha.Text = "3113"
            ' "3113" is not a date it can complete, so it is refused and cleared.
            Assert.Equal({"Información"}, Sale(Fecha, Sub(d) d.DialogResult = DialogResult.OK))
            Assert.Equal("", Fecha.Text)

            Assert.NotNull(Cal.Imagen)
            Dim Boton As Button = Cal.Controls("PanPrincipal").Controls("LTButton")
            ConDialogos(AddressOf Boton.PerformClick,
                        Sub(d)
                            Dim mc = d.Controls.OfType(Of MonthCalendar).Single()
                            mc.SetDate(#3/15/2026#)
                            ' DateSelected is raised by hand because SetDate alone does not raise
                            ' it.
                            Llama(mc, "OnDateSelected", New DateRangeEventArgs(#3/15/2026#, #3/15/2026#))
                        End Sub)
            Assert.Equal("15/03/2026", Cal.Text)
        End Using
    End Sub

    <Fact>
    Public Sub IbanYCccSeCompruebanYSeFormatean()
        Dim Iban = NuevaCaja(LTBox.enumTipoDato.IBAN)
        Dim Correo = NuevaCaja(LTBox.enumTipoDato.Mail)
        ' "Pregunta" is answered Yes and every other dialog No.
        Dim Contesta As Action(Of Form) = Sub(d) d.DialogResult = If(d.Text = "Pregunta", DialogResult.Yes, DialogResult.No)
        Using f As New frmHost(Iban, Correo)
            ' A right IBAN is formatted in groups of four; one wrong check digit is refused and cleared.
            For Each Caso In {("ES9121000418450200051332", "ES91 2100 0418 4502 0005 1332", ""),
                              ("ES9221000418450200051332", "", "IBAN Invalido|Información"),
                              ("21000418450200051332", "ES91 2100 0418 4502 0005 1332", "Pregunta"),
                              ("21000418460200051332", "", "IBAN Invalido|Información")}
                ' The box is emptied before each case, so each typed value starts from a blank
                ' box.
                Iban.Text = ""
                Teclea(Caja(Iban), Caso.Item1)
                ' A refused IBAN opens two dialogs, captioned "IBAN Invalido" and "Información". A
                ' 20-digit account number asks a question, and the Yes answer turns it into the
                ' full ES91 IBAN.
                Assert.Equal(Caso.Item3, String.Join("|", Sale(Iban, Contesta)))
                Assert.Equal(Caso.Item2, Iban.Text)
            Next
            ' Mail has no rule of its own in LTBox: what is typed stays.
            Teclea(Caja(Correo), "ana@ejemplo.es")
            Assert.Empty(Sale(Correo, Contesta))
            Assert.Equal("ana@ejemplo.es", Correo.Value)
        End Using
    End Sub
End Class
