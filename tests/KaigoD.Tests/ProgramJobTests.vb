Imports System.IO
Imports System.Windows.Forms
Imports KDS_DL_COMMON
Imports Xunit

''' <summary>
''' The program's jobs as its user starts them: from its start, its menus, toolbar and lists.
''' </summary>
Public Class ProgramJobTests

    ' The settings the program ships in Common\, with the home page's top on the test's server.
    Private Shared Sub ShipSettings(ByVal ui As ProgramUi, Optional ByVal server As TestServer = Nothing)
        ui.Layout.Ship("KDS_Constant.ini", "KDS_Config.ini", "KDS_Browser.ini", "KDS_BrowserConfig.ini")
        If server IsNot Nothing Then
            Dim cm As New CommonManager
            cm.ProfileSet("CONST", "KaigoHelpURL_TOP", server.Url & "help/index.html", ui.Layout.Common("KDS_Constant.ini"))
            cm.ProfileSet("CONST", "StorageURL", server.Url & "storage", ui.Layout.Common("KDS_Constant.ini"))
        End If
    End Sub

    <Fact>
    Public Sub Start_asks_for_the_serial_number_tells_a_changed_home_page_and_shows_the_main_window()
        Using ui As New ProgramUi, server As New TestServer
            ShipSettings(ui, server)
            server.Files("/help/index.html") = Text.Encoding.ASCII.GetBytes("<html></html>")
            server.LastModified = New DateTime(2026, 11, 3, 9, 30, 0, DateTimeKind.Utc)
            Dim user = ui.AddUser()
            ui.Layout.WriteFile(Path.Combine(Application.StartupPath, "Kaigo_D.ini"), "[LAST]" & vbCrLf & "DEBUGLOG=ON" & vbCrLf)

            Kaigo_D.MDZ00000.Main()

            Assert.Equal({"FDZ10001", "FDA01001"}, ui.Shown.Select(Function(s) s.Substring(0, s.IndexOf(":"c))))
            Assert.True(CommonGlobalObject.Gb_DebugLog)
            Assert.Equal("xdg-open" & vbTab & "http://127.0.0.1:8080/help/notice.html", ui.Layout.Opened())
            ' the main window chose the user and kept it on close
            Assert.Equal(user.UserID, New CommonManager().ProfileGet("LAST", "JIGYOSHO", "", NORVERO.PDZ10000.Gs_InitialININame))
            CommonGlobalObject.Gb_DebugLog = False
        End Using
    End Sub

    <Fact>
    Public Sub Quit_closes_the_main_window_and_keeps_its_settings()
        Using ui As New ProgramUi
            Dim user = ui.AddUser()
            Dim f = ui.Main()
            f.rdoThreeMonth.Checked = True

            ui.Click(f, "mnuTerm")

            Assert.False(f.Visible)
            Dim cm As New CommonManager
            Assert.Equal(user.UserID, cm.ProfileGet("LAST", "JIGYOSHO", "", NORVERO.PDZ10000.Gs_InitialININame))
            Assert.Equal(CStr(f.Width), cm.ProfileGet("POSITION", "WIDTH", "", NORVERO.PDZ10000.Gs_InitialININame))
            Assert.Equal("3", cm.ProfileGet("CONFIG", "REFINE", "", Path.Combine(Application.StartupPath, "..", "Application", "kaigo_d_s.ini")))
        End Using
    End Sub

    <Fact>
    Public Sub Closing_is_refused_while_receiving_and_a_due_backup_is_offered()
        Using ui As New ProgramUi
            ui.AddUser()
            Dim f = ui.Main()
            NORVERO.PDZ10000.Gb_AutoRcvFlg = True
            Try
                f.Close()
                ui.Pump()
            Finally
                NORVERO.PDZ10000.Gb_AutoRcvFlg = False
            End Try
            Assert.True(f.Visible)
            Call New CommonManager().ProfileSet("BACKUP", "BACKUPDATE", "20200101", Path.Combine(Application.StartupPath, "..", "Application", "kaigo_d_s.ini"))
            ui.Answer("FDS09003", Sub(d) d.DialogResult = DialogResult.No)

            f.Close()
            ui.Pump()

            Assert.Equal({"WD0901", "FDS09003"}, ui.Shown.Select(Function(s) s.Substring(0, s.IndexOf(":"c))))
            Assert.False(f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub The_help_menu_opens_the_QA_page_the_home_page_the_manual_and_the_version()
        Using ui As New ProgramUi
            ShipSettings(ui)
            ui.AddUser()
            Dim sManual = Path.Combine(CommonGlobalObject.PATH_KAIGO_D, "Manual")
            Dim bCreated = Not Directory.Exists(sManual)
            Directory.CreateDirectory(sManual)
            File.Copy(Path.Combine(TestLayout.Repository, "stubs", "www", "storage", "kaigosoft", "kaigo100_d_mk.xml"), Path.Combine(sManual, "kaigo100_d_mk.xml"), True)
            File.WriteAllText(Path.Combine(sManual, "manual_d.pdf"), "%PDF")
            Try
                Dim f = ui.Main()

                ui.Click(f, "mnuQAOpen")
                ui.Click(f, "mnuNotificationOpen")
                ui.Click(f, "mnuManualOpen3")
                ui.Click(f, "mnuVersion")

                Assert.Equal({"xdg-open" & vbTab & "http://127.0.0.1:8080/help/faq_d.html",
                              "xdg-open" & vbTab & "http://127.0.0.1:8080/help/notice.html",
                              "AcroRd32" & vbTab & Application.StartupPath & "\..\Manual\manual_d.pdf" & vbTab & "4"},
                             ui.Layout.Opened(3).Split(CChar(vbLf)))
                Assert.Equal({"FDS90000: バージョン情報"}, ui.Shown)
            Finally
                If bCreated Then Directory.Delete(sManual, True)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Send_sends_the_chosen_claim_file_and_lists_its_result()
        Using ui As New ProgramUi
            ShipSettings(ui)
            Dim user = ui.AddUser()
            Dim sCsv = Path.Combine(ui.Layout.WorkFolder, "seikyu.csv")
            File.WriteAllText(sCsv, "1,2,3")
            Dim f = ui.Main()
            ui.ChooseFiles(sCsv)

            ui.Click(f, "btnSend")

            Dim claim = Assert.Single(DataSendManagerTests.ServerClaims(ui.Layout))
            Assert.Equal("seikyu.csv", claim.Value("soshinFileName"))
            ui.SelectNode(f, "送信結果")
            Assert.Equal({"seikyu.csv", "送信完了", claim.Key}, {f.lsvInfo.Items(0).SubItems(3).Text, f.lsvInfo.Items(0).SubItems(4).Text, f.lsvInfo.Items(0).SubItems(8).Text})
        End Using
    End Sub

    <Fact>
    Public Sub Receive_brings_the_claims_statuses_into_the_result_box()
        Using ui As New ProgramUi
            ShipSettings(ui)
            Dim user = ui.AddUser()
            DataReceiveManagerTests.SetClaim(ui.Layout, "20240501000001", "jigyoshoNo", user.JigyosyoNo, "shoriTaishoNengetsu", "202405", "kihonStatusCode", "5C03", "subStatusCode", "0")
            Dim f = ui.Main()

            ui.Click(f, "btnRecieve")

            Assert.Equal({"ID3001"}, ui.Shown.Select(Function(s) s.Substring(0, s.IndexOf(":"c))))
            Assert.Equal("送信結果（1）", f.sstInfo.Nodes(0).Nodes(0).Text)
            ui.SelectNode(f, "送信結果")
            Assert.Equal({"20240501000001", "受付中"}, {f.lsvInfo.Items(0).SubItems(8).Text, f.lsvInfo.Items(0).SubItems(4).Text})
        End Using
    End Sub

    <Fact>
    Public Sub Cancel_asks_then_sends_the_cancel_of_the_chosen_claim()
        Using ui As New ProgramUi
            ShipSettings(ui)
            Dim user = ui.AddUser()
            Dim sCsv = Path.Combine(ui.Layout.WorkFolder, "seikyu.csv")
            File.WriteAllText(sCsv, "1,2,3")
            Call New KDS_BL_SEND.DataSendManager().DataSend(user, sCsv & ",", "1.0.0", 1, False)
            Dim f = ui.Main()
            ui.SelectNode(f, "送信結果")
            ui.SelectRow(f, 0)

            ui.Click(f, "btnSendCancel")

            Assert.Equal({"QD2101"}, ui.Shown.Select(Function(s) s.Substring(0, s.IndexOf(":"c))))
            Dim claim = Assert.Single(DataSendManagerTests.ServerClaims(ui.Layout))
            Assert.Equal("2", claim.Value("subStatusCode"))
            Assert.Equal({"取消依頼", "上記データ取消", "取消依頼"}, {f.lsvInfo.Items(0).SubItems(7).Text, f.lsvInfo.Items(1).SubItems(3).Text, f.lsvInfo.Items(1).SubItems(4).Text})
        End Using
    End Sub

    <Fact>
    Public Sub The_connection_test_sends_KE99TEST_csv()
        Using ui As New ProgramUi
            ShipSettings(ui)
            ui.Layout.ShipProgram("KE99TEST.csv")
            ui.AddUser()
            Dim f = ui.Main()

            ui.Click(f, "mnuConnectTest")

            Assert.Equal({"QD2201"}, ui.Shown.Select(Function(s) s.Substring(0, s.IndexOf(":"c))))
            Assert.Equal("KE99TEST.csv", Assert.Single(DataSendManagerTests.ServerClaims(ui.Layout)).Value("soshinFileName"))
        End Using
    End Sub

    <Fact>
    Public Sub The_manual_update_downloads_the_manuals()
        Using ui As New ProgramUi, server As New TestServer
            ShipSettings(ui, server)
            Dim sStore = Path.Combine(TestLayout.Repository, "stubs", "www", "storage", "kaigosoft")
            server.Files("/storage/kaigosoft/kaigo100_d_mk.xml") = File.ReadAllBytes(Path.Combine(sStore, "kaigo100_d_mk.xml"))
            server.Files("/storage/kaigosoft/manual_d.pdf") = File.ReadAllBytes(Path.Combine(sStore, "manual_d.pdf"))
            ui.AddUser()
            Dim sManual = Path.Combine(CommonGlobalObject.PATH_KAIGO_D, "Manual")
            Dim f = ui.Main()
            Try
                ui.Click(f, "mnuManualDownLoad")

                Assert.True(File.Exists(Path.Combine(sManual, "manual_d.pdf")))
                Assert.True(File.Exists(Path.Combine(sManual, "kaigo100_d_mk.xml")))
            Finally
                If Directory.Exists(sManual) Then Directory.Delete(sManual, True)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub The_program_update_downloads_a_newer_installer_and_starts_it()
        Using ui As New ProgramUi, server As New TestServer
            ShipSettings(ui, server)
            ui.Layout.ShipProgram("kaigo_d_v.ini")
            ' the newer installer: a program that records that it was started
            server.Files("/storage/kaigosoft/skaigo100_d_v.ini") = Text.Encoding.ASCII.GetBytes("[Version]" & vbCrLf & "FILE=Update_D2000.exe" & vbCrLf)
            server.Files("/storage/kaigosoft/Update_D2000.exe") = File.ReadAllBytes(Path.Combine(TestLayout.Repository, "stubs", "bin", "StubBrowser.exe"))
            ui.AddUser()
            Dim sDownload = Path.Combine(CommonGlobalObject.PATH_KAIGO_D, "Download")
            Dim f = ui.Main()
            Try
                ui.Click(f, "mnuPgDownLoad")

                Assert.True(File.Exists(Path.Combine(sDownload, "Update_D2000.exe")))
                Assert.StartsWith("StubBrowser", ui.Layout.Opened())
            Finally
                If Directory.Exists(sDownload) Then Directory.Delete(sDownload, True)
            End Try
        End Using
    End Sub

End Class
