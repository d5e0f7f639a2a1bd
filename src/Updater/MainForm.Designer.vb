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
End Class
End Namespace
