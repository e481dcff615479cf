Imports System.IO
Imports KDS_DL_COMMON
Imports Xunit

Public Class UpdateFileDownloadTests

    ' The shipped settings with the download source on the test's server.
    Friend Shared Sub PointStorageAt(ByVal layout As TestLayout, ByVal sUrl As String)
        layout.Ship("KDS_Constant.ini")
        ' The URL is joined to "storage" with no separator, so sUrl must end in a slash; the
        ' unreachable-server test appends one for this reason.
        Call New CommonManager().ProfileSet("CONST", "StorageURL", sUrl & "storage", layout.Common("KDS_Constant.ini"))
    End Sub

    <Fact>
    Public Sub UpdateFileDownload_1_8_downloads_a_new_update_and_its_version_file_to_Download()
        Using layout As New TestLayout, server As New TestServer
            PointStorageAt(layout, server.Url)
            layout.ShipProgram("kaigo_d_v.ini")
            Dim download As String = layout.ProgramFolder("Download")
            server.Files("/storage/kaigosoft/skaigo100_d_v.ini") = CommonManager.IniEncoding.GetBytes("[Version]" & vbCrLf & "FILE=Update_D1010.exe" & vbCrLf)
            server.Files("/storage/kaigosoft/Update_D1010.exe") = {77, 90, 1, 2}

            Dim result As Integer = New KDS_BL_UPDATEFILEDOWNLOAD.UpdateFileDownloadManager().UpdateFileDownload(1, 8)

            ' In these tests, 1 means an update was downloaded, 0 means there was none and -1
            ' means a failure.
            Assert.Equal(1, result)
            '呼出元と同じく、バージョンファイルの FILE で更新プログラムを探す
            Dim sFile = New CommonManager().ProfileGet("Version", "FILE", "", Path.Combine(download, "skaigo100_d_v.ini"))
            ' The saved file must match the served bytes exactly.
            Assert.Equal(New Byte() {77, 90, 1, 2}, File.ReadAllBytes(Path.Combine(download, sFile)))
        End Using
    End Sub

    <Fact>
    Public Sub The_installed_update_is_no_update()
        Using layout As New TestLayout, server As New TestServer
            PointStorageAt(layout, server.Url)
            layout.ShipProgram("kaigo_d_v.ini")
            layout.ProgramFolder("Download")
            server.Files("/storage/kaigosoft/skaigo100_d_v.ini") = CommonManager.IniEncoding.GetBytes("[Version]" & vbCrLf & "FILE=Update_D1000.exe" & vbCrLf)

            Dim result As Integer = New KDS_BL_UPDATEFILEDOWNLOAD.UpdateFileDownloadManager().UpdateFileDownload(
                KDS_BL_UPDATEFILEDOWNLOAD.Enums.BlKind.Knz, KDS_DL_MANUAL.Enums.DlKind.Kds)

            ' When the served version file names Update_D1000.exe, the result is 0.
            Assert.Equal(0, result)
            ' Only the version file is requested, so the update executable is never fetched when
            ' there is nothing new.
            Assert.Equal({"/storage/kaigosoft/skaigo100_d_v.ini"}, server.Requested)
        End Using
    End Sub

    <Fact>
    Public Sub An_unreachable_server_returns_minus_1_and_logs()
        Using layout As New TestLayout
            ' No TestServer listens on this port, so the download cannot connect.
            PointStorageAt(layout, "http://127.0.0.1:" & TestServer.FreePort() & "/")
            layout.ShipProgram("kaigo_d_v.ini")
            layout.ProgramFolder("Download")

            Dim result As Integer = New KDS_BL_UPDATEFILEDOWNLOAD.UpdateFileDownloadManager().UpdateFileDownload(1, 8)

            Assert.Equal(-1, result)
            ' A failure must write exactly one new log.
            Assert.Single(layout.NewLogs())
        End Using
    End Sub

End Class
