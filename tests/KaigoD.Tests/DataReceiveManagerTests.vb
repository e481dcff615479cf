Imports System.IO
Imports KDS_DL_DENSOKANRIXML
Imports KDS_DL_USERINFO
Imports Xunit

''' <summary>
''' Tests the receive step against a server folder the tests fill by hand: claims, office notices
''' and user announcements are laid out as files, DataRecieve runs once, and the local XML records,
''' mailbox and received-data folders are checked, while sending helpers from DataSendManagerTests
''' create the claims first.
''' </summary>
Public Class DataReceiveManagerTests

    ' A result as a person at the claims server puts it: kekka.txt (名前=値) and its files (relative name, text in Shift_JIS).
    Private Shared Sub PutResult(ByVal sFolder As String, ByVal kekka() As String, ByVal ParamArray files() As String)
        Directory.CreateDirectory(sFolder)
        ' kekka.txt takes WriteAllLines' default encoding, while the result files below are
        ' written in IniEncoding.
        File.WriteAllLines(Path.Combine(sFolder, "kekka.txt"), kekka)
        ' Files come in pairs of relative name and text, so the loop steps by two;
        ' "721/kekka.pdf", "pdf" writes pdf into kekka.pdf under a 721 subfolder.
        For i = 0 To files.Length - 1 Step 2
            Dim sFile = Path.Combine(sFolder, files(i))
            ' A name with a folder part such as 721/kekka.pdf needs that subfolder made before the
            ' write.
            Directory.CreateDirectory(Path.GetDirectoryName(sFile))
            File.WriteAllText(sFile, files(i + 1), KDS_DL_COMMON.CommonManager.IniEncoding)
        Next
    End Sub

    ' What a person at the claims server changes in a claim (claim.txt, 名前=値).
    Friend Shared Sub SetClaim(ByVal layout As TestLayout, ByVal sToutatuNo As String, ByVal ParamArray values() As String)
        Dim sFile = Path.Combine(layout.ServerFolder, "claims", sToutatuNo, "claim.txt")
        ' Existing lines are kept, so successive calls add up on the same claim; a claim with no
        ' file starts empty.
        Dim lines As New List(Of String)(If(File.Exists(sFile), File.ReadAllLines(sFile), New String() {}))
        For i = 0 To values.Length - 1 Step 2
            Dim sName = values(i)
            ' Any earlier line for the same name is dropped and the new one appended, so the last
            ' value wins: setting kihonStatusCode to 5C09 over 5C03 leaves a single
            ' kihonStatusCode=5C09 line.
            lines.RemoveAll(Function(l) l.StartsWith(sName & "="))
            lines.Add(sName & "=" & values(i + 1))
        Next
        ' A claim may be made here that was never sent, such as 20240501000001, so its folder may
        ' not exist yet.
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        File.WriteAllLines(sFile, lines)
    End Sub

    Private Shared Function SendFiles(ByVal layout As TestLayout, ByVal user As UserInfoEntity, ByVal ParamArray names() As String) As Dictionary(Of String, String)
        ' Each name becomes a file in WorkFolder holding 1,2,3.
        Dim paths = names.Select(Function(n) Path.Combine(layout.WorkFolder, n)).ToList()
        paths.ForEach(Sub(p) File.WriteAllText(p, "1,2,3"))
        ' The paths go to DataSend as one string with a trailing comma, e.g.
        ' ".../a.csv,.../b.csv,"; the server claims are then keyed by their soshinFileName, the
        ' bare file name, so the names must differ or ToDictionary throws on the duplicate key.
        Assert.True(New KDS_BL_SEND.DataSendManager().DataSend(user, String.Join(",", paths) & ",", "1.0.0", 1, False))
        ' file name → 到達番号
        Return DataSendManagerTests.ServerClaims(layout).ToDictionary(Function(c) c.Value("soshinFileName"), Function(c) c.Key)
    End Function

    Private Shared Function Receive(ByVal user As UserInfoEntity) As Boolean
        ' Gives DataRecieve's overall result for a list holding only this user.
        Return New OBDARIX.DataReceiveManager().DataRecieve(New List(Of UserInfoEntity) From {user}, False)
    End Function

    <Fact>
    Public Sub DataRecieve_brings_claim_statuses_the_inspection_result_notices_and_announcements()
        Using layout As New TestLayout
            ' The status map is shipped so the server's kihonStatusCode values can become the
            ' statuses asserted below, e.g. 5C09 ends as 正常終了.
            layout.ShipConfig("status_map.xml")
            Dim user = layout.OfficeUser()
            Dim sent = SendFiles(layout, user, "a.csv", "b.csv")
            ' the server moves on: a is accepted with its inspection result, b has a form error, c came in from elsewhere
            SetClaim(layout, sent("a.csv"), "kihonStatusCode", "5C09")
            ' The tenken folder's kekka.txt supplies the inspection date and result, and its two
            ' files are carried over to the claim's result folder.
            PutResult(Path.Combine(layout.ServerFolder, "claims", sent("a.csv"), "tenken"), {"kindCode=25", "syoriDate=20240510123000", "tenkenKekka=正常"},
                      "a_kekka.csv", "ok", "TransmitInfo.txt", "<?xml version=""1.0"" encoding=""Shift_JIS""?>" & vbCrLf & "<TransmitInfo><結果>正常</結果></TransmitInfo>")
            SetClaim(layout, sent("b.csv"), "kihonStatusCode", "5C10", "formErrorMessageId", "E001", "formErrorMessage", "様式エラー")
            ' This claim was never sent from here and is tied to the user only by jigyoshoNo, so
            ' the receive has to create a new record for it.
            SetClaim(layout, "20240501000001", "jigyoshoNo", user.JigyosyoNo, "shoriTaishoNengetsu", "202405", "kihonStatusCode", "5C03", "subStatusCode", "0")
            ' a notice for the office, an announcement with an attachment and one of the title kept apart
            PutResult(Path.Combine(layout.ServerFolder, "offices", user.JigyosyoNo, "tsuchi", "0000000001"), {"shoriTaishoNengetsu=202405", "syoriDate=20240520090000"},
                      "721/kekka.pdf", "pdf")
            Dim sOshirase = Path.Combine(layout.ServerFolder, "users", user.UserID, "oshirase")
            Directory.CreateDirectory(Path.Combine(sOshirase, "0001", "temp", "1"))
            File.WriteAllLines(Path.Combine(sOshirase, "0001", "oshirase.txt"), {"title=停止のお知らせ", "updateTime=20240501100000", "kidoku=0"})
            File.WriteAllText(Path.Combine(sOshirase, "0001", "naiyo.txt"), "本文")
            File.WriteAllText(Path.Combine(sOshirase, "0001", "temp", "1", "info.pdf"), "pdf")
            ' 0002 has neither body nor attachment, yet after the receive it lands in the separate
            ' ContactP record with its own body file.
            Directory.CreateDirectory(Path.Combine(sOshirase, "0002"))
            File.WriteAllLines(Path.Combine(sOshirase, "0002", "oshirase.txt"), {"title=審査状況一覧の送付", "updateTime=20240502100000", "kidoku=0"})

            ' A single receive pass fetches claim statuses, inspection results, notices and
            ' announcements together.
            Assert.True(Receive(user))

            Dim sends As New DataSendXmlSendData(user.UserID)
            Dim a = sends.SearchSingle(Nothing, DataSendManagerTests.Cond("到達番号", sent("a.csv")))
            ' The tenken syoriDate 20240510123000 becomes TenkenDate, tenkenKekka 正常 becomes
            ' TenkenResult, and a_kekka.csv is named as the result file.
            Assert.Equal({"正常終了", "○", "－", "○", "20240510123000", "正常", "a_kekka.csv"},
                         {a.Status.Value, a.Toutatu.Value, a.Cancel.Value, a.Accept.Value, a.TenkenDate.Value, a.TenkenResult.Value, a.TenkenReltFileName.Value})
            Assert.Equal("ok", File.ReadAllText(Path.Combine(a.TenkenReltFilePath.Value, "a_kekka.csv")))
            ' TransmitInfo.txt is stored as TransmitInfo.xml with a Denso.xsl stylesheet reference
            ' placed just ahead of the root element, read back in IniEncoding.
            Assert.Contains("Denso.xsl""?>" & vbCrLf & "<TransmitInfo><結果>正常</結果>", File.ReadAllText(Path.Combine(a.TenkenReltFilePath.Value, "TransmitInfo.xml"), KDS_DL_COMMON.CommonManager.IniEncoding))
            Dim b = sends.SearchSingle(Nothing, DataSendManagerTests.Cond("到達番号", sent("b.csv")))
            ' With 5C10 and a form error the claim shows 取消依頼 and ×, the server's message id and
            ' text are copied, and TenkenDate stays empty since b has no tenken folder.
            Assert.Equal({"取消依頼", "×", "E001", "様式エラー", ""}, {b.Status.Value, b.Toutatu.Value, b.ToutatuMsgId.Value, b.ToutatuMsg.Value, b.TenkenDate.Value})
            Dim c = sends.SearchSingle(Nothing, DataSendManagerTests.Cond("到達番号", "20240501000001"))
            ' The claim from elsewhere has no file name of its own, so it shows －, its 5C03 / 0
            ' codes give 受付中, and its MidokuFlg is 1.
            Assert.Equal({"－", "受付中", "1"}, {c.SousinFileName.Value, c.Status.Value, c.MidokuFlg.Value})
            ' The status record is looked up under the current month, not the 202405 named by the
            ' claims, and holds level 4 after this receive.
            Assert.Equal("4", New DataResultXmlStatusKanri(user.UserID).SearchSingle(DataSendManagerTests.Cond("審査年月", Now.ToString("yyyyMM")), Nothing).StatusLevel.Value)

            ' A notice is keyed by its number and by the 審査年月 taken from shoriTaishoNengetsu.
            Dim notice = New DataResultXmlSinsaShiharai(user.UserID).SearchSingle(New Dictionary(Of String, String) From {{"通知番号", "0000000001"}, {"審査年月", "202405"}}, Nothing)
            ' ReceDate comes from syoriDate, and the attachment's kind 721 comes from the
            ' subfolder the file sat in on the server.
            Assert.Equal({"20240520090000", "1", "721", "1"}, {notice.ReceDate.Value, notice.ReceCount.Value, notice.AttachFileList.Single().DataKind.Value, notice.MidokuFlg.Value})
            ' The notice's files are kept both as 0000000001.zip in its FilePath and unpacked
            ' under PATH_DATARCV, by office number, year-month and kind.
            Assert.True(File.Exists(Path.Combine(notice.FilePath.Value, "0000000001.zip")))
            Assert.True(File.Exists(Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_DATARCV, user.JigyosyoNo, "202405", "721", "kekka.pdf")))
            ' NewNoticeNo now holds the last notice fetched; the next fetch starts after it, as
            ' Only_notices_past_the_stored_number_are_fetched shows.
            Assert.Equal("0000000001", New DataResultXmlTutiBunsyo(user.UserID).SearchSingle(Nothing, Nothing).NewNoticeNo.Value)

            Dim contact = New DataContactXmlRenraku(user.UserID).SearchSingle(DataSendManagerTests.Cond("番号", "0001"), Nothing)
            ' The attachment name comes from temp/1, its flag is 1 because an attachment exists,
            ' and the receive date is the announcement's updateTime.
            Assert.Equal({"停止のお知らせ", "info.pdf", "1", "20240501100000"}, {contact.CTitle.Value, contact.CFileName.Value, contact.CAttachFileFlg.Value, contact.CReceDate.Value})
            Assert.Equal("pdf", File.ReadAllText(Path.Combine(contact.CFilePath.Value, "info.pdf")))
            Dim sMailBox = Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_MAILBOX, user.UserID)
            ' The body is stored as updateTime_number.txt, here 20240501100000_0001.txt; TrimEnd
            ' allows for a line end written after the text.
            Assert.Equal("本文", File.ReadAllText(Path.Combine(sMailBox, "ContactBody", "20240501100000_0001.txt"), KDS_DL_COMMON.CommonManager.IniEncoding).TrimEnd())
            Assert.Equal("審査状況一覧の送付", New DataContactPXmlRenraku(user.UserID).SearchSingle(DataSendManagerTests.Cond("番号", "0002"), Nothing).PTitle.Value)
            Assert.True(File.Exists(Path.Combine(sMailBox, "ContactpBody", "20240502100000_0002.txt")))
            ' After fetching, both announcements are marked read on the server with kidoku=1.
            Assert.All({"0001", "0002"}, Sub(n) Assert.Contains("kidoku=1", File.ReadAllLines(Path.Combine(sOshirase, n, "oshirase.txt"))))
        End Using
    End Sub

    <Fact>
    Public Sub An_accepted_cancel_lands_in_the_cancel_record_with_its_result()
        Using layout As New TestLayout
            layout.ShipConfig("status_map.xml")
            Dim user = layout.OfficeUser()
            Dim sToutatuNo = SendFiles(layout, user, "a.csv")("a.csv")
            ' The cancel request has to be sent before the server can answer it with 5C12 / 9 and
            ' a torikeshi result.
            Assert.True(New KDS_BL_SEND.DataSendManager().DataSendCancel(user, sToutatuNo))
            SetClaim(layout, sToutatuNo, "kihonStatusCode", "5C12", "subStatusCode", "9")
            PutResult(Path.Combine(layout.ServerFolder, "claims", sToutatuNo, "torikeshi"), {"syoriDate=20240601120000"})

            Assert.True(Receive(user))

            ' The cancel record is found by the number of the claim it cancels, not by a number of
            ' its own.
            Dim cancel = New DataSendXmlCancelData(user.UserID).SearchSingle(Nothing, DataSendManagerTests.Cond("取消対象の到達番号", sToutatuNo))
            ' CancelAcceptDate is the torikeshi syoriDate 20240601120000.
            Assert.Equal({"取消完了", "○", "－", "20240601120000"}, {cancel.CStatus.Value, cancel.CAccept.Value, cancel.CToutatu.Value, cancel.CancelAcceptDate.Value})
            Dim sent = New DataSendXmlSendData(user.UserID).SearchSingle(Nothing, DataSendManagerTests.Cond("到達番号", sToutatuNo))
            ' The original send record takes over the cancel's final status, and its Cancel column
            ' shows ↓.
            Assert.Equal({"取消完了", "↓"}, {sent.Status.Value, sent.Cancel.Value})
        End Using
    End Sub

    <Fact>
    Public Sub Only_notices_past_the_stored_number_are_fetched()
        Using layout As New TestLayout
            ' No status map is shipped here, as this test involves only notices.
            Dim user = layout.OfficeUser()
            Dim mark As New DataResultXmlTutiBunsyoEntity
            mark.NewNoticeNo.Value = "0000000001"
            ' Storing 0000000001 as NewNoticeNo marks that notice and any lower one as already
            ' fetched.
            Call New DataResultXmlTutiBunsyo(user.UserID).Update(mark)
            For Each sNo In {"0000000001", "0000000002"}
                PutResult(Path.Combine(layout.ServerFolder, "offices", user.JigyosyoNo, "tsuchi", sNo), {"shoriTaishoNengetsu=202406", "syoriDate=20240620090000"},
                          "751/kekka.pdf", "pdf")
            Next

            ' Both notices sit on the server, but only the one numbered past the stored number may
            ' be fetched.
            Assert.True(Receive(user))

            ' 0000000001, equal to the stored number, is skipped, so the comparison is strictly
            ' greater.
            Assert.Equal({"0000000002"}, New DataResultXmlSinsaShiharai(user.UserID).SearchList(Nothing, Nothing, False).Select(Function(n) n.Attr_No.Value))
            ' Only the new notice's zip lands in the user's Attachment/ResultAttach folder.
            Assert.Equal({"0000000002.zip"}, Directory.GetFiles(Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_MAILBOX, user.UserID, "Attachment", "ResultAttach")).Select(Function(f) Path.GetFileName(f)))
            ' The stored number moves on to 0000000002, so a further receive would skip both.
            Assert.Equal("0000000002", New DataResultXmlTutiBunsyo(user.UserID).SearchSingle(Nothing, Nothing).NewNoticeNo.Value)
        End Using
    End Sub

    <Fact>
    Public Sub A_login_the_server_refuses_is_logged_and_nothing_is_stored()
        Using layout As New TestLayout
            layout.ShipConfig("status_map.xml")
            Dim user = layout.OfficeUser()
            ' A claim waits on the server so that a receive that got through would have stored a
            ' record.
            SetClaim(layout, "20240501000001", "jigyoshoNo", user.JigyosyoNo, "shoriTaishoNengetsu", "202405", "kihonStatusCode", "5C03", "subStatusCode", "0")
            ' A user without a password: the API cannot log in (S1MNM0030E); errcode_api.dat beside the program keeps the box away.
            layout.WriteFile(Path.Combine(Path.GetDirectoryName(GetType(OBDARIX.DataReceiveManager).Assembly.Location), "errcode_api.dat"),
                             "[ERRCODE]" & vbCrLf & "S1MNM0030E=1" & vbCrLf)
            user.Password = ""

            ' The refused login makes the whole receive return False.
            Assert.False(Receive(user))

            ' No send record exists afterwards: the waiting claim was not stored.
            Assert.Empty(New DataSendXmlSendData(user.UserID).SearchList(Nothing, Nothing, False))
            ' Single needs exactly one new ErrorAPI log, and the code appears in it in square
            ' brackets.
            Assert.Contains("[S1MNM0030E]", File.ReadAllText(layout.NewLogs().Single(Function(f) Path.GetFileName(f).StartsWith("ErrorAPI")),
                                                             KDS_DL_COMMON.CommonManager.IniEncoding))
        End Using
    End Sub

    <Fact>
    Public Sub The_silent_mode_log_keeps_the_password_out_of_the_debug_log()
        Using layout As New TestLayout
            Dim user = layout.OfficeUser()
            ' SILENTMODELOG=ON under [LAST] in Kaigo_D.ini beside the test host switches the
            ' silent mode logging on.
            layout.WriteFile(Path.Combine(Windows.Forms.Application.StartupPath, "Kaigo_D.ini"), "[LAST]" & vbCrLf & "SILENTMODELOG=ON" & vbCrLf)
            Directory.CreateDirectory(layout.LogFolder)
            Dim sDebugLog = Path.Combine(layout.LogFolder, "Debug" & Now.ToString("yyyyMMdd") & ".log")
            layout.WriteFile(sDebugLog, "")
            ' Both this flag and the ini setting are needed for the debug log; the flag is shared,
            ' so Finally turns it off again.
            KDS_DL_COMMON.CommonGlobalObject.Gb_DebugLog = True
            Try
                Assert.True(Receive(user))
            Finally
                KDS_DL_COMMON.CommonGlobalObject.Gb_DebugLog = False
            End Try

            Dim sLog = File.ReadAllText(sDebugLog, KDS_DL_COMMON.CommonManager.IniEncoding)
            ' The silent mode switch call is logged under its title, in the 〔title〕 form seen in
            ' CommonTests.
            Assert.Contains("〔サイレントモード切替処理API〕", sLog)
            ' The call is logged, but the user's password must not appear anywhere in the file.
            Assert.DoesNotContain(user.Password, sLog)
        End Using
    End Sub

    <Fact>
    Public Sub WaitForAutoReceiveMutex_waits_while_the_program_holds_its_auto_receive_lock()
        ' held tells the test the lock is taken; release lets the holder give it back.
        Dim held As New Threading.ManualResetEvent(False)
        Dim release As New Threading.ManualResetEvent(False)
        ' the lock as the program (FDA01001.WaitForAutoReceiveMutex) takes it around its trash work
        Dim holder As New Threading.Thread(Sub()
                                               ' A named mutex is shared by name across threads and
                                               ' processes, so this takes the same lock the program
                                               ' uses; a mutex belongs to the thread that took it,
                                               ' so this thread both takes and releases it.
                                               Using m As New Threading.Mutex(False, "TorneLixKaigoDensoSoftAutoReceive")
                                                   m.WaitOne()
                                                   held.Set()
                                                   release.WaitOne()
                                                   m.ReleaseMutex()
                                               End Using
                                           End Sub)
        holder.Start()
        ' The waiter starts only once the lock is held; otherwise it could take the mutex first
        ' and the first check would fail.
        held.WaitOne()

        Dim waiter = Task.Run(Sub()
                                  ' WaitForAutoReceiveMutex returns the mutex already taken, so
                                  ' the caller releases and closes it on the same thread.
                                  Dim m = New OBDARIX.DataReceiveManager().WaitForAutoReceiveMutex()
                                  m.ReleaseMutex()
                                  m.Close()
                              End Sub)
        ' Not finishing within 1.5 seconds shows the waiter is blocked by the held lock.
        Assert.False(waiter.Wait(1500))
        release.Set()
        ' Once released, the waiter must take the lock and finish within 5 seconds.
        Assert.True(waiter.Wait(5000))
    End Sub

End Class
