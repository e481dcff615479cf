' Runs the main form's startup, shutdown and list-view behaviour. On the first run it purges
' send-result and cancel-result records, and it loads settings from INI files and starts the
' auto-receive timer. On closing it blocks the close while a receive is running and offers a
' backup when one is due. After a normal close it writes the settings back. In the list view, the
' selected folder node's text and the user kind from cmbJigyosyo.Text decide what is shown, saved
' or offered in the context menus. iPos and bDetailDisp are shared between handlers: selection
' stores them, and MouseDown/MouseUp and Leave read them.
Imports System.Globalization
Imports KDS_DL_COMMON
Imports KDS_DL_USERINFO
Imports KDS_DL_SUPPORT
Imports DALVERO
Imports KDS_DL_DENSOKANRIXML

Partial Public Class FDA01001
    Inherits System.Windows.Forms.Form

#Region " グローバル変数 "
#End Region

    ''' <summary>
    ''' 送信結果・取消結果データ削除
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LSub_MisousinDataClear()
        ' Runs the purge only once per installation: the marker file checked below is created only
        ' after the loop finishes. Each user's send and cancel records are first flagged as
        ' deleted through Update and then physically removed through Clean.
        Dim cmnDM As New KDS_DL_COMMON.CommonManager()
        Dim cmnFilePath As String = String.Empty
        Dim ID As String = String.Empty
        Try

            '初回起動ファイルの存在チェック
            cmnFilePath = Application.StartupPath() & "\kaigo_d_firststartup.ini"
            ' A missing marker is treated as first startup. When the marker exists, the method
            ' returns without touching any data.
            If cmnDM.FileExistCheck(cmnFilePath) = False Then
                '存在しない場合
                If MDZ00000.Gl_UserInfo.Count <> 0 Then
                    For Each userInfo As UserInfoEntity In MDZ00000.Gl_UserInfo

                        ' ID depends on the user kind: the user ID for IJIGYOSYOUSER and the
                        ' office number for DAIRININUSER. For any other kind ID is not reassigned,
                        ' so it keeps the value from the previous loop pass, or stays empty on the
                        ' first pass.
                        If CommonManager.UserKind.IJIGYOSYOUSER = cmnDM.UserKindGet(userInfo.UserID) Then
                            ID = userInfo.UserID
                        ElseIf CommonManager.UserKind.DAIRININUSER = cmnDM.UserKindGet(userInfo.UserID) Then
                            '事業所
                            ID = userInfo.JigyosyoNo
                        End If

                        Dim dml_Send As New KDS_DL_DENSOKANRIXML.DataSendXmlSendData(ID) '送信結果ＤＭＬクラス
                        Dim updEnitiy_Send As KDS_DL_DENSOKANRIXML.DataSendXmlSendDataEntity

                        '送信結果データ取得（全件取得）
                        Dim dic_sort_Send As New Dictionary(Of String, String)

                        ' The sort dictionary names the send date-time column with an empty value.
                        ' The same dictionary is reused for the flagged search further down.
                        dic_sort_Send.Add("送信日時", "")

                        ' The third argument separates the two passes. False here fetches the
                        ' records to be flagged, and True in the later search fetches records that
                        ' already carry the delete flag. A Nothing result skips the pass.
                        Dim XmlEntityList_Send As List(Of KDS_DL_DENSOKANRIXML.DataSendXmlSendDataEntity) = dml_Send.SearchList(Nothing, dic_sort_Send, False, "")
                        '削除データが存在する場合
                        If XmlEntityList_Send IsNot Nothing Then
                            For Each e As KDS_DL_DENSOKANRIXML.DataSendXmlSendDataEntity In XmlEntityList_Send
                                ' A fresh entity is built for each record and carries only the
                                ' user ID, provisional number, delete flag "1" and deletion
                                ' timestamp. Only those fields are supplied to Update.
                                updEnitiy_Send = New KDS_DL_DENSOKANRIXML.DataSendXmlSendDataEntity
                                updEnitiy_Send.UserId.Value = ID '事業所番号
                                updEnitiy_Send.KaritoutatuNo.Value = e.KaritoutatuNo.Value '仮登録番号
                                updEnitiy_Send.DeleteFlag.Value = "1" '削除フラグ
                                updEnitiy_Send.DeleteDate.Value = cmnDM.SystemDateEdit '削除日時
                                ' A new data-access object is created for every record rather than
                                ' reusing dml_Send.
                                Dim upd_Send As New KDS_DL_DENSOKANRIXML.DataSendXmlSendData(ID)
                                upd_Send.Update(updEnitiy_Send)
                            Next
                        End If


                        'データ取得（削除フラグが立っている）
                        Dim update_Send As New KDS_DL_DENSOKANRIXML.DataSendXmlSendData(ID)
                        ' This second pass depends on the flagging pass above. It only finds
                        ' records whose delete flag has already been set, and then cleans each one
                        ' by its provisional number.
                        Dim XmlEntityList_Send_del As List(Of KDS_DL_DENSOKANRIXML.DataSendXmlSendDataEntity) = update_Send.SearchList(Nothing, dic_sort_Send, True, "")
                        '削除データが存在する場合
                        If XmlEntityList_Send_del IsNot Nothing Then
                            For Each e As KDS_DL_DENSOKANRIXML.DataSendXmlSendDataEntity In XmlEntityList_Send_del
                                update_Send.Clean(e.KaritoutatuNo.Value)
                            Next
                        End If

                        '送信取消結果データクラス

                        Dim dml_Cancel As New KDS_DL_DENSOKANRIXML.DataSendXmlCancelData(ID)
                        ' Cancel results go through the same flag-then-clean sequence as send
                        ' results, but use the CDeleteFlag and CDeleteDate fields.
                        Dim updEnitiy_Cancel As KDS_DL_DENSOKANRIXML.DataSendXmlCancelDataEntity
                        '送信取消結果データ取得（全件取得）

                        Dim dic_sort_Cancel As New Dictionary(Of String, String)

                        dic_sort_Cancel.Add("送信日時", "")

                        Dim XmlEntityList_Cancel As List(Of KDS_DL_DENSOKANRIXML.DataSendXmlCancelDataEntity) = dml_Cancel.SearchList(Nothing, dic_sort_Cancel, False, "")

                        If XmlEntityList_Cancel IsNot Nothing Then

                            For Each e As KDS_DL_DENSOKANRIXML.DataSendXmlCancelDataEntity In XmlEntityList_Cancel

                                updEnitiy_Cancel = New KDS_DL_DENSOKANRIXML.DataSendXmlCancelDataEntity
                                updEnitiy_Cancel.UserId.Value = ID '事業所番号
                                updEnitiy_Cancel.KaritoutatuNo.Value = e.KaritoutatuNo.Value '仮登録番号
                                updEnitiy_Cancel.CDeleteFlag.Value = "1" '削除フラグ
                                updEnitiy_Cancel.CDeleteDate.Value = cmnDM.SystemDateEdit '削除日時
                                Dim upd_Cancel As New KDS_DL_DENSOKANRIXML.DataSendXmlCancelData(ID)
                                upd_Cancel.Update(updEnitiy_Cancel)
                            Next
                        End If


                        'データ取得（削除フラグが立っている）
                        Dim update_Cancel As New KDS_DL_DENSOKANRIXML.DataSendXmlCancelData(ID)
                        ' This search picks up the cancel records flagged in the loop just above
                        ' and removes each of them with Clean.
                        Dim XmlEntityList_Cancel_del As List(Of KDS_DL_DENSOKANRIXML.DataSendXmlCancelDataEntity) = update_Cancel.SearchList(Nothing, dic_sort_Cancel, True, "")
                        '削除データが存在する場合
                        If XmlEntityList_Cancel_del IsNot Nothing Then
                            For Each e As KDS_DL_DENSOKANRIXML.DataSendXmlCancelDataEntity In XmlEntityList_Cancel_del
                                update_Cancel.Clean(e.KaritoutatuNo.Value)
                            Next
                        End If
                    Next

                End If

                ' Writing the empty marker file makes later startups exit at the existence check.
                ' The marker is also written when Gl_UserInfo is empty.
                cmnDM.OutputTextFile(cmnFilePath, "")

            Else
                '存在する場合
                Exit Sub
            End If

        Catch ex As Exception

            ' Any exception ends the method silently and skips the marker write, so the purge runs
            ' again on the next startup.
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' 帳票精査の初期値をセットする
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Lsub_SetRefine()

        Try
            ' Reads the REFINE value that Lsub_Terminate_Process writes as "0" or "3". A value of
            ' "0", an empty value or a missing one selects all months. Any other text, for example
            ' "3", selects three months.
            Dim _cmnDM As New CommonManager()
            Dim _rirefine As String = _cmnDM.ProfileGet("CONFIG", "REFINE", "0", Application.StartupPath() & "\..\Application\kaigo_d_s.ini")

            If String.IsNullOrEmpty(_rirefine) Then
                _rirefine = "0"
            End If


            If String.Equals(_rirefine, "0") Then
                Me.rdoAllMonth.Checked = True
            Else
                Me.rdoThreeMonth.Checked = True
            End If

        Catch ex As Exception
            ' On failure neither radio button is changed, so the designer's default remains.
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' 自動受信のタイマーを開始する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Lsub_AutoRcvTimerStart()

        Try
            ' The timer is enabled only if at least one logged-in user has AutoRcv set. The loop
            ' stops at the first match.
            Dim _blnAutoRcv As Boolean = False
            Dim _usinfo As New UserInfoEntity

            ' The loop variable overwrites the instance created above, so that initial New is
            ' never used.
            For Each _usinfo In MDZ00000.Gl_UserInfo
                If _usinfo.AutoRcv = True Then
                    _blnAutoRcv = True
                    Exit For
                End If
            Next

            If _blnAutoRcv = True Then
                Dim _cmnDM As New CommonManager()

                ' The interval is stored in minutes and defaults to 15 when the key is missing or
                ' empty.
                Dim _riAutoRcvIntarval As String = _cmnDM.ProfileGet("CONFIG", "AUTORCVINTERVAL", "15", Application.StartupPath() & "\..\Application\kaigo_d_s.ini")

                If String.IsNullOrEmpty(_riAutoRcvIntarval) Then
                    _riAutoRcvIntarval = "15"
                End If

                ' Minutes are converted to milliseconds: the default 15 gives 15 * 60 * 1000 =
                ' 900000. A non-numeric value makes CInt throw. Above 35791 minutes the Integer
                ' product overflows. Zero or a negative value is rejected by the Timer's Interval
                ' setter. Each of these lands in the Catch, which disables the timer.
                TimerAutoRcv.Interval = CInt(_riAutoRcvIntarval) * 60 * 1000

                TimerAutoRcv.Enabled = True
            Else
                TimerAutoRcv.Enabled = False
            End If

        Catch ex As Exception
            TimerAutoRcv.Enabled = False
        End Try

    End Sub

    ''' <summary>
    ''' Close-time checks run only for user-initiated closes; Application.Exit bypasses them. iRetc
    ''' is a Short because CShort(True) is -1 and CBool(-1) is True, so -1 means cancel the close
    ''' and 0 means allow it.
    ''' </summary>
    Private Sub FDA01001_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If e.CloseReason = CloseReason.ApplicationExitCall Then
            Exit Sub
        End If

        ' The initial value copied from e.Cancel is overwritten on every path below.
        Dim iRetc As Short = CShort(e.Cancel)

        '---XML受信中?
        If PDZ10000.Gb_StartupRcvFlg = True OrElse PDZ10000.Gb_AutoRcvFlg = True OrElse PDZ10000.Gb_ManualRcvFlg = True Then

            ' Closing is refused while a startup, automatic or manual receive flag is set. The
            ' user must retry once receiving ends.
            MDZ99999.GFnc_Message("WD0901",
                                  "自動受信中です。" & ControlChars.CrLf &
                                  "しばらく待って、再度終了してください。",
                                  MessageBoxDefaultButton.Button1)

            iRetc = -1

            e.Cancel = CBool(iRetc)

            Exit Sub

        End If

        ' When a backup is due, iRetc stays -1 if the user confirms. The backup form runs and the
        ' close is then cancelled, so the user has to close again after backing up. Declining sets
        ' iRetc to 0 and the close proceeds.
        If BackupDateCheck() = True Then
            iRetc = -1
            Dim fds As FDS09003
            fds = New FDS09003
            If fds.ShowDialog() = Windows.Forms.DialogResult.Yes Then
                Dim fda As FDA06001
                fda = New FDA06001

                ' The backup form is told to run its backup action before it is shown modally.
                fda.action = fda.BackupAction

                fda.ShowDialog()
                fda.Dispose()

            Else
                iRetc = 0
            End If

            fds.Dispose()
        Else
            iRetc = 0
        End If

        e.Cancel = CBool(iRetc)

    End Sub

    ''' <summary>
    ''' Returns True when a backup is due. That is the case when the stored date is missing, not
    ''' eight numeric characters, unparsable, or at least three months old. Any exception also
    ''' returns True.
    ''' </summary>
    Private Function BackupDateCheck() As Boolean

        Dim date_backup As String = Nothing

        Dim date_backup_next As DateTime
        Dim date_backup3_next As DateTime
        Dim date_now As DateTime = Now

        Dim cm As Calendar
        Dim cmnDM As New CommonManager()
        cm = CultureInfo.InvariantCulture.Calendar

        Try

            date_backup = cmnDM.ProfileGet("BACKUP", "BACKUPDATE", "", Application.StartupPath() & "\..\Application\kaigo_d_s.ini")

            ' Uses And rather than AndAlso, so all three conditions are evaluated. If date_backup
            ' were Nothing, the Length access would throw and the Catch would return True.
            If date_backup <> "" And date_backup.Length = 8 And IsNumeric(date_backup) = True Then
                ' The value is read as yyyyMMdd and rebuilt as month/day/year text for
                ' DateTime.Parse. Parse uses the current culture, so the result depends on the
                ' machine's date order.
                date_backup_next = DateTime.Parse(date_backup.Substring(4, 2) & "/" & date_backup.Substring(6, 2) & "/" & date_backup.Substring(0, 4))

                ' AddMonths on the invariant Gregorian calendar clamps to the last valid day, so a
                ' day-31 backup moves to the end of a shorter month.
                date_backup3_next = cm.AddMonths(date_backup_next, 3)

                ' A backup is not yet due only while now is strictly earlier than the three-month
                ' mark.
                If DateTime.Compare(date_now, date_backup3_next) < 0 Then
                    Return False

                End If

            End If

            Return True
        Catch ex As Exception

            Return True
        End Try

    End Function

    ''' <summary>
    ''' Settings are saved only for a user-initiated close, matching the guard in FormClosing.
    ''' </summary>
    Private Sub FDA01001_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        If e.CloseReason = CloseReason.ApplicationExitCall Then
            Exit Sub
        End If

        Call Lsub_Terminate_Process()

    End Sub

    ''' <summary>
    ''' Saves the refine choice, the last selected office and the window geometry to the INI files.
    ''' A failure shows the full exception text in an error message.
    ''' </summary>
    Private Sub Lsub_Terminate_Process()

        Try

            Dim cmnDM As New CommonManager()

            '正常終了時の処理
            '・帳票精査のラジオボタンの値を格納
            If Me.rdoAllMonth.Checked = True Then
                ' Writes the same "0" and "3" values that Lsub_SetRefine reads back at startup.
                cmnDM.ProfileSet("CONFIG", "REFINE", "0", Application.StartupPath() & "\..\Application\kaigo_d_s.ini")
            ElseIf Me.rdoThreeMonth.Checked = True Then
                cmnDM.ProfileSet("CONFIG", "REFINE", "3", Application.StartupPath() & "\..\Application\kaigo_d_s.ini")
            End If

            '・前回事業所を書き込む
            If cmbJigyosyo.Items.Count = 0 Then
                '利用対象事業所なし
                cmnDM.ProfileSet("LAST", "JIGYOSHO", "", PDZ10000.Gs_InitialININame)
                ' With no offices in the combo, both last-office keys are cleared.
                cmnDM.ProfileSet("LAST", "JIGYOSHO_BAN", "", PDZ10000.Gs_InitialININame)
            Else

                cmnDM.ProfileSet("LAST", "JIGYOSHO", cmbJigyosyo.Text, PDZ10000.Gs_InitialININame)

                ' The office number is stored only for the DAIRININUSER kind. Every other kind
                ' gets an empty JIGYOSHO_BAN.
                If CommonManager.UserKind.DAIRININUSER <> cmnDM.UserKindGet(cmbJigyosyo.Text) Then
                    '一番管理者の場合
                    cmnDM.ProfileSet("LAST", "JIGYOSHO_BAN", "", PDZ10000.Gs_InitialININame)
                Else
                    '事業所の場合
                    cmnDM.ProfileSet("LAST", "JIGYOSHO_BAN", CommonGlobalObject.Gs_SeletedJigyosyoNo, PDZ10000.Gs_InitialININame)
                End If
            End If

            '・ウィンドウ位置
            If Me.WindowState = FormWindowState.Minimized Then
                ' A minimized window's Top is stored multiplied by 1000, so a Top of 5 would be
                ' written as 5000.
                cmnDM.ProfileSet("POSITION", "TOP", CStr(Me.Top * 1000), PDZ10000.Gs_InitialININame)
            Else
                cmnDM.ProfileSet("POSITION", "TOP", CStr(Me.Top), PDZ10000.Gs_InitialININame)
            End If

            ' Width and height are saved unscaled, whatever the window state.
            cmnDM.ProfileSet("POSITION", "WIDTH", CStr(Me.Width), PDZ10000.Gs_InitialININame)
            cmnDM.ProfileSet("POSITION", "HEIGHT", CStr(Me.Height), PDZ10000.Gs_InitialININame)

            If Me.WindowState = FormWindowState.Minimized Then
                ' Left is scaled by 1000 when minimized, the same way Top is.
                cmnDM.ProfileSet("POSITION", "LEFT", CStr(Me.Left * 1000), PDZ10000.Gs_InitialININame)
            Else
                cmnDM.ProfileSet("POSITION", "LEFT", CStr(Me.Left), PDZ10000.Gs_InitialININame)
            End If

        Catch ex As Exception
            MDZ99999.GFnc_Message("ED9991",
                         "アプリケーションでエラーが発生しました。" & ControlChars.CrLf &
                         "伝送通信ソフトを終了し、再度実施してください。" & ControlChars.CrLf & ControlChars.CrLf &
                         ex.ToString,
                         MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub lsvInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvInfo.Click
        Call Lsub_lsvinfoSelect()
    End Sub

    ''' <summary>
    ''' Records the selected row in iPos and sets bDetailDisp, which later drive reselection and
    ''' read marking. It then shows details according to the folder node's text and the user kind,
    ''' and finally refreshes the toolbar.
    ''' </summary>
    Private Sub Lsub_lsvinfoSelect()

        Dim cmnDM As New CommonManager()

        If lsvInfo.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        iPos = lsvInfo.SelectedItems(0).Index
        bDetailDisp = True

        If InStr(1, sstInfo.SelectedNode.Text, "送信結果", CompareMethod.Binary) Then
            ' The Tag is accessed late-bound as an object exposing Cancel.Value. For
            ' ISDNJIGYOSYOUSER the Tag is never read.
            Dim tag As Object = lsvInfo.SelectedItems(0).Tag

            If CommonManager.UserKind.ISDNJIGYOSYOUSER = cmnDM.UserKindGet(cmbJigyosyo.Text) Then
                Lsub_Set_Result_Detail()

            ElseIf Equals(tag.Cancel.Value, "－") Or Equals(tag.Cancel.Value, "") Then
                Lsub_Set_Result_Detail_i()
            Else
                TabControl1.SelectedIndex = 1
                tab_Lsub_Set_Result_Detail_i()

            End If
        End If

        If InStr(1, sstInfo.SelectedNode.Text, "連絡文書", CompareMethod.Binary) Then

            If CommonManager.UserKind.ISDNJIGYOSYOUSER = cmnDM.UserKindGet(cmbJigyosyo.Text) Then
                Call Lsub_Set_Renraku_Detail()
            Else
                '連絡文書と印刷物で分岐する
                If TypeOf (lsvInfo.SelectedItems(0).Tag) Is DataContactXmlRenrakuEntity Then
                    Lsub_Set_Renraku_Detail_i()
                Else
                    Lsub_Set_Print_Detail_i()
                End If
            End If

        End If

        If InStr(1, sstInfo.SelectedNode.Text, "審査・支払", CompareMethod.Binary) Then

            If CommonManager.UserKind.ISDNJIGYOSYOUSER = cmnDM.UserKindGet(cmbJigyosyo.Text) Then
                Call Lsub_Set_Sinsa_Detail()
            Else
                Call Lsub_Set_Sinsa_Detail_i()
            End If
        End If

        Call Lsub_Set_ToolBar() 'ツールバー使用制御
    End Sub

    ''' <summary>
    ''' Double-click saves the attachment of the selected row. Office and IJIGYOSYOUSER users save
    ''' from the database for the send-result, contact and print folders. Other users save only when
    ''' the stored result file confirms a matching attachment or the row is marked as having one.
    ''' </summary>
    Private Sub lsvInfo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvInfo.DoubleClick

        Dim cmnDM As New CommonManager()
        Dim cls_Denso3 As New clsDenso3()

        If lsvInfo.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim tmpJigyosyo As String = String.Empty
        tmpJigyosyo = cmbJigyosyo.Text

        If cmnDM.UserKindGet(tmpJigyosyo) = CommonManager.UserKind.DAIRININUSER OrElse cmnDM.UserKindGet(tmpJigyosyo) = CommonManager.UserKind.IJIGYOSYOUSER Then
            '事業所・一番管理者のときはデータベースから(データが存在しない場合は保存しない)

            If InStr(1, sstInfo.SelectedNode.Text, "送信結果") <> 0 OrElse
               InStr(1, sstInfo.SelectedNode.Text, "連絡文書") <> 0 OrElse
               InStr(1, sstInfo.SelectedNode.Text, "印刷") <> 0 Then
                ' Passes True to Lsub_Attach_Save_i. The rest of the handler is skipped.
                Lsub_Attach_Save_i(True)
                Exit Sub
            End If

        Else
            '利用者
            If InStr(1, sstInfo.SelectedNode.Text, "送信結果") <> 0 Then

                ' Ls_Tbl_OrignalPath is indexed by list position, so it must stay in the same
                ' order as lsvInfo's items.
                cls_Denso3.DknFile = Ls_Tbl_OrignalPath(lsvInfo.SelectedItems(0).Index)

                If cls_Denso3.Regist_Result = True Then

                    If cls_Denso3.Regist_CsvErr Or cls_Denso3.Regist_Xml Then
                        ' Attachment number 0 is selected before Regist_AttachFile is read. That
                        ' file name must equal the second column's text for the save to run.
                        cls_Denso3.Regist_AttachNo = 0

                        If cls_Denso3.Regist_AttachFile = lsvInfo.SelectedItems(0).SubItems(1).Text Then
                            Lsub_Attach_Save()
                        End If
                    End If
                End If
            End If

            If InStr(1, sstInfo.SelectedNode.Text, "連絡文書") <> 0 Then

                ' The fourth column's "有り" text means the contact document has an attachment.
                If lsvInfo.SelectedItems(0).SubItems(3).Text = "有り" Then
                    Lsub_Attach_Save()
                End If

            End If

            cls_Denso3 = Nothing
        End If

    End Sub

    Private Sub lsvInfo_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lsvInfo.KeyUp
        Call Lsub_lsvinfoSelect()
    End Sub

    ''' <summary>
    ''' Focus leaving the list marks the selected item as read only when a detail view was shown.
    ''' bDetailDisp is always reset afterwards.
    ''' </summary>
    Private Sub lsvInfo_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvInfo.Leave
        'フォーカスがなくなっても選択行が分かるように
        lsvInfo.HideSelection = False
        '詳細画面を表示している場合は、Listの一覧を表示していないので
        '既読した場合DBは更新するが、表示の制御を行わないので
        'するしないの制御をする。
        If lsvInfo.SelectedItems.Count > 0 Then
            '詳細画面を表示している場合は、Listの一覧を表示していないので
            '既読した場合DBは更新するが、表示の制御を行わないので
            'するしないの制御をする。
            If bDetailDisp = True Then
                Call Lsub_Set_lsvInfo_KidokuUpdate()  'リスト既読更新
            End If

        End If
        bDetailDisp = False
    End Sub

    ''' <summary>
    ''' Restores the selection at iPos, the last row chosen in Lsub_lsvinfoSelect. This assumes iPos
    ''' is still below the item count after the list was last refilled.
    ''' </summary>
    Private Sub lsvInfo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lsvInfo.MouseDown

        If lsvInfo.Items.Count > 0 Then

            lsvInfo.Items(iPos).Selected = True
            lsvInfo.Items(iPos).Focused = True

        End If

        ' Mono opens the context menu before it raises MouseUp, so the menu is chosen on the right button's press too.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then lsvInfo_MouseUp(sender, e)

    End Sub

    ''' <summary>
    ''' Read marking is done only while the list has focus, so selection changes made in code while
    ''' the list is unfocused do not mark items as read.
    ''' </summary>
    Private Sub lsvInfo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvInfo.SelectedIndexChanged
        If lsvInfo.Focused AndAlso lsvInfo.SelectedItems.Count > 0 Then

            '詳細画面を表示している場合は、Listの一覧を表示していないので
            '既読した場合DBは更新するが、表示の制御を行わないので
            'するしないの制御をする。
            If bDetailDisp = True Then
                Call Lsub_Set_lsvInfo_KidokuUpdate()  'リスト既読更新
            End If

        End If
    End Sub


    ''' <summary>
    ''' Picks and configures the context menu for the current folder. The error-text items are
    ''' disabled first and re-enabled only when a case allows it. For buttons other than the right
    ''' one, no menu is assigned and the previously assigned menu stays in place.
    ''' </summary>
    Private Sub lsvInfo_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lsvInfo.MouseUp

        Dim cmnDM As New CommonManager()
        Dim cls_Denso3 As clsDenso3
        Dim tmpJigyosyo As String = String.Empty
        tmpJigyosyo = cmbJigyosyo.Text

        ' An empty list removes the context menu so that right-clicking shows nothing.
        If lsvInfo.Items.Count < 1 Then
            lsvInfo.ContextMenuStrip = Nothing
            Exit Sub
        End If

        mErrtext.Enabled = False
        mErrtextCont.Enabled = False
        mErrtext2.Enabled = False

        If lsvInfo.SelectedItems.Count = 0 AndAlso
            lsvInfo.Items.Count > 0 Then

            ' Reselects the last known row so that SelectedItems(0) below always has an item.
            lsvInfo.Items(iPos).Selected = True
            lsvInfo.Items(iPos).Focused = True

        End If

        ' For ISDNJIGYOSYOUSER, a row with an empty first column gets no menu and ends the
        ' handler.
        If CommonManager.UserKind.ISDNJIGYOSYOUSER = cmnDM.UserKindGet(tmpJigyosyo) Then
            If lsvInfo.SelectedItems(0).Text = "" Then
                lsvInfo.ContextMenuStrip = Nothing
            End If

            If lsvInfo.SelectedItems(0).Text = "" Then
                Exit Sub
            End If
        End If

        cls_Denso3 = New clsDenso3()

        Dim subIndex As Integer

        ' And mixes a Boolean with InStr's Integer. True converts to -1, whose bits are all set,
        ' so True And 5 gives 5, which is nonzero. A miss gives 0, so this behaves as a logical
        ' AND.
        If e.Button = System.Windows.Forms.MouseButtons.Right And InStr(1, sstInfo.SelectedNode.Text, "送信結果") Then

            mResultDelete.Enabled = True
            mResultDeleteCont.Enabled = True

            If cmnDM.UserKindGet(tmpJigyosyo) = CommonManager.UserKind.IJIGYOSYOUSER _
               OrElse cmnDM.UserKindGet(tmpJigyosyo) = CommonManager.UserKind.DAIRININUSER Then

                ' Rows whose status column (5th), cancel-marker column (4th), sixth column or
                ' cancel-state column (8th) shows any of these values get the two mMakeDelete
                ' items disabled. All other rows get them enabled.
                If String.Equals("到達エラー", lsvInfo.SelectedItems(0).SubItems(4).Text) OrElse
                    String.Equals("送信完了", lsvInfo.SelectedItems(0).SubItems(4).Text) OrElse
                    String.Equals("伝送エラー", lsvInfo.SelectedItems(0).SubItems(4).Text) OrElse
                    String.Equals("外部エラー", lsvInfo.SelectedItems(0).SubItems(4).Text) OrElse
                    String.Equals("上記データ取消", lsvInfo.SelectedItems(0).SubItems(3).Text) OrElse
                    String.Equals("×", lsvInfo.SelectedItems(0).SubItems(5).Text) OrElse
                    String.Equals("取消完了", lsvInfo.SelectedItems(0).SubItems(7).Text) OrElse
                    String.Equals("取消依頼", lsvInfo.SelectedItems(0).SubItems(7).Text) OrElse
                    String.Equals("取消中", lsvInfo.SelectedItems(0).SubItems(7).Text) OrElse
                    String.Equals("取消失敗", lsvInfo.SelectedItems(0).SubItems(7).Text) Then

                    mMakeDelete.Enabled = False
                    mMakeDeleteCont.Enabled = False
                Else
                    mMakeDelete.Enabled = True
                    mMakeDeleteCont.Enabled = True
                End If

                If Not String.Equals("上記データ取消", lsvInfo.SelectedItems(0).SubItems(3).Text) Then

                    Dim xmlEntity As New DataSendXmlSendDataEntity

                    ' The Tag is assigned to the send-data entity, replacing the instance created
                    ' on the line above.
                    xmlEntity = lsvInfo.SelectedItems(0).Tag

                    ' The error-text items are enabled only when the inspection-related folder is
                    ' set, exists and contains at least one entry.
                    If Not String.IsNullOrEmpty(xmlEntity.TenkenReltFilePath.Value) Then
                        '点検関連ファイル存在チェック
                        Dim sTenkenPath As String = cmnDM.ConvertDrivePath(xmlEntity.TenkenReltFilePath.Value)
                        If System.IO.Directory.Exists(sTenkenPath) AndAlso System.IO.Directory.GetFileSystemEntries(sTenkenPath).Length > 0 Then
                            mErrtext.Enabled = True
                            mErrtextCont.Enabled = True
                        End If
                    End If

                End If

            Else
                mMakeDelete.Enabled = False
                mMakeDeleteCont.Enabled = False
                ' Other users read the stored result file for the row, like the double-click path.
                ' Error text is offered only when attachment 0 matches the second column and has
                ' CSV errors or XML.
                cls_Denso3.DknFile = Ls_Tbl_OrignalPath(lsvInfo.SelectedItems(0).Index)

                If cls_Denso3.Regist_Result = True Then

                    cls_Denso3.Regist_AttachNo = 0

                    If cls_Denso3.Regist_AttachFile = lsvInfo.SelectedItems(0).SubItems(1).Text Then

                        If cls_Denso3.Regist_CsvErr Or cls_Denso3.Regist_Xml Then
                            mErrtext.Enabled = True
                            mErrtextCont.Enabled = True
                        End If

                    End If
                End If
            End If

            ' The result menu is assigned even when every optional item stays disabled.
            lsvInfo.ContextMenuStrip = mpResultContextMenu
        End If

        If e.Button = System.Windows.Forms.MouseButtons.Right And InStr(1, sstInfo.SelectedNode.Text, "審査・支払") Then
            lsvInfo.ContextMenuStrip = mpSinsaContextMenu
        End If

        If e.Button = System.Windows.Forms.MouseButtons.Right And InStr(1, sstInfo.SelectedNode.Text, "連絡文書") Then

            If cmnDM.UserKindGet(tmpJigyosyo) = CommonManager.UserKind.IJIGYOSYOUSER OrElse
                cmnDM.UserKindGet(tmpJigyosyo) = CommonManager.UserKind.DAIRININUSER Then

                ' The attachment flag sits in the third column for office and IJIGYOSYOUSER users
                ' and in the fourth column for everyone else.
                subIndex = 2
            Else
                subIndex = 3
            End If

            If lsvInfo.SelectedItems(0).SubItems(subIndex).Text = "有り" Then
                mSaveDalete.Enabled = True
                mSaveDaleteCont.Enabled = True
            Else
                mSaveDalete.Enabled = False
                mSaveDaleteCont.Enabled = False
            End If

            ' Printing is offered only for rows whose first column reads "印刷".
            If lsvInfo.SelectedItems(0).SubItems(0).Text = "印刷" Then
                mPrint.Enabled = True
                mPrintCont.Enabled = True
            Else
                mPrint.Enabled = False
                mPrintCont.Enabled = False
            End If

            lsvInfo.ContextMenuStrip = mpContactContextMenu
        End If

        If e.Button = System.Windows.Forms.MouseButtons.Right And InStr(1, sstInfo.SelectedNode.Text, "ゴミ箱") Then
            lsvInfo.ContextMenuStrip = mpTrashContextMenu
        End If

        cls_Denso3 = Nothing
    End Sub

    ''' <summary>
    ''' Maps a folder path to a list type by substring checks in a fixed order. A later match
    ''' overrides an earlier one, so a path containing both "送信結果" and "ゴミ箱" yields "trash". No
    ''' match gives "". The ByRef argument is not modified.
    ''' </summary>
    Private Function Lfnc_Get_Lsv_Type(ByRef ls_Path As String) As String

        Lfnc_Get_Lsv_Type = ""

        If InStr(1, ls_Path, "送信結果") Then
            Lfnc_Get_Lsv_Type = "result"
        End If

        If InStr(1, ls_Path, "審査・支払") Then
            Lfnc_Get_Lsv_Type = "sinsa"
        End If

        If InStr(1, ls_Path, "連絡文書") Then
            Lfnc_Get_Lsv_Type = "renraku"
        End If

        If InStr(1, ls_Path, "ゴミ箱") Then
            Lfnc_Get_Lsv_Type = "trash"
        End If

    End Function

    ''' <summary>
    ''' Empties the list's items and columns, then shows a guide page. The VENDOR option, compared
    ''' case-insensitively with "TRUE", selects the vendor guide. Otherwise the guide depends on
    ''' whether today is past a fixed cutoff in the code.
    ''' </summary>
    Private Sub Lsub_Set_lsvInfo_UsrId_i()

        lsvInfo.Items.Clear()
        lsvInfo.Columns.Clear()

        Dim cmnDM As New CommonManager()
        Dim iniPath As String = System.IO.Path.Combine(Application.StartupPath, "Kaigo_D.ini")
        Dim vendor As String = cmnDM.ProfileGet("OPTION", "VENDOR", "", iniPath)

        If String.Equals(vendor.ToUpper(), "TRUE") Then
            Dim vGuideName As Object = "GDA00000V.htm"
            Call Lsub_Display_Guide(vGuideName)
        Else
            ' The comparison is strict, so on the cutoff day itself the earlier guide is still
            ' shown. The literal is parsed with the current culture.
            If Today > DateTime.Parse("2027/4/30") Then
                Dim vGuideName As Object = "GDA00002.htm"
                Call Lsub_Display_Guide(vGuideName)
            Else
                Dim vGuideName As Object = "GDA00000.htm"
                Call Lsub_Display_Guide(vGuideName)
            End If
        End If
    End Sub

End Class
