' Stand-in for the outside wb library: logs into the Tencent and Sina microblog sites over HTTP,
' reads the account's counts, uploads pictures, turns video pages into short links and posts.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

Namespace wb
    Public Class WB
        Public QQhost As String = "http://t.qq.com/"
        Public SINAhost As String = "http://t.sina.com.cn/"
        Public QQcc As New CookieContainer
        Public SINAcc As New CookieContainer
        Public QQPicLink As String = ""
        Public SinaPicLink As String = ""
        Public QQVideoTitle As String = ""
        Public QQVideoLink As String = ""
        Public SinaVideoLink As String = ""
        Private AppKey As String

        Public Sub New(ByVal key As String)
            AppKey = key
        End Sub

        ' The site's answer, "" when the site refuses or can't be reached
        Private Function Http(ByVal url As String, ByVal cc As CookieContainer, ByVal body As Byte(), Optional ByVal contentType As String = "application/x-www-form-urlencoded") As String
            Try
                Dim req As HttpWebRequest = WebRequest.Create(url & If(url.Contains("?"), "&", "?") & "appkey=" & Uri.EscapeDataString(AppKey))
                req.CookieContainer = cc
                If body IsNot Nothing Then
                    req.Method = "POST"
                    req.ContentType = contentType
                    Using s As Stream = req.GetRequestStream
                        s.Write(body, 0, body.Length)
                    End Using
                End If
                Using resp As WebResponse = req.GetResponse, sr As New StreamReader(resp.GetResponseStream, Encoding.UTF8)
                    Return sr.ReadToEnd
                End Using
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Private Function Form(ByVal ParamArray pairs() As String) As Byte()
            Dim sb As New StringBuilder
            For i As Integer = 0 To pairs.Length - 1 Step 2
                sb.Append(If(i = 0, "", "&") & pairs(i) & "=" & Uri.EscapeDataString(pairs(i + 1)))
            Next
            Return Encoding.UTF8.GetBytes(sb.ToString)
        End Function

        Public Function LoginQQ(ByVal user As String, ByVal pwd As String) As String
            Return Http("http://ptlogin2.qq.com/login", QQcc, Form("u", user, "p", pwd))
        End Function

        Public Function LoginSina(ByVal user As String, ByVal pwd As String) As String
            Return Http("http://login.sina.com.cn/sso/login.php", SINAcc, Form("username", user, "password", pwd))
        End Function

        Private Function Counts(ByVal host As String, ByVal cc As CookieContainer, ByVal site As String) As String
            Dim m As Match = Regex.Match(Http(host & "api/user_info", cc, Nothing), "name=(.*)&following=(\d+)&followers=(\d+)&posts=(\d+)")
            If Not m.Success Then Return site
            Return site & " " & m.Groups(1).Value & "  收听 " & m.Groups(2).Value & "  听众 " & m.Groups(3).Value & "  广播 " & m.Groups(4).Value
        End Function

        Public ReadOnly Property QQBlog() As String
            Get
                Return Counts(QQhost, QQcc, "腾讯微博")
            End Get
        End Property

        Public ReadOnly Property SinaBlog() As String
            Get
                Return Counts(SINAhost, SINAcc, "新浪微博")
            End Get
        End Property

        Private Function UploadPic(ByVal host As String, ByVal cc As CookieContainer, ByVal path As String) As String
            Try
                Return Http(host & "upload?name=" & Uri.EscapeDataString(IO.Path.GetFileName(path)), cc, File.ReadAllBytes(path), "application/octet-stream")
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Public Function HttpPostLocalPicForQQ(ByVal path As String) As String
            QQPicLink = UploadPic(QQhost, QQcc, path)
            Return QQPicLink
        End Function

        Public Function HttpPostLocalPicForSina(ByVal path As String) As String
            SinaPicLink = UploadPic(SINAhost, SINAcc, path)
            Return SinaPicLink
        End Function

        ' The site answers the page's title and a short link on two lines, nothing for no video page
        Private Function Video(ByVal host As String, ByVal cc As CookieContainer, ByVal url As String) As String()
            Dim lines() As String = Http(host & "video", cc, Form("url", url)).Split(vbLf)
            If lines.Length < 2 Then Return New String() {"", ""}
            Return lines
        End Function

        Public Sub HttpPostVideoForQQ(ByVal url As String)
            Dim v() As String = Video(QQhost, QQcc, url)
            QQVideoTitle = v(0)
            QQVideoLink = v(1)
        End Sub

        Public Sub HttpPostVideoForSina(ByVal url As String)
            SinaVideoLink = Video(SINAhost, SINAcc, url)(1)
        End Sub

        Public Function HttpPostQQ(ByVal text As String) As String
            Dim strResult As String = Http(QQhost & "post", QQcc, Form("content", text & If(QQVideoLink = "", "", "http://url.cn/" & QQVideoLink), "pic", QQPicLink))
            If strResult.IndexOf("成功") >= 0 Then
                QQPicLink = ""
                QQVideoLink = ""
                QQVideoTitle = ""
            End If
            Return strResult
        End Function

        Public Function HttpPostSina(ByVal text As String) As String
            Dim strResult As String = Http(SINAhost & "mblog/publish", SINAcc, Form("content", text & SinaVideoLink, "pic", SinaPicLink))
            If strResult.IndexOf("""code"":""A00006""") >= 0 Then
                SinaPicLink = ""
                SinaVideoLink = ""
            End If
            Return strResult
        End Function
    End Class
End Namespace
