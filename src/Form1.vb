Public Class Form1
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Beginning of Code, which does the closing work
        Label3.Text = ""            '   Counter to report to user
        cnt = 0                     '   Number of dialogs which have been closed

        '   Set up timer
        Dim TimerStart As New Timer()   '   declare timer
        AddHandler TimerStart.Tick, AddressOf OnTimedEvent  '   define event
        TimerStart.Interval = 500   '   milliseconds, i.e. half a second.
        TimerStart.Enabled = True
        '   End of Set Up Timer

    End Sub

    Private Shared Sub OnTimedEvent(ByVal [source] As Object, ByVal e As EventArgs)
        ' call module which closes license dialogs
        ClosePopUps()       '   this subroutine increments global variable cnt
        '   Write variable cnt to label3
        If cnt = 1 Then
            Form1.Label3.Text = cnt & " dialog box closed."
        Else
            Form1.Label3.Text = cnt & " dialog boxes closed."
        End If


    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        System.Diagnostics.Process.Start("http://www.sample-software.example/")
    End Sub
End Class
