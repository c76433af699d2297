Imports System.IO

''' <summary>One test a job of ../shared/JOBS.md, through KK's own forms.</summary>
Public Class JobTests

    ''' <summary>
    ''' Both strings are compared exactly, so changing the title's version or the start-up message
    ''' breaks this test and the tray test.
    ''' </summary>
    <Fact> Public Sub StartShowsTheMainWindowReadyToLogIn()
        Dim f As KK.Form1 = Fresh()
        Assert.Equal("KK微博群发 Ver1.30", OnUi(Function() f.Text))
        Assert.Equal("程序初始化完成,请登录微博", OnUi(Function() f.lbLog.Text))
    End Sub

    ''' <summary>
    ''' The file at Config is saved first and written back in Finally, because OK in the setup
    ''' dialog rewrites the shared settings that other tests read.
    ''' </summary>
    <Fact> Public Sub SettingsAreShownCheckedAndSaved()
        Dim saved As String = File.ReadAllText(Config)
        Try
            Dim f As KK.Form1 = Form()
            Dim d As KK.setupDialog = Setup()
            Assert.Equal("10001", OnUi(Function() d.tbQQ.Text))
            Assert.Equal("kk@example.com", OnUi(Function() d.tbSinaUser.Text))
            Assert.Equal("1分钟", OnUi(Function() d.cbb.Text))
            Assert.Equal("Q", OnUi(Function() d.cb2.Text))

            ' Runs the password box's private MouseDown handler by reflection, as a click would,
            ' before the box gets a new value.
            CallPrivate(d, "tbQQpwd_MouseDown", d.tbQQpwd, Nothing)
            OnUi(Sub()
                     d.tbQQ.Text = "10002"
                     d.tbQQpwd.Text = "qqpass"
                     ' Index 2 of cbb must come out as a stored refresh of 120 seconds and a
                     ' Timer1 interval of 120000 ms.
                     d.cbb.SelectedIndex = 2
                     d.cb2.Text = "W"
                     d.OK_Button.PerformClick()
                 End Sub)
            Dim cfg As New KK.InIFile
            Assert.Equal("10002", cfg.QQuser)
            ' The stored QQ password is not the typed qqpass; the test pins the exact value the
            ' dialog saves for it. The cb2 letter is saved with a CTRL+ prefix.
            Assert.Equal("395C19105F7B35FF3382A355DEDD899B", cfg.QQpwd)
            Assert.Equal(120, cfg.IntRefresh)
            Assert.Equal("CTRL+W", cfg.HotKey)
            Assert.Equal(120000, OnUi(Function() f.Timer1.Interval))
            ' The main form has to be enabled again once the dialog closes.
            Assert.True(OnUi(Function() f.Enabled))

            d = Setup()
            Assert.Equal("10002", OnUi(Function() d.tbQQ.Text))
            OnUi(Sub()
                     d.tbQQpwd.Focus()
                     d.tbQQpwd.SelectAll()
                 End Sub)
            ' This time the password arrives as real keystrokes from xdotool into the focused,
            ' fully selected box instead of through Text. This needs an X display and xdotool on
            ' the path.
            Process.Start("xdotool", "type --delay 50 newpass").WaitForExit()
            OnUi(Sub() d.OK_Button.PerformClick())
            Assert.Equal("0A04982506BFEEE2C1735269A6A2082D", New KK.InIFile().QQpwd)
        Finally
            File.WriteAllText(Config, saved)
            OnUi(Sub() Form().IntHotKey(Nothing))
        End Try
    End Sub

    ''' <summary>
    ''' The dialog shows the stub server's reply text unchanged, first for the saved account and
    ''' then for a wrong password. WaitFor polls because the text may arrive after PerformClick
    ''' returns.
    ''' </summary>
    <Fact> Public Sub TestTencentLoginShowsTheSitesAnswer()
        Dim d As KK.setupDialog = Setup()
        OnUi(Sub() d.btnTestQQ.PerformClick())
        Assert.True(WaitFor(Function() d.lbLogSetUp.Text = "成功登录腾讯微博"))
        CallPrivate(d, "tbQQpwd_MouseDown", d.tbQQpwd, Nothing)
        OnUi(Sub()
                 d.tbQQpwd.Text = "wrong"
                 d.btnTestQQ.PerformClick()
             End Sub)
        Assert.True(WaitFor(Function() d.lbLogSetUp.Text = "登录失败,帐号或密码错误"))
        OnUi(Sub() d.Cancel_Button.PerformClick())
    End Sub

    <Fact> Public Sub TestSinaLoginShowsTheSitesAnswer()
        Dim d As KK.setupDialog = Setup()
        OnUi(Sub() d.Button1.PerformClick())
        Assert.True(WaitFor(Function() d.lbLogSetUp.Text = "成功登录新浪微博"))
        OnUi(Sub()
                 d.tbSinaPwd.Text = "wrong"
                 d.Button1.PerformClick()
             End Sub)
        Assert.True(WaitFor(Function() d.lbLogSetUp.Text = "登录失败,帐号或密码错误"))
        OnUi(Sub() d.Cancel_Button.PerformClick())
    End Sub

    <Fact> Public Sub CheckForANewVersionShowsTheDownloadLink()
        Dim d As KK.setupDialog = Setup()
        OnUi(Sub() d.Button2.PerformClick())
        ' The dialog must name the next version, 1.31, in its download prompt.
        Assert.True(WaitFor(Function() d.lbLogSetUp.Text = "点击下载 KK微博群发 Ver1.31"))
        OnUi(Sub() d.Cancel_Button.PerformClick())
    End Sub

    <Fact> Public Sub LoginShowsTheTencentCountsAndEnablesPosting()
        Dim f As KK.Form1 = Fresh()
        OnUi(Sub() f.btnLogin.PerformClick())
        Assert.True(WaitFor(Function() f.lbLog.Text = "更新腾讯微博信息完毕"))
        ' StartsWith stops before the post count because other tests add posts to this account on
        ' the shared server.
        Assert.StartsWith("腾讯微博 10001  收听 12  听众 34  广播 ", OnUi(Function() f.GroupBox2.Text))
        ' After login the picture, video and send buttons, both site choices and the refresh timer
        ' are all on.
        Assert.True(OnUi(Function() f.btnPic.Enabled AndAlso f.btnV.Enabled AndAlso f.btnSendMsg.Enabled AndAlso f.rbtn1.Enabled AndAlso f.RadioButton1.Enabled))
        Assert.True(OnUi(Function() f.Timer1.Enabled))
    End Sub

    <Fact> Public Sub SwitchViewShowsThatSitesCounts()
        Dim f As KK.Form1 = LoggedIn()
        ' RadioButton1 switches the title to Sina's counts, and rbtn1 switches it back to
        ' Tencent's.
        OnUi(Sub() f.RadioButton1.Checked = True)
        Assert.StartsWith("新浪微博 kk@example.com  收听 56  听众 78", OnUi(Function() f.GroupBox2.Text))
        OnUi(Sub() f.rbtn1.Checked = True)
        Assert.StartsWith("腾讯微博 10001", OnUi(Function() f.GroupBox2.Text))
    End Sub

    <Fact> Public Sub AutoRefreshShowsAPostMadeElsewhere()
        Dim f As KK.Form1 = LoggedIn()
        OnUi(Sub() f.rbtn1.Checked = True)
        Dim other As New wb.WB("test")
        ' A second WB client logs into the same account with the stored password and posts. This
        ' raises the server's count without the form knowing.
        other.LoginQQ("10001", New KK.InIFile().QQpwd)
        Assert.Contains("成功", other.HttpPostQQ("elsewhere"))
        ' The expected ending is read after that post, and the next assert shows the form hasn't
        ' updated yet. Timer1 is cut to 300 ms so its refresh picks up the count, and 60000 is put
        ' back in Finally.
        Dim title As String = "广播 " & WeiboServer.Accounts.Find(Function(a) a.User = "10001").Posts
        Assert.False(OnUi(Function() f.GroupBox2.Text.EndsWith(title)))
        OnUi(Sub() f.Timer1.Interval = 300)
        Try
            Assert.True(WaitFor(Function() f.GroupBox2.Text.EndsWith(title)))
        Finally
            OnUi(Sub() f.Timer1.Interval = 60000)
        End Try
    End Sub

    <Fact> Public Sub AddPictureUploadsItAndTheNextBroadcastCarriesIt()
        Dim f As KK.Form1 = LoggedIn()
        Dim pic As String = Path.Combine(Path.GetTempPath, "kk_test.jpg")
        ' Four bytes are enough because the stub server keeps any non-empty upload without reading
        ' it.
        File.WriteAllBytes(pic, New Byte() {&HFF, &HD8, &HFF, &HD9})
        OnUi(Sub() f.tbMsg.Text = "photo")
        ' The click goes through Later and the path is typed after a 1.5 s pause, because the
        ' picture is chosen in a dialog that waits for keyboard input.
        Later(Sub() f.btnPic.PerformClick())
        Threading.Thread.Sleep(1500)
        Process.Start("xdotool", "type --delay 20 " & pic).WaitForExit()
        Process.Start("xdotool", "key Return").WaitForExit()
        ' Adding a picture appends the #分享照片# tag to the message.
        Assert.True(WaitFor(Function() f.tbMsg.Text = "photo#分享照片#"))
        OnUi(Sub() f.btnSendMsg.PerformClick())
        ' Each post must carry that site's upload reply: a Tencent picture address on one and a
        ' pid code on the other.
        Assert.Contains(WeiboServer.Posts, Function(p) p.StartsWith("qq 10001: photo#分享照片# http://t.qq.com/pic/"))
        Assert.Contains(WeiboServer.Posts, Function(p) p.StartsWith("sina kk@example.com: photo#分享照片# pid"))
    End Sub

    <Fact> Public Sub AddVideoAppendsItsTitleAndTheBroadcastCarriesTheLinks()
        Dim f As KK.Form1 = LoggedIn()
        OnUi(Sub() f.tbMsg.Text = "")
        Dim d As KK.Dialog1 = OnUi(Function()
                                      f.btnV.PerformClick()
                                      Return KK.My.MyProject.Forms.Dialog1
                                  End Function)
        OnUi(Sub()
                 d.tbVideo.Text = "http://v.qq.com/sample.html"
                 d.OK_Button.PerformClick()
             End Sub)
        ' The served page's title becomes the message, and the main form is enabled again after
        ' the video dialog.
        Assert.Equal("示例视频", OnUi(Function() f.tbMsg.Text))
        Assert.True(OnUi(Function() f.Enabled))
        OnUi(Sub() f.btnSendMsg.PerformClick())
        ' Tencent's text gets the url.cn prefix before the short code. Sina's text gets the full
        ' short link the server returned.
        Assert.Contains(WeiboServer.Posts, Function(p) p.StartsWith("qq 10001: 示例视频http://url.cn/v"))
        Assert.Contains(WeiboServer.Posts, Function(p) p.StartsWith("sina kk@example.com: 示例视频http://sinaurl.cn/v"))
    End Sub

    <Fact> Public Sub BroadcastPostsToBothSites()
        Dim f As KK.Form1 = LoggedIn()
        OnUi(Sub()
                 f.tbMsg.Text = "hello both"
                 f.btnSendMsg.PerformClick()
             End Sub)
        ' The status shows only the Sina result because it is posted last. A sent message empties
        ' the box, and each stored post ends in a space because no picture was attached.
        Assert.Equal("成功发布到新浪微博", OnUi(Function() f.lbLog.Text))
        Assert.Equal("", OnUi(Function() f.tbMsg.Text))
        Assert.Contains("qq 10001: hello both ", WeiboServer.Posts)
        Assert.Contains("sina kk@example.com: hello both ", WeiboServer.Posts)

        Dim session As Net.CookieContainer = KK.Form1.WB1.SINAcc
        ' An empty cookie container drops the Sina session, so the server refuses the post with
        ' 403 and the text stays in the box. The old container is restored in Finally for later
        ' tests.
        KK.Form1.WB1.SINAcc = New Net.CookieContainer
        Try
            OnUi(Sub()
                     f.tbMsg.Text = "not lost"
                     f.btnSendMsg.PerformClick()
                 End Sub)
            Assert.Equal("发布到新浪微博失败", OnUi(Function() f.lbLog.Text))
            Assert.Equal("not lost", OnUi(Function() f.tbMsg.Text))
        Finally
            KK.Form1.WB1.SINAcc = session
        End Try
    End Sub

    <Fact> Public Sub AboutOpensAndClosingItClearsTheFlag()
        Dim f As KK.Form1 = Form()
        OnUi(Sub() f.btnAbout.PerformClick())
        ' Opening About sets FS.AboutVisible, and AboutDialog's FormClosed handler clears it when
        ' OK closes the dialog.
        Assert.True(OnUi(Function() KK.My.MyProject.Forms.AboutDialog.Visible AndAlso f.FS.AboutVisible))
        OnUi(Sub() KK.My.MyProject.Forms.AboutDialog.OK_Button.PerformClick())
        Assert.False(OnUi(Function() f.FS.AboutVisible))
    End Sub

    <Fact> Public Sub BossKeyHidesAndShowsTheWindowAndAnOpenDialog()
        Dim f As KK.Form1 = Form()
        OnUi(Sub() f.btnAbout.PerformClick())
        ' The q hotkey hides the main window and the open About dialog together, and a second
        ' press shows both again.
        BossKey("q")
        Assert.False(OnUi(Function() f.Visible OrElse KK.My.MyProject.Forms.AboutDialog.Visible))
        BossKey("q")
        Assert.True(OnUi(Function() f.Visible AndAlso KK.My.MyProject.Forms.AboutDialog.Visible))
        OnUi(Sub() KK.My.MyProject.Forms.AboutDialog.Close())

        Dim saved As String = File.ReadAllText(Config)
        Try
            Dim d As KK.setupDialog = Setup()
            OnUi(Sub()
                     d.cb2.Text = "W"
                     d.OK_Button.PerformClick()
                 End Sub)
            ' Once W is saved as the hotkey, q leaves the window shown and w toggles it.
            BossKey("q")
            Assert.True(OnUi(Function() f.Visible))
            BossKey("w")
            Assert.False(OnUi(Function() f.Visible))
            BossKey("w")
            Assert.True(OnUi(Function() f.Visible))
        Finally
            File.WriteAllText(Config, saved)
            OnUi(Sub() f.IntHotKey(Nothing))
        End Try
    End Sub

    <Fact> Public Sub MinimiseGoesToTheTrayAndAClickBringsItBack()
        Dim f As KK.Form1 = Form()
        ' Minimising is retried inside WaitFor until the form has left the taskbar and the tray
        ' icon is visible.
        Assert.True(WaitFor(Function()
                                If f.ShowInTaskbar Then f.WindowState = FormWindowState.Minimized
                                Return Not f.ShowInTaskbar AndAlso f.ntf1.Visible
                            End Function))
        ' Runs the tray icon's private click handler with a left click. This must restore Normal
        ' state, the taskbar button and the usual title.
        CallPrivate(f, "ntf1_MouseClick", f.ntf1, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Assert.Equal(FormWindowState.Normal, OnUi(Function() f.WindowState))
        Assert.True(OnUi(Function() f.ShowInTaskbar))
        Assert.Equal("KK微博群发 Ver1.30", OnUi(Function() f.Text))
    End Sub

    <Fact> Public Sub DebugButtonSendsASignedOAuthRequest()
        Dim f As KK.Form1 = Form()
        Dim log As New StringWriter
        Dim out As TextWriter = Console.Out
        ' Console output is captured because the assert below looks for the request line the
        ' handler writes there.
        Console.SetOut(log)
        Try
            CallPrivate(f, "Button9_Click", f.Button9, EventArgs.Empty)
        Finally
            Console.SetOut(out)
        End Try
        ' The GET must go to Sina's request_token endpoint with a %22-quoted, unencoded
        ' 28-character Base64 signature. Console.Out is restored in Finally even if the handler
        ' throws.
        Assert.Matches("GET http://api.t.sina.com.cn/oauth/request_token\?.*oauth_signature=%22[A-Za-z0-9+/]{27}=%22", log.ToString)
    End Sub
End Class
