' A Windows Forms screen that lets the user capture hardware buttons through the CaptureHButtons1
' component and see the key code and parameter of each captured press. The register and unregister
' buttons toggle capture and keep the ButtonsRegistered flag in step with it. While the
' capture-when-minimized checkbox is unchecked, capture follows focus: it is released when the
' form deactivates and taken again when it reactivates. Quitting releases capture before closing.
Partial Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Shared Sub Main()
        Application.Run(New Form1())
    End Sub

    ''' <summary>
    ''' Records the user's choice to capture, so focus changes can release and retake the buttons
    ''' without losing that choice.
    ''' </summary>
    Private ButtonsRegistered As Boolean
    Private ReturnButtonsToSystemOnMinimizedWindow As Boolean

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CaptureHButtons1.SetLicense("My Sample", "0000-0000")
        ' Nothing is registered at start; the register and unregister helpers keep the two
        ' buttons' enabled states opposite.
        butUnRegisterAllButtons.Enabled = False
    End Sub

    Private Sub butRegisterAllButtons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butRegisterAllButtons.Click
        MyRegisterButton()
    End Sub
    Private Sub butUnRegisterAllButtons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butUnRegisterAllButtons.Click
        MyUnRegisterButton()
    End Sub

    Private Sub MyRegisterButton()
        CaptureHButtons1.RegisterAllButtons()
        ButtonsRegistered = True
        butUnRegisterAllButtons.Enabled = True
        butRegisterAllButtons.Enabled = False
    End Sub
    Private Sub MyUnRegisterButton()
        CaptureHButtons1.UnregisterAllButtons()
        ButtonsRegistered = False
        butUnRegisterAllButtons.Enabled = False
        butRegisterAllButtons.Enabled = True
    End Sub

    Private Sub CaptureHButtons1_RegisteredButtonPressed(ByVal KeyCode As Integer, ByVal Param As Integer) Handles CaptureHButtons1.RegisteredButtonPressed
        Dim flashLight As Boolean
        If KeyCode = 195 Then
            If Not flashLight = True Then
                flashLight = True
            Else : flashLight = False
            End If
        End If
        ' Shows the values the component reports; the Integers are implicitly converted to text.
        tbKeyCode.Text = KeyCode
        tbParam.Text = Param
    End Sub


    Private Sub butQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butQuit.Click
        ' Releases the captured buttons before the form closes.
        MyUnRegisterButton()
        Me.Close()
    End Sub

    Private Sub Form1_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Retakes capture on activation only if the user had registered and did not ask to keep
        ' capture while the form is in the background.
        If cbCaptureWhenMinimized.Checked = False And ButtonsRegistered = True Then
            CaptureHButtons1.RegisterAllButtons()
        End If

    End Sub
    Private Sub Form1_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        ' Releases capture but leaves ButtonsRegistered True, so the next activation registers
        ' again.
        If cbCaptureWhenMinimized.Checked = False And ButtonsRegistered = True Then
            CaptureHButtons1.UnregisterAllButtons()
        End If
    End Sub

    Private Sub Form1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Keys the form receives through ordinary key events arrive here; the key code is appended
        ' to the message.
        MsgBox("You do not need CaptureHButtons for this button. Use the Key events like shown here." & e.KeyCode)
    End Sub

End Class
