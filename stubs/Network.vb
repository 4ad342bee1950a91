' Stand-in for one member of Visual Basic's run-time library, compiled in off Windows only:
' under Mono, Network.DownloadFile fails with showUI True (its progress dialog throws while it is built).
' This shows a plain status window instead and hands the download itself to the runtime with showUI False.
Namespace My

    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property Network As New DownloadStatusNetwork
    End Class

    Friend Class DownloadStatusNetwork
        Inherits Global.Microsoft.VisualBasic.Devices.Network

        Public Overloads Sub DownloadFile(address As Uri, destinationFileName As String, userName As String, password As String, showUI As Boolean, connectionTimeout As Integer, overwrite As Boolean)
            Using status As New Form With {.Text = "Downloading", .Width = 480, .Height = 80}
                status.Controls.Add(New Label With {.Text = address.ToString() & " -> " & destinationFileName, .Dock = DockStyle.Fill})
                If showUI Then status.Show() : Application.DoEvents()
                MyBase.DownloadFile(address, destinationFileName, userName, password, False, connectionTimeout, overwrite)
            End Using
        End Sub
    End Class
End Namespace
