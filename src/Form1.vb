Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Web.HttpUtility
Imports System.Security.Cryptography
Imports wb.WB
Imports KK.OAuth
Imports System.Threading
Imports System.Web.UI
Imports System.Runtime.InteropServices
Imports Kennedy.ManagedHooks
Public Class Form1

#Region "----------------API----------------"
    Declare Function GetOpenFileName Lib "comdlg32.dll " Alias "GetOpenFileNameA " (ByRef pOpenfilename As String) As Long

    ''' <summary>
    ''' Declares WinInet's InternetSetCookie, which writes one name/value cookie into the WinInet
    ''' cookie store for the given URL. The WebBrowser control reads its cookies from that same
    ''' store, so this is how SetWebbrowserCookie hands the logged-in sessions to the browser.
    ''' </summary>
    <DllImport("wininet.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function InternetSetCookie(ByVal lpszUrlName As String, _
        ByVal lbszCookieName As String, ByVal lpszCookieData As String) As Boolean
    End Function

    Public Declare Function GetpublicProfileStringKey Lib "kernel32" _
                                    Alias "GetpublicProfileStringA" _
                                    (ByVal lpApplicationName As String, _
                                    ByVal lpKeyName As String, _
                                    ByVal lpDefault As String, _
                                    ByVal lpReturnedString As String, _
                                    ByVal nSize As Integer, _
                                    ByVal lpFileName As String) As Integer
#End Region


#Region "output info to file ---------------- Shared Sub Log"
    ''' <summary>
    ''' Appends one line to log.txt beside the executable, prefixed with the current date and time.
    ''' The file is opened and closed on each call, so every entry is written out at once. The
    ''' method is Shared, so worker threads can call it without a form reference; the catch blocks
    ''' of LoginBlog and SetWebbrowserCookie send their exceptions here.
    ''' </summary>
    Public Shared Sub Log(ByVal strInfo As String)
        Dim sw As New StreamWriter((Application.StartupPath + "\log.txt"), True) 'appendText ,false rewrite log.txt file
        sw.WriteLine(Now & "   " & strInfo)
        sw.Close()
    End Sub
#End Region

    ''' <summary>
    ''' Becomes True only in LoginBlog, and only when both services report success. Until then the
    ''' radio handlers, the page-scroll handler and the timer refresh all return early.
    ''' </summary>
    Private BlnLogin As Boolean = False
    Private BlnLoaded As Boolean = False 'Mono raises Load again when ShowInTaskbar changes
    Private BlnUploadPic As Boolean = False '照片正在上传
    Public BlnUploadVideo As Boolean = False
    ''' <summary>
    ''' Set by UpdateBlogInfo2 around its fetch and read by Timer1_Tick, so a tick never starts a
    ''' second refresh while one is already running.
    ''' </summary>
    Private BlnRefresh As Boolean = False  'True,刷新新浪,腾讯微博信息中,False,刷新已结束
    ''' <summary>
    ''' Global keyboard hook used for the boss-key chord. IntHotKey installs it, and its
    ''' KeyboardEvent is handled by keyboardHook_KeyboardEvent.
    ''' </summary>
    WithEvents KeyHook As New KeyboardHook
    ''' <summary>
    ''' Holds HotKey1 while the first key of the chord is down; Keys.None means no chord is in
    ''' progress.
    ''' </summary>
    Private PreKey As System.Windows.Forms.Keys
    ''' <summary>
    ''' The two halves of the configured chord, filled by IntHotKey from a setting such as "Ctrl+Q",
    ''' which gives HotKey1 = Keys.Control and HotKey2 = Keys.Q. Both start as Keys.None.
    ''' </summary>
    Private HotKey1 As Keys
    Private HotKey2 As Keys
    Private T1 As Threading.Thread
    ''' <summary>
    ''' Carries LoginBlog, and is aborted when the login button is pressed again after a successful
    ''' login.
    ''' </summary>
    Private T2 As Threading.Thread
    Private Trefresh As Threading.Thread
    ''' <summary>
    ''' Worker for UploadPic. PicPath is its only input: it is set just before the thread starts and
    ''' cleared when the thread ends.
    ''' </summary>
    Private T3Pic As Threading.Thread
    Private PicPath As String = ""
    ''' <summary>
    ''' Records which child dialogs are open, so the boss-key handler can bring back exactly those
    ''' after hiding and reshowing the main form. btnV_Click, btnConfig_Click and btnAbout_Click set
    ''' the flags, and Form1_Load clears them.
    ''' </summary>
    Public Structure FormState
        Public Dialog1Visible As Boolean
        Public SetupVisible As Boolean
        Public AboutVisible As Boolean
    End Structure
    Public FS As FormState
