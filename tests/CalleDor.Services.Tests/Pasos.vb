Imports Xunit
Imports System.Globalization
Imports System.Reflection
Imports System.Threading

' Runs the program's forms on a UI thread of their own and, step by step, acts on the window each step waits for
' (a form of the program or a message box), as a user would. The program's services are the stand-in that .ci/run
' starts (stubs/WebServices on https://localhost/, update files in $SOLROLIA_WEBSERVICES_DATA/Updates).
Friend Class Pasos
    Private ReadOnly mPasos As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private mEnCurso As Boolean
    Public ReadOnly Mensajes As New List(Of String)
    ''' <summary>Exceptions Mono hands to Application.ThreadException (a form's Load that throws).</summary>
    Public ReadOnly Rechazos As New List(Of Exception)

    Public Function Al(Of T As Form)(a As Action(Of T)) As Pasos
        mPasos.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(Function(f) TypeOf f Is T, Sub(f) a(CType(f, T))))
        Return Me
    End Function

    ''' <summary>Answers the next message box with r and keeps "caption|text".</summary>
    Public Function Mensaje(Optional r As DialogResult = DialogResult.OK) As Pasos
        mPasos.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
                   Function(f) f.GetType().Name = "MessageBoxForm",
                   Sub(f)
                       Mensajes.Add(f.Text & "|" & CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                       f.DialogResult = r
                   End Sub))
        Return Me
    End Function

    ''' <summary>Runs a on a new UI thread (Spanish culture, as the program's dates need) until it returns.</summary>
    Public Sub Run(a As Action, Optional nSegundos As Integer = 90)
        Dim oError As Exception = Nothing
        Dim t As New Thread(Sub()
                                Thread.CurrentThread.CurrentCulture = New CultureInfo("es-ES")
                                Dim h As ThreadExceptionEventHandler = Sub(s, e) Rechazos.Add(e.Exception)
                                AddHandler System.Windows.Forms.Application.ThreadException, h
                                Using oTimer As New System.Windows.Forms.Timer With {.Interval = 100}
                                    AddHandler oTimer.Tick, AddressOf Paso
                                    oTimer.Start()
                                    Try
                                        a()
                                    Catch ex As Exception
                                        oError = ex
                                    End Try
                                End Using
                                RemoveHandler System.Windows.Forms.Application.ThreadException, h
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        If Not t.Join(nSegundos * 1000) Then Throw New TimeoutException("pasos sin hacer: " & mPasos.Count & ", mensajes: " & String.Join(" / ", Mensajes))
        If oError IsNot Nothing Then Throw New Exception(oError.Message, oError)
        Assert.Empty(mPasos)
    End Sub

    ''' <summary>Lets the program's window work until every step is done.</summary>
    Public Sub Espera()
        While mPasos.Count > 0 OrElse mEnCurso
            System.Windows.Forms.Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    Private Sub Paso(sender As Object, e As EventArgs)
        If mPasos.Count = 0 OrElse mEnCurso Then Return
        Dim f = System.Windows.Forms.Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible)
        If f Is Nothing OrElse Not f.IsHandleCreated OrElse Not mPasos(0).Key(f) Then Return
        Dim a = mPasos(0).Value
        mPasos.RemoveAt(0)
        mEnCurso = True
        f.BeginInvoke(Sub()
                          mEnCurso = False
                          a(f)
                      End Sub)
    End Sub

    Public Shared Sub Enlace(l As LinkLabel)
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(l, {New LinkLabelLinkClickedEventArgs(Nothing)})
    End Sub
End Class
