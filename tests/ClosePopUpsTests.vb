''' <summary>
''' Opens the main form and plain forms with chosen captions, then waits until the forms whose
''' caption starts with "License Borrowed" are closed, checking the label's count after each batch.
''' </summary>
Public Class ClosePopUpsTests
    ' Needs an X display and the user32 stand-in (stubs/libuser32.so) on LD_LIBRARY_PATH.
    <Fact>
    Public Sub ClosesLicenseBorrowedWindowsAndCountsThem()
        Dim main = Global.CloseLicenseBorrowedDialogs.My.Forms.Form1
        main.Show()
        ' Contains the phrase but does not start with it, so it must stay open.
        Dim keep = ShowWindow("Not a License Borrowed")
        Dim first = ShowWindow("License Borrowed - Solid")
        WaitUntil(Function() first.IsDisposed)
        Assert.Equal("1 dialog box closed.", main.Label3.Text)
        ' The count keeps growing across batches: one earlier plus these two gives three.
        Dim others = {ShowWindow("License Borrowed"), ShowWindow("License Borrowed (2)")}
        WaitUntil(Function() others.All(Function(f) f.IsDisposed))
        Assert.Equal("3 dialog boxes closed.", main.Label3.Text)
        Assert.False(keep.IsDisposed)
        keep.Close()
        main.Close()
    End Sub

    Private Shared Function ShowWindow(caption As String) As Form
        Dim f As New Form With {.Text = caption}
        f.Show()
        Return f
    End Function

    Private Shared Sub WaitUntil(done As Func(Of Boolean))
        Dim timeout = Date.Now.AddSeconds(10)
        While Not done() AndAlso Date.Now < timeout
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        End While
        ' Checked again after the loop so that a timeout fails the test.
        Assert.True(done(), "windows still open after 10 s")
    End Sub
End Class
