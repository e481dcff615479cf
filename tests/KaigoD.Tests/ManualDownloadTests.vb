Imports System.IO
Imports System.Text
Imports Xunit

Public Class ManualDownloadTests

    ''' <summary>
    ''' Two keys share manual_1.pdf, so the download must fetch each distinct file name once.
    ''' </summary>
    Private Const KOUSEI As String =
        "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf &
        "<マニュアル構成>" & vbCrLf &
        "  <マニュアル キー=""MN00""><ファイル名>manual_0.pdf</ファイル名><ページ番号>1</ページ番号></マニュアル>" & vbCrLf &
        "  <マニュアル キー=""MN01""><ファイル名>manual_1.pdf</ファイル名><ページ番号>3</ページ番号></マニュアル>" & vbCrLf &
        "  <マニュアル キー=""BT06""><ファイル名>manual_1.pdf</ファイル名><ページ番号>12</ページ番号></マニュアル>" & vbCrLf &
        "</マニュアル構成>" & vbCrLf

    <Fact>
    Public Sub ManualDownload_downloads_the_pdfs_the_server_composition_file_names_into_Manual()
        Using layout As New TestLayout, server As New TestServer
            UpdateFileDownloadTests.PointStorageAt(layout, server.Url)
            Dim manual As String = layout.ProgramFolder("Manual")
            server.Files("/storage/kaigosoft/kaigo100_d_mk.xml") = Encoding.UTF8.GetBytes(KOUSEI)
            server.Files("/storage/kaigosoft/manual_0.pdf") = Encoding.ASCII.GetBytes("%PDF-0")
            server.Files("/storage/kaigosoft/manual_1.pdf") = Encoding.ASCII.GetBytes("%PDF-1")

            Dim result As Integer = New KDS_BL_MANUALDOWNLOAD.ManualDownloadManager().ManualDownload(
                KDS_BL_MANUALDOWNLOAD.Enums.BlKind.Knz, KDS_DL_MANUAL.Enums.DlKind.Kds)

            ' 1 means every PDF was fetched, and the composition file is then stored byte for
            ' byte.
            Assert.Equal(1, result)
            Assert.Equal("%PDF-0", File.ReadAllText(Path.Combine(manual, "manual_0.pdf")))
            Assert.Equal("%PDF-1", File.ReadAllText(Path.Combine(manual, "manual_1.pdf")))
            Assert.Equal(KOUSEI, File.ReadAllText(Path.Combine(manual, "kaigo100_d_mk.xml")))
            ' manual_1.pdf is requested once even though two manual entries name it.
            Assert.Single(server.Requested, "/storage/kaigosoft/manual_1.pdf")
        End Using
    End Sub

    <Fact>
    Public Sub A_pdf_missing_on_the_server_keeps_the_old_composition_file()
        Using layout As New TestLayout, server As New TestServer
            UpdateFileDownloadTests.PointStorageAt(layout, server.Url)
            Dim manual As String = layout.ProgramFolder("Manual")
            File.WriteAllText(Path.Combine(manual, "kaigo100_d_mk.xml"), "<old/>")
            server.Files("/storage/kaigosoft/kaigo100_d_mk.xml") = Encoding.UTF8.GetBytes(KOUSEI)
            server.Files("/storage/kaigosoft/manual_0.pdf") = Encoding.ASCII.GetBytes("%PDF-0")

            ' Plain integers are passed where the first test uses the enum values.
            Dim result As Integer = New KDS_BL_MANUALDOWNLOAD.ManualDownloadManager().ManualDownload(1, 1)

            ' manual_1.pdf is absent on the server, so the result is -1, the old composition file
            ' is kept and a single log is written.
            Assert.Equal(-1, result)
            Assert.Equal("<old/>", File.ReadAllText(Path.Combine(manual, "kaigo100_d_mk.xml")))
            Assert.Single(layout.NewLogs())
        End Using
    End Sub

End Class