#Region "------------WB Class Start --------------------"
    ''' <summary>
    ''' Single client object holding both service sessions. It is Shared, so code outside this form
    ''' instance can reach it. It is replaced by a fresh instance on every login, so anything read
    ''' from it before a login belongs to the previous session.
    ''' </summary>
    Public Shared WB1 As WB.WB
#End Region

    '-------define global veribale--------------
    Private Blog As String = "腾讯"


    ''' <summary>
    ''' Appended to the window title and to the tray icon text in Form1_Load.
    ''' </summary>
    Private Const Ver As String = "1.30"
    Private Const iVer As Integer = 1

    ''' <summary>
    ''' Standard Win32 values: the WM_HOTKEY message, the Alt, Ctrl and Shift modifier flags used
    ''' with it, and the GWL_WNDPROC index for a window procedure.
    ''' </summary>
    Public Const WM_HOTKEY As Integer = &H312
    Public Const MOD_ALT As Integer = &H1
    Public Const MOD_CONTROL As Integer = &H2
    Public Const MOD_SHIFT As Integer = &H4

    Public Const GWL_WNDPROC As Integer = (-4)

#Region "login weibo Sub---------------- Private Sub btnLogin_Click"


    ''' <summary>
    ''' Starts a new login on worker thread T2, so the blocking network calls in LoginBlog do not
    ''' freeze the form. A login thread left from an earlier successful login is aborted first, and
    ''' any error from Abort is ignored.
    ''' </summary>
    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        If BlnLogin Then
            Try
                T2.Abort()
            Catch ex As Exception
            End Try
        End If

        ' Selects the Tencent radio button to match Blog. On a first login BlnLogin is still
        ' False, so any CheckedChanged handlers these assignments raise return at once instead of
        ' fetching.
        Me.RadioButton1.Checked = False
        Me.rbtn1.Checked = True

        Blog = "腾讯"
        T2 = New System.Threading.Thread(AddressOf LoginBlog)
        T2.Start()
    End Sub

    ''' <summary>
    ''' Runs on T2. It creates a fresh WB1 and logs in to both services with credentials from the
    ''' INI settings. Only if both succeed does it copy the cookies into the browser, open the
    ''' Tencent host, load the Tencent info, enable the posting buttons and start the refresh timer.
    ''' Every control change goes through UpdateUI or Me.Invoke because this is not the UI thread,
    ''' and any exception is written to Log.
    ''' </summary>
    Private Sub LoginBlog()
        Try
            Dim inif As New KK.InIFile
            WB1 = New WB.WB("YOUR_WB_LICENSE_KEY")
            UpdateUI("lblog", "正在登录腾讯微博...")
            Dim strTencentResult As String = ""
            Dim strSinaResult As String = ""
            strTencentResult = WB1.LoginQQ(inif.QQuser, inif.QQpwd)
            UpdateUI("lblog", strTencentResult)

            UpdateUI("lblog", "正在登录新浪微博...")
            strSinaResult = WB1.LoginSina(inif.SINAuser, inif.SINApwd)
            UpdateUI("lblog", strSinaResult)
            ' The failure message is trimmed for each success: Tencent success removes "腾讯" and
            ' the comma, and Sina success removes "新浪" and the comma. Both succeeding gives
            ' "登录微博失败", the only value treated as success. Tencent alone gives "登录新浪微博失败" and Sina
            ' alone gives "登录腾讯微博失败"; either is shown and ends the login.
            Dim RetStrTemp As String = "登录腾讯,新浪微博失败"
            If strTencentResult <> "" Then
                If strTencentResult.IndexOf("成功") >= 0 Then
                    RetStrTemp = RetStrTemp.Replace("腾讯", "").Replace(",", "")
                End If
            End If

            If strSinaResult <> "" Then
                If strSinaResult.IndexOf("成功") >= 0 Then
                    RetStrTemp = RetStrTemp.Replace("新浪", "").Replace(",", "")
                End If
            End If
            If RetStrTemp = "登录微博失败" Then
                BlnLogin = True
                UpdateUI("lblog", "成功登录腾讯,新浪微博")
            Else
                UpdateUI("lblog", RetStrTemp)
                Exit Sub
            End If
            ' Must run before the Navigate below, so the browser's first request to the Tencent
            ' host already carries the login cookies.
            SetWebbrowserCookie()

            ' Removing before adding keeps exactly one subscription across repeated logins,
            ' because RemoveHandler on a handler that is not attached does nothing. Without it,
            ' each extra login would add one more scroll per page load.
            RemoveHandler WebBrowser1.DocumentCompleted, AddressOf WebBrowser1DocumentCompleted
            AddHandler WebBrowser1.DocumentCompleted, AddressOf WebBrowser1DocumentCompleted '自动跳转首页
            Me.Invoke(New MethodInvoker(Sub() WebBrowser1.Navigate(New Uri(WB1.QQhost)))) 'the browser control belongs to the UI thread
            '登录成功自动更新博客
            UpdateUI("lblog", "更新腾讯微博信息,请等待...")

            UpdateUI("groupbox2", WB1.QQBlog)
            UpdateUI("lblog", "更新腾讯微博信息完毕")
            EnableButton()

            '----------登录后自动刷新-------------
            ReduceMemory()
            ' The INI value is in seconds; for example, 60 becomes 60000 ms.
            Timer1.Interval = inif.IntRefresh * 1000 'unit "ms"
            Me.Invoke(New MethodInvoker(AddressOf Timer1.Start)) 'a timer started on this thread would never tick under Mono
            ' Clears the flag so the first tick is allowed to refresh.
            Me.BlnRefresh = False
        Catch ex As Exception
            Log(ex.ToString)
        End Try


    End Sub
