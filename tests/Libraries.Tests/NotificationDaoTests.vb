Imports System.Net
Imports System.Threading.Tasks
Imports Xunit

Public Class NotificationDaoTests

    <Fact>
    Public Sub HPUpdateDateGet_returns_the_Last_Modified_time_of_the_top_page()
        Using layout As New TestLayout
            Dim port As Integer = FreePort()
            Dim url = "http://127.0.0.1:" & port & "/kaigosoft/index.html"
            layout.WriteFile(layout.Common("KDS_Constant.ini"), "[CONST]" & vbCrLf & "KaigoHelpURL_TOP=" & url & vbCrLf)
            Dim modified As New DateTime(2026, 11, 3, 9, 30, 0, DateTimeKind.Utc)
            Using listener As New HttpListener
                listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
                listener.Start()
                Dim serve = Task.Run(Sub()
                                         Dim ctx = listener.GetContext()
                                         ctx.Response.Headers.Add("Last-Modified", modified.ToString("R"))
                                         Dim body = Text.Encoding.ASCII.GetBytes("<html></html>")
                                         ctx.Response.OutputStream.Write(body, 0, body.Length)
                                         ctx.Response.Close()
                                     End Sub)

                Dim result = New NORVERO.NotificationDao().HPUpdateDateGet()

                serve.Wait(5000)
                Assert.True(result.Result, result.ErrorMessage)
                Assert.Equal(modified, result.HPUpdateTime.ToUniversalTime())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub HPUpdateDateGet_without_KDS_Constant_ini_gives_EC9901()
        Using layout As New TestLayout
            Dim result = New NORVERO.NotificationDao().HPUpdateDateGet()
            Assert.False(result.Result)
            Assert.Equal("EC9901", result.ErrorCode)
        End Using
    End Sub

    Private Shared Function FreePort() As Integer
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function

End Class
