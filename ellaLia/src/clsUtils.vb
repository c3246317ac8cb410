Imports System.Net
Imports System.Net.Mail
Imports System.IO

Public Class clsUtils

    ''' <summary>
    ''' Passes both arguments straight to CopyToTempPaso and returns its path unchanged.
    ''' </summary>
    Public Shared Function CopyToTemp(ByVal mApplication As Application,
                                 ByVal cRutaFile As String) As String
        Return CopyToTempPaso(mApplication, cRutaFile)

    End Function
    ''' <summary>
    ''' Copies the file into mApplication.Config.RutaTemp under a name with five random digits
    ''' before the extension. If the base name already ends in five digits, those digits are removed
    ''' first, so copying a temp copy again does not stack suffixes. For example, "Informe12345.pdf"
    ''' becomes "Informe" plus something like "04217.pdf". RutaTemp is joined by plain
    ''' concatenation, so it must end with a path separator.
    ''' </summary>
    Public Shared Function CopyToTempPaso(ByVal mApplication As Application,
                                 ByVal cRutaFile As String) As String
        Dim cRutaTempFile As String = ""
        Dim oFileTemp As New System.IO.FileInfo(cRutaFile)
        Dim oRnd As New System.Random
        Dim cExt = ""
        ' The Substring call starts at length minus five and takes exactly five characters. Base
        ' names of five characters or fewer leave cExt empty, which sends the code to the Else
        ' branch.
        If oFileTemp.Name.Replace(oFileTemp.Extension, "").Length > 5 Then cExt = oFileTemp.Name.Replace(oFileTemp.Extension, "").Substring(oFileTemp.Name.Replace(oFileTemp.Extension, "").Length - 5, oFileTemp.Name.Replace(oFileTemp.Extension, "").Length - (oFileTemp.Name.Replace(oFileTemp.Extension, "").Length - 5))
        If IsNumeric(cExt) Then
            ' Replace acts on every occurrence, so the digits are also removed from elsewhere in
            ' the name. Next(99999) yields 0 to 99998, padded to five digits.
            cRutaTempFile = mApplication.Config.RutaTemp & NormaliceName(oFileTemp.Name).Replace(cExt, "").Replace(oFileTemp.Extension, oRnd.Next(99999).ToString("00000") & oFileTemp.Extension)
        Else
            cRutaTempFile = mApplication.Config.RutaTemp & NormaliceName(oFileTemp.Name).Replace(oFileTemp.Extension, oRnd.Next(99999).ToString("00000") & oFileTemp.Extension)
        End If

        ' Overwrite is enabled, so if a random name repeats, the existing temp file is replaced.
        oFileTemp.CopyTo(cRutaTempFile, True)
        oFileTemp = Nothing
        Return cRutaTempFile
    End Function
    ''' <summary>
    ''' Deletes only top-level *.pdf files in the temp folder. Per-file errors and listing errors
    ''' are both swallowed, so the sub never throws.
    ''' </summary>
    Public Shared Sub LimpiarTemp(ByVal mApplication As Application)
        Try
            For Each File As String In My.Computer.FileSystem.GetFiles(mApplication.Config.RutaTemp, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.pdf")
                Try
                    clsUtils.DeleteFile(mApplication, File)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns False on any exception. FileInfo.Delete does not throw for a missing file, so a
    ''' nonexistent path still returns True.
    ''' </summary>
    Public Shared Function DeleteFile(ByVal mApplication As Application, ByVal cRutaFile As String) As Boolean
        Try
            Dim oFileTemp As New System.IO.FileInfo(cRutaFile)
            oFileTemp.Delete()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes "?" and swaps acute-accented vowels, both cases, for plain ones. All other
    ''' characters, such as ñ, pass through unchanged.
    ''' </summary>
    Public Shared Function NormaliceName(ByVal cRuta As String) As String
        Dim cOut As String = cRuta
        Dim oBytesANSI() As Byte = System.Text.Encoding.GetEncoding("ISO-8859-8").GetBytes(cOut)
        Dim cConvertUTF8 As String = System.Text.Encoding.UTF8.GetString(oBytesANSI)

        cOut = cOut.Replace("?", "")
        cOut = cOut.Replace("á", "a")
        cOut = cOut.Replace("é", "e")
        cOut = cOut.Replace("í", "i")
        cOut = cOut.Replace("ó", "o")
        cOut = cOut.Replace("ú", "u")
        cOut = cOut.Replace("Á", "A")
        cOut = cOut.Replace("É", "E")
        cOut = cOut.Replace("Í", "I")
        cOut = cOut.Replace("Ó", "O")
        cOut = cOut.Replace("Ú", "U")
        Return cOut
    End Function

    ''' <summary>
    ''' Returns the bitmap size scaled to fit the limits. If reading Width and Height fails, it
    ''' retries up to five times, two seconds apart. Any exception along the way yields 100x100.
    ''' </summary>
    Public Shared Function GetSize(nWidthMax As Integer, nHeigthMax As Integer, oBitmap As System.Drawing.Bitmap) As System.Drawing.Size
        Try
            Dim nBitmapWidth As Integer = 0
            Dim nBitmapHeigth As Integer = 0
            Dim nTries As Integer = 0
            Dim oException As Exception
            While True
                Try
                    nBitmapWidth = oBitmap.Width
                    nBitmapHeigth = oBitmap.Height
                    Exit While
                Catch ex As Exception
                    oException = ex
                    System.Threading.Thread.Sleep(2000)
                    nTries += 1
                    If nTries = 5 Then Exit While
                End Try
            End While
            Dim nScale As Double = 0
            Dim cOrientation As String
            ' Square images count as landscape.
            If nBitmapHeigth > nBitmapWidth Then cOrientation = "portrait" Else cOrientation = "landscape"
            ' Example: an 800x600 image in a 400x300 box is landscape, so the scale is 400/800 and
            ' the result is 400x300. A 600x800 image in the same box is portrait; the box is wider
            ' than tall, so the scale is 300/800, giving 225x300.
            Select Case cOrientation.ToLower
                Case "portrait"
                    If nHeigthMax > nWidthMax Then
                        nScale = nWidthMax / nBitmapWidth
                    Else
                        nScale = nHeigthMax / nBitmapHeigth
                    End If
                Case "landscape"
                    nScale = nWidthMax / nBitmapWidth
            End Select
            ' Doubles are converted to Integer here, which rounds to the nearest value.
            Return New System.Drawing.Size(nBitmapWidth * nScale, nBitmapHeigth * nScale)
        Catch ex As Exception
            Return New System.Drawing.Size(100, 100)
        End Try
    End Function
    ''' <summary>
    ''' Appends to cRuta &amp; "logs.txt", so cRuta needs a trailing separator. Write failures are
    ''' ignored.
    ''' </summary>
    Public Shared Sub Logs(ByVal cMensaje As String, ByVal cRuta As String)
        Try
            Dim mFileWriter As StreamWriter
            mFileWriter = My.Computer.FileSystem.OpenTextFileWriter(cRuta & "logs.txt", True)
            ' Each entry is framed by blank lines and a timestamp header.
            cMensaje = vbNewLine & "--- " & Now.ToString & " ---" & vbNewLine & cMensaje & vbNewLine
            mFileWriter.WriteLine(cMensaje)
            mFileWriter.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sends a high-priority plain-text UTF-8 support mail, with the client id and name in the
    ''' subject and the client name as sender display name.
    ''' </summary>
    Public Shared Sub EnvioMailSoporte(ByVal cMsg As String, ByVal cIdCliente As String, ByVal cNombreCliente As String, ByVal cRuta As String)
        Dim mypath As String = cRuta
        Dim mymessage As New MailMessage
        Dim client As New SmtpClient
        Dim myDestination As String = "soporte@soporte.example"
        mymessage.From = New System.Net.Mail.MailAddress("no-reply@avisos.example", cNombreCliente, System.Text.Encoding.UTF8)
        mymessage.To.Add(myDestination)
        mymessage.SubjectEncoding = System.Text.Encoding.UTF8
        mymessage.Subject = "Error en SOLROLIA (" & cIdCliente & ")- " & cNombreCliente
        mymessage.Body = cMsg
        mymessage.BodyEncoding = System.Text.Encoding.UTF8
        mymessage.IsBodyHtml = False
        mymessage.Priority = System.Net.Mail.MailPriority.High
        ' The file at cRuta is attached only if it exists, so a missing log does not stop the
        ' mail.
        If New System.IO.FileInfo(mypath).Exists Then
            Dim attachedFile As System.Net.Mail.Attachment = New System.Net.Mail.Attachment(mypath)
            mymessage.Attachments.Add(attachedFile)
        End If
        client.Credentials = New System.Net.NetworkCredential("no-reply@avisos.example", "<SMTP_PASSWORD>")
        client.Port = 25
        client.Host = "mail.avisos.example"
        client.EnableSsl = False
        ' Sending is synchronous, and SMTP errors propagate to the caller because nothing here
        ' catches them.
        client.Send(mymessage)
    End Sub
End Class
