Imports System.IO
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs KK's forms on one UI thread, as its default forms live per thread, with the site
''' stand-in in this process as the HTTP proxy.
''' </summary>
Public Module Ui
    ''' <summary>
    ''' This hidden control's handle lives on the UI thread, so Invoke on it runs work there.
    ''' </summary>
    Private Pump As Control
    Private Main As KK.Form1
    Public ReadOnly Config As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config.ini")

    ''' <summary>
    ''' Start runs once, guarded by Pump. The proxy points KK's web requests at the local server.
    ''' The event makes callers wait until Pump exists, before any Invoke is tried.
    ''' </summary>
    Private Sub Start()
        If Pump IsNot Nothing Then Exit Sub
        WeiboServer.Start(18642)
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:18642")
        Dim ready As New ManualResetEvent(False)
        Dim t As New Thread(Sub()
                                Pump = New Control
                                Pump.CreateControl()
                                ready.Set()
                                Application.Run()
                            End Sub)
        t.IsBackground = True
        ' WinForms needs an STA thread. Because it is a background thread, it does not keep the
        ' process alive.
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        ready.WaitOne()
    End Sub

    ''' <summary>
    ''' The function runs on the UI thread and casts its result back to T.
    ''' </summary>
    Public Function OnUi(Of T)(ByVal f As Func(Of T)) As T
        Return CType(Pump.Invoke(f), T)
    End Function

    Public Sub OnUi(ByVal a As Action)
        Pump.Invoke(a)
    End Sub

    ''' <summary>A new main window, as the program starts it.</summary>
    Public Function Fresh() As KK.Form1
        Start()
        Main = OnUi(Function()
                        ' the old window's boss key goes with it
                        If Main IsNot Nothing Then GetType(KK.Form1).GetProperty("KeyHook", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Main, Nothing)
                        ' Setting the default instance to Nothing makes the next access build a
                        ' new Form1.
                        KK.My.MyProject.Forms.Form1 = Nothing
                        KK.My.MyProject.Forms.Form1.Show()
                        Return KK.My.MyProject.Forms.Form1
                    End Function)
        Return Main
    End Function

    Public Function Form() As KK.Form1
        If Main Is Nothing Then Fresh()
        Return Main
    End Function

    Public Function LoggedIn() As KK.Form1
        Dim f As KK.Form1 = Form()
        ' An enabled send button is taken as proof that the earlier login already succeeded.
        If Not OnUi(Function() f.btnSendMsg.Enabled) Then
            OnUi(Sub() f.btnLogin.PerformClick())
            ' Login counts as done only when the timer runs and the last update message is shown.
            Assert.True(WaitFor(Function() f.Timer1.Enabled AndAlso f.lbLog.Text = "更新腾讯微博信息完毕"))
        End If
        Return f
    End Function

    Public Function WaitFor(ByVal cond As Func(Of Boolean), Optional ByVal ms As Integer = 10000) As Boolean
        ' The condition is polled every 100 ms. The default of 10000 gives 101 checks, about ten
        ' seconds.
        For i As Integer = 0 To ms \ 100
            If OnUi(cond) Then Return True
            Thread.Sleep(100)
        Next
        Return False
    End Function

    ''' <summary>Starts the action and answers the text of the message box it opens, "" for none.</summary>
    Public Function MsgText(ByVal a As Action, Optional ByVal ms As Integer = 5000) As String
        Dim text As String = ""
        ' BeginInvoke keeps the test thread free while the action's modal box is open. The polling
        ' Invoke still runs because the modal box pumps messages.
        Dim started As IAsyncResult = Pump.BeginInvoke(a)
        WaitFor(Function()
                    For Each f As Form In Application.OpenForms
                        If f.GetType.Name = "MessageBoxForm" Then
                            ' The box's text is read from a private field of the form type named
                            ' MessageBoxForm.
                            text = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                            f.Close()
                            Return True
                        End If
                    Next
                    Return False
                End Function, ms)
        ' After the box is closed, the action is given up to ms to finish. With no box, text stays
        ' "" and the full wait is spent.
        started.AsyncWaitHandle.WaitOne(ms)
        Return text
    End Function

    Public Sub Later(ByVal a As Action)
        Pump.BeginInvoke(a)
    End Sub

    Public Sub CallPrivate(ByVal o As Object, ByVal name As String, ByVal ParamArray args() As Object)
        ' The method is found by name alone among the non-public instance methods and called on
        ' the UI thread.
        OnUi(Sub() o.GetType.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(o, args))
    End Sub

    ''' <summary>Presses Ctrl and the key as a user does, on the X display.</summary>
    Public Sub BossKey(ByVal key As String)
        For Each s As String In {"keydown ctrl", "keydown " & key, "keyup " & key, "keyup ctrl"}
            ' The pauses between key events give the window time to see each one.
            Process.Start("xdotool", s).WaitForExit()
            Thread.Sleep(250)
        Next
        Thread.Sleep(300)
    End Sub

    Public Function Setup() As KK.setupDialog
        Dim f As KK.Form1 = Form()
        Return OnUi(Function()
                        ' The config button opens the dialog, and its default instance is read on
                        ' the same UI thread.
                        f.btnConfig.PerformClick()
                        Return KK.My.MyProject.Forms.setupDialog
                    End Function)
    End Function
End Module
