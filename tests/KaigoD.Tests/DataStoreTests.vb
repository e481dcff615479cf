Imports System.IO
Imports KDS_DL_DENSOKANRIXML
Imports Xunit

Public Class DataStoreTests

    ''' <summary>
    ''' Same one-pair condition builder as in DataSendManagerTests, kept private here.
    ''' </summary>
    Private Shared Function Cond(ByVal sKey As String, ByVal sValue As String) As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {{sKey, sValue}}
    End Function

    ''' <summary>
    ''' Every seeded record gets status 受付中, so later checks can tell whether Update left unset
    ''' fields alone.
    ''' </summary>
    Private Shared Sub AddSend(ByVal sFolder As String, ByVal sKaritoutatuNo As String, ByVal sToutatuNo As String)
        Dim e As New DataSendXmlSendDataEntity
        e.KaritoutatuNo.Value = sKaritoutatuNo
        e.ToutatuNo.Value = sToutatuNo
        e.Status.Value = "受付中"
        Call New DataSendXmlSendData(sFolder).Create(e)
    End Sub

    <Fact>
    Public Sub Send_records_are_found_by_element_and_attribute_and_updated_only_where_set()
        Using layout As New TestLayout
            ' The store instance is made before any record exists, yet it finds records added
            ' through other instances.
            Dim store As New DataSendXmlSendData(layout.MailBoxFolder)
            AddSend(layout.MailBoxFolder, "K1", "T100")
            AddSend(layout.MailBoxFolder, "K2", "T200")

            Dim found = store.SearchSingle(Nothing, Cond("到達番号", "T200"))
            Assert.Equal("K2", found.KaritoutatuNo.Value)
            ' No match gives Nothing rather than an exception.
            Assert.Null(store.SearchSingle(Nothing, Cond("到達番号", "T999")))

            ' Only the key 仮到達番号 and Cancel are set; the checks that follow show ToutatuNo T200
            ' and status 受付中 survive, so Update writes only fields that hold a value.
            Dim change As New DataSendXmlSendDataEntity
            change.KaritoutatuNo.Value = "K2"
            change.Cancel.Value = "↓"
            store.Update(change)

            ' A fresh store instance sees the update, so the change is not held only in the
            ' instance that made it.
            Dim updated = New DataSendXmlSendData(layout.MailBoxFolder).SearchSingle(Cond("仮到達番号", "K2"), Nothing)
            Assert.Equal("↓", updated.Cancel.Value)
            Assert.Equal("T200", updated.ToutatuNo.Value)
            Assert.Equal("受付中", updated.Status.Value)
            ' Both records match 送信日時 = "" because neither was given a send date.
            Assert.Equal(2, store.SearchList(Nothing, Cond("送信日時", ""), False, "").Count)
        End Using
    End Sub

    <Fact>
    Public Sub The_delete_flag_moves_a_record_to_SearchList_True_and_Clean_removes_it()
        Using layout As New TestLayout
            Dim store As New DataSendXmlSendData(layout.MailBoxFolder)
            AddSend(layout.MailBoxFolder, "K1", "T100")
            AddSend(layout.MailBoxFolder, "K2", "T200")
            AddSend(layout.MailBoxFolder, "K3", "T300")
            ' K1 and K2 are flagged for deletion through Update, leaving K3 as the only live
            ' record.
            For Each sNo In {"K1", "K2"}
                Dim trash As New DataSendXmlSendDataEntity
                trash.KaritoutatuNo.Value = sNo
                trash.DeleteFlag.Value = "1"
                store.Update(trash)
            Next

            ' SearchSingle skips flagged records, while SearchList with True returns only flagged
            ' ones and with False only unflagged ones.
            Assert.Null(store.SearchSingle(Nothing, Cond("到達番号", "T100")))
            Assert.Equal("K1", store.SearchList(Nothing, Cond("到達番号", "T100"), True, "")(0).KaritoutatuNo.Value)
            Assert.Equal({"K3"}, store.SearchList(Nothing, Nothing, False).Select(Function(e) e.KaritoutatuNo.Value))

            ' Clean with a number removes just that flagged record; Clean("") removes every
            ' flagged one, and the unflagged K3 is still found afterward.
            store.Clean("K1")
            Assert.Equal({"K2"}, store.SearchList(Nothing, Nothing, True).Select(Function(e) e.KaritoutatuNo.Value))
            store.Clean("")
            Assert.Empty(store.SearchList(Nothing, Nothing, True))
            Assert.NotNull(store.SearchSingle(Cond("仮到達番号", "K3"), Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub Cancel_records_share_the_send_file_but_not_its_records()
        Using layout As New TestLayout
            ' The root entity carries the user ID, which lands as the ユーザID attribute of
            ' DataSend.xml under the mailbox folder.
            Dim root As New DataSendXmlEntity
            root.UserId.Value = "KJ0112345678"
            Call New DataSendXml(layout.MailBoxFolder).Create(root)
            AddSend(layout.MailBoxFolder, "K1", "T100")
            Dim c As New DataSendXmlCancelDataEntity
            c.KaritoutatuNo.Value = "K9"
            c.CancelObjToutatuNo.Value = "T100"
            ' The cancel record is written to the same DataSend.xml as the send record, yet the
            ' send store still lists exactly one record.
            Call New DataSendXmlCancelData(layout.MailBoxFolder).Create(c)

            Dim cancel = New DataSendXmlCancelData(layout.MailBoxFolder).SearchSingle(Nothing, Cond("取消対象の到達番号", "T100"))
            Assert.Equal("K9", cancel.KaritoutatuNo.Value)
            Assert.Single(New DataSendXmlSendData(layout.MailBoxFolder).SearchList(Nothing, Nothing, False))
            Dim doc = XDocument.Load(Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_MAILBOX, layout.MailBoxFolder, "DataSend.xml"))
            Assert.Equal("KJ0112345678", doc.Root.Attribute("ユーザID").Value)
        End Using
    End Sub

    <Fact>
    Public Sub The_notice_number_high_water_mark_is_one_record_that_Update_creates_and_replaces()
        Using layout As New TestLayout
            Dim store As New DataResultXmlTutiBunsyo(layout.MailBoxFolder)
            ' An empty store gives Nothing for the high-water mark.
            Assert.Null(store.SearchSingle(Nothing, Nothing))
            ' Update is called with no prior Create: the first call creates the record and the
            ' second replaces it, leaving one record holding 0000000057.
            For Each sNo In {"0000000041", "0000000057"}
                Dim mark As New DataResultXmlTutiBunsyoEntity
                mark.NewNoticeNo.Value = sNo
                Call New DataResultXmlTutiBunsyo(layout.MailBoxFolder).Update(mark)
            Next
            Assert.Equal("0000000057", store.SearchSingle(Nothing, Nothing).NewNoticeNo.Value)
            Assert.Single(store.SearchList(Nothing, Nothing, False))
        End Using
    End Sub

    <Fact>
    Public Sub A_review_notice_keeps_its_attachments_when_only_its_delete_flag_is_updated()
        Using layout As New TestLayout
            Dim store As New DataResultXmlSinsaShiharai(layout.MailBoxFolder)
            Dim notice As New DataResultXmlSinsaShiharaiEntity
            ' Review notices are keyed by Attr_No together with Attr_YearMon, and both are needed
            ' to update or clean one.
            notice.Attr_No.Value = "0000000057"
            notice.Attr_YearMon.Value = "202611"
            ' ReceCount is set as the integer 2 and read back as the string "2".
            notice.ReceCount.Value = 2
            For Each sKind In {"721", "741"}
                Dim a As New DataResultXmlAttachFileEntity
                a.DataKind.Value = sKind
                a.AttachFileCount.Value = "1"
                notice.AttachFileList.Add(a)
            Next
            store.Create(notice)

            ' The update entity sets only the keys and DeleteFlag, and the trashed record still
            ' has both attachments and its ReceCount.
            Dim trash As New DataResultXmlSinsaShiharaiEntity
            trash.Attr_No.Value = "0000000057"
            trash.Attr_YearMon.Value = "202611"
            trash.DeleteFlag.Value = "1"
            store.Update(trash)

            ' The key names come from the entity's own attribute Keys rather than literal strings.
            Dim key As New Dictionary(Of String, String) From {{trash.Attr_No.Key, "0000000057"}, {trash.Attr_YearMon.Key, "202611"}}
            Dim trashed = store.SearchList(key, Nothing, True)(0)
            Assert.Equal({"721", "741"}, trashed.AttachFileList.Select(Function(a) a.DataKind.Value))
            Assert.Equal("2", trashed.ReceCount.Value)

            ' Cleaning with the right number but month 202612 removes nothing; only the exact
            ' number and month pair removes the notice.
            store.Clean("0000000057", "202612")
            Assert.Single(store.SearchList(key, Nothing, True))
            store.Clean("0000000057", "202611")
            Assert.Empty(store.SearchList(key, Nothing, True))
        End Using
    End Sub

    <Fact>
    Public Sub The_status_map_gives_the_texts_of_basic_and_sub_statuses()
        Using layout As New TestLayout
            ' ShipConfig copies status_map.xml into place before StatusMapXml reads it.
            layout.ShipConfig("status_map.xml")
            Dim map As New StatusMapXml
            ' The second argument picks the table: 0 looks up basic codes such as 5C02 and 1 looks
            ' up sub codes such as 9; a code absent from that table, like 5C02 with 1, gives "".
            Assert.Equal("到達完了", map.SubGetStatusName("5C02", 0))
            Assert.Equal("取消完了", map.SubGetStatusName("5C12", 0))
            Assert.Equal("取消完了", map.SubGetStatusName("9", 1))
            Assert.Equal("", map.SubGetStatusName("5C02", 1))
        End Using
    End Sub

    <Fact>
    Public Sub An_agent_lists_its_own_offices_and_sees_those_of_other_agents()
        Using layout As New TestLayout
            Dim sPath = Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_CONFIG, "DAIRININ_JIGYOSYO.xml")
            Directory.CreateDirectory(KDS_DL_COMMON.CommonGlobalObject.PATH_CONFIG)
            ' Two agents: HD0112345678 owns two offices and HD0187654321 owns one.
            layout.WriteFile(sPath, "<代理人事業所><代理人 ユーザID=""HD0112345678""><事業所番号>1111111111</事業所番号><事業所番号>2222222222</事業所番号></代理人>" &
                                    "<代理人 ユーザID=""HD0187654321""><事業所番号>3333333333</事業所番号></代理人></代理人事業所>", Text.Encoding.UTF8)
            Dim agents As New AgentJigyosyoXml
            ' An unknown agent gets an empty list, not Nothing.
            Assert.Equal({"1111111111", "2222222222"}, agents.SubGetAgentJigyosyoNo("HD0112345678"))
            Assert.Empty(agents.SubGetAgentJigyosyoNo("HD0199999999"))
            ' SubChkJigyosyoNoExist is True when the office belongs to another agent (3333333333
            ' is HD0187654321's) and False for the agent's own office.
            Assert.True(agents.SubChkJigyosyoNoExist("HD0112345678", "3333333333"))
            Assert.False(agents.SubChkJigyosyoNoExist("HD0112345678", "1111111111"))
        End Using
    End Sub

    <Fact>
    Public Sub InterfaceXml_reads_a_received_interface_xml_and_gives_Nothing_without_one()
        Using layout As New TestLayout
            Dim sPath = Path.Combine(layout.WorkFolder, "interface.xml")
            File.WriteAllText(sPath, "<interface><種別コード>25</種別コード><処理日時>20261201093000</処理日時><点検結果>正常</点検結果>" &
                                     "<添付ファイル一覧><ファイル名>a.pdf</ファイル名><ファイル名>b.csv</ファイル名></添付ファイル一覧></interface>")
            ' With 点検結果 as 正常, ErrorCd is empty, and the attachment names come back in document
            ' order.
            Dim info = New InterfaceXml().SubGetIfInfo(sPath)
            Assert.Equal("25", info.KindCode.Value)
            Assert.Equal("20261201093000", info.SyoriDate.Value)
            Assert.Equal("", info.ErrorCd.Value)
            Assert.Equal({"a.pdf", "b.csv"}, info.AttachFileList)
            ' A path with no file gives Nothing instead of an exception.
            Assert.Null(New InterfaceXml().SubGetIfInfo(Path.Combine(layout.WorkFolder, "none.xml")))
        End Using
    End Sub

End Class
