' Collects a pasted video page address and, on OK, has Form1.WB1 post it first to Tencent Weibo
' and then to Sina Weibo, appending the Tencent video title to Form1's message box.
' Form1.BlnUploadVideo is raised around each post and lowered on every return path. Every way out
' (OK, Cancel, FormClosed) re-enables and activates Form1 and clears Form1.FS.Dialog1Visible.
Imports wb.webbrowser
Imports System.Threading
Imports System.Windows.Forms

Public Class Dialog1

    Dim ThupLoadVideo As Thread

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Only an exactly empty box is rejected; whitespace-only input passes and reaches
        ' UpLoadVideo as an empty string after Trim.
        If tbVideo.Text = "" Then
            MsgBox("请粘贴视频页面地址")
            Me.Activate()
            Exit Sub
        End If
        Form1.Enabled = True
        Form1.Activate()
        ' Runs synchronously; the dialog still closes with OK when posting fails, which surfaces
        ' only through message boxes or Form1.Log.
        UpLoadVideo()
        Form1.FS.Dialog1Visible = False
        ReduceMemory()
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    '释放窗体占用内存
    Private Sub ReduceMemory()
        ' Any failure while adjusting the working set is swallowed so closing continues.
        Try
            Process.GetCurrentProcess().MinWorkingSet = New IntPtr(5)
            Process.GetCurrentProcess().MinWorkingSet = New IntPtr(5)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Form1.FS.Dialog1Visible = False
        Form1.Enabled = True
        Form1.Activate()
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#Region "上传视频"

    Private Sub UpLoadVideo()
        Try
            Dim strVideoUrl As String = tbVideo.Text.Trim
            Form1.UpdateUI("lblog", "正在粘贴视频到腾讯微博,请等待")
            Form1.BlnUploadVideo = True
            Form1.WB1.HttpPostVideoForQQ(strVideoUrl)

            ' Sina is tried only after Tencent yields both a title and a link; Sina needs only a
            ' link.
            If Form1.WB1.QQVideoTitle = "" Or Form1.WB1.QQVideoLink = "" Then
                MsgBox("不是有效腾讯视频地址址,请重新粘贴")
                Me.Activate()
                Form1.BlnUploadVideo = False
                Exit Sub
            End If
            ' The placeholder is dropped first, so a box holding "140字微博" ends up containing just
            ' the video title.
            If Form1.tbMsg.Text = "140字微博" Then Form1.tbMsg.Text = ""
            Form1.tbMsg.Text = Form1.tbMsg.Text & Form1.WB1.QQVideoTitle
            Form1.UpdateUI("lblog", "成功粘贴视频到腾讯微博")

            Form1.UpdateUI("lblog", "正在粘贴视频到新浪微博,请等待")
            Form1.BlnUploadVideo = True
            Form1.WB1.HttpPostVideoForSina(strVideoUrl)

            If Form1.WB1.SinaVideoLink = "" Then
                MsgBox("不是有效新浪视频地址,请重新粘贴")
                Me.Activate()
                Form1.BlnUploadVideo = False
                Exit Sub
            End If

            Form1.UpdateUI("lblog", "成功粘贴视频到腾讯新浪微博")

            Form1.BlnUploadVideo = False

        Catch ex As Exception
            Form1.BlnUploadVideo = False
            Form1.Show()
            Form1.Log("OK_Button_Click:" & ex.ToString)
        End Try
        ' Skipped by the validation Exit Subs, so a rejected address stays in the box for
        ' correction.
        tbVideo.Text = ""
    End Sub

#End Region

    Private Sub Dialog1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Offsets the dialog 110 px right and 140 px down from Form1's top-left corner.
        Me.Location = New Point(Form1.Location.X + 110, Form1.Location.Y + 140)
    End Sub

    ''' <summary>
    ''' Repeats the cleanup so closing through the title bar also restores Form1.
    ''' </summary>
    Private Sub DialogClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Form1.FS.Dialog1Visible = False
        Form1.Enabled = True
        Form1.Activate()
    End Sub
End Class
