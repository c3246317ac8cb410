' Replacement for OpenXmlPowerTools (not served on NuGet here): MarkupSimplifier.SimplifyMarkup done with the OpenXml SDK.
Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing

''' <summary>
''' Only these flags exist here. The real settings class has more, such as AcceptRevisions and
''' RemoveHyperlinks, which code using this one cannot set.
''' </summary>
Public Class SimplifyMarkupSettings
    Public RemoveComments, RemoveContentControls, RemoveEndAndFootNotes, RemoveFieldCodes, RemoveLastRenderedPageBreak,
        RemovePermissions, RemoveProof, RemoveRsidInfo, RemoveSmartTags, RemoveSoftHyphens, ReplaceTabsWithSpaces,
        RemoveBookmarks, RemoveGoBackBookmark, RemoveWebHidden As Boolean
End Class

Public Class OpenXmlPowerToolsDocument
    Public Property DocumentByteArray As Byte()
    Public Sub New(byteArray As Byte())
        DocumentByteArray = byteArray
    End Sub
End Class

Public Class WmlDocument
    Inherits OpenXmlPowerToolsDocument
    ''' <summary>
    ''' This copy constructor is the only way to build one here; the real class can also open a
    ''' document from a file name.
    ''' </summary>
    Public Sub New(original As OpenXmlPowerToolsDocument)
        MyBase.New(original.DocumentByteArray)
    End Sub
End Class

Public Class MarkupSimplifier
    Public Shared Function SimplifyMarkup(doc As WmlDocument, settings As SimplifyMarkupSettings) As WmlDocument
        Using ms As New MemoryStream()
            ms.Write(doc.DocumentByteArray, 0, doc.DocumentByteArray.Length)
            Using wDoc As WordprocessingDocument = WordprocessingDocument.Open(ms, True)
                Dim main As MainDocumentPart = wDoc.MainDocumentPart
                Dim parts As New List(Of OpenXmlPart) From {main}
                parts.AddRange(main.HeaderParts)
                parts.AddRange(main.FooterParts)
                If main.FootnotesPart IsNot Nothing Then parts.Add(main.FootnotesPart)
                If main.EndnotesPart IsNot Nothing Then parts.Add(main.EndnotesPart)
                For Each part As OpenXmlPart In parts
                    Simplify(part.RootElement, settings)
                    part.RootElement.Save()
                Next
                If settings.RemoveComments AndAlso main.WordprocessingCommentsPart IsNot Nothing Then main.DeletePart(main.WordprocessingCommentsPart)
                If settings.RemoveRsidInfo AndAlso main.DocumentSettingsPart IsNot Nothing Then
                    Quitar(Of Rsids)(main.DocumentSettingsPart.Settings)
                    main.DocumentSettingsPart.Settings.Save()
                End If
            End Using
            Return New WmlDocument(New OpenXmlPowerToolsDocument(ms.ToArray()))
        End Using
    End Function

    Private Shared Sub Simplify(root As OpenXmlElement, s As SimplifyMarkupSettings)
        If s.RemoveComments Then Quitar(Of CommentRangeStart)(root) : Quitar(Of CommentRangeEnd)(root) : Quitar(Of CommentReference)(root)
        If s.RemoveContentControls Then
            For Each e As SdtElement In root.Descendants(Of SdtElement)().ToList()
                Desenvolver(e, e.ChildElements.FirstOrDefault(Function(c) c.LocalName = "sdtContent"))
            Next
        End If
        If s.RemoveEndAndFootNotes Then Quitar(Of FootnoteReference)(root) : Quitar(Of EndnoteReference)(root)
        If s.RemoveFieldCodes Then
            For Each e As SimpleField In root.Descendants(Of SimpleField)().ToList()
                Desenvolver(e, e)
            Next
            Quitar(Of FieldCode)(root) : Quitar(Of FieldChar)(root)
        End If
        If s.RemoveLastRenderedPageBreak Then Quitar(Of LastRenderedPageBreak)(root)
        If s.RemovePermissions Then Quitar(Of PermStart)(root) : Quitar(Of PermEnd)(root)
        If s.RemoveProof Then Quitar(Of ProofError)(root) : Quitar(Of NoProof)(root)
        If s.RemoveSmartTags Then
            For Each e As OpenXmlElement In root.Descendants().Where(Function(x) x.LocalName = "smartTag").ToList()
                For Each p As OpenXmlElement In e.ChildElements.Where(Function(x) x.LocalName = "smartTagPr").ToList()
                    p.Remove()
                Next
                Desenvolver(e, e)
            Next
        End If
        If s.RemoveSoftHyphens Then Quitar(Of SoftHyphen)(root)
        If s.ReplaceTabsWithSpaces Then
            For Each e As TabChar In root.Descendants(Of TabChar)().ToList()
                e.InsertBeforeSelf(New Text(" ") With {.Space = SpaceProcessingModeValues.Preserve})
                e.Remove()
            Next
        End If
        If s.RemoveBookmarks Then
            Quitar(Of BookmarkStart)(root) : Quitar(Of BookmarkEnd)(root)
        ElseIf s.RemoveGoBackBookmark Then
            For Each e As BookmarkStart In root.Descendants(Of BookmarkStart)().Where(Function(b) b.Name = "_GoBack").ToList()
                For Each f As BookmarkEnd In root.Descendants(Of BookmarkEnd)().Where(Function(b) b.Id = e.Id).ToList()
                    f.Remove()
                Next
                e.Remove()
            Next
        End If
        If s.RemoveWebHidden Then Quitar(Of WebHidden)(root)
        If s.RemoveRsidInfo Then
            For Each e As OpenXmlElement In root.Descendants().Concat({root}).ToList()
                For Each a As OpenXmlAttribute In e.GetAttributes().Where(Function(x) x.LocalName.StartsWith("rsid")).ToList()
                    e.RemoveAttribute(a.LocalName, a.NamespaceUri)
                Next
            Next
        End If
    End Sub

    Private Shared Sub Quitar(Of T As OpenXmlElement)(root As OpenXmlElement)
        For Each e As T In root.Descendants(Of T)().ToList()
            e.Remove()
        Next
    End Sub

    ' Moves the children of contenedor to where e stands, then removes e.
    Private Shared Sub Desenvolver(e As OpenXmlElement, contenedor As OpenXmlElement)
        If contenedor IsNot Nothing Then
            For Each c As OpenXmlElement In contenedor.ChildElements.ToList()
                c.Remove()
                e.InsertBeforeSelf(c)
            Next
        End If
        e.Remove()
    End Sub
End Class
