Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The program as its start runs it, the radio stand-in of stubs/, and a user's hands, for the tests.
Friend Module Harness

    Friend ReadOnly Stubs As String = FindStubs()
    Friend ReadOnly ProductName As String = FileVersionInfo.GetVersionInfo(GetType(Form1).Assembly.Location).ProductName
    Friend ReadOnly ProductVersion As String = FileVersionInfo.GetVersionInfo(GetType(Form1).Assembly.Location).ProductVersion

    Private Function FindStubs() As String
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(folder, "stubs", "radio.py"))
            folder = Path.GetDirectoryName(folder.TrimEnd("/"c))
        Loop
        Return Path.Combine(folder, "stubs")
    End Function

    Friend Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 30) As Boolean
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > deadline Then Return False
            Thread.Sleep(50)
        Loop
        Return True
    End Function

    ' A short path: a longer one scrolls the file dialog's name box, and Mono's dialog, on a thread
    ' of its own, can then hang waiting for an X event that the window's thread took.
    Friend Function TempFile(ByVal extension As String) As String
        Return Path.Combine(Path.GetTempPath(), Path.GetFileNameWithoutExtension(Path.GetRandomFileName) & extension)
    End Function

    ' Runs xdotool, the user's keyboard and mouse, for at most 30 s; True when it found and did all.
    Friend Function Xdotool(ByVal arguments As String) As Boolean
        Dim xdo As Process = Process.Start("xdotool", arguments)
        If Not xdo.WaitForExit(30000) Then xdo.Kill()
        Return xdo.HasExited AndAlso xdo.ExitCode = 0
    End Function

    ' A user answers a file dialog: types the full path into its file-name box and presses Enter.
    ' On a busy machine a focus given as the dialog opens can fail or be missed, and Mono hands keys
    ' to the main window until the dialog's file-name box has the focus: so the focus is given until
    ' it has, then the keys. (Not Form.ActiveForm: it calls Xlib from this thread, unlocked.)
    Friend Sub AnswerFileDialog(ByVal fileName As String)
        Dim active As Func(Of Boolean) = Function() Application.OpenForms.Cast(Of Form).Any(Function(f) TypeOf f IsNot Form1 AndAlso f.Controls.OfType(Of ComboBox).Any(Function(c) c.Focused))
        Assert.True(WaitFor(Function() Xdotool("search --sync --onlyvisible --name ""^" & ProductName & "$"" windowfocus mousemove --window %1 200 200") AndAlso WaitFor(active, 2)), "The file dialog did not become active")
        Xdotool("type --delay 20 """ & fileName & """")
        Assert.True(WaitFor(Function() Application.OpenForms.Cast(Of Form).Any(Function(f) f.Controls.OfType(Of ComboBox).Any(Function(c) c.Text = fileName))), "The file name did not arrive")
        Xdotool("key Return")
    End Sub

End Module

' The program started as its own start does it, with the settings a user chose before. Every start
' runs on one thread, one after another: Mono's WinForms posts BackgroundWorker completions to the
' first thread that ran a window.
Friend Class Program
    Implements IDisposable

    Private Shared ReadOnly Starts As New Concurrent.BlockingCollection(Of ManualResetEvent)
    Private Shared ReadOnly Ui As Thread = StartUi()
    Friend Main As Form1
    Private ReadOnly Done As New ManualResetEvent(False)

    Private Shared Function StartUi() As Thread
        Dim ui As New Thread(Sub()
                                 For Each done As ManualResetEvent In Starts.GetConsumingEnumerable
                                     GetType(Form1).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}})
                                     done.Set()
                                 Next
                             End Sub)
        ui.IsBackground = True
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        Return ui
    End Function

    Sub New(Optional ByVal radio As String = "TS-480", Optional ByVal speed As Integer = 38400)
        SaveSetting(ProductName, "SerialPort", "Radio", radio)
        SaveSetting(ProductName, "SerialPort", "SerialPort", RadioStandIn.PortName)
        SaveSetting(ProductName, "SerialPort", "SerialPortSpeed", speed)
        SaveSetting(ProductName, "SerialPort", "Handshake", False)
        Starts.Add(Done)
        Assert.True(WaitFor(Function()
                                Main = Application.OpenForms.OfType(Of Form1).FirstOrDefault
                                Return Main IsNot Nothing AndAlso Main.StatusLabel1.Text = "Ready"
                            End Function), "The window did not open")
    End Sub

    ' Does on the window's own thread what a user does.
    Friend Sub Act(ByVal action As Action)
        Main.Invoke(action)
    End Sub

    Friend Sub WaitForStatus(ByVal status As String, Optional ByVal seconds As Integer = 30)
        WaitFor(Function() Main.StatusLabel1.Text = status, seconds)
        Assert.Equal(status, Main.StatusLabel1.Text)
    End Sub

    Friend Function Ended() As Boolean
        Return Done.WaitOne(TimeSpan.FromSeconds(10))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Done.WaitOne(0) Then Main.BeginInvoke(New Action(AddressOf Main.Close))
        Ended()
    End Sub

End Class

' The radio stand-in (stubs/radio.py) at its port, answering from its state file.
Friend Class RadioStandIn
    Implements IDisposable

    Friend Const PortName As String = "/dev/ttyUSB0"
    Friend ReadOnly StatePath As String
    Private ReadOnly Radio As Process

    Sub New(ByVal model As String, ByVal speed As Integer, Optional ByVal statePath As String = Nothing)
        Me.StatePath = If(statePath, TempFile(".state"))
        Radio = Process.Start("python3", String.Format("""{0}"" --model {1} --speed {2} --state ""{3}"" --port {4}",
                                                       Path.Combine(Stubs, "radio.py"), model, speed, Me.StatePath, PortName))
        Assert.True(WaitFor(Function() File.Exists(PortName)), "The radio stand-in did not start")
    End Sub

    Friend Function State() As String()
        Return File.ReadAllLines(StatePath)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", "-TERM " & Radio.Id).WaitForExit()
        Radio.WaitForExit()
    End Sub

End Class
