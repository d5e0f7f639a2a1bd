Namespace Updater
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents BackgroundWorkerUpdate As System.ComponentModel.BackgroundWorker
    Friend WithEvents ButtonAbout As System.Windows.Forms.Button
    Friend WithEvents PictureBoxAbout As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonUpdate As System.Windows.Forms.Button
    Friend WithEvents PictureBoxUpdate As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonByteCopy As System.Windows.Forms.Button
    Friend WithEvents ButtonBytePaste As System.Windows.Forms.Button
    Friend WithEvents ButtonKilobytePaste As System.Windows.Forms.Button
    Friend WithEvents ButtonKilobyteCopy As System.Windows.Forms.Button
    Friend WithEvents ButtonMegabytePaste As System.Windows.Forms.Button
    Friend WithEvents ButtonMegabyteCopy As System.Windows.Forms.Button
    Friend WithEvents ButtonGigabytePaste As System.Windows.Forms.Button
    Friend WithEvents ButtonGigabyteCopy As System.Windows.Forms.Button
    Friend WithEvents ButtonTerabytePaste As System.Windows.Forms.Button
    Friend WithEvents ButtonTerabyteCopy As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonPetabytePaste As System.Windows.Forms.Button
    Friend WithEvents ButtonPetabyteCopy As System.Windows.Forms.Button
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents BackgroundWorkerDownloadWebManifest As System.ComponentModel.BackgroundWorker

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        ToolTip1 = New ToolTip(components)
        Timer1 = New Timer(components)
        BackgroundWorkerUpdate = New System.ComponentModel.BackgroundWorker()
        BackgroundWorkerDownloadWebManifest = New System.ComponentModel.BackgroundWorker()
        GroupBox1 = NewUnit("Byte", 0, TextBox1, ButtonByteCopy, ButtonBytePaste)
        GroupBox2 = NewUnit("Kilobyte", 1, TextBox2, ButtonKilobyteCopy, ButtonKilobytePaste)
        GroupBox3 = NewUnit("Megabyte", 2, TextBox3, ButtonMegabyteCopy, ButtonMegabytePaste)
        GroupBox4 = NewUnit("Gigabyte", 3, TextBox4, ButtonGigabyteCopy, ButtonGigabytePaste)
        GroupBox5 = NewUnit("Terabyte", 4, TextBox5, ButtonTerabyteCopy, ButtonTerabytePaste)
        GroupBox6 = NewUnit("Petabyte", 5, TextBox6, ButtonPetabyteCopy, ButtonPetabytePaste)
        PictureBox1 = New PictureBox() With {.Bounds = New Rectangle(318, 12, 90, 90)}
        PictureBoxUpdate = New PictureBox() With {.Bounds = New Rectangle(318, 114, 90, 40), .BorderStyle = BorderStyle.FixedSingle}
        ButtonUpdate = New Button() With {.Bounds = PictureBoxUpdate.Bounds, .Text = "Update", .Visible = False}
        PictureBoxAbout = New PictureBox() With {.Bounds = New Rectangle(318, 166, 90, 40), .BorderStyle = BorderStyle.FixedSingle}
        ButtonAbout = New Button() With {.Bounds = PictureBoxAbout.Bounds, .Text = "About", .Visible = False}
        ToolTip1.SetToolTip(PictureBoxUpdate, "Check for updates")
        ToolTip1.SetToolTip(PictureBoxAbout, "About")
        ClientSize = New Size(420, 348)
        Controls.AddRange({GroupBox1, GroupBox2, GroupBox3, GroupBox4, GroupBox5, GroupBox6, PictureBox1, PictureBoxUpdate, ButtonUpdate, PictureBoxAbout, ButtonAbout})
    End Sub

    Private Function NewUnit(title As String, row As Integer, ByRef box As TextBox, ByRef copy As Button, ByRef paste As Button) As GroupBox
        box = New TextBox() With {.Bounds = New Rectangle(6, 19, 150, 20)}
        copy = New Button() With {.Bounds = New Rectangle(162, 17, 60, 23), .Text = "Copy"}
        paste = New Button() With {.Bounds = New Rectangle(228, 17, 60, 23), .Text = "Paste"}
        Dim group As New GroupBox() With {.Bounds = New Rectangle(12, 12 + 56 * row, 294, 50), .Text = title}
        group.Controls.AddRange({box, copy, paste})
        Return group
    End Function
End Class
End Namespace
