Public Class MainFormTests
    Implements IDisposable
    Private ReadOnly form As New MainForm()

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    Private Shared Sub Raise(control As Control, method As String, Optional args As EventArgs = Nothing)
        args = If(args, EventArgs.Empty)
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(control, {args})
    End Sub

    ' Runs the action and pumps messages until a message box shows; answers it and returns its text.
    Private Function Answer(action As Action, Optional reply As DialogResult = DialogResult.OK) As String
        Dim text As String = Nothing
        Dim timer As New Timer() With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot form)
                                   If box Is Nothing Then Return
                                   timer.Stop()
                                   text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
                                   box.DialogResult = reply
                               End Sub
        timer.Start()
        action()
        Dim deadline As Date = Now.AddSeconds(10)
        While text Is Nothing AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        timer.Dispose()
        Return text
    End Function

    Private Sub WaitFor(worker As ComponentModel.BackgroundWorker)
        While worker.IsBusy
            Application.DoEvents()
        End While
    End Sub

    <Fact>
    Public Sub AboutShowsProductNameAndVersion()
        Assert.Equal("App version 1.0.0", Answer(Sub() Raise(form.ButtonAbout, "OnClick")))
    End Sub

    <Fact>
    Public Sub PointingAtUpdatePictureShowsItsButtonUntilLeft()
        form.Show()
        WaitFor(form.BackgroundWorkerDownloadWebManifest)
        Raise(form.PictureBoxUpdate, "OnMouseEnter")
        Assert.True(form.ButtonUpdate.Visible)
        Assert.False(form.PictureBoxUpdate.Visible)
        Raise(form.ButtonUpdate, "OnMouseLeave")
        Assert.False(form.ButtonUpdate.Visible)
        Assert.True(form.PictureBoxUpdate.Visible)
    End Sub

    <Fact>
    Public Sub PastedAmountIsShownInEveryOtherUnit()
        Clipboard.SetText("2")
        Raise(form.ButtonGigabytePaste, "OnClick")
        Assert.Equal("2147483648", form.TextBox1.Text)
        Assert.Equal("0.001953125", form.TextBox5.Text)
    End Sub

    <Fact>
    Public Sub TypedTextThatIsNoNumberClearsTheOtherUnits()
        Raise(form.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.D5))
        form.TextBox1.Text = "5"
        Assert.Equal("0.0048828125", form.TextBox2.Text)
        form.TextBox1.Text = "x"
        Assert.Equal("", form.TextBox2.Text)
        Assert.Equal("", form.TextBox6.Text)
    End Sub

    <Fact>
    Public Sub CopyPutsItsBoxTextOnClipboardAndABoxThatIsNoSourceConvertsNothing()
        form.TextBox3.Text = "7"
        Raise(form.ButtonMegabyteCopy, "OnClick")
        Assert.Equal("7", Clipboard.GetText())
        Assert.Equal("", form.TextBox1.Text)
    End Sub
End Class
