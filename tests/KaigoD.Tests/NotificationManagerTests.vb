Imports System.IO
Imports KDS_DL_COMMON
Imports Xunit

Public Class NotificationManagerTests

    ' The shipped settings (default browser) with the home page's top on the test's server.
    Private Shared Sub PointTopAt(ByVal layout As TestLayout, ByVal sUrl As String)
        ' The four shipped ini files are copied first, then only KaigoHelpURL_TOP is overwritten;
        ' sUrl must end in "/" for "help/index.html" to append correctly.
        layout.Ship("KDS_Constant.ini", "KDS_Config.ini", "KDS_Browser.ini", "KDS_BrowserConfig.ini")
        Call New CommonManager().ProfileSet("CONST", "KaigoHelpURL_TOP", sUrl & "help/index.html", layout.Common("KDS_Constant.ini"))
    End Sub

    Private Shared Function DispHPDate(ByVal layout As TestLayout) As String
        ' An empty string means no home-page time has been stored yet.
        Return New CommonManager().ProfileGet("CONFIG", "DispHPDate", "", layout.Common("KDS_Config.ini"))
    End Function

    <Fact>
    Public Sub Notification_True_opens_a_changed_home_page_and_stores_its_time()
        Using layout As New TestLayout, server As New TestServer
            PointTopAt(layout, server.Url)
            ' The stored time is earlier than the server's Last-Modified, so the page counts as
            ' changed.
            Call New CommonManager().ProfileSet("CONFIG", "DispHPDate", "2026/01/01 00:00:00", layout.Common("KDS_Config.ini"))
            server.Files("/help/index.html") = Text.Encoding.ASCII.GetBytes("<html></html>")
            server.LastModified = New DateTime(2026, 11, 3, 9, 30, 0, DateTimeKind.Utc)

            Call New KDS_BL_NOTIFICATION.NotificationManager().Notification(True)

            Assert.Equal("xdg-open" & vbTab & "http://127.0.0.1:8080/help/notice.html", layout.Opened())
            ' The stored value is the server time converted to local time and formatted as
            ' yyyy/MM/dd HH:mm:ss.
            Assert.Equal(server.LastModified.ToLocalTime().ToString("yyyy/MM/dd HH:mm:ss"), DispHPDate(layout))
        End Using
    End Sub

    <Fact>
    Public Sub An_unchanged_home_page_is_not_opened_again()
        Using layout As New TestLayout, server As New TestServer
            PointTopAt(layout, server.Url)
            server.Files("/help/index.html") = Text.Encoding.ASCII.GetBytes("<html></html>")
            server.LastModified = New DateTime(2026, 11, 3, 9, 30, 0, DateTimeKind.Utc)
            ' The first call opens the page and stores its time, giving the second call a time
            ' equal to the server's.
            Call New KDS_BL_NOTIFICATION.NotificationManager().Notification(True)
            layout.Opened()

            Call New KDS_BL_NOTIFICATION.NotificationManager().Notification(True)

            ' The pause gives a second launch time to appear before the record file is checked for
            ' a single line.
            Threading.Thread.Sleep(1000)
            Assert.Single(File.ReadAllLines(layout.RecordFile))
            ' Both calls fetch the page, but only the first opens it.
            Assert.Equal(2, server.Requested.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Notification_False_with_the_home_page_unreachable_opens_nothing_and_logs()
        Using layout As New TestLayout
            ' FreePort gives a port with nothing listening, so the page cannot be reached.
            PointTopAt(layout, "http://127.0.0.1:" & TestServer.FreePort() & "/")

            Call New KDS_BL_NOTIFICATION.NotificationManager().Notification(False)

            ' Nothing is launched, no time is stored and exactly one log is written.
            Assert.False(File.Exists(layout.RecordFile))
            Assert.Equal("", DispHPDate(layout))
            Assert.Single(layout.NewLogs())
        End Using
    End Sub

    <Fact>
    Public Sub NotificationOpen_opens_the_home_page()
        Using layout As New TestLayout
            layout.Ship("KDS_Constant.ini", "KDS_Browser.ini", "KDS_BrowserConfig.ini")

            ' The manager opens the same notice URL as NotificationDao.NotificationOpen.
            Call New KDS_BL_NOTIFICATION.NotificationManager().NotificationOpen()

            Assert.Equal("xdg-open" & vbTab & "http://127.0.0.1:8080/help/notice.html", layout.Opened())
        End Using
    End Sub

End Class
