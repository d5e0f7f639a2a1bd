' Converts an amount among six text boxes, bytes through petabytes, and checks an online manifest
' for a newer program version. Source flags record the box last typed or pasted into, and
' TextChanged converts only from that box, so its writes to the other five stop at once instead of
' converting back. At first show a background worker loads the manifest and offers only a newer
' version; the update button runs the same load on the UI thread and reports each outcome.
' Accepting starts a second worker that downloads and starts setup.
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports App.Support

Namespace Updater
Partial Class MainForm

    Private _isLoaded As Boolean = False
    ''' <summary>
    ''' True only when the manifest's product matched and it named a non-empty version; it is
    ''' checked before _latestVersion is parsed as a Version.
    ''' </summary>
    Private _manifestLoaded As Boolean = False
    Private _latestVersion As String
    Private _latestDate As String
    Private _latestNotes As String
    Private _changelog As String
    ''' <summary>
    ''' One flag per box, from TextBox1 for bytes to TextBox6 for petabytes; the setters leave at
    ''' most one true. All start false, so text changes before any key or paste convert nothing.
    ''' </summary>
    Private _byteSource As Boolean = False
    Private _kilobyteSource As Boolean = False
    Private _megabyteSource As Boolean = False
    Private _gigabyteSource As Boolean = False
    Private _terabyteSource As Boolean = False
    Private _petabyteSource As Boolean = False

    Public Sub New()
        InitializeComponent()
        AddHandler Load, AddressOf MainForm_Load
        AddHandler Shown, AddressOf MainForm_Shown
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs)
        _isLoaded = True
    End Sub

    ''' <summary>
    ''' Checks for a newer version at start; only a newer version is told of.
    ''' </summary>
    Private Sub MainForm_Shown(sender As Object, e As EventArgs)
        ' Shown is raised once per form, so the worker is idle here; LoadManifest then runs off
        ' the UI thread.
        BackgroundWorkerDownloadWebManifest.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Same effect as MarkSource(TextBox6). The Text assignment raises TextChanged, which converts
    ''' from the petabyte box; clipboard text equal to the current text raises no event, so nothing
    ''' is recomputed.
    ''' </summary>
    Private Sub ButtonPetabytePaste_Click(sender As Object, e As EventArgs) Handles ButtonPetabytePaste.Click
        _byteSource = False
        _kilobyteSource = False
        _megabyteSource = False
        _gigabyteSource = False
        _terabyteSource = False
        _petabyteSource = True
        TextBox6.Text = Clipboard.GetText()
    End Sub

    ''' <summary>
    ''' Makes the given box the only source, as the paste handlers do before its text changes.
    ''' </summary>
    Private Sub MarkSource(box As Object)
        ' Compares by reference: one of the six boxes sets only its own flag, and any other object
        ' clears all six.
        _byteSource = box Is TextBox1
        _kilobyteSource = box Is TextBox2
        _megabyteSource = box Is TextBox3
        _gigabyteSource = box Is TextBox4
        _terabyteSource = box Is TextBox5
        _petabyteSource = box Is TextBox6
    End Sub

    Private Sub ButtonBytePaste_Click(sender As Object, e As EventArgs) Handles ButtonBytePaste.Click
        ' The flag is set first because the Text assignment raises TextChanged at once, and that
        ' handler checks it.
        MarkSource(TextBox1)
        TextBox1.Text = Clipboard.GetText()
    End Sub

    Private Sub ButtonKilobytePaste_Click(sender As Object, e As EventArgs) Handles ButtonKilobytePaste.Click
        MarkSource(TextBox2)
        TextBox2.Text = Clipboard.GetText()
    End Sub

    Private Sub ButtonMegabytePaste_Click(sender As Object, e As EventArgs) Handles ButtonMegabytePaste.Click
        MarkSource(TextBox3)
        TextBox3.Text = Clipboard.GetText()
    End Sub

    Private Sub ButtonGigabytePaste_Click(sender As Object, e As EventArgs) Handles ButtonGigabytePaste.Click
        MarkSource(TextBox4)
        TextBox4.Text = Clipboard.GetText()
    End Sub

    Private Sub ButtonTerabytePaste_Click(sender As Object, e As EventArgs) Handles ButtonTerabytePaste.Click
        MarkSource(TextBox5)
        TextBox5.Text = Clipboard.GetText()
    End Sub

    ''' <summary>
    ''' A key typed in a box makes that box the source before its text changes.
    ''' </summary>
    Private Sub TextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown, TextBox2.KeyDown, TextBox3.KeyDown, TextBox4.KeyDown, TextBox5.KeyDown, TextBox6.KeyDown
        ' KeyDown comes before the key changes the text, so the resulting TextChanged sees this
        ' box as the source.
        MarkSource(sender)
    End Sub

    ''' <summary>
    ''' Only the source box converts: the other five show its amount in their units, 1024 of each
    ''' unit making one of the next, or are cleared when it holds no number.
    ''' </summary>
    Private Sub TextBox_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged, TextBox2.TextChanged, TextBox3.TextChanged, TextBox4.TextChanged, TextBox5.TextChanged, TextBox6.TextChanged
        ' Both arrays run from bytes at 0 to petabytes at 5, so one index selects a box and its
        ' flag.
        Dim boxes As TextBox() = {TextBox1, TextBox2, TextBox3, TextBox4, TextBox5, TextBox6}
        Dim sources As Boolean() = {_byteSource, _kilobyteSource, _megabyteSource, _gigabyteSource, _terabyteSource, _petabyteSource}
        Dim index As Integer = Array.IndexOf(boxes, sender)
        ' Boxes written by the loop below raise this event too; their flags are false, so they
        ' stop here rather than converting back.
        If Not sources(index) Then Return
        Dim value As Decimal
        ' Empty or non-numeric text, read in the current culture, leaves isNumber false and clears
        ' the other boxes.
        Dim isNumber As Boolean = Decimal.TryParse(boxes(index).Text, value)
        For i As Integer = 0 To 5
            ' Smaller units multiply and larger ones divide, by 1024 per step: 3 in the megabyte
            ' box (index 2) gives 3 × 1024² = 3145728 bytes and 3 / 1024 = 0.0029296875 gigabytes.
            ' CLng makes the Double power a Long, and 1024^5 still fits.
            Dim amount As Decimal = If(i < index, value * CLng(1024 ^ (index - i)), value / CLng(1024 ^ (i - index)))
            ' The source keeps its own text. The format drops trailing zeros and group separators,
            ' showing fractional digits only as far as its # signs allow.
            If i <> index Then boxes(i).Text = If(isNumber, amount.ToString("0.############################"), "")
        Next
    End Sub

    Private Sub ButtonByteCopy_Click(sender As Object, e As EventArgs) Handles ButtonByteCopy.Click
        ' This SetDataObject overload does not keep the copied text on the clipboard after the
        ' program exits; the other copy buttons work the same way.
        Clipboard.SetDataObject(TextBox1.Text)
    End Sub

    Private Sub ButtonKilobyteCopy_Click(sender As Object, e As EventArgs) Handles ButtonKilobyteCopy.Click
        Clipboard.SetDataObject(TextBox2.Text)
    End Sub

    Private Sub ButtonMegabyteCopy_Click(sender As Object, e As EventArgs) Handles ButtonMegabyteCopy.Click
        Clipboard.SetDataObject(TextBox3.Text)
    End Sub

    Private Sub ButtonGigabyteCopy_Click(sender As Object, e As EventArgs) Handles ButtonGigabyteCopy.Click
        Clipboard.SetDataObject(TextBox4.Text)
    End Sub

    Private Sub ButtonTerabyteCopy_Click(sender As Object, e As EventArgs) Handles ButtonTerabyteCopy.Click
        Clipboard.SetDataObject(TextBox5.Text)
    End Sub

    Private Sub ButtonPetabyteCopy_Click(sender As Object, e As EventArgs) Handles ButtonPetabyteCopy.Click
        Clipboard.SetDataObject(TextBox6.Text)
    End Sub

    ''' <summary>
    ''' Hovering swaps the picture for its button, and the button's MouseLeave and focus Leave swap
    ''' them back. The About controls work the same way.
    ''' </summary>
    Private Sub PictureBoxUpdate_MouseEnter(sender As Object, e As EventArgs) Handles PictureBoxUpdate.MouseEnter
        PictureBoxUpdate.Visible = False
        ButtonUpdate.Visible = True
    End Sub

    Private Sub PictureBoxUpdate_MouseHover(sender As Object, e As EventArgs) Handles PictureBoxUpdate.MouseHover
        PictureBoxUpdate.Visible = False
        ButtonUpdate.Visible = True
    End Sub

    Private Sub ButtonUpdate_MouseLeave(sender As Object, e As EventArgs) Handles ButtonUpdate.MouseLeave
        PictureBoxUpdate.Visible = True
        ButtonUpdate.Visible = False
    End Sub

    Private Sub ButtonUpdate_Leave(sender As Object, e As EventArgs) Handles ButtonUpdate.Leave
        PictureBoxUpdate.Visible = True
        ButtonUpdate.Visible = False
    End Sub

    Private Sub PictureBoxAbout_MouseEnter(sender As Object, e As EventArgs) Handles PictureBoxAbout.MouseEnter
        PictureBoxAbout.Visible = False
        ButtonAbout.Visible = True
    End Sub

    Private Sub PictureBoxAbout_MouseHover(sender As Object, e As EventArgs) Handles PictureBoxAbout.MouseHover
        PictureBoxAbout.Visible = False
        ButtonAbout.Visible = True
    End Sub

    Private Sub ButtonAbout_MouseLeave(sender As Object, e As EventArgs) Handles ButtonAbout.MouseLeave
        PictureBoxAbout.Visible = True
        ButtonAbout.Visible = False
    End Sub

    Private Sub ButtonAbout_Leave(sender As Object, e As EventArgs) Handles ButtonAbout.Leave
        PictureBoxAbout.Visible = True
        ButtonAbout.Visible = False
    End Sub

    Private Sub ButtonAbout_Click(sender As Object, e As EventArgs) Handles ButtonAbout.Click
        ' The %ProductName% and %Version% placeholders are filled in before the text is shown.
        Dim message As String = My.Resources.AboutInformation
        message = message.Replace("%ProductName%", Application.ProductName)
        message = message.Replace("%Version%", Application.ProductVersion)
        MessageBox.Show(message, "" & Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
    End Sub

    Private Sub ButtonUpdate_Click(sender As Object, e As EventArgs) Handles ButtonUpdate.Click
        ' Runs the download on the UI thread, so the form waits until it finishes or fails.
        LoadManifest()
        If _manifestLoaded Then
            Dim latest As New Version(_latestVersion)
            Dim current As New Version(Application.ProductVersion)
            If latest = current Then
                MessageBox.Show(My.Resources.NoUpdateAvailable, "" & Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            ElseIf latest > current Then
                ' AndAlso asks first and then checks IsBusy, so Yes during a running download
                ' starts nothing rather than making RunWorkerAsync throw.
                If MessageBox.Show(My.Resources.NewUpdateAvailable, "" & Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes AndAlso Not BackgroundWorkerUpdate.IsBusy Then
                    BackgroundWorkerUpdate.RunWorkerAsync()
                End If
            ElseIf latest < current Then
                MessageBox.Show(My.Resources.NoUpdateAvailable, "" & Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
        Else
            MessageBox.Show(My.Resources.UpdateServerUnavailableString, "" & Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Downloads the online manifest and reads its fields.
    ''' </summary>
    Private Sub LoadManifest()
        Try
            Dim manifest As String
            Using client As New WebClient()
                client.Proxy = Nothing
                client.Encoding = Encoding.UTF8
                ' A failed download jumps to the Catch below.
                manifest = client.DownloadString("" & Helpers.ResolveFileName(AppPaths.Constants._manifestFile))
            End Using
            ' Only the first match counts; .*? stops at the nearest closing tag, and . skips line
            ' breaks, so a field must sit on one line.
            Dim productMatch As Match = Regex.Match(manifest, "<product>(.*?)</product>")
            Dim versionMatch As Match = Regex.Match(manifest, "<version>(.*?)</version>")
            Dim dateMatch As Match = Regex.Match(manifest, "")
            Dim notesMatch As Match = Regex.Match(manifest, "" & My.Resources.CultureInfo & "")
            Dim changelogMatch As Match = Regex.Match(manifest, "")
            ' When the product is missing or foreign, or anything throws, the fields from an
            ' earlier load stay as they were and only the flag drops.
            If productMatch.Success Then
                ' The manifest counts as loaded only when its product field matches and it names a
                ' version. Missing optional fields become blank.
                If Helpers.CleanValue(productMatch.Groups(1).Value) = Application.ProductName Then
                    If versionMatch.Success Then
                        _latestVersion = Helpers.CleanValue(versionMatch.Groups(1).Value)
                    Else
                        _latestVersion = ""
                    End If
                    If dateMatch.Success Then
                        _latestDate = Helpers.CleanValue(dateMatch.Groups(1).Value)
                    Else
                        _latestDate = ""
                    End If
                    If notesMatch.Success Then
                        _latestNotes = Helpers.CleanValue(notesMatch.Groups(1).Value)
                    Else
                        _latestNotes = ""
                    End If
                    If changelogMatch.Success Then
                        If Helpers.CleanValue(changelogMatch.Groups(1).Value) = "" Then
                            _changelog = ""
                        Else
                            _changelog = "" & Helpers.CleanValue(changelogMatch.Groups(1).Value) & ""
                        End If
                    Else
                        _changelog = ""
                    End If
                    ' An empty version still leaves the manifest counted as not loaded.
                    _manifestLoaded = _latestVersion <> ""
                Else
                    _manifestLoaded = False
                End If
            Else
                _manifestLoaded = False
            End If
        Catch ex As Exception
            _manifestLoaded = False
        End Try
    End Sub

    Private Sub BackgroundWorkerDownloadWebManifest_DoWork(sender As Object, e As ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerDownloadWebManifest.DoWork
        ' LoadManifest catches its own exceptions, so this worker never reports an error; the
        ' result reaches the completed handler through shared fields.
        LoadManifest()
    End Sub

    Private Sub BackgroundWorkerDownloadWebManifest_RunWorkerCompleted(sender As Object, e As ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerDownloadWebManifest.RunWorkerCompleted
        ' AndAlso keeps Version from parsing when nothing loaded; unlike the update button, an
        ' equal or older version stays silent here.
        If _manifestLoaded AndAlso New Version(_latestVersion) > New Version(Application.ProductVersion) Then
            If MessageBox.Show(My.Resources.NewUpdateAvailable, Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes AndAlso Not BackgroundWorkerUpdate.IsBusy Then
                BackgroundWorkerUpdate.RunWorkerAsync()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Downloads the new version's setup into the update folder.
    ''' </summary>
    Private Sub BackgroundWorkerUpdate_DoWork(sender As Object, e As ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerUpdate.DoWork
        ' CreateDirectory makes any missing parent folders and does nothing if the folder exists.
        IO.Directory.CreateDirectory(AppPaths._appDataPathsJoined)
        e.Result = IO.Path.Combine(AppPaths._appDataPathsJoined, "Setup.exe")
        Using client As New WebClient()
            client.Proxy = Nothing
            ' DownloadFile replaces an existing file; a failure ends DoWork and reaches the
            ' completed handler as e.Error.
            client.DownloadFile(Helpers.ResolveFileName("Setup.exe"), e.Result)
        End Using
    End Sub

    ''' <summary>
    ''' Starts the downloaded setup and closes the program, or tells that the download failed.
    ''' </summary>
    Private Sub BackgroundWorkerUpdate_RunWorkerCompleted(sender As Object, e As ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerUpdate.RunWorkerCompleted
        ' e.Result is read only when there is no error, because reading it after a failed DoWork
        ' rethrows that error.
        If e.Error Is Nothing Then
            Process.Start(e.Result)
            Close()
        Else
            MessageBox.Show(My.Resources.UpdateServerUnavailableString, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

End Class
End Namespace
