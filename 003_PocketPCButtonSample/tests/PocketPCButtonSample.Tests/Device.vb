''' <summary>
''' The stand-in device as the tests use it: its registry, its buttons and the windows it shows.
''' </summary>
Module Device

    Private Const ShellKeys As String = "Software\Microsoft\Shell\Keys"

    Sub New()
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName()))
    End Sub

    ''' <summary>
    ''' Gives HKLM\Software\Microsoft\Shell\Keys these subkeys and no others.
    ''' </summary>
    Public Sub Buttons(ByVal ParamArray names() As String)
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(ShellKeys, False)
        Using keys As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(ShellKeys)
            For Each name As String In names
                keys.CreateSubKey(name).Close()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Holds Shift and presses the key: the key messages go through the message filters as the
    ''' message loop passes them on.
    ''' </summary>
    Public Sub Press(ByVal key As Keys)
        Send(&H100, Keys.ShiftKey)
        Send(&H100, key)
        Send(&H101, key)
        Send(&H101, Keys.ShiftKey)
    End Sub

    Public Sub Send(ByVal msg As Integer, ByVal key As Keys)
        Dim m As Message = Message.Create(IntPtr.Zero, msg, New IntPtr(key), IntPtr.Zero)
        Application.FilterMessage(m)
    End Sub

    ''' <summary>
    ''' Runs the action while a timer closes every modal box it shows; returns their captions.
    ''' </summary>
    Public Function Boxes(ByVal action As Action) As List(Of String)
        Dim captions As New List(Of String)
        Using timer As New Timer()
            timer.Interval = 50
            AddHandler timer.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                                           captions.Add(box.Text)
                                           box.Close()
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return captions
    End Function

    ''' <summary>
    ''' The trial notices that are open.
    ''' </summary>
    Public Function Notices() As List(Of Form)
        Return Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Text = "CaptureHButtons" AndAlso Not f.IsDisposed).ToList()
    End Function

    ''' <summary>
    ''' Runs the message loop until the window manager has made this form the active one.
    ''' </summary>
    Public Sub Activate(ByVal window As Form)
        window.Activate()
        Dim until As Date = Date.Now.AddSeconds(5)
        Do Until Form.ActiveForm Is window OrElse Date.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Application.DoEvents()
    End Sub

End Module
