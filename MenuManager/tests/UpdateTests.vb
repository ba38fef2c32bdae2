Imports System.Net.Sockets

' Check for Updates and the check at start, against the site stand-in. The program runs as its own
' process, as its start runs it: after a download its End ends the whole process.
Public Class UpdateTests
    Implements IDisposable

    Private ReadOnly Home As String = Directory.CreateDirectory(TempFile("")).FullName
    Private ReadOnly Site As Process
    Private Program As Process
    Private VersionRequests As Integer

    Sub New()
        Site = Process.Start(New ProcessStartInfo("python3", """" & Path.Combine(Stubs, "site.py") & """ --root """ & Home & """") With {.UseShellExecute = False, .RedirectStandardError = True})
        AddHandler Site.ErrorDataReceived, Sub(sender, e)
                                               If e.Data IsNot Nothing AndAlso e.Data.Contains("managerversion.txt") Then Threading.Interlocked.Increment(VersionRequests)
                                           End Sub
        Site.BeginErrorReadLine()
    End Sub

    ' The site offers this version and its setup file.
    Private Sub Serve(ByVal version As String)
        Directory.CreateDirectory(Path.Combine(Home, "menumanager"))
        File.WriteAllText(Path.Combine(Home, "menumanager", "Setup" & version), "setup " & version)
        File.WriteAllText(Path.Combine(Home, "menumanager", "managerversion.txt"), version & ",http://www.romacsoftware.example/menumanager/Setup" & version)
    End Sub

    Private Function Downloaded(ByVal version As String) As String
        Return Path.Combine(Home, "Downloads", "SetupRenriRexMenuManagerV" & version & ".exe")
    End Function

    Private Sub StartProgram()
        Assert.True(WaitFor(Function()
                                Try
                                    Using New TcpClient("127.0.0.1", 8089)
                                    End Using
                                    Return True
                                Catch ex As SocketException
                                    Return False
                                End Try
                            End Function), "The site stand-in did not start")
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MenuManager.exe") & """") With {.UseShellExecute = False}
        start.EnvironmentVariables("HOME") = Home
        Program = Process.Start(start)
        Assert.True(Xdotool("search --sync --onlyvisible --name ""^RenriRex"""), "The window did not open")
        Assert.True(WaitFor(Function() VersionRequests > 0), "No check at start")
    End Sub

    Private Function MessageBoxShown() As Boolean
        Return Xdotool("search --onlyvisible --name ""^" & ProductName & "$""")
    End Function

    Private Sub CheckForUpdates()
        Xdotool("search --onlyvisible --name ""^RenriRex"" mousemove --window %1 183 14 click 1")
        Assert.True(WaitFor(AddressOf MessageBoxShown), "No message box")
    End Sub

    ' A user presses Enter on the program's message box (its first button), again while it stays.
    ' The key goes on its own: chained to the box, it could stay down once the box closed at its
    ' press, and repeat into the next tests.
    Private Sub AnswerMessageBox()
        Assert.True(WaitFor(AddressOf MessageBoxShown), "No message box")
        Assert.True(WaitFor(Function()
                                If Xdotool("search --onlyvisible --name ""^" & ProductName & "$"" windowfocus mousemove --window %1 5 5") Then Xdotool("key Return")
                                Return Not WaitFor(AddressOf MessageBoxShown, 1)
                            End Function), "The message box stayed")
    End Sub

    <Fact>
    Sub OnlyANewerVersionIsOfferedAndCheckForUpdatesDownloadsItThenEndsTheProgram()
        Serve(ProductVersion.Substring(0, 5))
        StartProgram()
        Assert.False(WaitFor(Function() Program.HasExited OrElse MessageBoxShown(), 3))
        Assert.False(Directory.Exists(Path.Combine(Home, "Downloads")))
        Serve("9.9.9")
        CheckForUpdates()
        AnswerMessageBox()
        Assert.True(Program.WaitForExit(30000))
        Assert.Equal("setup 9.9.9", File.ReadAllText(Downloaded("9.9.9")))
    End Sub

    <Fact>
    Sub TheCheckAtStartDownloadsANewerVersionThenEndsTheProgram()
        Serve("9.9.9")
        StartProgram()
        AnswerMessageBox()
        Assert.True(Program.WaitForExit(30000))
        Assert.Equal("setup 9.9.9", File.ReadAllText(Downloaded("9.9.9")))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Program IsNot Nothing AndAlso Not Program.HasExited Then Program.Kill()
        Site.Kill()
        Site.WaitForExit()
    End Sub

End Class