#End Region

#Region "UpdateHTML Info By using SetWebbrowserCookie ---------------- Private Sub SetWebbrowserCookie"
    ''' <summary>
    ''' Copies every cookie WB1 holds for the Tencent login and main domains into WinInet under
    ''' QQhost, and every cookie for the Sina login and main domains under SINAhost. Pages the
    ''' WebBrowser opens on those hosts are then already logged in. It runs on the login thread; a
    ''' failure part way through is logged, and the cookies copied so far stay in place.
    ''' </summary>
    Private Sub SetWebbrowserCookie()
        Try
            For Each cookie As System.Net.Cookie In WB1.QQcc.GetCookies(New Uri("http://ptlogin2.qq.com"))
                InternetSetCookie(WB1.QQhost, cookie.Name, cookie.Value)
            Next
            For Each cookie As System.Net.Cookie In WB1.QQcc.GetCookies(New Uri("http://qq.com"))
                InternetSetCookie(WB1.QQhost, cookie.Name, cookie.Value)
            Next
            For Each cookie As System.Net.Cookie In WB1.SINAcc.GetCookies(New Uri("http://login.sina.com.cn"))
                InternetSetCookie(WB1.SINAhost, cookie.Name, cookie.Value)
            Next
            For Each cookie As System.Net.Cookie In WB1.SINAcc.GetCookies(New Uri("http://sina.com"))
                InternetSetCookie(WB1.SINAhost, cookie.Name, cookie.Value)
            Next
            For Each cookie As System.Net.Cookie In WB1.SINAcc.GetCookies(New Uri("http://sina.com.cn"))
                InternetSetCookie(WB1.SINAhost, cookie.Name, cookie.Value)
            Next
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub
#End Region

    '当微博页面控件加载完毕时，将滚动条跳转到指定位置
    Public Sub WebBrowser1DocumentCompleted(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        ' Ignores page loads that happen before login, such as the start page chosen in
        ' Form1_Load.
        If Not Me.BlnLogin Then Exit Sub
        ' The scroll is applied to Body.Parent, the document's html element. Blog selects the
        ' offset: 280 pixels for Tencent and 400 for anything else.
        If Blog = "腾讯" Then
            WebBrowser1.Document.Body.Parent.ScrollTop = 280      '这个值为滚动条距离顶部的距离
        Else
            WebBrowser1.Document.Body.Parent.ScrollTop = 400      '这个值为滚动条距离顶部的距离
        End If
        ReduceMemory()
    End Sub

#Region "tbMsg Event---------------- Private Sub tbMsg_MouseDown"


    ''' <summary>
    ''' Clears the placeholder text on the first click so the user types into an empty box; text the
    ''' user has already entered is left alone.
    ''' </summary>
    Public Sub tbMsg_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tbMsg.MouseDown
        If Me.tbMsg.Text = "140字微博" Then Me.tbMsg.Text = ""
    End Sub


#End Region

#Region "show Form when Visible ---------------- Private Sub ntf1_MouseClick"


    ''' <summary>
    ''' A tray-icon click restores the form: the icon is hidden and the taskbar button returns, the
    ''' reverse of what Form1_Resize does on minimize.
    ''' </summary>
    Private Sub ntf1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ntf1.MouseClick
        Me.ntf1.Visible = False
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True
        ReduceMemory()
    End Sub
#End Region

#Region "hide form when mininized ---------------- Private Sub Form1_Resize"


    ''' <summary>
    ''' Minimizing sends the window to the tray, with no taskbar button and the tray icon shown. Any
    ''' other resize undoes that and forces Normal, so a maximize is turned back into a normal
    ''' window.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If (Me.WindowState = FormWindowState.Minimized) Then
            Me.ShowInTaskbar = False
            Me.ntf1.Visible = True
        Else
            Me.ntf1.Visible = False
            Me.ShowInTaskbar = True
            Me.WindowState = FormWindowState.Normal
        End If
    End Sub
#End Region

#Region "UpdateUI Callback Defination"
    ''' <summary>
    ''' Signature matching UpdateUI, used to re-invoke UpdateUI itself on the UI thread.
    ''' </summary>
    Delegate Sub UpdateUICallback(ByVal strMark As String, ByVal str As String)
#End Region

#Region "Form Load---------------- Private Sub Form1_Load"



    ''' <summary>
    ''' The BlnLoaded guard makes the body run only once. It sets the title, reads the settings,
    ''' installs the boss-key hook and picks the start page. Any exception is swallowed, so a bad
    ''' setting leaves the form partly initialised without any message.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If BlnLoaded Then Exit Sub
        BlnLoaded = True
        Try
            Me.Text = Me.Text & Ver
            Me.ntf1.Text = Me.Text
            BlnLogin = False
            RemoveHandler WebBrowser1.DocumentCompleted, AddressOf WebBrowser1DocumentCompleted '不进入首页
            '获配置信息
            Dim inif As New KK.InIFile
            '注册热键
            IntHotKey(inif)
            ' With automatic updates on, the browser starts on the update page; otherwise it
            ' starts on the Tencent site. Either way no DocumentCompleted handler is attached yet,
            ' so no scrolling happens.
            If inif.BlnAutoUpdate Then
                WebBrowser1.Url = New Uri("http://updates.example/kk_index.html")
            Else
                WebBrowser1.Url = New Uri("http://t.qq.com/")
            End If
            lbLog.Text = "程序初始化完成,请登录微博"
            FS.AboutVisible = False
            FS.Dialog1Visible = False
            FS.SetupVisible = False
            ReduceMemory()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "IntHotKey Sub---------------- Public Sub IntHotKey"

    ''' <summary>
    ''' Installs the global keyboard hook and parses the HotKey setting, a "modifier+letter" pair
    ''' split on "+". Only CTRL and SHIFT are recognised for the first part and A to Z for the
    ''' second, compared after Trim and ToUpper, so "ctrl + q" also works. An unrecognised part
    ''' leaves that hotkey at its previous value. A setting with no "+" raises an index error after
    ''' HotKey1 is set, and that error is swallowed. A null config is replaced by a freshly read
    ''' one.
    ''' </summary>
    Public Sub IntHotKey(ByVal config As KK.InIFile)
        Try
            If config Is Nothing Then
                config = New KK.InIFile
            End If
            ' If the hook cannot be installed, the user is told and parsing is skipped, so HotKey1
            ' and HotKey2 keep their old values.
            Me.KeyHook.InstallHook()
            If Not Me.KeyHook.IsHooked Then
                MsgBox("老板键注册失败,请修改设置")
                Exit Sub
            End If

            Dim ss() As String = config.HotKey.Split("+")
            Dim s1 As String = ss(0).Trim.ToUpper
            If s1 = "CTRL" Then HotKey1 = Keys.Control
            If s1 = "SHIFT" Then HotKey1 = Keys.Shift
            Dim s2 As String = ss(1).Trim.ToUpper
            ' Each match assigns and exits, so at most one letter is taken; Z is last and needs no
            ' exit.
            If s2 = "A" Then HotKey2 = Keys.A : Exit Sub
            If s2 = "B" Then HotKey2 = Keys.B : Exit Sub
            If s2 = "C" Then HotKey2 = Keys.C : Exit Sub
            If s2 = "D" Then HotKey2 = Keys.D : Exit Sub
            If s2 = "E" Then HotKey2 = Keys.E : Exit Sub
            If s2 = "F" Then HotKey2 = Keys.F : Exit Sub
            If s2 = "G" Then HotKey2 = Keys.G : Exit Sub
            If s2 = "H" Then HotKey2 = Keys.H : Exit Sub
            If s2 = "I" Then HotKey2 = Keys.I : Exit Sub
            If s2 = "J" Then HotKey2 = Keys.J : Exit Sub
            If s2 = "K" Then HotKey2 = Keys.K : Exit Sub
            If s2 = "L" Then HotKey2 = Keys.L : Exit Sub
            If s2 = "M" Then HotKey2 = Keys.M : Exit Sub
            If s2 = "N" Then HotKey2 = Keys.N : Exit Sub
            If s2 = "O" Then HotKey2 = Keys.O : Exit Sub
            If s2 = "P" Then HotKey2 = Keys.P : Exit Sub
            If s2 = "Q" Then HotKey2 = Keys.Q : Exit Sub
            If s2 = "R" Then HotKey2 = Keys.R : Exit Sub
            If s2 = "S" Then HotKey2 = Keys.S : Exit Sub
            If s2 = "T" Then HotKey2 = Keys.T : Exit Sub
            If s2 = "U" Then HotKey2 = Keys.U : Exit Sub
            If s2 = "V" Then HotKey2 = Keys.V : Exit Sub
            If s2 = "W" Then HotKey2 = Keys.W : Exit Sub
            If s2 = "X" Then HotKey2 = Keys.X : Exit Sub
            If s2 = "Y" Then HotKey2 = Keys.Y : Exit Sub
            If s2 = "Z" Then HotKey2 = Keys.Z
        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "UpdateUI Sub---------------- Public Sub UpdateUI" '更新控件信息,在不同线程跨线程访问窗口 ,更新控件信息,以下方法是标准方法
    ''' <summary>
    ''' Sets a control's text from any thread. strLablelMark picks the target case-insensitively:
    ''' GROUPBOX2, LBLOG, TBMSG or ENABLE. When called off the UI thread, the method re-invokes
    ''' itself through Me.Invoke with the same arguments and blocks until the UI thread has applied
    ''' the change. Unknown marks do nothing, and every exception is swallowed.
    ''' </summary>
    Public Sub UpdateUI(ByVal strLablelMark As String, ByVal str As String)
        Try
            Select Case strLablelMark.ToUpper
                Case "GROUPBOX2"
                    If Me.InvokeRequired Then
                        Dim d As New UpdateUICallback(AddressOf UpdateUI)
                        Me.Invoke(d, New Object() {strLablelMark, str})
                    Else
                        GroupBox2.Text = str
                    End If
                Case "LBLOG"
                    If Me.InvokeRequired Then
                        Dim d As New UpdateUICallback(AddressOf UpdateUI)
                        Me.Invoke(d, New Object() {strLablelMark, str})
                    Else
                        lbLog.Text = str
                    End If
                Case "TBMSG"
                    If Me.InvokeRequired Then
                        Dim d As New UpdateUICallback(AddressOf UpdateUI)
                        Me.Invoke(d, New Object() {strLablelMark, str})
                    Else
                        Select Case str
                            ' "AddPic" is a command rather than text: it clears the placeholder
                            ' and appends the photo-share tag, which UploadPic requests after both
                            ' uploads succeed. Any other value replaces the text box contents.
                            Case "AddPic"
                                If Me.tbMsg.Text = "140字微博" Then Me.tbMsg.Text = ""
                                Me.tbMsg.Text = Me.tbMsg.Text + "#分享照片#"
                            Case Else
                                Me.tbMsg.Text = str
                        End Select
                    End If
                ' Enables both service radio buttons and the picture, video and send buttons; str
                ' is ignored here. It is reached through EnableButton after a successful login.
                Case "ENABLE"
                    If Me.InvokeRequired Then
                        Dim d As New UpdateUICallback(AddressOf UpdateUI)
                        Me.Invoke(d, New Object() {strLablelMark, str})
                    Else
                        Me.RadioButton1.Enabled = True
                        Me.rbtn1.Enabled = True

                        Me.btnPic.Enabled = True
                        Me.btnV.Enabled = True
                        Me.btnSendMsg.Enabled = True
                    End If
            End Select
            str = ""
            strLablelMark = ""
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Reduce Memory ---------------- Private Sub ReduceMemory"
    ''' <summary>
    ''' Called after most user actions and on every timer tick. It sets the process minimum working
    ''' set through Process.MinWorkingSet, and any exception the setter raises is swallowed so
    ''' callers are never interrupted.
    ''' </summary>
    Private Sub ReduceMemory()
        Try
            Dim MyProcess As Process = Process.GetCurrentProcess()
            MyProcess.MinWorkingSet = New IntPtr(5)
            Dim p As Process
            p = Process.GetCurrentProcess()
            p.MinWorkingSet = New IntPtr(5)
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "UpdateBlogInfo Sub---------------- Private Sub UpdateBlogInfo"
    ''' <summary>
    ''' Keeps calling Abort on Trefresh until its ThreadState reads Stopped, ignoring errors from
    ''' each Abort. If Trefresh is Nothing, the resulting exception is caught by the outer Try and
    ''' the loop is skipped.
    ''' </summary>
    Private Sub UpdateBlogInfo()

        '更新时，如果上一个线程还没有结束，则杀死
        Try
            While (Me.Trefresh.ThreadState <> System.Threading.ThreadState.Stopped)
                Try
                    Me.Trefresh.Abort()
                Catch ex As Exception

                End Try
            End While
        Catch ex As Exception

        End Try
        Trefresh = New System.Threading.Thread(AddressOf UpdateBlogInfo2)
        T2.Start()
    End Sub
#End Region

    ''' <summary>
    ''' Fetches the profile info for the service named in Blog and shows it as the group box title,
    ''' with progress in the status label. BlnRefresh is True for the duration and is reset on both
    ''' the normal and the exception path, so Timer1_Tick cannot stack refreshes. It works from the
    ''' UI thread or a worker, since all output goes through UpdateUI.
    ''' </summary>
    Private Sub UpdateBlogInfo2()
        Try
            Me.BlnRefresh = True
            Select Case Blog
                Case "腾讯"
                    UpdateUI("lblog", "更新腾讯微博信息,请等待")
                    UpdateUI("groupbox2", WB1.QQBlog)
                    UpdateUI("lblog", "更新腾讯微博信息完毕")
                Case "新浪"
                    UpdateUI("lblog", "更新新浪微博信息,请等待")
                    UpdateUI("groupbox2", WB1.SinaBlog)
                    UpdateUI("lblog", "更新新浪微博信息完毕")
            End Select

            Me.BlnRefresh = False

        Catch ex As Exception
            Me.BlnRefresh = False
        End Try
    End Sub


#Region "rbtn1_CheckedChanged 更新腾讯微博信息---------------- Private Sub rbtn1_CheckedChanged"

    ''' <summary>
    ''' Switching to Tencent runs the refresh synchronously on the UI thread, so the form waits for
    ''' WB1.QQBlog before the browser navigates. Unchecking also raises this event, and the Checked
    ''' test filters that out.
    ''' </summary>
    Private Sub rbtn1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtn1.CheckedChanged
        If Me.rbtn1.Checked = False Or Not BlnLogin Then Exit Sub
        Blog = "腾讯"
        UpdateBlogInfo2()
        RemoveHandler WebBrowser1.DocumentCompleted, AddressOf WebBrowser1DocumentCompleted
        AddHandler WebBrowser1.DocumentCompleted, AddressOf WebBrowser1DocumentCompleted
        WebBrowser1.Navigate(New Uri(WB1.QQhost))
    End Sub

#End Region

#Region "RadioButton1_CheckedChanged 更新新浪微博信息---------------- Private Sub RadioButton1_CheckedChanged"
    ''' <summary>
    ''' Sina counterpart of rbtn1_CheckedChanged, with the same synchronous refresh. It also
    ''' swallows exceptions, so a failed navigation leaves Blog set to "新浪".
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        Try
            If Me.RadioButton1.Checked = False Or Not BlnLogin Then Exit Sub
            Blog = "新浪"
            UpdateBlogInfo2()
            RemoveHandler WebBrowser1.DocumentCompleted, AddressOf WebBrowser1DocumentCompleted
            AddHandler WebBrowser1.DocumentCompleted, AddressOf WebBrowser1DocumentCompleted
            WebBrowser1.Navigate(New Uri(WB1.SINAhost))

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "upload photo---------------- Private Sub btnPic_Click"
    ''' <summary>
    ''' Allows one picture upload at a time: BlnUploadPic is set before the worker starts and is
    ''' cleared by UploadPic on both of its exit paths. The chosen file reaches the worker through
    ''' PicPath. A cancelled dialog changes nothing except PicPath, which is reset to empty first.
    ''' </summary>
    Private Sub btnPic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPic.Click
        If Me.BlnUploadPic Then
            MsgBox("上一张照片正在上传,请稍后再试")
            Exit Sub
        End If
        PicPath = ""
        Dim ofdPic As New OpenFileDialog
        With ofdPic
            .Filter = "(*.jpg)|*.jpg|All files (*.*)|*.*"
            .FilterIndex = 1
            .InitialDirectory = "E:\我的文档\My Pictures\"
            .Title = "选择文件"
            .Multiselect = False
            .ReadOnlyChecked = False
            .ShowReadOnly = True
        End With
        If ofdPic.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim strselect As String = ofdPic.FileName

            If strselect = "" Then
                MsgBox("请选择图片")
                Exit Sub
            End If
            BlnUploadPic = True
            PicPath = strselect
            T3Pic = New System.Threading.Thread(AddressOf UploadPic)
            T3Pic.Start()
        End If
        ReduceMemory()
    End Sub

    ''' <summary>
    ''' Uploads the picture at PicPath on T3Pic, first to Tencent and then to Sina. Tencent counts
    ''' as a success only if its result contains "http", and Sina only if its result is non-empty.
    ''' Both outcomes go to the status label, the second overwriting the first.
    ''' </summary>
    Private Sub UploadPic()
        Try
            WB1.QQPicLink = ""
            '-----------------------上传图片到腾讯微博---------Start
            UpdateUI("lblog", "正在粘贴图片到腾讯微博,请等待")
            Dim strresult1 As String
            Dim blnSuccess As Boolean = False
            strresult1 = WB1.HttpPostLocalPicForQQ(PicPath)
            ' Set True after the Tencent call and cleared by either failing check. The Sina check
            ' can only clear it, so the photo tag is added only when both uploads pass.
            blnSuccess = True
            If strresult1 <> "" Then
                If strresult1.IndexOf("http") >= 0 Then
                    UpdateUI("lblog", "成功粘贴图片到腾讯微博")
                Else
                    blnSuccess = False
                    UpdateUI("lblog", "粘贴图片到腾讯微博失败")
                End If
            Else
                blnSuccess = False
                UpdateUI("lblog", "粘贴图片到腾讯微博失败")
            End If
            '-----------------------上传图片到腾讯微博---------End

            '-----------------------上传图片到的新浪微博---------Start
            WB1.SinaPicLink = ""
            UpdateUI("lblog", "正在粘贴图片到新浪微博,请等待")
            strresult1 = WB1.HttpPostLocalPicForSina(PicPath)
            If strresult1 <> "" Then
                UpdateUI("lblog", "成功粘贴图片到新浪微博")
            Else
                blnSuccess = False
                UpdateUI("lblog", "粘贴图片到新浪微博失败")
            End If
            If blnSuccess Then
                UpdateUI("tbMsg", "AddPic")
            End If
            '-----------------------上传图片到的新浪微博---------End

            Me.BlnUploadPic = False
            PicPath = ""
            ReduceMemory()
        Catch ex As Exception
            Me.BlnUploadPic = False
            PicPath = ""
        End Try
    End Sub

#End Region

#Region "EnableButton---------------- Private Sub EnableButton"
    ''' <summary>
    ''' Runs the "Enable" branch of UpdateUI, which makes it usable from the login thread.
    ''' </summary>
    Private Sub EnableButton()
        UpdateUI("Enable", "")
    End Sub
#End Region

#Region "upload Video---------------- Private Sub btnV_Click"
    ''' <summary>
    ''' Opens Dialog1 for a video link and disables the main form meanwhile. FS.Dialog1Visible lets
    ''' the boss-key handler restore the dialog after a hide. In this class BlnUploadVideo is only
    ''' read here, where it blocks a new dialog while a video is pending.
    ''' </summary>
    Private Sub btnV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnV.Click
        If Me.BlnUploadVideo Then
            MsgBox("上一个视频正在粘贴,请稍候再试")
            Exit Sub
        End If
        If Me.tbMsg.Text = "140字微博" Then Me.tbMsg.Text = ""
        FS.Dialog1Visible = True
        Me.Enabled = False
        Dialog1.Show()
        Dialog1.Activate()
        Dialog1.tbVideo.Focus()
        ReduceMemory()
    End Sub
#End Region

#Region "send msg-------------- private Sub btnSendMsg_Click"
    ''' <summary>
    ''' Validates the message and posts it to Tencent and then Sina on the UI thread, so the form
    ''' waits for both requests. The text box is cleared only when both posts succeed; a failure in
    ''' either keeps the text so it can be sent again.
    ''' </summary>
    Private Sub btnSendMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendMsg.Click
        Dim strTitle As String = Me.tbMsg.Text
        If strTitle = "" Then MsgBox("请输入微博内容") : Exit Sub
        ' The 140 limit is checked on the untrimmed text; trimming comes afterwards, so leading
        ' and trailing spaces count here.
        If strTitle.Length > 140 Then MsgBox("微博内容超过１４０字，请修改") : Exit Sub
        '腾讯微博只允许２个话题
        strTitle = strTitle.Trim
        ' Topics are wrapped in a pair of "#", so two topics use four marks. "#a# #b#" counts 4
        ' and passes, while a fifth "#" is rejected.
        Dim counttopic As Integer = 0
        For k = 0 To strTitle.Length - 1
            If strTitle.Substring(k, 1) = "#" Then counttopic += 1
        Next
        If counttopic > 4 Then MsgBox("腾讯微博只允许2个话题,请修改微博内容") : Exit Sub

        Dim strmsgQQ As String = ""
        Dim strmsgSina As String = ""

        '-------------Check QQ Weibo length--------------------Start
        'get qq weibo post strmsg
        strmsgQQ = WB1.QQVideoLink
        If strmsgQQ <> "" Then
            strmsgQQ = "http://url.cn/" + strmsgQQ
            If (strTitle + strmsgQQ).Length > 140 Then
                MsgBox("腾讯微博内容超过１４０字，请修改")
                Exit Sub
            End If
        End If

        '-------------Check QQ Weibo length--------------------End


        '-------------Check sina Weibo length--------------------Start
        'get sina weibo post strmsg
        strmsgSina = WB1.SinaVideoLink
        If strmsgSina <> "" Then
            If (strTitle + strmsgSina).Length > 140 Then
                MsgBox("新浪微博内容超过１４０字，请修改")
                Exit Sub
            End If
        End If
        '-------------Check sina Weibo length--------------------End

        Dim strResult As String
        Dim blnSuccess As Boolean = True
        strResult = WB1.HttpPostQQ(strTitle)
        ' Tencent success is detected by "成功" in the reply, and Sina success by the JSON fragment
        ' "code":"A00006","data". Anything else, including an empty reply, counts as failure.
        If strResult.IndexOf("成功") >= 0 Then
            UpdateUI("lblog", "成功发布到腾讯微博")
        Else
            blnSuccess = False
            UpdateUI("lblog", "发布到腾讯微博失败")
        End If
        strResult = WB1.HttpPostSina(strTitle)
        If strResult.IndexOf("""code"":""A00006"",""data""") >= 0 Then
            UpdateUI("lblog", "成功发布到新浪微博")
        Else
            blnSuccess = False
            UpdateUI("lblog", "发布到新浪微博失败")
        End If


        If blnSuccess Then Me.tbMsg.Text = ""

        ReduceMemory()
    End Sub

#End Region

#Region "config dialog---------------- Private Sub btnConfig_Click"
    ''' <summary>
    ''' Shows the settings dialog modelessly and disables the main form meanwhile. FS.SetupVisible
    ''' lets the boss-key handler bring the dialog back.
    ''' </summary>
    Private Sub btnConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfig.Click
        FS.SetupVisible = True
        Me.Enabled = False
        setupDialog.Show()
        setupDialog.Activate()
    End Sub

#End Region

#Region "Btn about click---------------- Private Sub btnAbout_Click"

    ''' <summary>
    ''' Unlike the video and settings dialogs, the about box leaves the main form enabled.
    ''' </summary>
    Private Sub btnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbout.Click
        FS.AboutVisible = True
        AboutDialog.Show()
        AboutDialog.Activate()
    End Sub
#End Region

#Region "Form Initialize---------------- Public Sub New()"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
#End Region

    ''' <summary>
    ''' Each tick first calls ReduceMemory, even before login. It then refreshes the current
    ''' service, unless there is no login yet or a refresh already holds BlnRefresh.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ReduceMemory()
        If Not BlnLogin Then Exit Sub
        If BlnRefresh Then Exit Sub
        UpdateBlogInfo2()
    End Sub
#Region "用户登录页面-------------------------"

    ' 发起 HTTP Get 连接并接受 HTTP 响应数据
    Public Function HttpGet(ByVal strUrl As String, ByVal strUrlRef As String) As String
        ' Returns the response body, or an empty string when any step fails, because every error
        ' is swallowed.
        Dim StrResponse As String = ""
        Try
            Dim url As New Uri(strUrl)

            Dim req As HttpWebRequest = HttpWebRequest.Create(url)
            Dim cc As New CookieContainer
            Dim resp As HttpWebResponse
            Dim sr As StreamReader
            Dim strgb As String = "UTF-8"
            ' URLs containing "qq.com" or "sina.com" are decoded as UTF-8 and all others as GBK.
            ' For example, an api.t.sina.com.cn address contains "sina.com" and gets UTF-8.
            If strUrl.IndexOf("qq.com") < 0 Then
                If strUrl.IndexOf("sina.com") < 0 Then
                    strgb = "gbk"
                End If

            End If

            With req
                .Method = "GET"
                .ContentType = "application/x-www-form-urlencoded"
                .KeepAlive = True
                .UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; SV1; .NET4.0C; .NET4.0E; .NET CLR 2.0.50727; CIBA)"
                .Accept = "*/*"
            End With
            resp = req.GetResponse
            sr = New StreamReader(resp.GetResponseStream, Encoding.GetEncoding(strgb))
            StrResponse = sr.ReadToEnd
            resp.Close()
        Catch ex As Exception

        End Try

        Return StrResponse
    End Function

