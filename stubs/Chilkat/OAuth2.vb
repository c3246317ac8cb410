' Stand-in for Chilkat's OAuth2: the authorization-code flow (optional PKCE S256) with a local HttpListener for the redirect.
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text

Public Class OAuth2
    Public Property AccessToken As String = ""
    Public Property AccessTokenResponse As String = ""
    Public Property AuthorizationEndpoint As String = ""
    Public Property TokenEndpoint As String = ""
    Public Property ClientId As String = ""
    Public Property ClientSecret As String = ""
    Public Property Scope As String = ""
    Public Property CodeChallengeMethod As String = "S256"
    Public Property CodeChallenge As Boolean
    Public Property LastMethodSuccess As Boolean
    Public Property LastErrorText As String = ""
    Public Property ListenPort As Integer
    ''' <summary>1 waiting for the redirect, 3 token received, 4 denied or refused, 5 failed.</summary>
    Public Property AuthFlowState As Integer
    Private listener As HttpListener

    Private Shared Function B64Url(b As Byte()) As String
        Return Convert.ToBase64String(b).TrimEnd("="c).Replace("+"c, "-"c).Replace("/"c, "_"c)
    End Function

    ''' <summary>Starts listening on http://localhost:ListenPort/ and returns the URL to open in a browser.</summary>
    Public Function StartAuth() As String
        Dim redirect = "http://localhost:" & ListenPort & "/"
        Dim rnd(31) As Byte
        Using g = RandomNumberGenerator.Create()
            g.GetBytes(rnd)
        End Using
        Dim verifier = B64Url(rnd)
        Dim state = Guid.NewGuid().ToString("N")
        Dim url = AuthorizationEndpoint & If(AuthorizationEndpoint.Contains("?"), "&", "?") & "response_type=code&client_id=" & Uri.EscapeDataString(ClientId) &
            "&redirect_uri=" & Uri.EscapeDataString(redirect) & "&scope=" & Uri.EscapeDataString(Scope) & "&state=" & state
        If CodeChallenge Then
            Using sha = SHA256.Create()
                url &= "&code_challenge=" & B64Url(sha.ComputeHash(Encoding.ASCII.GetBytes(verifier))) & "&code_challenge_method=" & CodeChallengeMethod
            End Using
        End If
        Try
            listener = New HttpListener()
            listener.Prefixes.Add(redirect)
            listener.Start()
        Catch ex As Exception
            LastErrorText = ex.Message
            LastMethodSuccess = False
            Return Nothing
        End Try
        AuthFlowState = 1
        Dim th As New Threading.Thread(Sub() Flow(redirect, verifier, state)) With {.IsBackground = True}
        th.Start()
        LastMethodSuccess = True
        Return url
    End Function

    Private Sub Flow(redirect As String, verifier As String, state As String)
        Try
            Dim ctx = listener.GetContext()
            Dim q = ctx.Request.QueryString
            ' The browser always gets this fixed page, whatever the outcome. Chilkat's OAuth2 lets
            ' the caller set separate pages for an allowed and a denied request.
            Dim page = Encoding.UTF8.GetBytes("<html><body>You may close this window.</body></html>")
            ctx.Response.ContentType = "text/html"
            ctx.Response.OutputStream.Write(page, 0, page.Length)
            ctx.Response.Close()
            listener.Stop()
            If q("code") Is Nothing OrElse q("state") <> state Then
                LastErrorText = If(q("error"), "state mismatch")
                AuthFlowState = 4
                Return
            End If
            Dim body = "grant_type=authorization_code&code=" & Uri.EscapeDataString(q("code")) & "&redirect_uri=" & Uri.EscapeDataString(redirect) &
                "&client_id=" & Uri.EscapeDataString(ClientId) & "&client_secret=" & Uri.EscapeDataString(ClientSecret)
            If CodeChallenge Then body &= "&code_verifier=" & verifier
            Dim err As String = ""
            Dim r = Net.Send("POST", TokenEndpoint, {New KeyValuePair(Of String, String)("Content-Type", "application/x-www-form-urlencoded")}, Encoding.UTF8.GetBytes(body), True, err)
            If r Is Nothing Then
                LastErrorText = err
                AuthFlowState = 5
                Return
            End If
            AccessTokenResponse = r.BodyStr
            Dim j As New JsonObject
            If r.Status = 200 AndAlso j.Load(r.BodyStr) AndAlso j.HasMember("access_token") Then
                AccessToken = j.StringOf("access_token")
                AuthFlowState = 3
            Else
                LastErrorText = r.BodyStr
                AuthFlowState = 4
            End If
        Catch ex As Exception
            If AuthFlowState = 1 Then
                LastErrorText = ex.Message
                AuthFlowState = 5
            End If
        End Try
    End Sub

    Public Function Cancel() As Boolean
        AuthFlowState = 4
        Try
            listener?.Stop()
        Catch
        End Try
        Return True
    End Function
    Public Sub SleepMs(ms As Integer)
        Threading.Thread.Sleep(ms)
    End Sub
End Class
