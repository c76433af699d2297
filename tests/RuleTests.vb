Imports System.IO

''' <summary>The rules and error paths that the jobs rest on.</summary>
Public Class RuleTests

    ''' <summary>
    ''' The test fills a bad value, reads the message box, then fixes that field and moves on to the
    ''' next check. It ends by showing that both Cancel and a plain Close re-enable the main window.
    ''' </summary>
    <Fact> Public Sub SettingsRefuseEmptyFieldsAndABadMailAndEveryCloseGivesTheWindowBack()
        Dim f As KK.Form1 = Form()
        Dim d As KK.setupDialog = Setup()
        OnUi(Sub() d.tbSinaPwd.Text = "")
        Assert.Equal("微博帐号密码不能为空", MsgText(Sub() d.OK_Button.PerformClick()))
        OnUi(Sub()
                 d.tbSinaPwd.Text = "sinapass"
                 ' This user name has no @, so it passes the empty check but fails the mail check.
                 d.tbSinaUser.Text = "kk.example.com"
             End Sub)
        Assert.Equal("请输入正确的邮箱地址", MsgText(Sub() d.OK_Button.PerformClick()))
        ' The main window stays disabled while the setup dialog is open, even after a refused OK.
        Assert.False(OnUi(Function() f.Enabled))
        OnUi(Sub() d.Cancel_Button.PerformClick())
        Assert.True(OnUi(Function() f.Enabled AndAlso Not f.FS.SetupVisible))
        ' A refused OK followed by Cancel leaves the stored user as it was before the dialog
        ' opened.
        Assert.Equal("kk@example.com", New KK.InIFile().SINAuser)

        ' A second dialog is opened so that closing it directly, rather than through Cancel, is
        ' covered too.
        d = Setup()
        OnUi(Sub() d.Close())
        Assert.True(OnUi(Function() f.Enabled AndAlso Not f.FS.SetupVisible))
    End Sub

    <Fact> Public Sub TestLoginsCheckTheirFieldsFirst()
        Dim d As KK.setupDialog = Setup()
        OnUi(Sub() d.tbQQ.Text = "")
        ' With the QQ number empty, the QQ test login stops at the field check and never goes out
        ' to the network.
        Assert.Equal("请输入QQ号码及密码", MsgText(Sub() d.btnTestQQ.PerformClick()))
        OnUi(Sub() d.tbSinaUser.Text = "kk")
        Assert.Equal("请输入正确的邮箱地址", MsgText(Sub() d.Button1.PerformClick()))
        OnUi(Sub() d.Cancel_Button.PerformClick())
    End Sub

    ''' <summary>
    ''' Two failures are covered: a page with no link, then no page at all. Finally puts the
    ''' original bytes back so later tests see the real page.
    ''' </summary>
    <Fact> Public Sub VersionCheckFailsWithoutAPageOrALink()
        Dim page As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "www", "update.example", "kk_index.html")
        Dim saved() As Byte = File.ReadAllBytes(page)
        Try
            Dim d As KK.setupDialog = Setup()
            File.WriteAllText(page, "<html><body>no link</body></html>")
            OnUi(Sub() d.Button2.PerformClick())
            Assert.True(WaitFor(Function() d.lbLogSetUp.Text = "检查失败,请检查网络设置后重试"))
            File.Delete(page)
            ' Clearing the label makes the second wait see fresh text, not the first failure's.
            OnUi(Sub() d.lbLogSetUp.Text = "")
            OnUi(Sub() d.Button2.PerformClick())
            Assert.True(WaitFor(Function() d.lbLogSetUp.Text = "检查失败,请检查网络设置后重试"))
            OnUi(Sub() d.Cancel_Button.PerformClick())
        Finally
            File.WriteAllBytes(page, saved)
        End Try
    End Sub

    <Fact> Public Sub LoginWithOneSiteFailingNamesItAndEnablesNothing()
        Dim saved As String = File.ReadAllText(Config)
        Try
            Dim cfg As New KK.InIFile
            ' A wrong stored password makes only the Sina login fail. The Finally restores
            ' config.ini and opens a fresh window so later tests start from the saved settings.
            cfg.SINApwd = "wrong"
            Dim f As KK.Form1 = Fresh()
            OnUi(Sub() f.btnLogin.PerformClick())
            Assert.True(WaitFor(Function() f.lbLog.Text = "登录新浪微博失败"))
            ' None of the posting controls may be enabled after a partial login.
            Assert.False(OnUi(Function() f.btnSendMsg.Enabled OrElse f.btnPic.Enabled OrElse f.btnV.Enabled OrElse f.RadioButton1.Enabled))
        Finally
            File.WriteAllText(Config, saved)
            Fresh()
        End Try
    End Sub

    <Fact> Public Sub BroadcastRefusesEmptyLongAndTooManyTopics()
        Dim f As KK.Form1 = LoggedIn()
        ' Each case pairs the text to post with the message expected. 141 characters is one over
        ' the limit, and three topics is one more than allowed.
        For Each c As String() In {New String() {"", "请输入微博内容"},
                                   New String() {New String("字"c, 141), "微博内容超过１４０字，请修改"},
                                   New String() {"#a##b##c#", "腾讯微博只允许2个话题,请修改微博内容"}}
            OnUi(Sub() f.tbMsg.Text = c(0))
            Assert.Equal(c(1), MsgText(Sub() f.btnSendMsg.PerformClick()))
            ' A refused post leaves the typed text in the box.
            Assert.Equal(c(0), OnUi(Function() f.tbMsg.Text))
        Next
        OnUi(Sub() f.tbMsg.Text = "#a##b#")
        ' With two topics nothing is refused. The short wait returns "" because no message box
        ' opens.
        Assert.Equal("", MsgText(Sub() f.btnSendMsg.PerformClick(), 1000))
        Assert.Equal("成功发布到新浪微博", OnUi(Function() f.lbLog.Text))
    End Sub

    <Fact> Public Sub VideoRefusesAnEmptyAddressAndAPageThatIsNoVideo()
        Dim f As KK.Form1 = LoggedIn()
        ' The default Dialog1 instance is taken on the UI thread, since default forms are kept per
        ' thread.
        Dim d As KK.Dialog1 = OnUi(Function()
                                      f.btnV.PerformClick()
                                      Return KK.My.MyProject.Forms.Dialog1
                                  End Function)
        Assert.Equal("请粘贴视频页面地址", MsgText(Sub() d.OK_Button.PerformClick()))
        OnUi(Sub() d.tbVideo.Text = "http://update.example/kk_index.html")
        Assert.Equal("不是有效腾讯视频地址址,请重新粘贴", MsgText(Sub() d.OK_Button.PerformClick()))
        ' A rejected address leaves the stored video link empty.
        Assert.Equal("", KK.Form1.WB1.QQVideoLink)
        d = OnUi(Function()
                     f.btnV.PerformClick()
                     Return KK.My.MyProject.Forms.Dialog1
                 End Function)
        Assert.False(OnUi(Function() f.Enabled))
        OnUi(Sub() d.Cancel_Button.PerformClick())
        Assert.True(OnUi(Function() f.Enabled AndAlso Not f.FS.Dialog1Visible))
    End Sub

    <Fact> Public Sub APictureStillUploadingRefusesAnother()
        Dim f As KK.Form1 = LoggedIn()
        ' The private upload flag is set by reflection to act as an upload in progress. Finally
        ' clears it so the shared window is not blocked for later tests.
        Dim field As Reflection.FieldInfo = GetType(KK.Form1).GetField("BlnUploadPic", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        field.SetValue(f, True)
        Try
            Assert.Equal("上一张照片正在上传,请稍后再试", MsgText(Sub() f.btnPic.PerformClick()))
        Finally
            field.SetValue(f, False)
        End Try
    End Sub

    <Fact> Public Sub OAuthSignatureMatchesTheSpecsExample()
        Dim signer As New KK.OAuth.OAuthBase
        ' Both strings are filled in by GenerateSignature and checked afterwards.
        Dim url As String = "", params As String = ""
        ' A fixed timestamp and nonce make the signature the same on every run.
        Dim sig As String = signer.GenerateSignature(New Uri("http://photos.example.net/photos?file=vacation.jpg&size=original"), "",
                                                     "dpf43f3p2l4k3l03", "kd94hf93k423kf44", "nnpp935s01sl7vtp", "pfkkdhi9sl3r4s00", "GET",
                                                     "1191242096", "kllo9940pd9333jh", KK.OAuth.OAuthBase.SignatureTypes.HMACSHA1, url, params)
        Assert.Equal("tR3+Ty81lMeYAr/Fid0kMTYa/WM=", sig)
        ' The query is taken off the returned URL.
        Assert.Equal("http://photos.example.net/photos", url)
        ' The query parameters and the oauth parameters are merged and sorted by name.
        Assert.Equal("file=vacation.jpg&oauth_consumer_key=dpf43f3p2l4k3l03&oauth_nonce=kllo9940pd9333jh&oauth_signature_method=HMAC-SHA1&oauth_timestamp=1191242096&oauth_token=nnpp935s01sl7vtp&oauth_version=1.0&size=original", params)
        ' A space becomes %20, a plus becomes %2B, the tilde stays, and the non-ASCII character is
        ' encoded as its UTF-8 bytes in uppercase hex.
        Assert.Equal("a%20b%2Bc~%E5%BE%AE", KK.OAuth.OAuthBase.UrlEncode("a b+c~微"))
    End Sub
End Class
