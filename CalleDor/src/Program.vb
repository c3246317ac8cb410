''' <summary>
''' Start of SolroLia.exe: loading screen, login and frmMain, as Application.newfrmMain implies.
''' An optional PDF path on the command line opens in the Documents tab.
''' </summary>
Module Program

    <STAThread()>
    Sub Main(ByVal args As String())
        System.Windows.Forms.Application.EnableVisualStyles()
        If args.Length > 0 AndAlso args(0).ToUpper() = "/WCF" Then
            clsServidorLTPDF.Servir(If(args.Length > 1, args(1), clsServidorLTPDF.DireccionPorDefecto))
            Return
        End If
        Dim app As New Application(False)
        Dim frm As frmMain
        Try
            frm = app.newfrmMain(False)
        Catch ex As Application.ExcepcionClose
            Return
        Catch ex As Application.ExcepcionCredencialesNoInicializadas
            Return
        End Try
        If args.Length > 0 AndAlso IO.File.Exists(args(0)) Then frm.pOpenDoc = args(0)
        System.Windows.Forms.Application.Run(frm)
    End Sub

End Module