#End Region

    ''' <summary>
    ''' Builds an OAuth 1.0 request-token call for the Sina API. OAuthBase supplies the timestamp,
    ''' the nonce and an HMAC-SHA1 signature over the request URL, callback and consumer key. Token
    ''' and secret are empty because no token exists yet at this step. The signed values are then
    ''' put into the query string and sent with HttpGet.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim signer As New OAuth.OAuthBase
        Dim outUrl As String = ""
        Dim oauth_consumer_key As String = "YOUR_CONSUMER_KEY"

        Dim oauth_timestamp As String = signer.GenerateTimeStamp
        Dim oauth_nonce As String = signer.GenerateNonce
        Dim oauth_token As String = ""
        Dim oauth_token_secret As String = ""
        Dim signature As String = signer.GenerateSignature(New Uri("http://api.t.sina.com.cn/oauth/request_token"), "http://callback.example", oauth_consumer_key, "", "", "", "GET", oauth_timestamp, oauth_nonce, OAuthBase.SignatureTypes.HMACSHA1, oauth_token, oauth_token_secret)
        outUrl = "http://api.t.sina.com.cn/oauth/request_token?oauth_callback=""http://callback.example""" & "oauth_consumer_key=""YOUR_CONSUMER_KEY"",oauth_signature_method=""HMAC-SHA1"",oauth_timestamp=""" + oauth_timestamp + """,oauth_nonce=""" + oauth_nonce + """,oauth_version=""1.0"",oauth_signature=""" + signature + """"
        HttpGet(outUrl, "")
    End Sub

    ''' <summary>
    ''' Detects the boss-key chord from the global hook. A KeyDown of HotKey1 while no chord is
    ''' pending arms PreKey, a following KeyDown of HotKey2 fires, and any event other than KeyDown
    ''' disarms it. Firing toggles the window: a hidden form is shown, a minimized one is restored
    ''' from the tray, and a visible one is hidden together with all three dialogs. On show, only
    ''' the dialogs flagged in FS come back.
    ''' </summary>
    Private Sub keyboardHook_KeyboardEvent(ByVal kEvent As Kennedy.ManagedHooks.KeyboardEvents, ByVal Keydata As System.Windows.Forms.Keys) _
        Handles KeyHook.KeyboardEvent
        If kEvent <> KeyboardEvents.KeyDown Then
            PreKey = Keys.None
        Else
            ' Auto-repeat KeyDowns of HotKey1, and other keys pressed while armed, match neither
            ' branch, so PreKey stays armed until the next event that is not a KeyDown.
            If PreKey = Keys.None And Keydata = HotKey1 Then
                PreKey = Keydata
            ElseIf PreKey = HotKey1 And Keydata = HotKey2 Then
                PreKey = Keys.None
                If Not Me.Visible Then
                    Me.Show()
                    If FS.Dialog1Visible Then
                        Dialog1.Visible = True
                        Dialog1.Show()

                        Dialog1.Activate()
                    End If
                    If FS.SetupVisible Then
                        setupDialog.Visible = True
                        setupDialog.Show()
                        setupDialog.Activate()
                    End If
                    If FS.AboutVisible Then
                        AboutDialog.Visible = True
                        AboutDialog.Show()
                        AboutDialog.Activate()
                    End If
                Else
                    If (Me.WindowState = FormWindowState.Minimized) Then
                        Me.ntf1.Visible = False
                        Me.ShowInTaskbar = True
                        Me.WindowState = FormWindowState.Normal
                        If FS.Dialog1Visible Then
                            Dialog1.Visible = True
                            Dialog1.Show()

                            Dialog1.Activate()
                        End If
                        If FS.SetupVisible Then
                            setupDialog.Visible = True
                            setupDialog.Show()
                            setupDialog.Activate()
                        End If
                        If FS.AboutVisible Then
                            AboutDialog.Visible = True
                            AboutDialog.Show()
                            AboutDialog.Activate()
                            Exit Sub
                        End If
                    ElseIf Me.Visible Then
                        ' Hiding the form and dialogs leaves the FS flags untouched, which is what
                        ' lets the next chord reopen the same dialogs.
                        Me.Hide()
                        Dialog1.Hide()
                        AboutDialog.Hide()
                        setupDialog.Hide()
                    End If

                End If

            End If
        End If
    End Sub
End Class
