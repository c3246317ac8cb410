' Stand-in for Google Drive v3 as clsGDrive calls it: files, folders, uploads (multipart, resumable), downloads, permissions, changes, shared drives; stored under data/drive.
Imports System.Text.RegularExpressions

Friend Module Drive
    Private Const Folder As String = "application/vnd.google-apps.folder"
    Private files As New Dictionary(Of String, JObject)
    Private changes As New JArray
    Private drives As New JArray

    Private ReadOnly Property Dir As String
        Get
            Return IO.Path.Combine(Data, "drive")
        End Get
    End Property

    Sub Load()
        Directory.CreateDirectory(IO.Path.Combine(Dir, "content"))
        Dim f = IO.Path.Combine(Dir, "meta.json")
        If File.Exists(f) Then
            Dim j = JObject.Parse(File.ReadAllText(f))
            files = j("files").ToObject(Of Dictionary(Of String, JObject))()
            changes = CType(j("changes"), JArray)
            drives = CType(j("drives"), JArray)
        End If
    End Sub

    Private Sub Save(Optional changed As JObject = Nothing, Optional removed As String = Nothing)
        If changed IsNot Nothing OrElse removed IsNot Nothing Then
            changes.Add(New JObject From {{"kind", "drive#change"}, {"changeType", "file"}, {"time", Iso(Date.Now)}, {"fileId", If(removed, changed("id").ToString())}, {"removed", removed IsNot Nothing}, {"file", If(changed?.DeepClone(), Nothing)}})
        End If
        File.WriteAllText(IO.Path.Combine(Dir, "meta.json"), New JObject From {{"files", JObject.FromObject(files)}, {"changes", changes}, {"drives", drives}}.ToString())
    End Sub

    Private Function Json(status As Integer, j As JToken) As Reply
        Return New Reply(status, j.ToString())
    End Function
    Private Function NotFound(id As String) As Reply
        Return Json(404, New JObject From {{"error", New JObject From {{"code", 404}, {"message", "File not found: " & id & "."}}}})
    End Function

    Private Function NewFile(meta As JObject, content As Byte()) As JObject
        Dim id = NewId()
        Dim f As New JObject From {{"kind", "drive#file"}, {"id", id}, {"name", If(meta("name")?.ToString(), "Untitled")},
            {"mimeType", If(meta("mimeType")?.ToString(), "application/octet-stream")}, {"parents", If(meta("parents"), New JArray("root"))},
            {"description", If(meta("description")?.ToString(), "")}, {"trashed", False}, {"createdTime", Iso(Date.Now)}, {"modifiedTime", Iso(Date.Now)},
            {"webViewLink", "https://www.googleapis.com/standin-view/" & id}, {"permissions", New JArray}}
        If f("mimeType").ToString() <> Folder Then
            File.WriteAllBytes(IO.Path.Combine(Dir, "content", id), If(content, {}))
            f("size") = If(content, {}).Length.ToString()
        End If
        files(id) = f
        Save(f)
        Return f
    End Function

    ''' <summary>Evaluates the q parameter as clsGDrive writes it: clauses joined by "and".</summary>
    Private Function Matches(f As JObject, q As String) As Boolean
        For Each c In Regex.Split(q.Trim(), "\s+and\s+")
            c = c.Trim()
            Dim m = Regex.Match(c, "^'(.*)'\s+in\s+parents$")
            If m.Success Then
                If Not f("parents").Any(Function(p) p.ToString() = m.Groups(1).Value) Then Return False
                Continue For
            End If
            m = Regex.Match(c, "^(\w+)\s*(!=|>=|<=|=|>|<|contains)\s*'?(.*?)'?$")
            ' A clause this pattern does not recognise is skipped, so it filters nothing. Drive
            ' answers a query it cannot parse with an error.
            If Not m.Success Then Continue For
            Dim v = If(f(m.Groups(1).Value)?.ToString(), ""), w = m.Groups(3).Value
            If f(m.Groups(1).Value)?.Type = JTokenType.Boolean Then v = v.ToLower()
            Dim cmp = String.CompareOrdinal(v, w)
            Dim ok = m.Groups(2).Value.Trim() = "contains" AndAlso v.Contains(w) OrElse
                m.Groups(2).Value = "=" AndAlso cmp = 0 OrElse m.Groups(2).Value = "!=" AndAlso cmp <> 0 OrElse
                m.Groups(2).Value = ">=" AndAlso cmp >= 0 OrElse m.Groups(2).Value = "<=" AndAlso cmp <= 0 OrElse
                m.Groups(2).Value = ">" AndAlso cmp > 0 OrElse m.Groups(2).Value = "<" AndAlso cmp < 0
            If Not ok Then Return False
        Next
        Return True
    End Function

    ''' <summary>Splits a multipart/related body into its parts' bodies.</summary>
    Private Function Parts(rq As Request) As List(Of Byte())
        Dim b = "--" & Regex.Match(rq.Headers("Content-Type"), "boundary=""?([^"";]+)").Groups(1).Value
        Dim text = Encoding.GetEncoding(28591).GetString(rq.Body)
        Dim res As New List(Of Byte())
        For Each p In text.Split({b}, StringSplitOptions.None).Skip(1)
            If p.StartsWith("--") Then Exit For
            Dim i = p.IndexOf(vbCrLf & vbCrLf)
            Dim body = p.Substring(i + 4)
            If body.EndsWith(vbCrLf) Then body = body.Substring(0, body.Length - 2)
            res.Add(Encoding.GetEncoding(28591).GetBytes(body))
        Next
        Return res
    End Function

    Function Handle(rq As Request) As Reply
        Dim p = rq.Path
        ' This returns a fixed identity whatever the token is. Google's userinfo endpoint
        ' describes the account the token belongs to.
        If p = "/oauth2/v1/userinfo" Then Return Json(200, New JObject From {{"id", "standin"}, {"email", "standin@example.com"}, {"verified_email", True}})
        If p = "/drive/v2/about" Then Return Json(200, New JObject From {{"kind", "drive#about"}, {"rootFolderId", "root"}, {"name", "Drive"}})
        If p = "/drive/v3/changes/startPageToken" Then Return Json(200, New JObject From {{"startPageToken", changes.Count.ToString()}})
        If p = "/drive/v3/changes" Then
            ' The page token is an index into the change list. For example, a token of 3 returns
            ' every change from the fourth onward, all in one response with no nextPageToken,
            ' while Drive pages them.
            Dim from = CInt(If(rq.Query("pageToken"), "0"))
            Return Json(200, New JObject From {{"kind", "drive#changeList"}, {"newStartPageToken", changes.Count.ToString()}, {"changes", New JArray(changes.Skip(from))}})
        End If
        If p.StartsWith("/drive/v3/drives") Then Return SharedDrives(rq)
        If p = "/upload/drive/v3/files" Then Return Upload(rq)
        ' Every match comes back at once with no nextPageToken, and pageSize and fields are
        ' ignored, so each file carries all its stored properties. Drive v3 pages its results and
        ' by default returns only a few fields.
        If p = "/drive/v3/files" Then
            Dim q = If(rq.Query("q"), "")
            Dim l = files.Values.Where(Function(f) Matches(f, q) AndAlso (q.Contains("trashed") OrElse Not CBool(f("trashed"))))
            Return Json(200, New JObject From {{"kind", "drive#fileList"}, {"incompleteSearch", False}, {"files", New JArray(l)}})
        End If
        Dim m = Regex.Match(p, "^/drive/v3/files/([^/]+)(/copy|/permissions)?/?([^/]*)$")
        If Not m.Success Then Return Json(404, New JObject From {{"error", "not found"}})
        Dim id = m.Groups(1).Value
        If id = "root" AndAlso rq.Method = "GET" Then Return Json(200, New JObject From {{"kind", "drive#file"}, {"id", "root"}, {"name", "Drive"}, {"mimeType", Folder}})
        If Not files.ContainsKey(id) Then Return NotFound(id)
        Dim fl = files(id)
        Dim body = If(rq.Body.Length > 0, JObject.Parse(rq.Text), New JObject)
        If m.Groups(2).Value = "/copy" Then
            Dim meta = CType(fl.DeepClone(), JObject)
            meta.Merge(body, New JsonMergeSettings With {.MergeArrayHandling = MergeArrayHandling.Replace})
            Return Json(200, NewFile(meta, File.ReadAllBytes(IO.Path.Combine(Dir, "content", id))))
        End If
        If m.Groups(2).Value = "/permissions" Then
            Dim perms = CType(fl("permissions"), JArray)
            Dim pid = m.Groups(3).Value
            Dim perm = perms.FirstOrDefault(Function(x) x("id").ToString() = pid)
            Select Case rq.Method
                Case "POST"
                    ' Any body is accepted with no check of role or type, unlike Drive's
                    ' permissions.create, which requires both.
                    body("id") = NewId()
                    body("kind") = "drive#permission"
                    perms.Add(body)
                    fl("shared") = True
                    Save(fl)
                    Return Json(200, body)
                Case "PATCH"
                    If perm Is Nothing Then Return NotFound(pid)
                    CType(perm, JObject).Merge(body)
                    Save(fl)
                    Return Json(200, perm)
                Case "DELETE"
                    If perm Is Nothing Then Return NotFound(pid)
                    perm.Remove()
                    Save(fl)
                    Return New Reply(204)
                Case Else
                    Return Json(200, New JObject From {{"permissions", perms}})
            End Select
        End If
        Select Case rq.Method
            Case "GET"
                If rq.Query("alt") = "media" Then
                    Dim r As New Reply(200)
                    r.Body = File.ReadAllBytes(IO.Path.Combine(Dir, "content", id))
                    r.Headers("Content-Type") = fl("mimeType").ToString()
                    Return r
                End If
                Return Json(200, fl)
            Case "PATCH"
                ' Every key in the body is copied onto the file, including id and other fields
                ' that Drive does not let a client change.
                For Each kv In body
                    fl(kv.Key) = kv.Value
                Next
                Dim parents = CType(fl("parents"), JArray)
                If rq.Query("removeParents") IsNot Nothing Then parents.Where(Function(x) rq.Query("removeParents").Split(","c).Contains(x.ToString())).ToList().ForEach(Sub(x) x.Remove())
                If rq.Query("addParents") IsNot Nothing Then rq.Query("addParents").Split(","c).ToList().ForEach(Sub(x) parents.Add(x))
                fl("modifiedTime") = Iso(Date.Now)
                Save(fl)
                Return Json(200, fl)
            Case "DELETE"
                Dim gone As New List(Of String) From {id}
                Dim n = 0
                While n < gone.Count
                    gone.AddRange(files.Values.Where(Function(x) x("parents").Any(Function(y) y.ToString() = gone(n))).Select(Function(x) x("id").ToString()))
                    n += 1
                End While
                For Each g In gone
                    files.Remove(g)
                    File.Delete(IO.Path.Combine(Dir, "content", g))
                    Save(Nothing, g)
                Next
                Return New Reply(204)
        End Select
        Return Json(400, New JObject From {{"error", "bad request"}})
    End Function

    Private ReadOnly sessions As New Dictionary(Of String, (Meta As JObject, Data As MemoryStream))

    Private Function Upload(rq As Request) As Reply
        Select Case rq.Query("uploadType")
            Case "multipart"
                Dim ps = Parts(rq)
                Return Json(200, NewFile(JObject.Parse(Encoding.UTF8.GetString(ps(0))), If(ps.Count > 1, ps(1), Nothing)))
            Case "resumable"
                Dim sid = rq.Query("upload_id")
                If sid Is Nothing Then
                    sid = NewId()
                    sessions(sid) = (JObject.Parse(rq.Text), New MemoryStream)
                    Dim r As New Reply(200)
                    r.Headers("Location") = "https://www.googleapis.com/upload/drive/v3/files?uploadType=resumable&upload_id=" & sid
                    Return r
                End If
                If Not sessions.ContainsKey(sid) Then Return NotFound(sid)
                Dim s = sessions(sid)
                s.Data.Write(rq.Body, 0, rq.Body.Length)
                Dim total = Regex.Match(If(rq.Headers.ContainsKey("Content-Range"), rq.Headers("Content-Range"), ""), "/(\d+)$")
                If total.Success AndAlso s.Data.Length < CLng(total.Groups(1).Value) Then
                    Dim r As New Reply(308)
                    r.Headers("Range") = "bytes=0-" & (s.Data.Length - 1)
                    Return r
                End If
                sessions.Remove(sid)
                Return Json(200, NewFile(s.Meta, s.Data.ToArray()))
        End Select
        Return Json(400, New JObject From {{"error", "uploadType"}})
    End Function

    Private Function SharedDrives(rq As Request) As Reply
        Dim id = rq.Path.Substring("/drive/v3/drives".Length).TrimStart("/"c)
        Select Case rq.Method
            Case "POST"
                ' No requestId is needed here, whereas Drive's drives.create requires one.
                Dim d As New JObject From {{"kind", "drive#drive"}, {"id", NewId()}, {"name", JObject.Parse(rq.Text)("name")}}
                drives.Add(d)
                Save()
                Return Json(200, d)
            Case "DELETE"
                Dim d = drives.FirstOrDefault(Function(x) x("id").ToString() = id)
                If d Is Nothing Then Return NotFound(id)
                d.Remove()
                Save()
                Return New Reply(204)
        End Select
        If id <> "" Then
            Dim d = drives.FirstOrDefault(Function(x) x("id").ToString() = id)
            Return If(d Is Nothing, NotFound(id), Json(200, d))
        End If
        Dim l = drives.Where(Function(x) rq.Query("q") Is Nothing OrElse rq.Query("q").Contains("'" & x("name").ToString() & "'"))
        Return Json(200, New JObject From {{"kind", "drive#driveList"}, {"drives", New JArray(l)}})
    End Function
End Module
