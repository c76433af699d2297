' Implements a settings dialog for two account logins, the auto-update option, the refresh
' interval and a hotkey, backed by an InIFile instance. On load it fills the combo boxes and
' copies stored values into the controls. OK validates with CheckInput, writes the controls back
' into cfg, and pushes the hotkey and timer interval to Form1. The test-login and version-check
' buttons each start a new thread, and those threads report back only through UpdateUI. The QQ
' password box holds the stored hash until a click or key press clears it and sets
' BlnQQpwdChanged, which decides whether the text gets hashed.
Imports wb.WB
Imports System.IO
Public Class setupDialog

    ''' <summary>
    ''' Lets UpdateUI re-invoke itself on the UI thread when a worker thread calls it.
    ''' </summary>
    Delegate Sub UpdateUICallback(ByVal strMark As String, ByVal str As String)

    ''' <summary>
    ''' Created in setupDialog_Load before LoadConfig reads it, so OK_Button_Click relies on Load
    ''' having run first.
    ''' </summary>
    Dim cfg As InIFile
    ''' <summary>
    ''' Hold the worker threads started by the test-login and version-check buttons.
    ''' </summary>
    Dim Thtest1, Thtest2, Tcheck As System.Threading.Thread

    ''' <summary>
    ''' True once the password box has been cleared for new input, meaning its text is plain text
    ''' rather than the stored hash.
    ''' </summary>
    Dim BlnQQpwdChanged As Boolean = False
    Dim BlnLBlogClick As Boolean = False

    Public Sub New()
        InitializeComponent()
        AddHandler lbLogSetUp.Click, AddressOf lbLogSetUp_Click
    End Sub

    ''' <summary>
    ''' Hashes the input bytes with MD5, then hashes the 16-byte digest twice more, and returns the
    ''' final digest as 32 lowercase hex characters. Each byte gives two digits: the high nibble
    ''' from b &gt;&gt; 4, and the low nibble from shifting left, masking to 8 bits and shifting
    ''' back. For example, 0xAB gives A, then (0xAB0 And 255) &gt;&gt; 4 = B, so the output is "ab".
    ''' </summary>
    Private Function md5_3(ByVal input As String) As String
        Dim hash As System.Security.Cryptography.MD5
        Dim sb As New System.Text.StringBuilder
        Dim i As Integer
        hash = System.Security.Cryptography.MD5.Create()

        Dim data As Byte() = hash.ComputeHash(System.Text.Encoding.Default.GetBytes(input))
        data = hash.ComputeHash(data)
        data = hash.ComputeHash(data)
        Dim b As Integer
        Dim s As String = ""
        For Each b In data
            i = b >> 4
            s = s & Hex(i).ToLower()
            i = (b << 4 And 255) >> 4
            s = s & Hex(i).ToLower()
        Next
        Return s.ToLower
    End Function
    ''' <summary>
    ''' When CheckInput fails, the method exits and the dialog stays open with Form1 still disabled.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            If Not CheckInput() Then Exit Sub

            cfg.QQuser = tbQQ.Text.Trim
            ' If the box was never clicked or typed into, it still holds the stored hash loaded by LoadConfig,
            ' so that value is kept rather than hashed again.
            If BlnQQpwdChanged Then cfg.QQpwd = md5_3(tbQQpwd.Text.Trim).ToUpper
            cfg.SINAuser = tbSinaUser.Text.Trim
            cfg.SINApwd = tbSinaPwd.Text.Trim
            cfg.BlnAutoUpdate = cbUpdate.Checked

            Dim intSpac As Integer
            Dim ibb As Integer = cbb.SelectedIndex
            intSpac = 60
            ' Maps the interval combo index to seconds. Index 3 gives 180, so the timer becomes
            ' 180000 ms. With no selection (index -1), no case matches and the default of 60
            ' stays.
            Select Case ibb
                Case 0
                    intSpac = 30
                Case 1
                    intSpac = 60
                Case 2
                    intSpac = 120
                Case 3
                    intSpac = 180
                Case 4
                    intSpac = 300
            End Select
            cfg.IntRefresh = intSpac

            ' Stored as "MODIFIER+KEY", for example "CTRL+A". LoadConfig splits on "+" to restore
            ' it.
            cfg.HotKey = cb1.Text.Trim.ToUpper & "+" & cb2.Text.Trim.ToUpper

            Form1.IntHotKey(cfg)

            Form1.FS.SetupVisible = False
            Form1.Timer1.Interval = intSpac * 1000

            Form1.Enabled = True
            Form1.Activate()

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
            Form1.Enabled = True
            Form1.Activate()
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Form1.FS.SetupVisible = False
        Form1.Enabled = True
        Form1.Activate()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on every close, including OK and Cancel, so restoring Form1 here also covers closing
    ''' from the title bar.
    ''' </summary>
    Private Sub DialogClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Form1.FS.SetupVisible = False
        Form1.Enabled = True
        Form1.Activate()
    End Sub

    Private Sub setupDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Places the dialog at a fixed offset of 110 and 140 pixels from Form1's top-left corner.
        Me.Location = New Point(Form1.Location.X + 110, Form1.Location.Y + 140)
        ' Resets the flag on each load, because LoadConfig puts the stored hash back into the
        ' password box.
        BlnQQpwdChanged = False

        cfg = New InIFile

        cbb.Items.Clear()
        cbb.Items.Add("30秒")
        cbb.Items.Add("1分钟")
        cbb.Items.Add("2分钟")
        cbb.Items.Add("3分钟")
        cbb.Items.Add("5分钟")

        cb1.Items.Clear()
        cb1.Items.Add("Ctrl")
        cb1.Items.Add("Shift")
        cb1.SelectedIndex = 0

        cb2.Items.Clear()
        cb2.Items.Add("A")
        cb2.Items.Add("B")
        cb2.Items.Add("C")
        cb2.Items.Add("D")
        cb2.Items.Add("E")
        cb2.Items.Add("F")
        cb2.Items.Add("G")
        cb2.Items.Add("H")
        cb2.Items.Add("I")
        cb2.Items.Add("J")
        cb2.Items.Add("K")
        cb2.Items.Add("L")
        cb2.Items.Add("M")
        cb2.Items.Add("N")
        cb2.Items.Add("O")
        cb2.Items.Add("P")
        cb2.Items.Add("Q")
        cb2.Items.Add("R")
        cb2.Items.Add("S")
        cb2.Items.Add("T")
        cb2.Items.Add("U")
        cb2.Items.Add("V")
        cb2.Items.Add("W")
        cb2.Items.Add("X")
        cb2.Items.Add("Y")
        cb2.Items.Add("Z")

        LoadConfig()
    End Sub

    Private Sub LoadConfig()
        tbQQ.Text = cfg.QQuser
        tbQQpwd.Text = cfg.QQpwd
        tbSinaUser.Text = cfg.SINAuser
        tbSinaPwd.Text = cfg.SINApwd
        cbUpdate.Checked = cfg.BlnAutoUpdate

        ' A stored interval that is not one of the five listed values leaves cbb unselected, which
        ' OK then treats as 60 seconds.
        Dim intSpac As Integer = cfg.IntRefresh
        Select Case intSpac
            Case 30
                cbb.SelectedIndex = 0
            Case 60
                cbb.SelectedIndex = 1
            Case 120
                cbb.SelectedIndex = 2
            Case 180
                cbb.SelectedIndex = 3
            Case 300
                cbb.SelectedIndex = 4
        End Select

        ttQQ.SetToolTip(Me.tbQQpwd, "QQ密码经过多次MD5加密后保存到config.ini文件,请不必担心密码安全")
        ttQQ.SetToolTip(Me.cbUpdate, "程序启动时,访问KK最新版本信息,给作者反馈问题")
        ttQQ.SetToolTip(Me.Label5, "仅更新收听人数,广播数量,关注人数")
        ttQQ.SetToolTip(Me.cbb, "仅更新收听人数,广播数量,关注人数")

        ' Expects at least one "+" in the stored value. HotKey(1) would throw if there is none.
        ' Any modifier other than "CTRL" selects Shift.
        Dim HotKey() As String = cfg.HotKey.Split("+")
        If HotKey(0).ToUpper = "CTRL" Then
            cb1.SelectedIndex = 0
        Else
            cb1.SelectedIndex = 1
        End If
        cb2.SelectedText = HotKey(1)

    End Sub
    ''' <summary>
    ''' Called from both the UI thread and worker threads. The mark is compared in upper case, so
    ''' "lblogsetup" also matches. Marks other than LBLOGSETUP are ignored, and exceptions are
    ''' swallowed.
    ''' </summary>
    Public Sub UpdateUI(ByVal strLablelMark As String, ByVal str As String)
        Try
            Select Case strLablelMark.ToUpper
                Case "LBLOGSETUP"
                    ' From a worker thread, the call is marshalled with Invoke and waits until the
                    ' UI thread has set the label.
                    If Me.InvokeRequired Then
                        Dim d As New UpdateUICallback(AddressOf UpdateUI)
                        Me.Invoke(d, New Object() {strLablelMark, str})
                    Else
                        lbLogSetUp.Text = str
                    End If
            End Select
            str = ""
            strLablelMark = ""
        Catch ex As Exception
        End Try
    End Sub
    Private Function CheckInput() As Boolean
        CheckInput = False
        Try
            If tbQQ.Text = "" Or tbQQpwd.Text = "" Or tbSinaUser.Text = "" Or tbSinaPwd.Text = "" Then
                MsgBox("微博帐号密码不能为空")
                Exit Function
            End If
            If tbSinaUser.Text.IndexOf("@") <= 0 Then
                tbSinaUser.Focus()
                MsgBox("请输入正确的邮箱地址")
                Exit Function
            End If

            CheckInput = True
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Sets the process minimum working set twice. Any error, such as missing rights, is ignored.
    ''' </summary>
    Private Sub ReduceMemory()  '申请系统ReduceMemory以减少占用的内存
        Try
            Dim h As Process = Process.GetCurrentProcess()
            h.MinWorkingSet = New System.IntPtr(5)
            h = Process.GetCurrentProcess()
            h.MinWorkingSet = New System.IntPtr(5)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs on Thtest1 and reads the text boxes directly from that thread. When the box still holds
    ''' the stored hash, it is sent unchanged; otherwise the typed text is hashed first.
    ''' </summary>
    Private Sub TestLoginQQ()
        Dim wb As New wb.WB("YOUR_APP_KEY")
        If BlnQQpwdChanged Then
            UpdateUI("LBLOGSETUP", wb.LoginQQ(tbQQ.Text, md5_3(tbQQpwd.Text)))
        Else
            UpdateUI("LBLOGSETUP", wb.LoginQQ(tbQQ.Text, tbQQpwd.Text))
        End If
        ReduceMemory()
    End Sub
    Private Sub TestLoginSina()
        Dim wb As New wb.WB("YOUR_APP_KEY")
        UpdateUI("LBLOGSETUP", wb.LoginSina(tbSinaUser.Text, tbSinaPwd.Text))
        ReduceMemory()
    End Sub
    Private Sub btnTestQQ_Click(sender As System.Object, e As System.EventArgs) Handles btnTestQQ.Click
        If tbQQ.Text = "" Or tbQQpwd.Text = "" Then
            MsgBox("请输入QQ号码及密码")
            Exit Sub
        Else
            ' Trims the boxes in place before the thread starts, so the worker reads the trimmed
            ' values.
            tbQQ.Text = tbQQ.Text.Trim
            tbQQpwd.Text = tbQQpwd.Text.Trim
        End If

        UpdateUI("LBLOGSETUP", "正在测试登录腾讯微博,请等待")
        Thtest1 = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf TestLoginQQ))
        Thtest1.Start()
    End Sub
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        If tbSinaUser.Text = "" Or tbSinaPwd.Text = "" Then
            MsgBox("请输入新浪微博邮箱及密码")
            Exit Sub
        Else
            If tbSinaUser.Text.IndexOf("@") <= 0 Then
                MsgBox("请输入正确的邮箱地址")
                Exit Sub
            End If
            tbSinaUser.Text = tbSinaUser.Text.Trim
            tbSinaPwd.Text = tbSinaPwd.Text.Trim
        End If

        UpdateUI("LBLOGSETUP", "正在测试登录新浪微博,请等待")
        Thtest2 = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf TestLoginSina))
        Thtest2.Start()
    End Sub
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ' The version check runs off the UI thread, and its result arrives in lbLogSetUp through
        ' UpdateUI.
        Tcheck = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf CheckNew))
        Tcheck.Start()
    End Sub
    Private Sub tbQQpwd_MouseDown(sender As Object, e As MouseEventArgs) Handles tbQQpwd.MouseDown
        ' Clears the shown hash so the user types a fresh password, which OK and TestLoginQQ will
        ' then hash.
        tbQQpwd.Text = ""
        BlnQQpwdChanged = True
    End Sub
    ''' <summary>
    ''' Typing into the box, after tabbing to it, starts a new password as a click does.
    ''' </summary>
    Private Sub tbQQpwd_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbQQpwd.KeyPress
        ' Passes Nothing as the event args, which is harmless because tbQQpwd_MouseDown never
        ' reads them.
        If Not BlnQQpwdChanged Then tbQQpwd_MouseDown(sender, Nothing)
    End Sub
    ''' <summary>
    ''' After a check found a new version, a click on its "点击下载" line opens the update page.
    ''' </summary>
    Private Sub lbLogSetUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If lbLogSetUp.Text.StartsWith("点击下载") Then Process.Start("http://update.example/kk_index.html")
        Catch ex As Exception
        End Try
    End Sub
    Private Sub CheckNew()
        UpdateUI("lblogsetup", "正在检查最新版本,请等待")
        HttpGet()
    End Sub
    ''' <summary>
    ''' Fetches the update page, decodes it as GBK, and scans for anchor tags wrapping a span. An
    ''' empty page exits with no message, so the label keeps its "checking" text.
    ''' </summary>
    Private Sub HttpGet()
        Try
            Dim httpwebreq As System.Net.HttpWebRequest
            Dim httpwebres As System.Net.HttpWebResponse
            Dim myUri As New Uri("http://update.example/kk_index.html")
            httpwebreq = System.Net.HttpWebRequest.Create(myUri)
            httpwebreq.Method = "GET"
            httpwebreq.ContentType = "application/x-www-form-urlencoded"
            httpwebreq.KeepAlive = True
            httpwebreq.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; SV1; .NET4.0C; .NET4.0E; .NET CLR 2.0.50727; CIBA)"
            httpwebreq.Accept = "*/*"
            httpwebres = httpwebreq.GetResponse
            Dim streamR As New System.IO.StreamReader(httpwebres.GetResponseStream, System.Text.Encoding.GetEncoding("gbk"))
            Dim strPage As String = streamR.ReadToEnd
            httpwebres.Close()

            If strPage = "" Then Exit Sub

            Dim myregex As String = "<a href=""([^>""]+)""><span>([^<]+)</span>"
            Dim myRegex1 As System.Text.RegularExpressions.Regex
            Dim myMatch1 As System.Text.RegularExpressions.Match
            myRegex1 = New System.Text.RegularExpressions.Regex(myregex, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            myMatch1 = myRegex1.Match(strPage)
            Dim Str As String = ""
            ' Takes the first match with both a non-empty href and non-empty span text. Its text
            ' has "下载" replaced by "点击下载", which is the prefix lbLogSetUp_Click looks for. For
            ' example, "下载 v2" becomes "点击下载 v2".
            While myMatch1.Success
                Dim Match0 As String = myMatch1.Groups(1).Value.Trim
                Dim Match1 As String = myMatch1.Groups(2).Value.Trim
                If Not Match0 = "" And Not Match1 = "" Then
                    Str = Match1.Replace("下载", "点击下载")
                    UpdateUI("lblogsetup", Str)
                    Exit While
                End If
                myMatch1 = myMatch1.NextMatch
            End While

            ' No usable match, like a network or parse exception, reports the failure text.
            If Str = "" Then
                UpdateUI("lblogsetup", "检查失败,请检查网络设置后重试")
            End If

        Catch ex As Exception
            UpdateUI("lblogsetup", "检查失败,请检查网络设置后重试")
        End Try

    End Sub
End Class
