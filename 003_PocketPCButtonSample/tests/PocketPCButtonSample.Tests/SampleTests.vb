''' <summary>
''' The sample as a person uses it on the stand-in device: its Form1 shown, its buttons clicked.
''' </summary>
Public Class SampleTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new SampleTests for each test, so every test starts from its own unshown
    ''' Form1 and its own CaptureHButtons1.
    ''' </summary>
    Private ReadOnly sample As New PocketPCButtonSample.Form1()

    Public Sub New()
        ' Device.Buttons first deletes the Shell\Keys tree, so each test sees exactly the subkeys
        ' 4070 and 4071, whatever an earlier test left.
        Device.Buttons("4070", "4071")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        sample.CaptureHButtons1.Dispose()
        sample.Dispose()
        ' Trial notices are open forms of their own that sample does not dispose. Disposing them
        ' here keeps Assert.Single at 114 from counting a notice left by an earlier test, since
        ' Device.Notices skips disposed forms.
        For Each notice As Form In Device.Notices()
            notice.Dispose()
        Next
    End Sub

    <Fact>
    Public Sub StartOpensTheWindowWithUnRegisterDisabled()
        sample.Show()
        Assert.Equal("Form1", sample.Text)
        Assert.True(sample.butRegisterAllButtons.Enabled)
        Assert.False(sample.butUnRegisterAllButtons.Enabled)
    End Sub

    <Fact>
    Public Sub RegisterAllButtonsTakesTheDeviceButtonsAndShowsTheTrialNotice()
        sample.Show()
        ' WinForms only raises Click from PerformClick on a button it can select, which is why the
        ' form is shown first.
        sample.butRegisterAllButtons.PerformClick()
        Assert.Single(Device.Notices())
        Assert.False(sample.butRegisterAllButtons.Enabled)
        Assert.True(sample.butUnRegisterAllButtons.Enabled)
        ' Press wraps the F2 key-down and key-up in Shift messages through
        ' Application.FilterMessage. The text box then shows 113, the value of Keys.F2.
        Device.Press(Keys.F2)
        Assert.Equal("113", sample.tbKeyCode.Text)
    End Sub

    <Fact>
    Public Sub PressingARegisteredButtonShowsItsCodeAndLParam()
        sample.Show()
        sample.butRegisterAllButtons.PerformClick()
        ' The messages are sent one at a time so tbParam can be checked after the key-down and
        ' again after both key-ups.
        Device.Send(&H100, Keys.ShiftKey)
        Device.Send(&H100, Keys.F1)
        Assert.Equal("112", sample.tbKeyCode.Text)
        Assert.Equal("7340036", sample.tbParam.Text)
        Device.Send(&H101, Keys.F1)
        Device.Send(&H101, Keys.ShiftKey)
        Assert.Equal("7344132", sample.tbParam.Text)
        ' F5 leaves the shown code at 112, the value of Keys.F1 from the earlier press.
        Device.Press(Keys.F5)
        Assert.Equal("112", sample.tbKeyCode.Text)
    End Sub

    <Fact>
    Public Sub UnRegisterAllButtonsGivesTheButtonsBack()
        sample.Show()
        sample.butRegisterAllButtons.PerformClick()
        sample.butUnRegisterAllButtons.PerformClick()
        Device.Press(Keys.F1)
        Assert.Equal("", sample.tbKeyCode.Text)
        Assert.True(sample.butRegisterAllButtons.Enabled)
        Assert.False(sample.butUnRegisterAllButtons.Enabled)
    End Sub

    <Fact>
    Public Sub InTheBackgroundTheButtonsGoBackUnlessCaptureWhenMinimizedIsTicked()
        sample.Show()
        ' Activate pumps messages until the window manager reports sample as active, or five
        ' seconds pass.
        Device.Activate(sample)
        sample.butRegisterAllButtons.PerformClick()
        Dim notice As Form = Device.Notices().Single()
        Device.Activate(notice)
        Device.Press(Keys.F1)
        Assert.Equal("", sample.tbKeyCode.Text)
        Device.Activate(sample)
        Device.Press(Keys.F1)
        Assert.Equal("112", sample.tbKeyCode.Text)
        ' Once this box is ticked, F2 still reaches sample while the notice is the active window.
        sample.cbCaptureWhenMinimized.Checked = True
        Device.Activate(notice)
        Device.Press(Keys.F2)
        Assert.Equal("113", sample.tbKeyCode.Text)
    End Sub

    <Fact>
    Public Sub QuitReleasesTheButtonsAndEndsTheProgram()
        Dim quitted As PocketPCButtonSample.Form1 = Nothing
        Using timer As New Timer()
            AddHandler timer.Tick, Sub()
                                       timer.Stop()
                                       quitted = Application.OpenForms.OfType(Of PocketPCButtonSample.Form1)().Single()
                                       ' Ticked, so that closing the window does not release the buttons on its own.
                                       quitted.cbCaptureWhenMinimized.Checked = True
                                       quitted.butRegisterAllButtons.PerformClick()
                                       quitted.butQuit.PerformClick()
                                   End Sub
            timer.Start()
            ' Main runs its own message loop and blocks. The timer's Tick fires inside that loop,
            ' and clicking Quit ends the loop so Main returns.
            PocketPCButtonSample.Form1.Main()
        End Using
        Assert.True(quitted.IsDisposed)
        ' RegisterButton on another component returns True for 112 (F1), which shows that Quit
        ' released the button.
        Assert.True(sample.CaptureHButtons1.RegisterButton(112))
        quitted.CaptureHButtons1.Dispose()
    End Sub

    <Fact>
    Public Sub AKeyThatReachesTheFormShowsTheHint()
        Using keyed As New KeyedForm1()
            keyed.Show()
            ' Boxes closes each modal box on its 50 ms timer. A count of 1 means the key produced
            ' exactly one box.
            Assert.Equal(1, Device.Boxes(Sub() keyed.Key(Keys.A)).Count)
            keyed.CaptureHButtons1.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Form1 that takes a key message into its own window, as a key does when no control has the focus.
    ''' </summary>
    Private Class KeyedForm1
        Inherits PocketPCButtonSample.Form1

        Public Sub Key(ByVal key As Keys)
            ' The key-down (WM_KEYDOWN, &H100) is addressed to the form's own handle and handed
            ' straight to WndProc, so it bypasses the message filters that Device.Send uses.
            Dim m As Message = Message.Create(Handle, &H100, New IntPtr(key), IntPtr.Zero)
            WndProc(m)
        End Sub
    End Class

End Class
