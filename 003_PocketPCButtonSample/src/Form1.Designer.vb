Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents butRegisterAllButtons As System.Windows.Forms.Button
    Friend WithEvents butUnRegisterAllButtons As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents tbKeyCode As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents butQuit As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbParam As System.Windows.Forms.TextBox
    Friend WithEvents cbCaptureWhenMinimized As System.Windows.Forms.CheckBox
    Friend WithEvents CaptureHButtons1 As CaptureHButtonsControl.CaptureHButtons

    'Required by the Windows Form Designer
    Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.butRegisterAllButtons = New System.Windows.Forms.Button
        Me.butUnRegisterAllButtons = New System.Windows.Forms.Button
        Me.tbKeyCode = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.butQuit = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbParam = New System.Windows.Forms.TextBox
        Me.cbCaptureWhenMinimized = New System.Windows.Forms.CheckBox
        Me.CaptureHButtons1 = New CaptureHButtonsControl.CaptureHButtons
        '
        'butRegisterAllButtons
        '
        Me.butRegisterAllButtons.Location = New System.Drawing.Point(16, 72)
        Me.butRegisterAllButtons.Size = New System.Drawing.Size(168, 24)
        Me.butRegisterAllButtons.Text = "RegisterAllButtons  -or-"

        '
        'butUnRegisterAllButtons
        '
        Me.butUnRegisterAllButtons.Location = New System.Drawing.Point(16, 128)
        Me.butUnRegisterAllButtons.Size = New System.Drawing.Size(168, 24)
        Me.butUnRegisterAllButtons.Text = "UnRegisterAllButtons"

        '
        'tbKeyCode
        '
        Me.tbKeyCode.Enabled = False
        Me.tbKeyCode.Location = New System.Drawing.Point(80, 176)
        Me.tbKeyCode.Text = ""

        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 176)
        Me.Label1.Size = New System.Drawing.Size(56, 20)
        Me.Label1.Text = "KeyCode"

        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.Label2.Location = New System.Drawing.Point(16, 8)
        Me.Label2.Size = New System.Drawing.Size(216, 64)
        Me.Label2.Text = "Register then press a hardware button on your Pocket PC.  Try holding down a but" & _
        "ton for two seconds as this may create a different keycode on some PPCs.."

        '
        'butQuit
        '
        Me.butQuit.Location = New System.Drawing.Point(144, 240)
        Me.butQuit.Text = "Quit"

        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(24, 200)
        Me.Label3.Size = New System.Drawing.Size(56, 20)
        Me.Label3.Text = "lParam"

        '
        'tbParam
        '
        Me.tbParam.Enabled = False
        Me.tbParam.Location = New System.Drawing.Point(80, 200)
        Me.tbParam.Text = ""

        '
        'cbCaptureWhenMinimized
        '
        Me.cbCaptureWhenMinimized.Location = New System.Drawing.Point(32, 104)
        Me.cbCaptureWhenMinimized.Size = New System.Drawing.Size(192, 16)
        Me.cbCaptureWhenMinimized.Text = "capture when minimized"
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(240, 272)
        Me.Controls.Add(Me.cbCaptureWhenMinimized)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbParam)
        Me.Controls.Add(Me.butQuit)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbKeyCode)
        Me.Controls.Add(Me.butUnRegisterAllButtons)
        Me.Controls.Add(Me.butRegisterAllButtons)
        Me.Menu = Me.MainMenu1
        Me.Text = "Form1"

    End Sub

#End Region

End Class
