''' <summary>
''' Places itself 110 pixels right of and 140 below Form1's default instance and shows that form's
''' title. On any close, by OK or otherwise, it clears Form1.FS.AboutVisible and brings Form1 to the
''' front.
''' </summary>
Public Class AboutDialog

    Private Sub AboutDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Location = New Point(Form1.Location.X + 110, Form1.Location.Y + 140)
        lbName.Text = Form1.Text
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.Close()
    End Sub

    Private Sub DialogClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Form1.FS.AboutVisible = False
        Form1.Activate()
    End Sub
End Class
