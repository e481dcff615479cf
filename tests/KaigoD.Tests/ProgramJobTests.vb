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
        ' Copies the four shipped ini files into Common before any settings are changed below.
        ui.Layout.Ship("KDS_Constant.ini", "KDS_Config.ini", "KDS_Browser.ini", "KDS_BrowserConfig.ini")
        If server IsNot Nothing Then
            Dim cm As New CommonManager
            ' With a server, the help top and the storage URLs are pointed at it. The home-page
            ' check and the downloads then reach that server.
            cm.ProfileSet("CONST", "KaigoHelpURL_TOP", server.Url & "help/index.html", ui.Layout.Common("KDS_Constant.ini"))
            cm.ProfileSet("CONST", "StorageURL", server.Url & "storage", ui.Layout.Common("KDS_Constant.ini"))
        End If
    End Sub

    <Fact>
    Public Sub Start_asks_for_the_serial_number_tells_a_changed_home_page_and_shows_the_main_window()
        Using ui As New ProgramUi, server As New TestServer
            ShipSettings(ui, server)
            ' The help top is served with a Last-Modified value. The test expects the start to
            ' open help/notice.html as a result.
            server.Files("/help/index.html") = Text.Encoding.ASCII.GetBytes("<html></html>")
            server.LastModified = New DateTime(2026, 11, 3, 9, 30, 0, DateTimeKind.Utc)
            Dim user = ui.AddUser()
            ' Kaigo_D.ini beside the program turns on DEBUGLOG, which the test checks through
            ' Gb_DebugLog.
            ui.Layout.WriteFile(Path.Combine(Application.StartupPath, "Kaigo_D.ini"), "[LAST]" & vbCrLf & "DEBUGLOG=ON" & vbCrLf)
            ' the main window is closed once its start (manual download, start-up receive) has ended (closing before it is refused)
            ui.Answer("FDA01001", Sub(f) f.BeginInvoke(Sub()
                                                           ui.WaitForBackgroundWork()
                                                           f.DialogResult = DialogResult.Cancel
                                                       End Sub))

            ' Main runs the whole start on this thread and returns once the main window closes.
            Kaigo_D.MDZ00000.Main()

            ' The serial-number window is shown first, then the main window, with nothing in
            ' between.
            Assert.Equal({"FDZ10001", "FDA01001"}, ui.Shown.Select(Function(s) s.Substring(0, s.IndexOf(":"c))))
            Assert.True(CommonGlobalObject.Gb_DebugLog)
            Assert.Equal("xdg-open" & vbTab & "http://127.0.0.1:8080/help/notice.html", ui.Layout.Opened())
            ' the main window chose the user and kept it on close
            Assert.Equal(user.UserID, New CommonManager().ProfileGet("LAST", "JIGYOSHO", "", NORVERO.PDZ10000.Gs_InitialININame))
            ' Gb_DebugLog is shared state, so it is reset here; later tests then do not run with
            ' debug logging on.
            CommonGlobalObject.Gb_DebugLog = False
        End Using
    End Sub

    <Fact>
    Public Sub Quit_closes_the_main_window_and_keeps_its_settings()
        Using ui As New ProgramUi
            Dim user = ui.AddUser()
            Dim f = ui.Main()
            ' The three-month filter chosen here is expected as REFINE "3" in kaigo_d_s.ini after
            ' quitting.
            f.rdoThreeMonth.Checked = True

            ui.Click(f, "mnuTerm")

            Assert.False(f.Visible)
            Dim cm As New CommonManager
            Assert.Equal(user.UserID, cm.ProfileGet("LAST", "JIGYOSHO", "", NORVERO.PDZ10000.Gs_InitialININame))
            ' Quitting saves the window's width under POSITION in the same initial ini that holds
            ' the last user.
            Assert.Equal(CStr(f.Width), cm.ProfileGet("POSITION", "WIDTH", "", NORVERO.PDZ10000.Gs_InitialININame))
            Assert.Equal("3", cm.ProfileGet("CONFIG", "REFINE", "", Path.Combine(Application.StartupPath, "..", "Application", "kaigo_d_s.ini")))
        End Using
    End Sub

    <Fact>
    Public Sub Closing_is_refused_while_receiving_and_a_due_backup_is_offered()
        Using ui As New ProgramUi
            ui.AddUser()
            Dim f = ui.Main()
            ' Gb_AutoRcvFlg is shared state. Finally clears it even if Close throws, so later
            ' tests are not left unable to close.
            NORVERO.PDZ10000.Gb_AutoRcvFlg = True
            Try
                f.Close()
                ui.Pump()
            Finally
                NORVERO.PDZ10000.Gb_AutoRcvFlg = False
            End Try
            ' The window is still visible, so the close was refused.
            Assert.True(f.Visible)
            ' A backup date long past makes a backup due. The offer (FDS09003) is answered No, so
            ' the close goes ahead.
            Call New CommonManager().ProfileSet("BACKUP", "BACKUPDATE", "20200101", Path.Combine(Application.StartupPath, "..", "Application", "kaigo_d_s.ini"))
            ui.Answer("FDS09003", Sub(d) d.DialogResult = DialogResult.No)

            f.Close()
            ui.Pump()

            ' WD0901 comes from the refused close, then the backup offer FDS09003, with no other
            ' window or message.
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
            ' bCreated records whether this test made Manual, so Finally deletes it only in that
            ' case.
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

                ' Opened(3) returns the last three launches joined by line feeds. The manual's
                ' launch has a third field, "4", as recorded.
                Assert.Equal({"xdg-open" & vbTab & "http://127.0.0.1:8080/help/faq_d.html",
                              "xdg-open" & vbTab & "http://127.0.0.1:8080/help/notice.html",
                              "AcroRd32" & vbTab & Application.StartupPath & "\..\Manual\manual_d.pdf" & vbTab & "4"},
                             ui.Layout.Opened(3).Split(CChar(vbLf)))
                ' The version item shows only the FDS90000 window, and no message.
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
            ' The file dialog that the send opens will answer with sCsv.
            ui.ChooseFiles(sCsv)

            ui.Click(f, "btnSend")

            ' The server must hold exactly one claim. Its Key is the claim number, which appears
            ' in the list below.
            Dim claim = Assert.Single(DataSendManagerTests.ServerClaims(ui.Layout))
            Assert.Equal("seikyu.csv", claim.Value("soshinFileName"))
            ui.SelectNode(f, "送信結果")
            ' Row 0's columns 3, 4 and 8 hold the file name, the status and the claim number.
            Assert.Equal({"seikyu.csv", "送信完了", claim.Key}, {f.lsvInfo.Items(0).SubItems(3).Text, f.lsvInfo.Items(0).SubItems(4).Text, f.lsvInfo.Items(0).SubItems(8).Text})
        End Using
    End Sub

    <Fact>
    Public Sub Receive_brings_the_claims_statuses_into_the_result_box()
        Using ui As New ProgramUi
            ShipSettings(ui)
            Dim user = ui.AddUser()
            ' The server holds one claim for this office, with status codes 5C03 and 0. Receiving
            ' lists it as 受付中.
            DataReceiveManagerTests.SetClaim(ui.Layout, "20240501000001", "jigyoshoNo", user.JigyosyoNo, "shoriTaishoNengetsu", "202405", "kihonStatusCode", "5C03", "subStatusCode", "0")
            Dim f = ui.Main()

            ui.Click(f, "btnRecieve")

            Assert.Equal({"ID3001"}, ui.Shown.Select(Function(s) s.Substring(0, s.IndexOf(":"c))))
            ' The first user node's first child shows the received count in its text: one claim.
            Assert.Equal("送信結果（1）", f.sstInfo.Nodes(0).Nodes(0).Text)
            ui.SelectNode(f, "送信結果")
            Assert.Equal({"20240501000001", "受付中"}, {f.lsvInfo.Items(0).SubItems(8).Text, f.lsvInfo.Items(0).SubItems(4).Text})
        End Using
    End Sub

    ' An announcement on the claims server for a user (oshirase.txt 名前=値, and its body).
    Private Shared Sub Announce(ByVal ui As ProgramUi, ByVal sUserId As String, ByVal sNo As String, ByVal sBody As String, ByVal ParamArray values() As String)
        ' The server folder layout is users\<id>\oshirase\<no>, holding oshirase.txt and
        ' naiyo.txt.
        Dim sFolder = Path.Combine(ui.Layout.ServerFolder, "users", sUserId, "oshirase", sNo)
        Directory.CreateDirectory(sFolder)
        ' Every announcement is written with kidoku=0. A later test expects kidoku=1 after a
        ' receive.
        File.WriteAllLines(Path.Combine(sFolder, "oshirase.txt"), values.Concat({"kidoku=0"}))
        File.WriteAllText(Path.Combine(sFolder, "naiyo.txt"), sBody)
    End Sub

    <Fact>
    Public Sub A_received_contact_document_shows_its_Japanese_body()
        Using ui As New ProgramUi
            ShipSettings(ui)
            Dim user = ui.AddUser()
            Announce(ui, user.UserID, "0001", "本文その1 です。" & vbCrLf & "二行目", "title=停止のお知らせ", "updateTime=20240501100000")
            Dim f = ui.Main()

            ui.Click(f, "btnRecieve")
            ui.SelectNode(f, "連絡文書")
            ui.SelectRow(f, 0)

            ' The body must arrive with its Japanese text and its CRLF line break intact.
            Assert.Equal("本文その1 です。" & vbCrLf & "二行目", f.txt_Guide.Text)
        End Using
    End Sub

    <Fact>
    Public Sub An_agent_added_in_the_user_settings_receives_announcements_for_itself_and_for_its_office()
        Using ui As New ProgramUi
            ShipSettings(ui)
            Dim sDigits = (Guid.NewGuid().GetHashCode() And &H7FFFFFFF).ToString("0000000000").Substring(0, 8)
            Dim sAgent = "HD13" & sDigits, sOffice = "13" & sDigits, sPassword = "pw" & sDigits
            Directory.CreateDirectory(Path.Combine(ui.Layout.ServerFolder, "users", sAgent))
            ' The server's password.txt must match the password entered in the user settings
            ' below.
            File.WriteAllText(Path.Combine(ui.Layout.ServerFolder, "users", sAgent, "password.txt"), sPassword)
            Announce(ui, sAgent, "0001", "代理人宛", "title=代理人へのお知らせ", "updateTime=20240501100000")
            ' The second announcement is addressed to the office through soshinSakiJigyoshoNo, so
            ' it is listed under the office's node.
            Announce(ui, sAgent, "0002", "事業所宛", "title=事業所へのお知らせ", "updateTime=20240502100000", "soshinSakiJigyoshoNo=" & sOffice)
            Dim sAgentJigyosyo = Path.Combine(CommonGlobalObject.PATH_CONFIG, CommonGlobalObject.DAIRININ_JIGYOSYO_XML_FILE)
            Dim bAgentJigyosyo = File.Exists(sAgentJigyosyo)
            Dim lists = 0
            ui.Answer("FDA02001", Sub(d)
                                      lists += 1
                                      ' lists counts FDA02001 openings over two mnuUserSetting
                                      ' clicks. The 1st opening clicks _cmdEdit_0 and the 3rd
                                      ' selects the agent and clicks _cmdEdit_2. Every other
                                      ' opening clicks _cmdEdit_3.
                                      Dim button = If(lists = 1, CType(d, Kaigo_D.FDA02001)._cmdEdit_0, If(lists = 3, CType(d, Kaigo_D.FDA02001)._cmdEdit_2, CType(d, Kaigo_D.FDA02001)._cmdEdit_3))
                                      If lists = 3 Then CType(d, Kaigo_D.FDA02001).lsvUser.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = sAgent).Selected = True
                                      d.BeginInvoke(New Action(AddressOf button.PerformClick))
                                  End Sub)
            ui.Answer("FDA02003", Sub(d)
                                      Dim edit = CType(d, Kaigo_D.FDA02003)
                                      ' Fields are filled only while lists is 1; any later
                                      ' settings dialog is confirmed with OK as it is.
                                      If lists = 1 Then
                                          edit.txtUserId_i.Text = sAgent
                                          ProgramUi.Invoke(edit, "txtUserId_i_KeyUp", edit.txtUserId_i, New KeyEventArgs(Keys.D4))
                                          edit.JigyosyoNo.Text = sOffice
                                          edit.cmdJigyosyoAdd.PerformClick()
                                          edit.chkSilentMode.Checked = True
                                          edit.txtPassWord_i.Text = sPassword
                                      End If
                                      d.BeginInvoke(New Action(AddressOf edit.cmdOK.PerformClick))
                                  End Sub)
            Dim f = ui.Main()
            Try
                ui.Click(f, "mnuUserSetting")
                ' The agent is selected and messages are pumped, so the change handler runs before
                ' the receive.
                f.cmbJigyosyo.SelectedItem = sAgent
                ui.Pump()

                ui.Click(f, "btnRecieve")

                Assert.Equal({"ID3001"}, ui.Shown.Where(Function(s) Not s.StartsWith("FDA020")).Select(Function(s) s.Substring(0, s.IndexOf(":"c))))
                ' Top-level nodes are named by ID, the agent first and then its office, and each
                ' holds one 連絡文書.
                Assert.Equal({sAgent, sOffice}, f.sstInfo.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Name))
                Assert.All(f.sstInfo.Nodes.Cast(Of TreeNode)(), Sub(n) Assert.Equal("連絡文書（1）", n.Nodes("連絡文書").Text))
                ui.SelectNode(f, "連絡文書")
                ui.SelectRow(f, 0)
                ' The selected 連絡文書 list shows the announcement addressed to the agent itself.
                Assert.Equal("代理人宛", f.txt_Guide.Text)
                ' Both announcements were marked read on the server by the receive.
                Assert.All({"0001", "0002"}, Sub(n) Assert.Contains("kidoku=1", File.ReadAllLines(Path.Combine(ui.Layout.ServerFolder, "users", sAgent, "oshirase", n, "oshirase.txt"))))

                ' deleting the agent removes its own mailbox
                ui.Click(f, "mnuUserSetting")
                Assert.False(Directory.Exists(Path.Combine(CommonGlobalObject.PATH_MAILBOX, sAgent)))
            Finally
                File.Delete(Path.Combine(CommonGlobalObject.PATH_CONFIG, sAgent))
                If Not bAgentJigyosyo Then File.Delete(sAgentJigyosyo)
                For Each sFolder In {sAgent, sOffice}
                    If Directory.Exists(Path.Combine(CommonGlobalObject.PATH_MAILBOX, sFolder)) Then Directory.Delete(Path.Combine(CommonGlobalObject.PATH_MAILBOX, sFolder), True)
                Next
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Cancel_asks_then_sends_the_cancel_of_the_chosen_claim()
        Using ui As New ProgramUi
            ShipSettings(ui)
            Dim user = ui.AddUser()
            Dim sCsv = Path.Combine(ui.Layout.WorkFolder, "seikyu.csv")
            File.WriteAllText(sCsv, "1,2,3")
            ' The claim is sent directly through DataSendManager, so the list already has a row to
            ' cancel.
            Call New KDS_BL_SEND.DataSendManager().DataSend(user, sCsv & ",", "1.0.0", 1, False)
            Dim f = ui.Main()
            ui.SelectNode(f, "送信結果")
            ui.SelectRow(f, 0)

            ui.Click(f, "btnSendCancel")

            ' QD2101 is the question asked before the cancel is sent.
            Assert.Equal({"QD2101"}, ui.Shown.Select(Function(s) s.Substring(0, s.IndexOf(":"c))))
            Dim claim = Assert.Single(DataSendManagerTests.ServerClaims(ui.Layout))
            ' After the cancel, the server's claim has subStatusCode "2".
            Assert.Equal("2", claim.Value("subStatusCode"))
            ' Row 0's column 7 becomes 取消依頼, and a new row 1 describes the cancel with 上記データ取消 and
            ' 取消依頼.
            Assert.Equal({"取消依頼", "上記データ取消", "取消依頼"}, {f.lsvInfo.Items(0).SubItems(7).Text, f.lsvInfo.Items(1).SubItems(3).Text, f.lsvInfo.Items(1).SubItems(4).Text})
        End Using
    End Sub

    <Fact>
    Public Sub The_connection_test_sends_KE99TEST_csv()
        Using ui As New ProgramUi
            ShipSettings(ui)
            ' KE99TEST.csv is placed beside the program, and the connection test sends it after
            ' the QD2201 question.
            ui.Layout.ShipProgram("KE99TEST.csv")
            ui.AddUser()
            Dim f = ui.Main()

            ui.Click(f, "mnuConnectTest")

            Assert.Equal({"QD2201"}, ui.Shown.Select(Function(s) s.Substring(0, s.IndexOf(":"c))))
            Assert.Equal("KE99TEST.csv", Assert.Single(DataSendManagerTests.ServerClaims(ui.Layout)).Value("soshinFileName"))
        End Using
    End Sub

    <Fact>
    Public Sub The_start_and_the_manual_update_download_the_manuals()
        Using ui As New ProgramUi, server As New TestServer
            ShipSettings(ui, server)
            Dim sStore = Path.Combine(TestLayout.Repository, "stubs", "www", "storage", "kaigosoft")
            server.Files("/storage/kaigosoft/kaigo100_d_mk.xml") = File.ReadAllBytes(Path.Combine(sStore, "kaigo100_d_mk.xml"))
            server.Files("/storage/kaigosoft/manual_d.pdf") = File.ReadAllBytes(Path.Combine(sStore, "manual_d.pdf"))
            ui.AddUser()
            Dim sManual = Path.Combine(CommonGlobalObject.PATH_KAIGO_D, "Manual")
            ' Manual is removed so the start itself has to download both files.
            If Directory.Exists(sManual) Then Directory.Delete(sManual, True)
            ' the start downloads them beside the start-up receive
            Dim f = ui.Main()
            Try
                Assert.True(File.Exists(Path.Combine(sManual, "kaigo100_d_mk.xml")))
                Assert.True(File.Exists(Path.Combine(sManual, "manual_d.pdf")))
                ' Manual is deleted again, so the manual update must download both files anew.
                Directory.Delete(sManual, True)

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
                ' The record starting with StubBrowser shows that the downloaded program was
                ' started.
                Assert.StartsWith("StubBrowser", ui.Layout.Opened())
            Finally
                ' The Download folder is removed whether the asserts pass or fail.
                If Directory.Exists(sDownload) Then Directory.Delete(sDownload, True)
            End Try
        End Using
    End Sub

End Class
