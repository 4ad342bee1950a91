' Stand-in for WinSys, the program that the updater updates: it says and records that it ran.
Module WinSys
    Sub Main()
        Dim record = "WinSys started " & DateTime.Now.ToString("s")
        Console.WriteLine(record)
        IO.File.AppendAllText("WinSys.log", record & Environment.NewLine)
    End Sub
End Module
