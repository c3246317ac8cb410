' Stand-in for the host program Microsoft Word ("Word.Application" automation): opens .docx files with the OpenXml SDK and replaces text in them.
Imports System.IO
Imports System.Runtime.InteropServices
Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

<ProgId("Word.Application")>
Public Class Application
    Public Property Visible As Boolean
    Public ReadOnly Property Documents As New Documents(Me)
    ''' <summary>
    ''' Quit has an empty body in this stub, whereas Word's Quit ends the Word process.
    ''' </summary>
    Public Sub Quit()
    End Sub
End Class

Public Class Documents
    Private ReadOnly mApp As Application
    Public Sub New(app As Application)
        mApp = app
    End Sub
    Public Function Open(FileName As String) As Document
        Return New Document(mApp, FileName)
    End Function
    ''' <summary>A new, unsaved document made from the template file.</summary>
    Public Function Add(Template As String) As Document
        Return New Document(mApp, Template) With {.Path = "", .Name = "Documento"}
    End Function
End Class

Public Class Document
    Private ReadOnly mStream As New MemoryStream()
    Friend ReadOnly mDoc As WordprocessingDocument
    Public ReadOnly Property Application As Application
    Public Property Path As String
    Public Property Name As String
    Public Sub New(app As Application, fichero As String)
        Application = app
        Dim bytes As Byte() = File.ReadAllBytes(fichero)
        mStream.Write(bytes, 0, bytes.Length)
        mDoc = WordprocessingDocument.Open(mStream, True)
        Path = IO.Path.GetDirectoryName(fichero)
        Name = IO.Path.GetFileName(fichero)
    End Sub
    Public ReadOnly Property Content As Range
        Get
            Return New Range(Me)
        End Get
    End Property
    Public Sub SaveAs(FileName As String)
        mDoc.Save()
        File.WriteAllBytes(FileName, mStream.ToArray())
    End Sub
    ''' <summary>
    ''' SaveChanges is ignored and nothing is written to disk here, unlike Word, which saves on
    ''' closing when SaveChanges asks for it.
    ''' </summary>
    Public Sub Close(Optional SaveChanges As Object = Nothing)
        mDoc.Close()
    End Sub
End Class

Public Class Range
    Private ReadOnly mDocument As Document
    Public Sub New(doc As Document)
        mDocument = doc
    End Sub
    Friend ReadOnly Property Body As W.Body
        Get
            Return mDocument.mDoc.MainDocumentPart.Document.Body
        End Get
    End Property
    ''' <summary>The paragraphs' text, each ended by a carriage return as Word gives it.</summary>
    Public ReadOnly Property Text As String
        Get
            Return String.Concat(Body.Descendants(Of W.Paragraph)().Select(Function(p) p.InnerText & vbCr))
        End Get
    End Property
    Public ReadOnly Property Find As New Find(Me)
End Class

Public Class Find
    Private ReadOnly mRange As Range
    Public ReadOnly Property Replacement As New Replacement
    Public Sub New(rng As Range)
        mRange = rng
    End Sub
    Public Sub ClearFormatting()
    End Sub
    ''' <summary>Replace = 2 (wdReplaceAll) replaces every hit inside a text run; otherwise only the first.</summary>
    Public Function Execute(Optional FindText As Object = Nothing, Optional MatchCase As Object = Nothing, Optional ReplaceWith As Object = Nothing, Optional Replace As Object = Nothing) As Boolean
        Dim comparacion As StringComparison = If(MatchCase IsNot Nothing AndAlso CBool(MatchCase), StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
        Dim buscado As String = CStr(FindText)
        Dim hallado As Boolean = False
        ' Each text element is searched on its own, so a match split across runs is not found,
        ' unlike Word, which finds text across runs.
        For Each t As W.Text In mRange.Body.Descendants(Of W.Text)()
            Dim i As Integer = t.Text.IndexOf(buscado, comparacion)
            While i >= 0
                hallado = True
                If ReplaceWith Is Nothing Then Return True
                t.Text = t.Text.Substring(0, i) & CStr(ReplaceWith) & t.Text.Substring(i + buscado.Length)
                t.Space = DocumentFormat.OpenXml.SpaceProcessingModeValues.Preserve
                If Replace Is Nothing OrElse CInt(Replace) <> 2 Then Return True
                i = t.Text.IndexOf(buscado, i + CStr(ReplaceWith).Length, comparacion)
            End While
        Next
        Return hallado
    End Function
End Class

Public Class Replacement
    Public Sub ClearFormatting()
    End Sub
End Class
