' Stand-in for Chilkat's JsonObject and JsonArray over Newtonsoft.Json, with Chilkat's paths ("a.b[i].c", "\"@odata.nextLink\"").
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class JsonObject
    Friend Obj As New JObject
    Public Property EmitCompact As Boolean = True
    Public Property I As Integer
    Public Property J As Integer
    Public Property K As Integer
    Public Property LastMethodSuccess As Boolean

    Public Sub New()
    End Sub
    Friend Sub New(o As JObject)
        Obj = o
    End Sub

    Public Function Load(s As String) As Boolean
        Try
            Using r As New JsonTextReader(New IO.StringReader(s)) With {.DateParseHandling = DateParseHandling.None}
                Obj = JObject.Load(r)
            End Using
            LastMethodSuccess = True
        Catch
            LastMethodSuccess = False
        End Try
        Return LastMethodSuccess
    End Function
    Public Function LoadSb(sb As StringBuilder) As Boolean
        Return Load(sb.GetAsString())
    End Function
    Public Function Emit() As String
        Return Obj.ToString(If(EmitCompact, Formatting.None, Formatting.Indented))
    End Function
    Public Function EmitSb(sb As StringBuilder) As Boolean
        sb.Append(Emit())
        Return True
    End Function

    ''' <summary>Splits a path into names (String) and indexes (Integer; i, j, k read the properties).</summary>
    Private Function Steps(path As String) As List(Of Object)
        Dim res As New List(Of Object)
        Dim p = 0
        While p < path.Length
            Dim c = path(p)
            If c = "."c Then
                p += 1
            ElseIf c = """"c Then
                Dim e = path.IndexOf(""""c, p + 1)
                res.Add(path.Substring(p + 1, e - p - 1))
                p = e + 1
            ElseIf c = "["c Then
                Dim e = path.IndexOf("]"c, p)
                Dim ix = path.Substring(p + 1, e - p - 1)
                res.Add(If(ix = "i", I, If(ix = "j", J, If(ix = "k", K, CInt(ix)))))
                p = e + 1
            Else
                Dim e = path.IndexOfAny({"."c, "["c}, p)
                If e < 0 Then e = path.Length
                res.Add(path.Substring(p, e - p))
                p = e
            End If
        End While
        Return res
    End Function

    Private Function Find(path As String) As JToken
        Dim t As JToken = Obj
        For Each s In Steps(path)
            If TypeOf s Is Integer Then
                Dim a = TryCast(t, JArray)
                If a Is Nothing OrElse CInt(s) >= a.Count Then Return Nothing
                t = a(CInt(s))
            Else
                Dim o = TryCast(t, JObject)
                If o Is Nothing Then Return Nothing
                t = o(CStr(s))
                If t Is Nothing Then Return Nothing
            End If
        Next
        Return t
    End Function

    Public Function StringOf(path As String) As String
        Dim t = Find(path)
        LastMethodSuccess = t IsNot Nothing
        If t Is Nothing Then Return Nothing
        Select Case t.Type
            Case JTokenType.Boolean : Return If(CBool(t), "true", "false")
            Case JTokenType.Null : Return ""
            Case JTokenType.String, JTokenType.Integer, JTokenType.Float : Return CStr(CType(t, JValue).Value.ToString())
            Case Else : Return t.ToString(Formatting.None)
        End Select
    End Function
    Public Function IntOf(path As String) As Integer
        Dim t = Find(path)
        LastMethodSuccess = t IsNot Nothing
        Try
            Return If(t Is Nothing, 0, CInt(t))
        Catch
            Return 0
        End Try
    End Function
    Public Function SizeOfArray(path As String) As Integer
        Dim a = TryCast(Find(path), JArray)
        Return If(a Is Nothing, -1, a.Count)
    End Function
    Public Function HasMember(path As String) As Boolean
        Return Find(path) IsNot Nothing
    End Function

    Public Function AppendString(name As String, value As String) As Boolean
        Obj(name) = value
        Return True
    End Function
    Public Function AppendArray(name As String) As JsonArray
        Dim a As New JArray
        Obj(name) = a
        Return New JsonArray(a)
    End Function
    Public Function AppendObject(name As String) As JsonObject
        Dim o As New JObject
        Obj(name) = o
        Return New JsonObject(o)
    End Function
    Public Function Delete(name As String) As Boolean
        Return Obj.Remove(name)
    End Function

    ''' <summary>Sets the string at path, creating the objects and arrays on the way.</summary>
    Public Function UpdateString(path As String, value As String) As Boolean
        Dim st = Steps(path)
        Dim t As JToken = Obj
        For n = 0 To st.Count - 1
            Dim last = n = st.Count - 1
            Dim nxt As JToken = If(last, New JValue(value), If(TypeOf st(n + 1) Is Integer, CType(New JArray, JToken), New JObject))
            If TypeOf st(n) Is Integer Then
                Dim a = CType(t, JArray)
                While a.Count <= CInt(st(n))
                    a.Add(JValue.CreateNull())
                End While
                If last OrElse a(CInt(st(n))).Type = JTokenType.Null Then a(CInt(st(n))) = nxt
                t = a(CInt(st(n)))
            Else
                Dim o = CType(t, JObject)
                If last OrElse o(CStr(st(n))) Is Nothing Then o(CStr(st(n))) = nxt
                t = o(CStr(st(n)))
            End If
        Next
        Return True
    End Function
End Class

Public Class JsonArray
    Private ReadOnly arr As JArray
    Friend Sub New(a As JArray)
        arr = a
    End Sub
    Public Function AddStringAt(index As Integer, value As String) As Boolean
        If index < 0 OrElse index >= arr.Count Then arr.Add(value) Else arr.Insert(index, New JValue(value))
        Return True
    End Function
End Class
