' Stand-in for Chilkat's Xml: a small element tree (tags without namespaces) with Chilkat's child paths ("A|B[i]|C").
Imports System.Xml.Linq

Public Class Xml
    Public Property Tag As String = "root"
    Public Property Content As String = ""
    Public Property I As Integer
    Private ReadOnly attrs As New List(Of KeyValuePair(Of String, String))
    Private ReadOnly children As New List(Of Xml)

    Public Function LoadXml(s As String) As Boolean
        Try
            Dim e = XElement.Parse(s)
            children.Clear() : attrs.Clear()
            FromElement(e)
            Return True
        Catch
            Return False
        End Try
    End Function
    Public Function LoadSb(sb As StringBuilder, autoTrim As Boolean) As Boolean
        Return LoadXml(sb.GetAsString())
    End Function
    Private Sub FromElement(e As XElement)
        ' Only the local name is kept, so a prefixed tag such as x:Item becomes Item. Chilkat's
        ' Xml keeps the prefix as part of the tag.
        Tag = e.Name.LocalName
        Content = If(e.HasElements, "", e.Value)
        For Each a In e.Attributes()
            ' Every namespace declaration, prefixed or not, is stored under the bare name xmlns.
            ' Chilkat keeps names such as xmlns:x.
            attrs.Add(New KeyValuePair(Of String, String)(If(a.IsNamespaceDeclaration, "xmlns", a.Name.LocalName), a.Value))
        Next
        For Each c In e.Elements()
            Dim x As New Xml
            x.FromElement(c)
            children.Add(x)
        Next
    End Sub

    Public Function GetXml() As String
        Return "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & Emit()
    End Function
    Private Function Emit() As String
        Dim a = String.Concat(attrs.Select(Function(x) " " & x.Key & "=""" & System.Security.SecurityElement.Escape(x.Value) & """"))
        Return "<" & Tag & a & ">" & System.Security.SecurityElement.Escape(Content) & String.Concat(children.Select(Function(c) c.Emit())) & "</" & Tag & ">"
    End Function

    ''' <summary>Follows "A|B[2]|C" ("[i]" reads I); Nothing when a step is missing.</summary>
    Private Function Walk(path As String, create As Boolean) As Xml
        Dim x = Me
        For Each stp In path.Replace("[i]", "[" & I & "]").Split("|"c)
            Dim name = stp, ix = 0
            If stp.EndsWith("]") Then
                name = stp.Substring(0, stp.IndexOf("["c))
                ix = CInt(stp.Substring(name.Length + 1).TrimEnd("]"c))
            End If
            Dim found = x.children.Where(Function(c) c.Tag = name).ElementAtOrDefault(ix)
            If found Is Nothing Then
                If Not create Then Return Nothing
                found = x.NewChild(name, "")
            End If
            x = found
        Next
        Return x
    End Function

    Public Function GetChildContent(path As String) As String
        Return Walk(path, False)?.Content
    End Function
    Public Function NumChildrenHavingTag(tag As String) As Integer
        Dim p = tag.LastIndexOf("|"c)
        Dim parent = If(p < 0, Me, Walk(tag.Substring(0, p), False))
        If parent Is Nothing Then Return 0
        Return parent.children.Where(Function(c) c.Tag = tag.Substring(p + 1)).Count()
    End Function
    Public Function NewChild(tag As String, content As String) As Xml
        Dim x As New Xml With {.Tag = tag, .Content = content}
        children.Add(x)
        Return x
    End Function
    Public Sub NewChild2(tag As String, content As String)
        NewChild(tag, content)
    End Sub
    Public Sub NewChildInt2(tag As String, value As Integer)
        NewChild(tag, value.ToString())
    End Sub
    Public Function AddAttribute(name As String, value As String) As Boolean
        attrs.Add(New KeyValuePair(Of String, String)(name, value))
        Return True
    End Function
    Public Sub UpdateChildContent(path As String, value As String)
        Walk(path, True).Content = value
    End Sub
End Class
