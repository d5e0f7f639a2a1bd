''' <summary>
''' Exercises the main form by calling its protected On-event methods through reflection, then
''' checking control text, visibility, the clipboard and message box text. Answer handles message
''' boxes by polling open forms on a timer while pumping messages, so one test can both trigger a
''' modal box and reply to it. Serve points update checks and downloads at a local HttpListener that
''' returns a chosen manifest and setup body. WaitFor awaits worker-driven steps, and xUnit creates
''' a new instance, and so a new form, for each test and disposes it afterwards.
''' </summary>
Public Class MainFormTests
    Implements IDisposable
    Private ReadOnly form As New MainForm()

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    Private Shared Sub Raise(control As Control, method As String, Optional args As EventArgs = Nothing)
        args = If(args, EventArgs.Empty)
        ' Finds Control's non-public instance method of that name whose single parameter matches
        ' the args' runtime type, such as OnKeyDown with KeyEventArgs, and calls it as though the
        ' event had fired. Nothing becomes EventArgs.Empty for plain handlers such as OnClick.
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(control, {args})
    End Sub

    ' Runs the action and pumps messages until a message box shows; answers it and returns its text.
    Private Function Answer(action As Action, Optional reply As DialogResult = DialogResult.OK) As String
        Dim text As String = Nothing
        Dim timer As New Timer() With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   ' Any open form other than the form under test is taken to be
                                   ' the message box.
                                   Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot form)
                                   If box Is Nothing Then Return
                                   ' Stopping first keeps a later tick from answering again; the
                                   ' text is then read from the box's non-public msgbox_text
                                   ' field.
                                   timer.Stop()
                                   text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
                                   ' Setting DialogResult closes the modal box, which lets the
                                   ' call that showed it return.
                                   box.DialogResult = reply
                               End Sub
        timer.Start()
        action()
        Dim deadline As Date = Now.AddSeconds(10)
        ' Pumping messages keeps the timer ticking even when the box appears only after the action
        ' returns; if no box appears within ten seconds, the function returns Nothing.
        While text Is Nothing AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        timer.Dispose()
        Return text
    End Function

    ' A stand-in update server on loopback: the manifest, and the setup unless it is Nothing (404).
    Private Shared Function Serve(manifest As String, Optional setup As String = "setup") As HttpListener
        Dim listener As New HttpListener()
        ' Every test that calls Serve uses this one port, so only one listener can run at a time.
        listener.Prefixes.Add("http://127.0.0.1:8766/")
        listener.Start()
        Threading.Tasks.Task.Run(Sub()
                                     While listener.IsListening
                                         Dim context As HttpListenerContext = listener.GetContext()
                                         ' Only /manifest.txt gets the manifest; any other path,
                                         ' such as the setup download, gets the setup body.
                                         Dim body As String = If(context.Request.Url.AbsolutePath = "/manifest.txt", manifest, setup)
                                         If body Is Nothing Then context.Response.StatusCode = 404 Else context.Response.OutputStream.Write(Encoding.UTF8.GetBytes(body), 0, body.Length)
                                         context.Response.Close()
                                     End While
                                 End Sub)
        Return listener
    End Function

    Private Sub WaitFor(worker As ComponentModel.BackgroundWorker)
        ' Pumps messages while the worker is busy, so anything it posts back to this thread can
        ' run.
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
        ' Waits for the manifest download that Show starts before the hover is simulated.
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
        ' 2 GB is 2 × 1024³ = 2147483648 bytes and 2 / 1024 = 0.001953125 of the largest unit, so
        ' each unit step is a factor of 1024.
        Assert.Equal("2147483648", form.TextBox1.Text)
        Assert.Equal("0.001953125", form.TextBox5.Text)
    End Sub

    <Fact>
    Public Sub TypedTextThatIsNoNumberClearsTheOtherUnits()
        ' The key press marks TextBox1 as the source, so setting its text triggers conversion: 5 /
        ' 1024 = 0.0048828125.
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
        ' TextBox3 received its text without a key press, so nothing was converted.
        Assert.Equal("", form.TextBox1.Text)
    End Sub

    <Theory>
    <InlineData("<product>App</product><version>2.0.0</version>", "NewUpdateAvailable")>
    <InlineData("<product>App</product><version>1.0.0</version>", "NoUpdateAvailable")>
    <InlineData("<product>App</product><version>0.9.0</version>", "NoUpdateAvailable")>
    <InlineData("<product>Other</product><version>2.0.0</version>", "UpdateServerUnavailableString")>
    <InlineData("<product>App</product>", "UpdateServerUnavailableString")>
    <InlineData(Nothing, "UpdateServerUnavailableString")>
    Public Sub UpdateButtonComparesTheManifestWithTheRunningVersion(manifest As String, message As String)
        ' With no manifest, Using Nothing disposes nothing and no server listens, so the check
        ' fails the same way as a foreign product or a missing version.
        Using If(manifest Is Nothing, Nothing, Serve(manifest))
            ' Answering No declines any offer, so no download starts.
            Assert.Equal(App.My.Resources.ResourceManager.GetString(message), Answer(Sub() Raise(form.ButtonUpdate, "OnClick"), DialogResult.No))
        End Using
    End Sub

    <Fact>
    Public Sub YesDownloadsTheSetupIntoTheUpdateFolderOnceEvenWhenAskedAgain()
        Dim setup As String = IO.Path.Combine(App.Support.AppPaths._appDataPathsJoined, "Setup.exe")
        IO.File.Delete(setup)
        Dim downloading As New Threading.ManualResetEvent(False)
        ' Blocks the download until the event is set, so both later Yes answers arrive while the
        ' worker is still busy.
        AddHandler form.BackgroundWorkerUpdate.DoWork, Sub() downloading.WaitOne()
        ' Detaches the form's own completion handler, so finishing the download sets off nothing
        ' further in this test.
        RemoveHandler form.BackgroundWorkerUpdate.RunWorkerCompleted, [Delegate].CreateDelegate(GetType(ComponentModel.RunWorkerCompletedEventHandler), form, "BackgroundWorkerUpdate_RunWorkerCompleted")
        Using Serve("<product>App</product><version>2.0.0</version>")
            Answer(Sub() Raise(form.ButtonUpdate, "OnClick"), DialogResult.Yes)
            ' Show runs the start-up check, which offers the update again.
            Answer(AddressOf form.Show, DialogResult.Yes)
            Answer(Sub() Raise(form.ButtonUpdate, "OnClick"), DialogResult.Yes)
            downloading.Set()
            WaitFor(form.BackgroundWorkerUpdate)
        End Using
        ' The file holds the served body once, not twice.
        Assert.Equal("setup", IO.File.ReadAllText(setup))
    End Sub

    <Fact>
    Public Sub AFailedDownloadSaysTheServerIsUnavailable()
        Using Serve("<product>App</product><version>2.0.0</version>", Nothing)
            Answer(Sub() Raise(form.ButtonUpdate, "OnClick"), DialogResult.Yes)
            ' An empty action simply waits for the box that the failed download raises after the
            ' 404.
            Assert.Equal(App.My.Resources.UpdateServerUnavailableString, Answer(Sub() Return))
        End Using
    End Sub

    <Fact>
    Public Sub StartAsksAboutANewerVersion()
        Using Serve("<product>App</product><version>2.0.0</version>")
            Assert.Equal(App.My.Resources.NewUpdateAvailable, Answer(AddressOf form.Show, DialogResult.No))
        End Using
    End Sub
End Class
