Imports System.IO
Imports System.Net

Public Class AutoUpdateWinSys
    'Hàm dùng để tải một file từ địa chỉ internet về
    Public Sub DownloadFile(ByVal localFile As String, ByVal downloadUrl As String)
        Try
            'Xây dựng hàm yêu cầu gửi đến server
            Dim webRequestor As HttpWebRequest = DirectCast(WebRequest.Create(downloadUrl), HttpWebRequest)
            webRequestor.Method = "GET"
            ' Lấy kết quả trả về
            Using response As HttpWebResponse = DirectCast(webRequestor.GetResponse(), HttpWebResponse)
                'Lấy nguồn dữ liệu trả về để đọc
                Dim strmResponsStream As Stream = response.GetResponseStream()
                'Tạo file cần lưu
                Using strmOutputFile As New FileStream(localFile, FileMode.Create)
                    'Đọc toàn bộ dữ liệu trả về để ghi vào file
                    strmResponsStream.CopyTo(strmOutputFile)
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try
    End Sub
    'Khai báo một số biến
    Public Shared iError As Boolean = False
    Public Shared iTime As Integer
    Private Sub SetupJALVORO_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            'Ẩn form chính
            Me.Hide()
            iError = False
            'Bắt đầu tiến hành tiến trình update
            'Tắt tiến trình cũ của JALVORO trên Windows đang chạy
            Try
                Dim Mypro As Process()
                Mypro = Process.GetProcessesByName("WinSys")

                Dim p As Process
                For Each p In Mypro
                    p.Kill()
                    p.Dispose()
                Next

            Catch ex As Exception
                iError = True
                Me.Hide()

            End Try
            GC.Collect()

            'Tải chương trình JALVORO mới
            Dim strPath As String = "http://jalvoro.example/download/WinSys.exe"
            Dim strFileUpdate As String = "C:\_temp\WinSys.exe"
            'Xóa file cũ và tải file mới
            Try
                If System.IO.File.Exists(strFileUpdate) = True Then
                    System.IO.File.Delete(strFileUpdate)
                End If
                My.Computer.Network.DownloadFile(New Uri(strPath), strFileUpdate, "", "", True, 150, True)

            Catch ex As Exception
                iError = True
                Me.Hide()
            End Try

        Catch ex As Exception
            iError = True
            Me.Hide()
            'Thử tải lại file cho lần sau
        End Try
        Me.Hide()
        iTime = 1
        Timer1.Enabled = True

        Me.Hide()
    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        Me.Hide()
        iTime = iTime + 1

        If iTime = 10 And iError = False Then
            Timer1.Enabled = False
            Dim strFileUpdate As String = "C:\_temp\WinSys.exe"
            If File.Exists(strFileUpdate) Then

                System.Diagnostics.Process.Start(strFileUpdate)
            End If
            Application.Exit()
        End If
        If iTime = 5 And iError = True Then
            SetupJALVORO_Load(sender, e)
        End If

    End Sub
End Class
