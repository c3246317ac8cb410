Imports ellaLia

''' <summary>
''' What the tab tells the user: a job's failure in the error report dialog (frmError), and the Word
''' notice (frmAvisoWord) before a Word document is converted to PDF.
''' </summary>
Partial Class frmDocumentos

    ''' <summary>Logs the failure and shows it in the error report dialog, from which the user can send it to support.</summary>
    Public Sub InformarError(ByVal ex As Exception)
        clsUtils.Logs(ex.Message, mApplicationDlg.pRuta)
        Using frm = mApplicationDlg.newError(ex.Message)
            frm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' cRuta itself unless it is a Word document; that one is converted through clsGeneraPDF.ConverterToPDF_A
    ''' to a PDF in RutaTemp, after the Word notice unless the credentials say not to show it again.
    ''' </summary>
    Private Function PdfDeWord(ByVal cRuta As String) As String
        If Not {".doc", ".docx"}.Contains(IO.Path.GetExtension(cRuta).ToLower()) Then Return cRuta
        If Not pCredenciales.pAvisoWord Then
            Using frm = mApplicationDlg.newfrmAvisoWord()
                frm.pApplication = mApplication
                frm.pApplicationDlg = mApplicationDlg
                frm.ShowDialog(Me)
            End Using
        End If
        Dim cPdfA As String = mApplication.newGeneraPDF("LICENSE_KEY_PLACEHOLDER").ConverterToPDF_A(cRuta)
        If cPdfA Is Nothing Then Throw New Exception(My.Resources.resAvisoWord)
        Dim cPdf As String = mApplication.Config.RutaTemp & IO.Path.GetFileNameWithoutExtension(cRuta) & ".pdf"
        IO.File.WriteAllBytes(cPdf, Convert.FromBase64String(cPdfA))
        Return cPdf
    End Function

End Class
