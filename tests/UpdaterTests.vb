Imports System.IO
Imports Xunit

Public Class UpdaterTests
    Implements IDisposable

    Private ReadOnly dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString(), "www", "download")).Parent.Parent.FullName
    Private ReadOnly bin As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly started As New List(Of Process)

    Private Function Start(file As String, args As String) As Process
        Dim info As New ProcessStartInfo(file, args) With {.WorkingDirectory = dir, .UseShellExecute = False, .RedirectStandardOutput = True}
        started.Add(Process.Start(info))
        Return started.Last()
    End Function

    ' The update-server stand-in on the folder www, once it listens.
    Private Function Serve(port As Integer) As Process
        Dim server = Start("mono", Path.Combine(bin, "UpdateServer.exe") & " www " & port)
        server.StandardOutput.ReadLine()
        Return server
    End Function

    <Fact>
    Public Sub DownloadFileWritesServedLinesAndNothingOn404()
        File.WriteAllLines(Path.Combine(dir, "www", "notes.txt"), {"first", "second", "third"})
        Serve(18471)
        Dim form As New AutoUpdateWinSys.AutoUpdateWinSys()
        form.DownloadFile(Path.Combine(dir, "notes.txt"), "http://127.0.0.1:18471/notes.txt")
        Assert.Equal({"first", "second", "third"}, File.ReadAllLines(Path.Combine(dir, "notes.txt")))
        form.DownloadFile(Path.Combine(dir, "none.txt"), "http://127.0.0.1:18471/none.txt")
        Assert.False(File.Exists(Path.Combine(dir, "none.txt")))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p In started.Where(Function(x) Not x.HasExited)
            p.Kill()
        Next
    End Sub
End Class
