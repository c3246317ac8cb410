Imports System.IO
Imports TorlaRia.clsTools
Imports iTextSharp.text.pdf

Public Class clsAdjuntos
    Private m_oApplication As Application
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal mApplication As Application)
        MyBase.New()
        m_oApplication = mApplication
    End Sub
    '--- leemos el adjunto
    Function LeerAdjuntos(m_cRutaFile As String) As ArrayList
        Dim oArray As PdfArray = GetArrayEnbedded(m_cRutaFile)
        Dim aAttachments As New ArrayList

        ' The names array alternates name string and file specification, so half its count is the
        ' number of attachments. CInt rounds half to even: 6 entries give 3, 5 give 2.
        If Not oArray Is Nothing AndAlso CInt(oArray.ArrayList.Count / 2) > 0 Then
            ' Starting at 1 skips the first name. GetAsDict returns Nothing on the name strings,
            ' so only the specification dictionaries are read.
            For i = 1 To oArray.Size - 1
                ' The file name and another metadata 
                ' (subtype, checksum, size, creation/modification dates). 

                Dim desc As PdfDictionary = oArray.GetAsDict(i)
                If Not desc Is Nothing Then
                    ' An embedded file stream. 
                    Dim ef As PdfDictionary = desc.GetAsDict(PdfName.EF)
                    ' Test all file streams, because 
                    ' some documents store many versions. 

                    For Each k As PdfName In ef.Keys
                        ' Each item is a two-element array: the specification entry under the same
                        ' key as the stream, as a PdfString rather than a String, and the stream's
                        ' raw bytes. A specification with several streams yields several items.
                        aAttachments.Add(New Object() {desc.GetAsString(k), PdfReader.GetStreamBytes(PdfReader.GetPdfObject(ef.GetAsIndirectObject(k)))})
                    Next
                End If
            Next
        End If
        Return aAttachments
    End Function
    '---
    Function RemoveAdjunto(cRutaFile As String, cRutaFileTemp As String, cName As String) As Boolean
        Dim oReader As iTextSharp.text.pdf.PdfReader = Nothing
        Dim oNames As iTextSharp.text.pdf.PdfDictionary
        Try
            oReader = New iTextSharp.text.pdf.PdfReader(cRutaFile)
            oNames = oReader.Catalog.GetAsDict(PdfName.NAMES)
            If Not oNames Is Nothing Then
                Dim oEmbeddedFilesDict As PdfDictionary = oNames.GetAsDict(PdfName.EMBEDDEDFILES)
                Dim oArrayEmbebbed As PdfArray = oEmbeddedFilesDict.GetAsArray(PdfName.NAMES)
                Dim desc As PdfDictionary
                For i = 1 To oArrayEmbebbed.Size - 1
                    ' The file name and another metadata 
                    ' (subtype, checksum, size, creation/modification dates). 
                    desc = oArrayEmbebbed.GetAsDict(i)
                    If Not desc Is Nothing Then
                        ' An embedded file stream. 
                        Dim ef As PdfDictionary = desc.GetAsDict(PdfName.EF)
                        ' Test all file streams, because 
                        ' some documents store many versions. 
                        For Each k As PdfName In ef.Keys
                            '--- en k tenemos el nombre de archivo
                            '    Y en PdfReader.GetStreamBytes(PdfReader.GetPdfObject(ef.GetAsIndirectObject(k)))) tenemos los bytes
                            If desc.GetAsString(k).ToString = cName Then
                                ' Here i is the specification's index and its name sits at i - 1.
                                ' Removing i - 1 drops the name, the specification then moves down
                                ' to i - 1, and the second removal drops it. Swapping the two
                                ' steps would leave a mismatched pair.
                                oArrayEmbebbed.Remove(i - 1)
                                oArrayEmbebbed.Remove(i - 1)
                                ' The edited names array is written to the temporary path. The
                                ' source file is left as it was.
                                Dim stamper As PdfStamper = New PdfStamper(oReader, New FileStream(cRutaFileTemp, FileMode.Create))
                                stamper.Close()
                                ' Only the first matching attachment is removed.
                                Return True
                            End If
                        Next
                    End If
                Next
            Else
                ' A document without a /Names dictionary gives False, the same as a name that does
                ' not match.
                Return False
            End If
        Catch ex As Exception
            ' Any read, parse or write failure also comes back as False, so callers cannot tell it
            ' from "not found".
            Return False
        Finally
            If Not oReader Is Nothing Then
                oReader.Close()
            End If
        End Try
        Return False
    End Function
    '----
    Function GetAdjunto(m_cRutaFile As String, cName As String) As Byte()
        Dim oArray As PdfArray = GetArrayEnbedded(m_cRutaFile)
        Dim nAttachmentsCount As Integer = If(oArray Is Nothing, 0, CInt(oArray.ArrayList.Count / 2))
        Dim aAttachments As New ArrayList
        If nAttachmentsCount > 0 Then
            For i = 1 To oArray.Size - 1
                ' The file name and another metadata 
                ' (subtype, checksum, size, creation/modification dates). 

                Dim desc As PdfDictionary = oArray.GetAsDict(i)
                If Not desc Is Nothing Then
                    ' An embedded file stream. 
                    Dim ef As PdfDictionary = desc.GetAsDict(PdfName.EF)
                    ' Test all file streams, because 
                    ' some documents store many versions. 

                    For Each k As PdfName In ef.Keys
                        ' The match is exact and case-sensitive, and the first matching stream
                        ' wins.
                        If desc.GetAsString(k).ToString = cName Then
                            Return PdfReader.GetStreamBytes(PdfReader.GetPdfObject(ef.GetAsIndirectObject(k)))
                        End If
                    Next
                End If
            Next
        End If
        ' Nothing means no attachment has that name.
        Return Nothing
    End Function
    '---
    Function LeerNumAdjuntos(m_cRutaFile As String) As Integer
        Dim oArray As PdfArray = GetArrayEnbedded(m_cRutaFile)
        Dim nAttachmentsCount As Integer
        If Not oArray Is Nothing Then
            ' Pairs again: 4 entries give 2. A document without the names tree counts as 0.
            nAttachmentsCount = CInt(oArray.ArrayList.Count / 2)
            If nAttachmentsCount <= 0 Then
                nAttachmentsCount = 0
            End If
        Else
            nAttachmentsCount = 0
        End If
        Return nAttachmentsCount
    End Function
    ' ---- incluimos el adjunto
    Function IncluirAdjunto(oBytePDF As Byte(), cRutaAdjunto As String) As Byte()
        ' The input bytes are not changed. ToArray still works after the stamper has closed the
        ' MemoryStream.
        Return addAttachments(oBytePDF, {cRutaAdjunto}).ToArray
    End Function
    '
    '-----------------------------------------------------
    ' Gets the embedded files names from the 
    ' /Catalog -> /Names -> /EmbeddedFiles tree. 
    ' Absence does not mean that attachments don't exist. 
    ' Only the tree key is optional. Evil can omit it 
    ' but show the file list in the "Attachments" pane of the Reader. 
    Private Function GetArrayEnbedded(m_cRutaFile As String) As PdfArray
        Dim oPDFReader As PdfReader = New PdfReader(File.ReadAllBytes(m_cRutaFile))
        Dim oNames As PdfDictionary = oPDFReader.Catalog.GetAsDict(PdfName.NAMES)
        If Not oNames Is Nothing AndAlso Not oNames.GetAsDict(PdfName.EMBEDDEDFILES) Is Nothing Then
            ' Only a flat /Names array at the top of the tree is read.
            Return oNames.GetAsDict(PdfName.EMBEDDEDFILES).GetAsArray(PdfName.NAMES)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns a new MemoryStream with the PDF plus one embedded file per path. Each path is read
    ''' from disk while the stamper writes.
    ''' </summary>
    Private Function addAttachments(oBytePDF As Byte(), attachments As String()) As System.IO.MemoryStream
        ' Use a reader opened by path or 
        ' a stream opened by yourself. 
        ' Because the "stamper" is the "writer", 
        ' the reader will be closed after stamper. 

        ' Do not create file stream for these 
        ' parameters when it may cause exceptions 
        ' to top level code: 
        Dim reader As PdfReader = New PdfReader(oBytePDF)
        Dim stream As MemoryStream = New MemoryStream(oBytePDF)
        ' ... so open it like this: 
        ' it will be disposed when your 
        ' document will be processed.
        ' Create temporatry stream:
        Dim outputStream As New System.IO.MemoryStream

        ' Use a stamper for adding new objects.
        Dim oStamper As PdfStamper = New PdfStamper(reader, outputStream)
        ' Incrementaly add your attachments 
        ' (see the cycle below). 

        ' Iterate trough your attachments. 
        For n = 0 To attachments.Length - 1

            ' Create the dictionary, put 
            ' a file content and meta data 
            ' into a file stream: 
            Dim spec As PdfFileSpecification = PdfFileSpecification.FileEmbedded(oStamper.Writer, attachments(n), New FileInfo(attachments(n)).Name, Nothing)
            ' Don't tell about those last 
            ' two null arguments: you can 
            ' store data compression options there. 

            ' Add a "desrption of our attachment" 
            ' to the document catalog and specify 
            ' the dictionary as its value. 

            oStamper.Writer.AddFileAttachment(Path.GetFileNameWithoutExtension(New FileInfo(attachments(n)).Name), spec)
            ' You can make it more helpfull for 
            ' the used by adding an embedded file 
            ' and the source file modifitation date 
            ' as a "name" :) 

        Next

        ' Flatten the document back 
        ' to itextsharp.dll classes: 
        oStamper.Close()

        ' No files is locked and you don't 
        ' need to put this code into the 
        ' "finally" block. 

        ' Do something with new 
        ' PDF document if you want :) 
        Return outputStream
    End Function
End Class
