Public Class UpdaterTests
    Implements IDisposable

    ''' <summary>
    ''' One call creates temp/guid/www/download, and Parent.Parent turns that back into temp/guid.
    ''' </summary>
    Private ReadOnly dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString(), "www", "download")).Parent.Parent.FullName
    Private ReadOnly bin As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly started As New List(Of Process)

    Private Function Start(file As String, args As String, Optional port As Integer = 0) As Process
        Dim info As New ProcessStartInfo(file, args) With {.WorkingDirectory = dir, .UseShellExecute = False, .RedirectStandardOutput = True}
        If port <> 0 Then info.EnvironmentVariables("http_proxy") = "http://127.0.0.1:" & port
        started.Add(Process.Start(info))
        Return started.Last()
    End Function

    ' The update-server stand-in on the folder www, once it listens.
    Private Function Serve(port As Integer) As Process
        Dim server = Start("mono", Path.Combine(bin, "UpdateServer.exe") & " www " & port)
        ' Blocks until the server prints its "listening" line, so no request arrives before the
        ' listener has started.
        server.StandardOutput.ReadLine()
        Return server
    End Function

    ' As stubs/start.sh: a native process named WinSys runs, and /_temp/WinSys.exe is the download.
    Private Sub RunUpdater(port As Integer)
        Directory.CreateDirectory("/_temp")
        File.Delete("/_temp/WinSys.exe")
        ' Off Windows the backslashes are not separators, so this names one file in dir. The
        ' symlink makes a write to /_temp/WinSys.exe land in that file.
        Process.Start("ln", "-s """ & Path.Combine(dir, "C:\_temp\WinSys.exe") & """ /_temp/WinSys.exe").WaitForExit()
        ' A copy of sleep named WinSys gives a live process with that name that runs for 600
        ' seconds unless it is ended.
        File.Copy("/bin/sleep", Path.Combine(dir, "WinSys"))
        Dim old = Start(Path.Combine(dir, "WinSys"), "600")
        Dim updater = Start("mono", Path.Combine(bin, "AutoUpdateWinSys.exe"), port)
        Assert.True(updater.WaitForExit(60000))
        Assert.Equal(0, updater.ExitCode)
        Assert.True(old.HasExited)
        Assert.Equal(File.ReadAllBytes(Path.Combine(bin, "WinSys.exe")), File.ReadAllBytes(Path.Combine(dir, "C:\_temp\WinSys.exe")))
        ' Polls for up to 50 × 200 ms = 10 s, since the relaunched WinSys may write its log after
        ' the updater has exited.
        For i = 1 To 50
            If File.Exists(Path.Combine(dir, "WinSys.log")) Then Exit For
            Threading.Thread.Sleep(200)
        Next
        Assert.StartsWith("WinSys started", File.ReadAllText(Path.Combine(dir, "WinSys.log")))
    End Sub

    <Fact>
    Public Sub DownloadFileWritesServedLinesAndThrowsOn404()
        File.WriteAllLines(Path.Combine(dir, "www", "notes.txt"), {"first", "second", "third"})
        Serve(18471)
        Dim form As New AutoUpdateWinSys.AutoUpdateWinSys()
        form.DownloadFile(Path.Combine(dir, "notes.txt"), "http://127.0.0.1:18471/notes.txt")
        Assert.Equal({"first", "second", "third"}, File.ReadAllLines(Path.Combine(dir, "notes.txt")))
        ' A 404 must surface as a WebException and leave no file behind.
        Assert.Throws(Of Net.WebException)(Sub() form.DownloadFile(Path.Combine(dir, "none.txt"), "http://127.0.0.1:18471/none.txt"))
        Assert.False(File.Exists(Path.Combine(dir, "none.txt")))
    End Sub

    <Fact>
    Public Sub UpdateEndsWinSysDownloadsStartsTheNewOneAndExits()
        File.Copy(Path.Combine(bin, "WinSys.exe"), Path.Combine(dir, "www", "download", "WinSys.exe"))
        Serve(18472)
        RunUpdater(18472)
    End Sub

    <Fact>
    Public Sub UpdateAsksAgainAfterA404()
        Dim server = Serve(18473)
        ' Once the first request has been refused, the server has the file.
        Dim log = Task.Run(Function()
                               ' The server logs one line per request. The first line is the
                               ' refused request, and the file exists only after it.
                               Dim refused = server.StandardOutput.ReadLine()
                               File.Copy(Path.Combine(bin, "WinSys.exe"), Path.Combine(dir, "www", "download", "WinSys.exe"))
                               Return refused & server.StandardOutput.ReadLine()
                           End Function)
        RunUpdater(18473)
        ' The two log lines are joined with no separator, hence "404GET".
        Assert.Matches("WinSys.exe 404GET .*WinSys.exe 200", log.Result)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server loops forever, so it is always still running here and gets killed.
        For Each p In started.Where(Function(x) Not x.HasExited)
            p.Kill()
        Next
    End Sub
End Class
