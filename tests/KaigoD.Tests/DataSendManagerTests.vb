Imports System.IO
Imports KDS_DL_DENSOKANRIXML
Imports Xunit

Public Class DataSendManagerTests

    ''' <summary>
    ''' Builds a one-entry dictionary in the form SearchSingle and SearchList take for their
    ''' condition arguments; it is Friend so the other test classes can use it too.
    ''' </summary>
    Friend Shared Function Cond(ByVal sKey As String, ByVal sValue As String) As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {{sKey, sValue}}
    End Function

    ' The claims the server holds: 到達番号 → claim.txt (名前=値)
    Friend Shared Function ServerClaims(ByVal layout As TestLayout) As Dictionary(Of String, Dictionary(Of String, String))
        ' With no claims folder the result is empty rather than an exception, so a test that sent
        ' nothing sees zero claims.
        Dim claims As New Dictionary(Of String, Dictionary(Of String, String))
        Dim sFolder = Path.Combine(layout.ServerFolder, "claims")
        If Not Directory.Exists(sFolder) Then Return claims
        ' Each subfolder name is a claim's 到達番号, and each claim.txt line is split at its first '='
        ' only, so "subStatusCode=2" becomes key "subStatusCode" with value "2" and any later '='
        ' stays in the value.
        For Each sClaim In Directory.GetDirectories(sFolder)
            claims.Add(Path.GetFileName(sClaim), File.ReadAllLines(Path.Combine(sClaim, "claim.txt")).
                       ToDictionary(Function(l) l.Substring(0, l.IndexOf("="c)), Function(l) l.Substring(l.IndexOf("="c) + 1)))
        Next
        Return claims
    End Function

    <Fact>
    Public Sub DataSend_sends_each_file_records_it_and_moves_a_file_from_the_office_folder_to_the_backup()
        Using layout As New TestLayout
            Dim user = layout.OfficeUser()
            Dim sSendFolder = Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_DATASEND, user.UserID)
            Directory.CreateDirectory(sSendFolder)
            Dim sCsv = Path.Combine(sSendFolder, "seikyu.csv")
            File.WriteAllText(sCsv, "1,2,3")

            ' The file list is passed with a trailing comma, and the single claim asserted below
            ' shows it still sends one file; the final True is why the CSV leaves the office
            ' folder, while the cancel test passes False and its file stays.
            Assert.True(New KDS_BL_SEND.DataSendManager().DataSend(user, sCsv & ",", "1.0.0", 1, True))

            ' Assert.Single on the dictionary yields its one KeyValuePair, whose Key is the 到達番号
            ' the server assigned.
            Dim claim = Assert.Single(ServerClaims(layout))
            Assert.Equal(user.JigyosyoNo, claim.Value("jigyoshoNo"))
            Assert.Equal("5C02", claim.Value("kihonStatusCode"))
            Assert.Equal("1,2,3", File.ReadAllText(Path.Combine(layout.ServerFolder, "claims", claim.Key, "soshin", "seikyu.csv")))
            ' The local send record is looked up by the server's 到達番号, which ties the server claim
            ' to the office's own record.
            Dim sent = New DataSendXmlSendData(user.UserID).SearchSingle(Nothing, Cond("到達番号", claim.Key))
            Assert.Equal("送信完了", sent.Status.Value)
            Assert.Equal("seikyu.csv", sent.SousinFileName.Value)
            Assert.Equal("1", sent.MidokuFlg.Value)
            Assert.False(File.Exists(sCsv))
            Assert.Equal("1,2,3", File.ReadAllText(Path.Combine(sent.SousinFilePath.Value, "seikyu.csv")))
        End Using
    End Sub

    <Fact>
    Public Sub DataSendCancel_records_the_cancel_on_the_server_and_in_a_cancel_record()
        Using layout As New TestLayout
            Dim user = layout.OfficeUser()
            Dim sCsv = Path.Combine(layout.WorkFolder, "seikyu.csv")
            File.WriteAllText(sCsv, "1,2,3")
            Assert.True(New KDS_BL_SEND.DataSendManager().DataSend(user, sCsv, "1.0.0", 1, False))
            Dim sToutatuNo = ServerClaims(layout).Keys.Single()

            ' Cancelling needs a claim already on the server, so this test sends one first and
            ' takes its only 到達番号.
            Assert.True(New KDS_BL_SEND.DataSendManager().DataSendCancel(user, sToutatuNo))

            Dim claim = ServerClaims(layout)(sToutatuNo)
            ' A cancelled claim gets a non-empty torikeshiDate and sub status "2" on the server
            ' side.
            Assert.NotEqual("", claim("torikeshiDate"))
            Assert.Equal("2", claim("subStatusCode"))
            Dim cancel = New DataSendXmlCancelData(user.UserID).SearchSingle(Nothing, Cond("取消対象の到達番号", sToutatuNo))
            Assert.Equal("取消依頼", cancel.CStatus.Value)
            Assert.NotEqual("", cancel.CSendDate.Value)
            Dim sent = New DataSendXmlSendData(user.UserID).SearchSingle(Nothing, Cond("到達番号", sToutatuNo))
            ' The send record points to its cancel: its Cancel mark becomes "↓" and
            ' CancelSendSeiriNo holds the cancel record's KaritoutatuNo.
            Assert.Equal("↓", sent.Cancel.Value)
            Assert.Equal(cancel.KaritoutatuNo.Value, sent.CancelSendSeiriNo.Value)
            Assert.True(File.Exists(sCsv))
        End Using
    End Sub

    <Fact>
    Public Sub A_cancel_the_server_refuses_stays_waiting_with_the_API_message_and_is_reused_next_time()
        Using layout As New TestLayout
            Dim user = layout.OfficeUser()
            ' The send record is written straight into the store with no matching server claim, so
            ' only the cancel path is exercised.
            Dim sent As New DataSendXmlSendDataEntity
            sent.KaritoutatuNo.Value = "52510000000001"
            sent.ToutatuNo.Value = "20240501000001"
            Call New DataSendXmlSendData(user.UserID).Create(sent)
            ' A user without a password: the API cannot log in (S1MNM0030E); errcode_api.dat beside the program keeps the box away.
            layout.WriteFile(Path.Combine(Path.GetDirectoryName(GetType(KDS_BL_SEND.DataSendManager).Assembly.Location), "errcode_api.dat"),
                             "[ERRCODE]" & vbCrLf & "S1MNM0030E=1" & vbCrLf)
            user.Password = ""

            ' Two failed calls in a row; the Single at the SearchList check proves the second call
            ' reuses the waiting cancel record instead of adding another.
            Assert.False(New KDS_BL_SEND.DataSendManager().DataSendCancel(user, "20240501000001"))
            Assert.False(New KDS_BL_SEND.DataSendManager().DataSendCancel(user, "20240501000001"))

            Dim cancel = Assert.Single(New DataSendXmlCancelData(user.UserID).SearchList(Nothing, Nothing, False))
            ' Nothing reached the server, so the send date stays empty and CMsgId keeps the API
            ' message ID that refused the login.
            Assert.Equal({"送信待ち", "", "S1MNM0030E", "20240501000001"}, {cancel.CStatus.Value, cancel.CSendDate.Value, cancel.CMsgId.Value, cancel.CancelObjToutatuNo.Value})
            Assert.Equal("送信待ち", New DataSendXmlSendData(user.UserID).SearchSingle(Nothing, Cond("到達番号", "20240501000001")).Cancel.Value)
            ' The API error goes to a new log whose name starts with ErrorAPI, read back in the
            ' INI encoding.
            Assert.Contains("[S1MNM0030E]", File.ReadAllText(layout.NewLogs().Single(Function(f) Path.GetFileName(f).StartsWith("ErrorAPI")),
                                                             KDS_DL_COMMON.CommonManager.IniEncoding))
        End Using
    End Sub

End Class
