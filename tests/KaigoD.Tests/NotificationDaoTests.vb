Imports System.Net
Imports System.Threading.Tasks
Imports Xunit

Public Class NotificationDaoTests

    <Fact>
    Public Sub HPUpdateDateGet_returns_the_Last_Modified_time_of_the_top_page()
        Using layout As New TestLayout
            Dim port As Integer = FreePort()
            Dim url = "http://127.0.0.1:" & port & "/kaigosoft/index.html"
            ' The ini holds only the top-page URL, which points at the local listener.
            layout.WriteFile(layout.Common("KDS_Constant.ini"), "[CONST]" & vbCrLf & "KaigoHelpURL_TOP=" & url & vbCrLf)
            Dim modified As New DateTime(2026, 11, 3, 9, 30, 0, DateTimeKind.Utc)
            Using listener As New HttpListener
                listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
                listener.Start()
                ' The listener answers exactly one request, with Last-Modified in RFC 1123 form
                ' ("R").
                Dim serve = Task.Run(Sub()
                                         Dim ctx = listener.GetContext()
                                         ctx.Response.Headers.Add("Last-Modified", modified.ToString("R"))
                                         Dim body = Text.Encoding.ASCII.GetBytes("<html></html>")
                                         ctx.Response.OutputStream.Write(body, 0, body.Length)
                                         ctx.Response.Close()
                                     End Sub)

                Dim result = New NORVERO.NotificationDao().HPUpdateDateGet()

                ' The wait is bounded at five seconds so a request that never arrives cannot hang
                ' the test.
                serve.Wait(5000)
                Assert.True(result.Result, result.ErrorMessage)
                ' The time is compared in UTC because HPUpdateTime may come back in local time.
                Assert.Equal(modified, result.HPUpdateTime.ToUniversalTime())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub NotificationOpen_opens_KaigoHelpURL_IDX()
        Using layout As New TestLayout
            layout.Ship("KDS_Constant.ini", "KDS_Browser.ini", "KDS_BrowserConfig.ini")

            Dim result = New NORVERO.NotificationDao().NotificationOpen()

            Assert.True(result.Result, result.ErrorMessage)
            Assert.Equal("xdg-open" & vbTab & "http://127.0.0.1:8080/help/notice.html", layout.Opened())

            ' a browser code name that KDS_BrowserConfig.ini does not list: the default browser opens it too
            layout.WriteFile(layout.Common("KDS_Browser.ini"), "[Browser]" & vbCrLf & "Browser=NOSUCH" & vbCrLf)
            result = New NORVERO.NotificationDao().NotificationOpen()

            Assert.True(result.Result, result.ErrorMessage)
            Assert.Equal(2, layout.Opened(2).Split(CChar(vbLf)).Count(Function(l) l = "xdg-open" & vbTab & "http://127.0.0.1:8080/help/notice.html"))
        End Using
    End Sub

    <Fact>
    Public Sub GFnc_Browser_SUPPORT_gives_the_browser_name_and_its_file_version()
        Using layout As New TestLayout
            layout.WriteFile(layout.Common("KDS_Browser.ini"), "[Browser]" & vbCrLf & "Browser=STUB" & vbCrLf)
            layout.WriteFile(layout.Common("KDS_BrowserConfig.ini"), "[CodeName]" & vbCrLf & "STUB=StubBrowser" & vbCrLf)
            ' The result is the code name's display name from KDS_BrowserConfig.ini followed by
            ' the file version in brackets.
            Assert.Equal("StubBrowser(Ver.1.2.3.0)", NORVERO.MDZ88888.GFnc_Browser("SUPPORT"))

            ' a profile where the user never chose a default browser (no HTTP UserChoice key)
            Const USER_CHOICE As String = "Software\Microsoft\Windows\Shell\Associations\UrlAssociations\HTTP\UserChoice"
            ' The current ProgId is saved so the Finally block can restore the user's real setting
            ' even if an assertion fails.
            Dim progId = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(USER_CHOICE).GetValue("ProgId")
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(USER_CHOICE)
            Try
                ' With no UserChoice key the named browser is still reported with its version.
                Assert.Equal("StubBrowser(Ver.1.2.3.0)", NORVERO.MDZ88888.GFnc_Browser("SUPPORT"))
                layout.WriteFile(layout.Common("KDS_BrowserConfig.ini"), "[CodeName]" & vbCrLf & "STUB=既定ブラウザ" & vbCrLf)
                ' For the name 既定ブラウザ with no UserChoice key, no name or version can be found and
                ' only "(Ver.－)" is returned.
                Assert.Equal("(Ver.－)", NORVERO.MDZ88888.GFnc_Browser("SUPPORT"))
            Finally
                Microsoft.Win32.Registry.CurrentUser.CreateSubKey(USER_CHOICE).SetValue("ProgId", progId)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub HPUpdateDateGet_without_KDS_Constant_ini_gives_EC9901()
        Using layout As New TestLayout
            ' With no KDS_Constant.ini in place the result is EC9901.
            Dim result = New NORVERO.NotificationDao().HPUpdateDateGet()
            Assert.False(result.Result)
            Assert.Equal("EC9901", result.ErrorCode)
        End Using
    End Sub

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the system pick a free port, and the listener stops so HttpListener can bind
        ' it.
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function

End Class
