Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports PdfSharp.Drawing

' Answers the Documents tab's dialogs as a user would, and makes the files the tests work on.
Friend Module Conductor

    ''' <summary>
    ''' Runs Accion while a timer answers the topmost modal window: a message box gets Yes and its
    ''' text is kept; any other window goes to Responde with the number of turns it had before.
    ''' </summary>
    Public Function Conducir(Accion As Action, Responde As Action(Of Form, Integer)) As List(Of String)
        Dim Vistos As New List(Of String)
        Dim Turnos As New Dictionary(Of Form, Integer)
        Dim EnCurso As New HashSet(Of Form)
        ' Answered and closing (Mono shows a file dialog's form again, with its last DialogResult).
        Dim Cerrando As New HashSet(Of Form)
        Dim Fallo As Exception = Nothing
        Dim oTexto = GetType(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm").GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   Dim f = System.Windows.Forms.Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
                                   Cerrando.RemoveWhere(Function(x) Not x.Visible)
                                   If f Is Nothing OrElse EnCurso.Contains(f) OrElse Cerrando.Contains(f) Then Return
                                   If oTexto.DeclaringType.IsInstanceOfType(f) OrElse Fallo IsNot Nothing Then
                                       If Fallo Is Nothing Then Vistos.Add(CStr(oTexto.GetValue(f)))
                                       f.DialogResult = If(Fallo Is Nothing, DialogResult.Yes, DialogResult.Cancel)
                                       Cerrando.Add(f)
                                       Return
                                   End If
                                   If f.GetType().Name = "frmError" Then
                                       Fallo = New Exception(String.Join(" ", Todos(f).Select(Function(c) c.Text)))
                                       Return
                                   End If
                                   Dim n As Integer = 0
                                   Turnos.TryGetValue(f, n)
                                   Turnos(f) = n + 1
                                   EnCurso.Add(f)
                                   f.BeginInvoke(Sub()
                                                     Try
                                                         Responde(f, n)
                                                     Catch ex As Exception
                                                         Fallo = ex
                                                         f.DialogResult = DialogResult.Cancel
                                                     Finally
                                                         If f.DialogResult <> DialogResult.None Then Cerrando.Add(f)
                                                         EnCurso.Remove(f)
                                                     End Try
                                                 End Sub)
                               End Sub
            t.Start()
            Accion()
        End Using
        If Fallo IsNot Nothing Then Throw New Exception("Respuesta fallida", Fallo)
        Return Vistos
    End Function

    Private Iterator Function Todos(c As Control) As IEnumerable(Of Control)
        For Each x As Control In c.Controls
            Yield x
            For Each y In Todos(x)
                Yield y
            Next
        Next
    End Function

    ''' <summary>The control named cNombre on f (the dialogs keep theirs Private).</summary>
    Public Function Ctl(f As Control, cNombre As String) As Object
        Return f.Controls.Find(cNombre, True)(0)
    End Function

    Public Sub Clic(f As Control, cNombre As String)
        Ctl(f, cNombre).PerformClick()
    End Sub

    ''' <summary>Types cTexto into an open/save file dialog (Mono's) or an InputBox, and accepts.</summary>
    Public Sub Escribir(f As Form, cTexto As String)
        Todos(f).First(Function(c) c.GetType() Is GetType(TextBox) OrElse (c.GetType() Is GetType(ComboBox) AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown)).Text = cTexto
        CType(f.AcceptButton, Button).PerformClick()
    End Sub

    ''' <summary>A PDF with one blank page per width, 842 points high.</summary>
    Public Function Pdf(cFile As String, ParamArray aAnchos() As Integer) As String
        Using d As New PdfSharp.Pdf.PdfDocument()
            For Each n In aAnchos
                Dim p = d.AddPage()
                p.Width = PdfSharp.Drawing.XUnit.FromPoint(n)
                p.Height = PdfSharp.Drawing.XUnit.FromPoint(842)
            Next
            d.Save(cFile)
        End Using
        Return cFile
    End Function

    ''' <summary>nPaginas pages, each holding a 150x150 picture of noise (about 0.065 MB a page).</summary>
    Public Function PdfPesado(cFile As String, nPaginas As Integer) As String
        Dim r As New Random(1)
        Using d As New PdfSharp.Pdf.PdfDocument()
            For i = 1 To nPaginas
                Using b As New Bitmap(150, 150), ms As New MemoryStream()
                    For x = 0 To 149
                        For y = 0 To 149
                            b.SetPixel(x, y, Color.FromArgb(r.Next(256), r.Next(256), r.Next(256)))
                        Next
                    Next
                    b.Save(ms, Imaging.ImageFormat.Png)
                    Using g = XGraphics.FromPdfPage(d.AddPage()), img = XImage.FromStream(ms)
                        g.DrawImage(img, 0, 0)
                    End Using
                End Using
            Next
            d.Save(cFile)
        End Using
        Return cFile
    End Function

    Public Function Anchos(cPdf As String) As Integer()
        Using d = Patagames.Pdf.Net.PdfDocument.Load(cPdf)
            Return d.Pages.Select(Function(p) CInt(p.Width)).ToArray()
        End Using
    End Function

    ''' <summary>Page nPag (0-based) rendered one pixel a point.</summary>
    Public Function Pagina(cPdf As String, nPag As Integer) As Bitmap
        Using d = Patagames.Pdf.Net.PdfDocument.Load(cPdf), b As New Patagames.Pdf.Net.PdfBitmap(CInt(d.Pages(nPag).Width), CInt(d.Pages(nPag).Height), False)
            d.Pages(nPag).Render(b, New Rectangle(0, 0, b.Image.Width, b.Image.Height), Patagames.Pdf.Enums.PageRotate.Normal, Patagames.Pdf.Enums.RenderFlags.FPDF_LCD_TEXT)
            Return New Bitmap(b.Image)
        End Using
    End Function

    ''' <summary>
    ''' Puts a certificate with its private key in the user's store as Mono keeps one: the key in the
    ''' key container named after Mono's hash of the certificate. Returns the certificate.
    ''' </summary>
    Public Function InstalaCertificado(cDir As String, cCN As String) As X509Certificate2
        NuevoCertificado(cDir, cCN, "x")
        Dim oCert As New X509Certificate2(Path.Combine(cDir, "c.pfx"), "x", X509KeyStorageFlags.Exportable)
        Using rsa As New RSACryptoServiceProvider(Contenedor(oCert))
            rsa.ImportParameters(CType(oCert.PrivateKey, RSA).ExportParameters(True))
            rsa.PersistKeyInCsp = True
        End Using
        Dim s As New X509Store(StoreLocation.CurrentUser)
        s.Open(OpenFlags.ReadWrite)
        s.Add(oCert)
        s.Close()
        Return oCert
    End Function

    Public Sub QuitaCertificado(oCert As X509Certificate2)
        Dim s As New X509Store(StoreLocation.CurrentUser)
        s.Open(OpenFlags.ReadWrite)
        s.Remove(oCert)
        s.Close()
        Using rsa As New RSACryptoServiceProvider(Contenedor(oCert)) With {.PersistKeyInCsp = False}
            rsa.Clear()
        End Using
    End Sub

    Private Function Contenedor(oCert As X509Certificate2) As CspParameters
        Dim oMono As Object = Activator.CreateInstance(Type.GetType("Mono.Security.X509.X509Certificate, Mono.Security"), oCert.RawData)
        Return New CspParameters With {.KeyContainerName = BitConverter.ToString(oMono.Hash).Replace("-", "")}
    End Function

    ''' <summary>The RFC 3161 stand-in of stubs/TimeStamp on port 80, where tsa.izenpe.com points (/etc/hosts).</summary>
    Public Function ArrancaTSA() As Process
        ApuntaAqui("127.0.0.1", "tsa.izenpe.com")
        For i = 1 To 60
            Dim p = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "TimeStamp.exe") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim cLinea = p.StandardOutput.ReadLine()
            While cLinea IsNot Nothing AndAlso Not cLinea.Contains("listening")
                cLinea = p.StandardOutput.ReadLine()
            End While
            If cLinea IsNot Nothing Then Return p
            ' Port 80 is held by another test's stand-in for a moment.
            p.WaitForExit()
            Threading.Thread.Sleep(500)
        Next
        Throw New Exception("TimeStamp stand-in did not start")
    End Function
End Module
