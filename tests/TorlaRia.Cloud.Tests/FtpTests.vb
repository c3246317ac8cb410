Imports System.Windows.Forms

Public Class FtpTests
    <Fact>
    Public Sub DescargaUpdatePorFtp()
        Dim ftp = Path.Combine(Nube.Datos(), "ftp", "SolroLia")
        Directory.CreateDirectory(ftp)
        ' The file is 200,000 bytes that cycle through 0..250 (i Mod 251). A truncated, padded or
        ' reordered download therefore fails the byte comparison at the end.
        File.WriteAllBytes(Path.Combine(ftp, "setup.exe"), Enumerable.Range(0, 200000).Select(Function(i) CByte(i Mod 251)).ToArray())
        Dim app As New ellaLia.Application(Path.Combine(Nube.Datos(), "app") & "\", False)
        Dim mensajes As New List(Of String)
        Chilkat.Global.UnlockedByTest = True
        Try
            ' The connection reaches the form as one string array: host, port, user, password and
            ' remote file path.
            Using frm As New CalleDor.frmDescargaUpdateCopia({"127.0.0.2", "2121", "usuario", "clave", "/SolroLia/setup.exe"}) With {.pApplication = app},
                  t As New Timer With {.Interval = 50}
                ' Answers the message box the form shows at the end; the form then closes itself.
                AddHandler t.Tick, Sub()
                                       ' Only message boxes with no answer yet (DialogResult None)
                                       ' are taken. A box that is still closing is not recorded a
                                       ' second time when the next 50 ms tick arrives.
                                       For Each f In System.Windows.Forms.Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType().Name = "MessageBoxForm" AndAlso x.DialogResult = DialogResult.None).ToList()
                                           ' The shown text lives in a private field of the
                                           ' platform's message box form, so reflection is the
                                           ' only way to read it here.
                                           mensajes.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                           f.DialogResult = DialogResult.OK
                                       Next
                                   End Sub
                t.Start()
                ' ShowDialog blocks until the form closes itself. The timer keeps firing because
                ' its ticks run on the modal dialog's own message loop.
                frm.ShowDialog()
            End Using
        Finally
            ' The unlock flag is shared by the whole process. It is reset in Finally so that a
            ' failed download cannot leave it on for later tests.
            Chilkat.Global.UnlockedByTest = False
        End Try
        Assert.Equal({"Se descargó el archivo de actualización, reinicie la aplicación para actualizar"}, mensajes)
        ' RutaUpdates is built with backslashes. It is turned into forward slashes so the path
        ' resolves on this Unix host, and the copied setup.exe must match the served file byte for
        ' byte.
        Assert.Equal(File.ReadAllBytes(Path.Combine(ftp, "setup.exe")), File.ReadAllBytes(app.Config.RutaUpdates.Replace("\", "/") & "setup.exe"))
    End Sub
End Class
