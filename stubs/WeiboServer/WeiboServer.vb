' Stand-in for the Tencent and Sina microblog sites, the update site and video pages. KK reaches it
' as its HTTP proxy (http_proxy=http://127.0.0.1:PORT), so Request.Url.Host is the site asked for.
' Accounts come from accounts.txt; posts and pictures are kept while it runs; other hosts' files are
' served from www/<host>/<path>. Prints one line a request.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web

Public Module WeiboServer
    Public Class Account
        Public Site, User, Pwd As String
        Public Following, Followers, Posts As Integer
    End Class

    Public Accounts As New List(Of Account)
    Private Sessions As New Dictionary(Of String, Account)
    Private Pictures As New List(Of Byte())
    Public Posts As New List(Of String)
    Private Videos As New List(Of String)
    Private Root As String = AppDomain.CurrentDomain.BaseDirectory

    Sub Main(ByVal args() As String)
        Start(If(args.Length > 0, CInt(args(0)), 8642)).Join()
    End Sub

    Public Function Start(ByVal port As Integer) As Threading.Thread
        For Each line As String In File.ReadAllLines(Path.Combine(Root, "accounts.txt"))
            Dim f() As String = line.Split(New Char() {" "c, vbTab}, StringSplitOptions.RemoveEmptyEntries)
            If f.Length = 5 AndAlso Not line.StartsWith("#") Then
                Accounts.Add(New Account With {.Site = f(0), .User = f(1), .Pwd = f(2), .Following = CInt(f(3)), .Followers = CInt(f(4))})
            End If
        Next
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://*:" & port & "/")
        listener.Start()
        Dim t As New Threading.Thread(Sub() Serve(listener)) With {.IsBackground = True}
        t.Start()
        Return t
    End Function

    Private Sub Serve(ByVal listener As HttpListener)
        Do
            Dim ctx As HttpListenerContext = listener.GetContext
            Try
                Console.WriteLine(ctx.Request.HttpMethod & " " & ctx.Request.RawUrl)
                Answer(ctx)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
                ctx.Response.StatusCode = 500
            End Try
            ctx.Response.Close()
        Loop
    End Sub

    ' Setup's md5_3: MD5 three times, the last two over the raw digest
    Private Function Md5_3(ByVal s As String) As String
        Dim h As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create
        Return BitConverter.ToString(h.ComputeHash(h.ComputeHash(h.ComputeHash(Encoding.Default.GetBytes(s))))).Replace("-", "")
    End Function

    Private Sub Reply(ByVal ctx As HttpListenerContext, ByVal text As String, Optional ByVal status As Integer = 200)
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = "text/plain; charset=utf-8"
        Dim b() As Byte = Encoding.UTF8.GetBytes(text)
        ctx.Response.OutputStream.Write(b, 0, b.Length)
    End Sub

    Private Function Login(ByVal ctx As HttpListenerContext, ByVal site As String, ByVal user As String, ByVal pwd As String, ByVal cookie As String, ByVal domain As String) As String
        For Each a As Account In Accounts
            If a.Site = site AndAlso a.User = user AndAlso (a.Pwd = pwd OrElse (site = "qq" AndAlso String.Equals(Md5_3(a.Pwd), pwd, StringComparison.OrdinalIgnoreCase))) Then
                Dim token As String = Guid.NewGuid.ToString("N")
                SyncLock Sessions
                    Sessions(token) = a
                End SyncLock
                ctx.Response.AppendHeader("Set-Cookie", cookie & "=" & token & "; domain=" & domain & "; path=/")
                Return "成功登录" & If(site = "qq", "腾讯", "新浪") & "微博"
            End If
        Next
        Return "登录失败,帐号或密码错误"
    End Function

    Private Sub Answer(ByVal ctx As HttpListenerContext)
        Dim req As HttpListenerRequest = ctx.Request
        Dim host As String = req.Url.Host.ToLower
        Dim body As New MemoryStream
        req.InputStream.CopyTo(body)
        Dim form As Specialized.NameValueCollection = HttpUtility.ParseQueryString(Encoding.UTF8.GetString(body.ToArray))
        Dim qq As Boolean = host.EndsWith("qq.com")

        If host = "ptlogin2.qq.com" AndAlso req.Url.AbsolutePath = "/login" Then
            Reply(ctx, Login(ctx, "qq", form("u"), form("p"), "skey", ".qq.com")) : Exit Sub
        End If
        If host = "login.sina.com.cn" AndAlso req.Url.AbsolutePath = "/sso/login.php" Then
            Reply(ctx, Login(ctx, "sina", form("username"), form("password"), "SUE", ".sina.com.cn")) : Exit Sub
        End If

        If host = "t.qq.com" Or host = "t.sina.com.cn" Then
            Dim c As Cookie = req.Cookies(If(qq, "skey", "SUE"))
            Dim a As Account = Nothing
            If c IsNot Nothing Then
                SyncLock Sessions
                    Sessions.TryGetValue(c.Value, a)
                End SyncLock
            End If
            Select Case req.Url.AbsolutePath
                Case "/api/user_info", "/upload", "/video", "/post", "/mblog/publish"
                    If a Is Nothing Then Reply(ctx, "请先登录", 403) : Exit Sub
            End Select
            Select Case req.Url.AbsolutePath
                Case "/api/user_info"
                    Reply(ctx, "name=" & a.User & "&following=" & a.Following & "&followers=" & a.Followers & "&posts=" & a.Posts) : Exit Sub
                Case "/upload"
                    If body.Length = 0 Then Reply(ctx, "") : Exit Sub
                    SyncLock Pictures
                        Pictures.Add(body.ToArray)
                        Reply(ctx, If(qq, "http://t.qq.com/pic/" & Pictures.Count & ".jpg", "pid" & Pictures.Count))
                    End SyncLock
                    Exit Sub
                Case "/video"
                    Reply(ctx, VideoAnswer(form("url"), qq)) : Exit Sub
                Case "/post", "/mblog/publish"
                    If form("content") = "" Then Reply(ctx, If(qq, "发表失败,内容为空", "{""code"":""M00003""}")) : Exit Sub
                    SyncLock Posts
                        Posts.Add(a.Site & " " & a.User & ": " & form("content") & " " & form("pic"))
                        a.Posts += 1
                        Reply(ctx, If(qq, "发表成功", "{""code"":""A00006"",""data"":{""id"":" & Posts.Count & "}}"))
                    End SyncLock
                    Exit Sub
            End Select
        End If

        Dim file As String = Path.Combine(Root, "www", host, req.Url.AbsolutePath.TrimStart("/"c))
        If IO.File.Exists(file) Then
            ctx.Response.ContentType = "text/html"
            Dim b() As Byte = IO.File.ReadAllBytes(file)
            ctx.Response.OutputStream.Write(b, 0, b.Length)
        Else
            Reply(ctx, "404 Not Found", 404)
        End If
    End Sub

    ' A video page's title and short link on two lines; "" when the address is no video page of www/
    Private Function VideoAnswer(ByVal url As String, ByVal qq As Boolean) As String
        Dim u As Uri = Nothing
        If Not Uri.TryCreate(url, UriKind.Absolute, u) Then Return ""
        Dim file As String = Path.Combine(Root, "www", u.Host.ToLower, u.AbsolutePath.TrimStart("/"c))
        If Not IO.File.Exists(file) Then Return ""
        Dim page As String = IO.File.ReadAllText(file)
        Dim m As Match = Regex.Match(page, "<title>([^<]+)</title>", RegexOptions.IgnoreCase)
        If Not m.Success OrElse page.IndexOf("<video", StringComparison.OrdinalIgnoreCase) < 0 Then Return ""
        SyncLock Videos
            If Not Videos.Contains(url) Then Videos.Add(url)
            Dim code As String = "v" & (Videos.IndexOf(url) + 1)
            Return m.Groups(1).Value.Trim & vbLf & If(qq, code, "http://sinaurl.cn/" & code)
        End SyncLock
    End Function
End Module
