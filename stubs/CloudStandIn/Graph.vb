' Stand-in for the Microsoft Graph drive (/v1.0/me/drive) as clsOneDrive calls it: items by path or id, children, content (302 download), upload sessions (pre-authenticated, fragments in 320 KiB steps), move, copy, delete, share links, search; stored as a folder tree under data/onedrive.
Imports System.Text.RegularExpressions

Friend Module Graph
    Private ReadOnly Property Root As String
        Get
            Dim r = IO.Path.Combine(Data, "onedrive")
            Directory.CreateDirectory(r)
            Return r
        End Get
    End Property
    Private ReadOnly uploads As New Dictionary(Of String, (Path As String, Data As MemoryStream))

    ''' <summary>An item's id is its path below the root, base64url; "root" is the root.</summary>
    Private Function IdOf(rel As String) As String
        ' Ids come from the path, so an item's id changes when it is renamed or moved, unlike
        ' Graph, where the id stays the same.
        If rel = "" Then Return "root"
        Return Convert.ToBase64String(Encoding.UTF8.GetBytes(rel)).TrimEnd("="c).Replace("+"c, "-"c).Replace("/"c, "_"c)
    End Function
    Private Function RelOf(id As String) As String
        If id = "root" Then Return ""
        Dim s = id.Replace("-"c, "+"c).Replace("_"c, "/"c)
        Return Encoding.UTF8.GetString(Convert.FromBase64String(s.PadRight(s.Length + (4 - s.Length Mod 4) Mod 4, "="c)))
    End Function
    Private Function Full(rel As String) As String
        Return IO.Path.Combine(Root, rel.Replace("/"c, IO.Path.DirectorySeparatorChar))
    End Function
    Private Function Exists(rel As String) As Boolean
        Return rel = "" OrElse File.Exists(Full(rel)) OrElse Directory.Exists(Full(rel))
    End Function

    Private Function Item(rel As String) As JObject
        Dim f = Full(rel), isDir = rel = "" OrElse Directory.Exists(f)
        Dim parent = If(rel.Contains("/"), rel.Substring(0, rel.LastIndexOf("/"c)), "")
        Dim info As FileSystemInfo = If(isDir, New DirectoryInfo(f), New FileInfo(f))
        Dim j As New JObject From {{"id", IdOf(rel)}, {"name", If(rel = "", "root", IO.Path.GetFileName(f))},
            {"size", If(isDir, 0L, CType(info, FileInfo).Length)}, {"webUrl", "https://graph.microsoft.com/standin-share/" & IdOf(rel)},
            {"createdDateTime", Iso(info.CreationTime)}, {"lastModifiedDateTime", Iso(info.LastWriteTime)},
            {"fileSystemInfo", New JObject From {{"createdDateTime", Iso(info.CreationTime)}, {"lastModifiedDateTime", Iso(info.LastWriteTime)}}}}
        If rel <> "" Then j("parentReference") = New JObject From {{"driveId", "standin"}, {"driveType", "personal"}, {"id", IdOf(parent)}, {"path", "/drive/root:" & If(parent = "", "", "/" & parent)}}
        If isDir Then j("folder") = New JObject From {{"childCount", Directory.GetFileSystemEntries(f).Length}} Else j("file") = New JObject From {{"mimeType", System.Web.MimeMapping.GetMimeMapping(f)}}
        Return j
    End Function

    Private Function Json(status As Integer, j As JToken) As Reply
        Return New Reply(status, j.ToString())
    End Function
    Private Function NotFound() As Reply
        Return Json(404, New JObject From {{"error", New JObject From {{"code", "itemNotFound"}, {"message", "The resource could not be found."}}}})
    End Function
    Private Function Children(rel As String) As IEnumerable(Of JObject)
        Return Directory.GetFileSystemEntries(Full(rel)).OrderBy(Function(x) x).Select(Function(x) Item((rel & "/" & IO.Path.GetFileName(x)).TrimStart("/"c)))
    End Function
    Private Sub Move(src As String, dst As String)
        Directory.CreateDirectory(IO.Path.GetDirectoryName(Full(dst)))
        If Directory.Exists(Full(src)) Then Directory.Move(Full(src), Full(dst)) Else File.Move(Full(src), Full(dst))
    End Sub

    ''' <summary>Pre-authenticated URLs handed out by this stand-in: downloads, upload sessions, share links.</summary>
    Function [Public](rq As Request) As Reply
        Dim m = Regex.Match(rq.Path, "^/standin-(download|share|upload)/(.+)$")
        If Not m.Success Then Return NotFound()
        If m.Groups(1).Value = "upload" Then Return UploadChunk(rq, m.Groups(2).Value)
        Dim rel = RelOf(m.Groups(2).Value)
        ' A share link answers with the file's bytes, whereas a real OneDrive share URL opens a
        ' web page.
        If Not File.Exists(Full(rel)) Then Return NotFound()
        Dim r As New Reply(200)
        r.Body = File.ReadAllBytes(Full(rel))
        r.Headers("Content-Type") = "application/octet-stream"
        Return r
    End Function

    Function Handle(rq As Request) As Reply
        If rq.Path = "/v1.0/me/revokeSignInSessions" Then Return Json(200, New JObject From {{"value", True}})
        Dim m = Regex.Match(rq.Path, "^/v1\.0/me/drive/(?:root|items/([^/:]+))(?::(/[^:]*))?:?(/children|/content|/createLink|/oneDrive\.copy|/createUploadSession|/search\(q='(.*)'\))?$")
        If Not m.Success Then Return NotFound()
        Dim rel = If(m.Groups(1).Success, RelOf(m.Groups(1).Value), "")
        If m.Groups(2).Success Then rel = (rel & m.Groups(2).Value).Trim("/"c)
        Dim op = m.Groups(3).Value
        Dim body = If(rq.Body.Length > 0 AndAlso rq.Text.TrimStart().StartsWith("{"), JObject.Parse(rq.Text), New JObject)
        If op = "/content" AndAlso rq.Method = "PUT" Then
            Dim existed = File.Exists(Full(rel))
            Directory.CreateDirectory(IO.Path.GetDirectoryName(Full(rel)))
            File.WriteAllBytes(Full(rel), rq.Body)
            Return Json(If(existed, 200, 201), Item(rel))
        End If
        If op = "/createUploadSession" Then
            Dim sid = NewId()
            uploads(sid) = (rel, New MemoryStream)
            ' The expiration time is only reported; the session stays usable until its last
            ' fragment arrives, unlike Graph, which drops expired sessions.
            Return Json(200, New JObject From {{"uploadUrl", "https://graph.microsoft.com/standin-upload/" & sid}, {"expirationDateTime", Iso(Date.Now.AddDays(1))}})
        End If
        If Not Exists(rel) Then Return NotFound()
        Select Case op
            Case "/children"
                If rq.Method = "POST" Then
                    Dim nrel = (rel & "/" & body("name").ToString()).TrimStart("/"c)
                    If body("folder") IsNot Nothing Then Directory.CreateDirectory(Full(nrel)) Else File.WriteAllBytes(Full(nrel), {})
                    Return Json(201, Item(nrel))
                End If
                Return Json(200, New JObject From {{"value", New JArray(Children(rel))}})
            Case "/content"
                Dim r As New Reply(302)
                r.Headers("Location") = "https://graph.microsoft.com/standin-download/" & IdOf(rel)
                Return r
            Case "/createLink"
                Return Json(201, New JObject From {{"id", NewId()}, {"roles", New JArray(If(body("type")?.ToString() = "edit", "write", "read"))},
                    {"link", New JObject From {{"type", body("type")}, {"scope", body("scope")}, {"webUrl", "https://graph.microsoft.com/standin-share/" & IdOf(rel)}}}})
            Case "/oneDrive.copy"
                Dim dst = (RelOf(body("parentReference")("id").ToString()) & "/" & If(body("name")?.ToString(), IO.Path.GetFileName(Full(rel)))).TrimStart("/"c)
                ' The copy finishes before the 202 reply, and the monitor URL it names is not
                ' served here (Public answers 404), unlike Graph, which copies in the background
                ' and reports progress there.
                If File.Exists(Full(rel)) Then File.Copy(Full(rel), Full(dst), True) Else My.Computer.FileSystem.CopyDirectory(Full(rel), Full(dst), True)
                Dim r As New Reply(202)
                r.Headers("Location") = "https://graph.microsoft.com/standin-monitor/" & IdOf(dst)
                Return r
            Case ""
            Case Else
                ' Search matches only a substring of item names below the item, while Graph also
                ' searches other metadata and file content.
                Dim q = m.Groups(4).Value
                Dim found = Directory.GetFileSystemEntries(Full(rel), "*", SearchOption.AllDirectories).
                    Select(Function(x) x.Substring(Root.Length + 1).Replace(IO.Path.DirectorySeparatorChar, "/"c)).
                    Where(Function(x) IO.Path.GetFileName(x).IndexOf(q, StringComparison.OrdinalIgnoreCase) >= 0).Select(Function(x) Item(x))
                Return Json(200, New JObject From {{"value", New JArray(found)}})
        End Select
        Select Case rq.Method
            Case "GET"
                Return Json(200, Item(rel))
            Case "DELETE"
                ' Deleting is permanent here; OneDrive moves deleted items to its recycle bin.
                If Directory.Exists(Full(rel)) Then Directory.Delete(Full(rel), True) Else File.Delete(Full(rel))
                Return New Reply(204)
            Case "PATCH"
                Dim parent = If(rel.Contains("/"), rel.Substring(0, rel.LastIndexOf("/"c)), "")
                Dim pr = body("parentReference")
                If pr IsNot Nothing AndAlso pr("path") IsNot Nothing Then parent = Uri.UnescapeDataString(pr("path").ToString()).Replace("/drive/root:", "").Trim("/"c)
                If pr IsNot Nothing AndAlso pr("id") IsNot Nothing Then parent = RelOf(pr("id").ToString())
                Dim dst = (parent & "/" & If(body("name")?.ToString(), IO.Path.GetFileName(Full(rel)))).TrimStart("/"c)
                If dst <> rel Then
                    If Exists(dst) Then Return Json(409, New JObject From {{"error", New JObject From {{"code", "nameAlreadyExists"}}}})
                    Move(rel, dst)
                End If
                Return Json(200, Item(dst))
        End Select
        Return NotFound()
    End Function

    Private Function UploadChunk(rq As Request, sid As String) As Reply
        If Not uploads.ContainsKey(sid) Then Return NotFound()
        ' The session URL is pre-authenticated: a bearer token sent to it is refused.
        If rq.Headers.ContainsKey("Authorization") Then Return Json(401, New JObject From {{"error", New JObject From {{"code", "unauthenticated"}}}})
        Dim u = uploads(sid)
        Dim total = Regex.Match(If(rq.Headers.ContainsKey("Content-Range"), rq.Headers("Content-Range"), ""), "/(\d+)$")
        ' Every fragment but the last must be a multiple of 320 KiB.
        If total.Success AndAlso u.Data.Length + rq.Body.Length < CLng(total.Groups(1).Value) AndAlso rq.Body.Length Mod 327680 <> 0 Then
            Return Json(400, New JObject From {{"error", New JObject From {{"code", "invalidRange"}}}})
        End If
        u.Data.Write(rq.Body, 0, rq.Body.Length)
        ' Without a Content-Range header the first fragment completes the upload, whereas Graph
        ' requires that header on each fragment.
        If total.Success AndAlso u.Data.Length < CLng(total.Groups(1).Value) Then
            Return Json(202, New JObject From {{"nextExpectedRanges", New JArray(u.Data.Length & "-")}})
        End If
        uploads.Remove(sid)
        Dim existed = File.Exists(Full(u.Path))
        Directory.CreateDirectory(IO.Path.GetDirectoryName(Full(u.Path)))
        File.WriteAllBytes(Full(u.Path), u.Data.ToArray())
        Return Json(If(existed, 200, 201), Item(u.Path))
    End Function
End Module
