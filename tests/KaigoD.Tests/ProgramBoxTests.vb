Imports System.IO
Imports System.IO.Compression
Imports System.Windows.Forms
Imports KDS_DL_COMMON
Imports KDS_DL_DENSOKANRIXML
Imports Xunit

''' <summary>
''' The program's jobs on the boxes' rows: trash, re-unpacking a notice, attachments; and the user settings.
''' </summary>
Public Class ProgramBoxTests

    ''' <summary>
    ''' Each name becomes a CSV in the work folder and is sent through DataSendManager for this
    ''' user. The sent rows are then read back with SearchList(…, False); the trash test reads the
    ''' trash with True.
    ''' </summary>
    Private Shared Function Sent(ByVal ui As ProgramUi, ByVal user As KDS_DL_USERINFO.UserInfoEntity, ByVal ParamArray names() As String) As List(Of DataSendXmlSendDataEntity)
        For Each sName In names
            Dim sCsv = Path.Combine(ui.Layout.WorkFolder, sName)
            File.WriteAllText(sCsv, "1,2,3")
            ' The file path is passed with a trailing comma, as a one-item list in the form
            ' DataSend takes.
            Call New KDS_BL_SEND.DataSendManager().DataSend(user, sCsv & ",", "1.0.0", 1, False)
        Next
        Return New DataSendXmlSendData(user.UserID).SearchList(Nothing, Nothing, False)
    End Function

    ''' <summary>A new user's sent claim (a.csv) whose inspection result holds these files (name, text); the result's folder.</summary>
    Private Shared Function SentWithResult(ByVal ui As ProgramUi, ByVal ParamArray files() As String) As String
        ' The ini files are shipped before the user is added and the claim is sent, so the send
        ' has its settings.
        ui.Layout.Ship("KDS_Constant.ini", "KDS_Config.ini", "KDS_Browser.ini", "KDS_BrowserConfig.ini")
        Dim user = ui.AddUser()
        Dim send = Sent(ui, user, "a.csv")(0)
        ' The inspection result folder sits under RegistAttach and is named by the claim's
        ' KaritoutatuNo.
        Dim sResult = Path.Combine(CommonGlobalObject.PATH_MAILBOX, user.UserID, "Attachment", "RegistAttach", send.KaritoutatuNo.Value)
        Directory.CreateDirectory(sResult)
        ' files alternates name and text, so the loop steps by 2. With an odd count, files(i + 1)
        ' would index past the end.
        For i = 0 To files.Length - 1 Step 2
            File.WriteAllText(Path.Combine(sResult, files(i)), files(i + 1))
        Next
        ' The folder is stored in TenkenReltFilePath and the row is updated, which ties the result
        ' to the sent claim. Tests that delete the folder afterwards leave this stored path in
        ' place.
        send.TenkenReltFilePath.Value = sResult
        Call New DataSendXmlSendData(user.UserID).Update(send)
        Return sResult
    End Function

    ''' <summary>Answers the user settings as a user adding one user does: 設定追加, the new user's settings (filled in here), OK, then 終了.</summary>
    Private Shared Sub AnswerAddUser(ByVal ui As ProgramUi, ByVal fill As Action(Of Kaigo_D.FDA02003))
        ' lists counts how often FDA02001 opens. The first time, _cmdEdit_0 is clicked; every
        ' later time, _cmdEdit_3.
        Dim lists = 0
        ui.Answer("FDA02001", Sub(d)
                                  lists += 1
                                  Dim button = If(lists = 1, CType(d, Kaigo_D.FDA02001)._cmdEdit_0, CType(d, Kaigo_D.FDA02001)._cmdEdit_3)
                                  ' BeginInvoke queues the click until the dialog's message loop
                                  ' runs, instead of clicking while the dialog is still being
                                  ' shown.
                                  d.BeginInvoke(New Action(AddressOf button.PerformClick))
                              End Sub)
        ui.Answer("FDA02003", Sub(d)
                                  Dim edit = CType(d, Kaigo_D.FDA02003)
                                  ' fill runs before OK is queued, so the caller's values are in
                                  ' the form when its OK handler runs.
                                  fill(edit)
                                  d.BeginInvoke(New Action(AddressOf edit.cmdOK.PerformClick))
                              End Sub)
    End Sub

    Private Shared Function Rows(ByVal f As Kaigo_D.FDA01001) As String()
        ' Returns the first-column text of each list row, in list order.
        Return f.lsvInfo.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
    End Function

    <Fact>
    Public Sub Trash_moves_rows_to_the_trash_puts_them_back_deletes_them_and_empties_it()
        Using ui As New ProgramUi
            ui.Layout.Ship("KDS_Constant.ini", "KDS_Config.ini", "KDS_Browser.ini", "KDS_BrowserConfig.ini")
            Dim user = ui.AddUser()
            ' Two claims are sent, so trashing row 0 leaves only the second claim's KaritoutatuNo
            ' in the list.
            Dim sends = Sent(ui, user, "a.csv", "b.csv")
            Dim f = ui.Main()
            ui.SelectNode(f, "送信結果")

            ui.SelectRow(f, 0)
            ui.Click(f, "btnTrash")
            Assert.Equal({sends(1).KaritoutatuNo.Value}, Rows(f))
            ui.SelectNode(f, "ゴミ箱")
            ' In ゴミ箱 the row's first column shows the box it came from, 送信結果, not the claim
            ' number.
            Assert.Equal({"送信結果"}, Rows(f))
            ui.SelectRow(f, 0)
            ' Returning the only trashed row to its box empties the trash list.
            ui.Click(f, "mReturnToOriginCont")
            Assert.Empty(Rows(f))

            ui.SelectNode(f, "送信結果")
            ui.SelectRow(f, 0)
            ui.Click(f, "btnTrash")
            ui.SelectNode(f, "ゴミ箱")
            ui.SelectRow(f, 0)
            ' This deletes just the selected trashed row. The next round trashes the remaining
            ' claim and empties the trash with no row selected.
            ui.Click(f, "mDeleteFromTrashCont")
            Assert.Empty(Rows(f))
            ui.SelectNode(f, "送信結果")
            ui.SelectRow(f, 0)
            ui.Click(f, "btnTrash")
            ui.SelectNode(f, "ゴミ箱")
            ui.Click(f, "mDeleteCont")

            Assert.Empty(Rows(f))
            ' Two confirmations appear, in the order the deletes were asked for: QD5002, then
            ' QD5001.
            Assert.Equal({"QD5002", "QD5001"}, ui.Shown.Select(Function(s) s.Substring(0, s.IndexOf(":"c))))
            ' Both searches are empty, so the claims are gone from the sent list and from the
            ' trash alike.
            Assert.Empty(New DataSendXmlSendData(user.UserID).SearchList(Nothing, Nothing, False))
            Assert.Empty(New DataSendXmlSendData(user.UserID).SearchList(Nothing, Nothing, True))
        End Using
    End Sub

    <Fact>
    Public Sub A_review_notice_is_unpacked_again_into_the_received_data()
        Using ui As New ProgramUi
            Dim user = ui.AddUser()
            Dim sAttach = Path.Combine(CommonGlobalObject.PATH_MAILBOX, user.UserID, "Attachment", "ResultAttach")
            Using archive = ZipFile.Open(Path.Combine(sAttach, "0000000001.zip"), ZipArchiveMode.Create)
                ' The entry keeps its folder path 202405/721 when unpacked; the test expects it
                ' under PATH_DATARCV\JigyosyoNo\202405\721.
                Using w As New StreamWriter(archive.CreateEntry("202405/721/kekka.pdf").Open())
                    w.Write("pdf")
                End Using
            End Using
            Dim notice As New DataResultXmlSinsaShiharaiEntity
            notice.Attr_No.Value = "0000000001"
            notice.Attr_YearMon.Value = "202405"
            ' FileName and FilePath together point at the zip written above.
            notice.FileName.Value = "0000000001.zip"
            notice.FilePath.Value = sAttach
            Call New DataResultXmlSinsaShiharai(user.UserID).Create(notice)
            Dim f = ui.Main()
            ui.SelectNode(f, "審査・支払")
            ui.SelectRow(f, 0)

            ui.Click(f, "mpReUnlhaCont")

            Assert.Equal("pdf", File.ReadAllText(Path.Combine(CommonGlobalObject.PATH_DATARCV, user.JigyosyoNo, "202405", "721", "kekka.pdf")))
            ' A single ID4001 message reports the re-unpack, and no other window or message
            ' appears.
            Assert.Equal({"ID4001"}, ui.Shown.Select(Function(s) s.Substring(0, s.IndexOf(":"c))))
        End Using
    End Sub

    <Fact>
    Public Sub Double_clicking_a_result_opens_its_arrival_confirmation_in_the_browser()
        Using ui As New ProgramUi
            Dim sResult = SentWithResult(ui, "到達確認.html", "<html></html>")
            Dim f = ui.Main()
            ui.SelectNode(f, "送信結果")
            ui.SelectRow(f, 0)

            ' ProgramUi.Invoke calls the private handler by name with the list as sender, as a
            ' double click on the selected row would.
            ProgramUi.Invoke(f, "lsvInfo_DoubleClick", f.lsvInfo, EventArgs.Empty)

            ' The arrival confirmation is joined to the folder with a backslash, then every
            ' separator becomes a slash to match the recorded launch.
            Assert.Equal("xdg-open" & vbTab & (sResult & "\到達確認.html").Replace("\", "/"), ui.Layout.Opened())
        End Using
    End Sub

    <Fact>
    Public Sub A_right_click_on_a_result_whose_inspection_folder_is_gone_leaves_the_error_items_off()
        Using ui As New ProgramUi
            ' The result's path is stored before its folder is deleted, so the row still points at
            ' a folder that no longer exists.
            Directory.Delete(SentWithResult(ui, "a_kekka.csv", "ok"), True)
            Dim f = ui.Main()
            ui.SelectNode(f, "送信結果")
            ui.SelectRow(f, 0)

            ' A right-button MouseUp is sent to the list by name, with the row already selected,
            ' to build its menu.
            ProgramUi.Invoke(f, "lsvInfo_MouseUp", f.lsvInfo, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))

            Assert.True(f.mResultDeleteCont.Enabled)
            ' With the folder gone, delete stays enabled and the error-text item is off.
            Assert.False(f.mErrtextCont.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Double_clicking_a_result_with_its_check_information_shows_it_in_FDA02004()
        Using ui As New ProgramUi
            Dim sResult = SentWithResult(ui, "a_kekka.csv", "ok", "TransmitInfo.xml", "<TransmitInfo/>")
            Dim shown As String = Nothing
            ui.Answer("FDA02004", Sub(d)
                                      ' _TransmitInfo_Path is private, so it is read by reflection
                                      ' before the dialog is closed at once. shown stays Nothing
                                      ' if FDA02004 never opens.
                                      shown = CStr(d.GetType().GetField("_TransmitInfo_Path", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(d))
                                      d.Close()
                                  End Sub)
            Dim f = ui.Main()
            ui.SelectNode(f, "送信結果")
            ui.SelectRow(f, 0)

            ProgramUi.Invoke(f, "lsvInfo_DoubleClick", f.lsvInfo, EventArgs.Empty)

            Assert.Equal(sResult & "\TransmitInfo.xml", shown)
        End Using
    End Sub

    <Fact>
    Public Sub User_settings_add_an_office_user_with_its_mailbox()
        Using ui As New ProgramUi
            ui.AddUser()
            Dim f = ui.Main()
            ' Only the user ID is filled in. The password is left empty, which the PASS check
            ' below expects as "".
            AnswerAddUser(ui, Sub(edit) edit.txtUserId_i.Text = "KJ131111111111")

            ui.Click(f, "mnuUserSetting")

            Dim sConfig = Path.Combine(CommonGlobalObject.PATH_CONFIG, "KJ131111111111")
            Dim sMailBox = Path.Combine(CommonGlobalObject.PATH_MAILBOX, "KJ131111111111")
            ' Finally removes the config file and mailbox even when an assert fails, so they do
            ' not carry over to later tests.
            Try
                Assert.Equal("", New CommonManager().ProfileGet("KJ131111111111", "PASS", "-", sConfig))
                Assert.True(File.Exists(Path.Combine(sMailBox, "DataSend.xml")))
                Assert.Contains("KJ131111111111", f.cmbJigyosyo.Items.Cast(Of String)())
            Finally
                File.Delete(sConfig)
                Directory.Delete(sMailBox, True)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Adding_an_agent_warns_of_any_of_its_offices_that_another_agent_uses_QD1002()
        Using ui As New ProgramUi
            ui.AddUser()
            ' Eight digits come from a random hash. It is masked to be non-negative, padded to ten
            ' digits and cut to its first eight, so each run uses new IDs. For example, 123 gives
            ' "0000000123", then "00000001".
            Dim sDigits = (Guid.NewGuid().GetHashCode() And &H7FFFFFFF).ToString("0000000000").Substring(0, 8)
            ' The new agent gets offices sShared and sOwn. The other agent, "HD14" plus the same
            ' digits, is registered below for sShared only.
            Dim sAgent = "HD13" & sDigits, sShared = "13" & sDigits, sOwn = "14" & sDigits
            Dim sAgentJigyosyo = Path.Combine(CommonGlobalObject.PATH_CONFIG, CommonGlobalObject.DAIRININ_JIGYOSYO_XML_FILE)
            ' This records whether the file existed, so cleanup deletes it only if this test
            ' created it.
            Dim bAgentJigyosyo = File.Exists(sAgentJigyosyo)
            ' another agent files for the shared office
            Call New AgentJigyosyoXml().SubSetAgentJigyosyoNo("HD14" & sDigits, New List(Of String) From {sShared})
            AnswerAddUser(ui, Sub(edit)
                                  edit.txtUserId_i.Text = sAgent
                                  ' Setting Text raises no key event, so the KeyUp handler is run
                                  ' by hand after the ID is typed.
                                  ProgramUi.Invoke(edit, "txtUserId_i_KeyUp", edit.txtUserId_i, New KeyEventArgs(Keys.D4))
                                  ' the shared office first: the office added last is the selected one
                                  For Each sOffice In {sShared, sOwn}
                                      edit.JigyosyoNo.Text = sOffice
                                      edit.cmdJigyosyoAdd.PerformClick()
                                  Next
                              End Sub)
            Dim f = ui.Main()
            Try
                ui.Click(f, "mnuUserSetting")

                ' The user list and settings windows (FDA020…) are filtered out, leaving QD1002 as
                ' the only message.
                Assert.Equal({"QD1002"}, ui.Shown.Where(Function(s) Not s.StartsWith("FDA020")).Select(Function(s) s.Substring(0, s.IndexOf(":"c))))
            Finally
                File.Delete(Path.Combine(CommonGlobalObject.PATH_CONFIG, sAgent))
                For Each sUser In {sAgent, "HD14" & sDigits}
                    ' Giving both agents an empty office list clears what this test registered.
                    Call New AgentJigyosyoXml().SubSetAgentJigyosyoNo(sUser, New List(Of String))
                Next
                If Not bAgentJigyosyo Then File.Delete(sAgentJigyosyo)
                For Each sFolder In {sAgent, sShared, sOwn}
                    ' Mailboxes are removed for the agent and both offices, if they were created.
                    If Directory.Exists(Path.Combine(CommonGlobalObject.PATH_MAILBOX, sFolder)) Then Directory.Delete(Path.Combine(CommonGlobalObject.PATH_MAILBOX, sFolder), True)
                Next
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub The_attachment_check_lists_a_results_files_and_saves_the_chosen_one()
        Using ui As New ProgramUi
            Dim sResult = SentWithResult(ui, "a_kekka.csv", "ok", "TransmitInfo.xml", "<TransmitInfo/>")
            Dim listed As String() = Nothing
            ui.Answer("FDA01002", Sub(d)
                                      Dim w = CType(d, Kaigo_D.FDA01002)
                                      listed = w.lsvSaveFile.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
                                      ' The file is picked by its name, because the assert below
                                      ' does not rely on the list's order.
                                      w.lsvSaveFile.Items(Array.IndexOf(listed, "a_kekka.csv")).Selected = True
                                      d.BeginInvoke(New Action(AddressOf w.cmdSave.PerformClick))
                                  End Sub)
            Dim sSaved = Path.Combine(ui.Layout.WorkFolder, "saved.csv")
            ' ChooseFiles sets the path the save dialog will answer with.
            ui.ChooseFiles(sSaved)
            Dim f = ui.Main()
            ui.SelectNode(f, "送信結果")
            ui.SelectRow(f, 0)

            ui.Click(f, "btnSave")

            ' Ordinal order puts uppercase "T" before lowercase "a", which fixes the expected
            ' order.
            Assert.Equal({"TransmitInfo.xml", "a_kekka.csv"}, listed.OrderBy(Function(s) s, StringComparer.Ordinal))
            Assert.Equal("ok", File.ReadAllText(sSaved))
        End Using
    End Sub

End Class
