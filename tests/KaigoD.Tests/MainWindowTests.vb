Imports System.IO
Imports System.Windows.Forms
Imports KDS_DL_DENSOKANRIXML
Imports Xunit

Public Class MainWindowTests

    Private Shared Sub AddSend(ByVal sFolder As String, ByVal sNo As String, ByVal sSendDate As String, Optional ByVal sMidoku As String = "")
        Dim e As New DataSendXmlSendDataEntity
        e.KaritoutatuNo.Value = sNo
        ' ToutatuNo is "T" plus the number, so row S2 shows TS2 in the detail text.
        e.ToutatuNo.Value = "T" & sNo
        e.SousinFileName.Value = sNo & ".csv"
        e.SendDate.Value = sSendDate
        e.Status.Value = "受付中"
        e.MidokuFlg.Value = sMidoku
        Call New DataSendXmlSendData(sFolder).Create(e)
    End Sub

    <Fact>
    Public Sub The_main_window_lists_its_users_boxes_unread_marks_and_rows_of_the_chosen_box()
        Using ui As New ProgramUi
            Dim user = ui.AddUser()
            ' S1 is five months old and read; S2 is current and carries unread flag "1".
            AddSend(user.UserID, "S1", DateTime.Now.AddMonths(-5).ToString("yyyyMMddHHmmss"))
            AddSend(user.UserID, "S2", DateTime.Now.ToString("yyyyMMddHHmmss"), "1")

            Dim f = ui.Main()

            Assert.Equal(user.UserID, f.cmbJigyosyo.Text)
            ' The box node's count in brackets is the number of unread records, here only S2.
            Assert.Equal("送信結果（1）", f.sstInfo.Nodes(0).Nodes(0).Text)
            ui.SelectNode(f, "送信結果")
            Assert.Equal({"S1", "S2"}, f.lsvInfo.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            ' The unread row S2 is drawn bold.
            Assert.True(f.lsvInfo.Items(1).Font.Bold)

            ui.SelectRow(f, 1)
            Assert.Contains("TS2", f.tab_Web_Txt2.Text)
            Assert.True(f.btnTrash.Enabled)
            ' The three-month filter drops S1, which is five months old; Pump lets the window
            ' handle the change before the list is read.
            f.rdoThreeMonth.Checked = True
            ui.Pump()
            Assert.Equal({"S2"}, f.lsvInfo.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        End Using
    End Sub

End Class
