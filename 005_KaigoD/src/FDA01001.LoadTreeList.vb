Imports System.IO
Imports KDS_DL_DENSOKANRIXML

''' <summary>
''' メイン画面：起動時の設定、利用者コンボ・フォルダツリー、一覧と詳細（データベース利用者）、ツールバー制御
''' </summary>
Partial Public Class FDA01001
    Inherits System.Windows.Forms.Form

    ' ツリーの各フォルダ（ノードのNameにも使う）
    Private Shared ReadOnly NODE_KINDS As String() = {CommonGlobalObject.NODE_VALUE_SOUSIN_KEKKA,
                                                      CommonGlobalObject.NODE_VALUE_SINSA_SIHARAI,
                                                      CommonGlobalObject.NODE_VALUE_RENRAKU_BUNSYO,
                                                      "ゴミ箱"}

#Region "起動・利用者・フォルダツリー"

    'フォームがコンポーネントの一覧（タイマー等）をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private Sub FDA01001_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim cmnDM As New CommonManager

        'ウィンドウ位置（終了時に保存した値。最小化中に保存した値は使わない）
        Dim sPosTop As String = cmnDM.ProfileGet("POSITION", "TOP", "", PDZ10000.Gs_InitialININame)
        Dim sLeft As String = cmnDM.ProfileGet("POSITION", "LEFT", "", PDZ10000.Gs_InitialININame)
        Dim sWidth As String = cmnDM.ProfileGet("POSITION", "WIDTH", "", PDZ10000.Gs_InitialININame)
        Dim sHeight As String = cmnDM.ProfileGet("POSITION", "HEIGHT", "", PDZ10000.Gs_InitialININame)
        If IsNumeric(sWidth) AndAlso IsNumeric(sHeight) Then Me.Size = New Size(CInt(sWidth), CInt(sHeight))
        If IsNumeric(sPosTop) AndAlso IsNumeric(sLeft) AndAlso Math.Abs(CInt(sPosTop)) < 100000 AndAlso Math.Abs(CInt(sLeft)) < 100000 Then
            Me.Location = New Point(CInt(sLeft), CInt(sPosTop))
        End If

        Me.FDS09901 = New FDS09901

        LSub_AllUserInfoGet()
        LSub_MisousinDataClear()
        Lsub_SetRefine()
        Lsub_AutoRcvTimerStart()

        '利用者コンボ（前回の利用者を選択する）
        Dim sLastUser As String = CommonGlobalObject.Gs_UserID
        For Each user As KDS_DL_USERINFO.UserInfoEntity In MDZ00000.Gl_UserInfo
            If Not cmbJigyosyo.Items.Contains(user.UserID) Then cmbJigyosyo.Items.Add(user.UserID)
        Next
        If cmbJigyosyo.Items.Count = 0 Then
            Lsub_Set_lsvInfo_UsrId_i()
            Lsub_Set_ToolBar()
        ElseIf cmbJigyosyo.Items.Contains(sLastUser) Then
            cmbJigyosyo.SelectedItem = sLastUser
        Else
            cmbJigyosyo.SelectedIndex = 0
        End If

    End Sub

    Private Async Sub FDA01001_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        '起動時受信（マニュアルのダウンロードと並行）
        Dim tskManual As Task = GSub_ManualDownload()
        Await LFnc_StartupRecieve()
        Await tskManual
    End Sub

    Private Sub cmbJigyosyo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbJigyosyo.SelectedIndexChanged
        sstInfo.Nodes.Clear()
        Lsub_SetTreeViewDisp_Midoku_Kidoku()
        If sstInfo.Nodes.Count > 0 Then
            sstInfo.SelectedNode = sstInfo.Nodes(0)
        End If
    End Sub

    Private Sub sstInfo_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles sstInfo.AfterSelect
        Dim cmnDM As New CommonManager
        Dim root As TreeNode = e.Node
        Do While root.Parent IsNot Nothing
            root = root.Parent
        Loop

        'メールボックス（利用者ID、代理人は自分のIDか事業所番号）
        CommonGlobalObject.Gs_UserID = root.Name
        If cmnDM.UserKindGet(cmbJigyosyo.Text) = CommonManager.UserKind.DAIRININUSER AndAlso root.Name <> cmbJigyosyo.Text Then
            CommonGlobalObject.Gs_SeletedJigyosyoNo = root.Name
        Else
            CommonGlobalObject.Gs_SeletedJigyosyoNo = String.Empty
        End If

        Lsub_Set_lsvInfo()
        Lsub_Set_ToolBar()
    End Sub

    ''' <summary>
    ''' フォルダツリーの表示（未読件数）。利用者が変わった時はツリーを作り直す。
    ''' </summary>
    Private Sub Lsub_SetTreeViewDisp_Midoku_Kidoku()
        Dim cmnDM As New CommonManager
        Dim sUser As String = cmbJigyosyo.Text

        'メールボックスの一覧（代理人は自分と事業所ごと）
        Dim folders As New List(Of String)
        If cmnDM.UserKindGet(sUser) = CommonManager.UserKind.DAIRININUSER Then
            folders.Add(sUser)
            For Each user As KDS_DL_USERINFO.UserInfoEntity In MDZ00000.Gl_UserInfo
                If user.UserID = sUser AndAlso Not folders.Contains(user.JigyosyoNo) Then folders.Add(user.JigyosyoNo)
            Next
        ElseIf sUser <> "" Then
            folders.Add(sUser)
        End If

        If sstInfo.Nodes.Count <> folders.Count OrElse Not folders.TrueForAll(Function(f) sstInfo.Nodes.ContainsKey(f)) Then
            sstInfo.Nodes.Clear()
            For Each sFolder As String In folders
                Dim root As TreeNode = sstInfo.Nodes.Add(sFolder, sFolder, "101_Folder.ico", "102_Folder.ico")
                root.Tag = "MN01"
                For Each sKind As String In NODE_KINDS
                    Dim node As TreeNode = root.Nodes.Add(sKind, sKind)
                    node.Tag = "MN02"
                    node.ImageKey = If(sKind = "ゴミ箱", "326_Trash.ico", If(sKind = CommonGlobalObject.NODE_VALUE_RENRAKU_BUNSYO, "165_Contact.ico", "164_Result.ico"))
                    node.SelectedImageKey = node.ImageKey
                    If sKind = "ゴミ箱" Then node.ContextMenuStrip = mpDeleteAllContextMenu
                Next
            Next
            sstInfo.ExpandAll()
        End If

        '未読件数
        If cmnDM.UserKindGet(sUser) = CommonManager.UserKind.ISDNJIGYOSYOUSER Then Exit Sub
        Dim unread As New Dictionary(Of String, String) From {{"未読フラグ", "1"}}
        For Each root As TreeNode In sstInfo.Nodes
            Dim counts As Integer() = {
                New DataSendXmlSendData(root.Name).SearchList(Nothing, unread, False).Count +
                New DataSendXmlCancelData(root.Name).SearchList(Nothing, unread, False).Count,
                New DataResultXmlSinsaShiharai(root.Name).SearchList(Nothing, unread, False).Count,
                New DataContactXmlRenraku(root.Name).SearchList(Nothing, unread, False).Count +
                New DataContactPXmlRenraku(root.Name).SearchList(Nothing, unread, False).Count,
                0}
            For i As Integer = 0 To NODE_KINDS.Length - 1
                Dim sText As String = NODE_KINDS(i) & If(counts(i) > 0, "（" & counts(i) & "）", "")
                If root.Nodes(NODE_KINDS(i)).Text <> sText Then root.Nodes(NODE_KINDS(i)).Text = sText
            Next
        Next
    End Sub

#End Region

#Region "メニュー（ツールバーと同じ処理）"

    Private Sub mnuSend_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSend.Click
        tlbMenu_ButtonClick(btnSend, e)
    End Sub

    Private Sub mnuRecieve_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRecieve.Click
        tlbMenu_ButtonClick(btnRecieve, e)
    End Sub

    Private Sub mnuSendCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSendCancel.Click
        tlbMenu_ButtonClick(btnSendCancel, e)
    End Sub

    ''' <summary>
    ''' [ゴミ箱へ]（一覧のポップアップメニュー）
    ''' </summary>
    Private Sub mResultDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mResultDelete.Click, mResultDeleteCont.Click,
                                                                                        mContactDelete.Click, mContactDeleteCont.Click,
                                                                                        mpSinsaDelete.Click, mpSinsaDeleteCont.Click
        mnuTrash_Click(sender, e)
    End Sub

    ''' <summary>
    ''' [再展開]：審査・支払の通知ファイルを受信データフォルダへ展開し直す
    ''' </summary>
    Private Sub mpReUnlha_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mpReUnlha.Click, mpReUnlhaCont.Click
        If lsvInfo.SelectedItems.Count = 0 OrElse Not TypeOf lsvInfo.SelectedItems(0).Tag Is DataResultXmlSinsaShiharaiEntity Then Exit Sub

        Dim entity As DataResultXmlSinsaShiharaiEntity = CType(lsvInfo.SelectedItems(0).Tag, DataResultXmlSinsaShiharaiEntity)
        Dim cmnDM As New CommonManager
        Dim sZip As String = Path.Combine(cmnDM.ConvertDrivePath(entity.FilePath.Value), entity.FileName.Value)
        Dim sDest As String = Path.Combine(CommonGlobalObject.PATH_DATARCV, Strings.Right(CommonGlobalObject.Gs_UserID, 10))
        Dim result As KDS_DL_RESULTINFO.DataSourceResultInfoEntity = New DALVERO.ArchiveDao().Unzip(sZip, sDest)
        If result.Result Then
            MDZ99999.GFnc_Message("ID4001", "再展開が完了しました。", MessageBoxDefaultButton.Button1)
        Else
            MDZ99999.GFnc_Message("ED9915", "ファイルの解凍に失敗しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
        End If
    End Sub

    ''' <summary>
    ''' [ユーザ設定]：ユーザ一覧から追加・変更・削除し、利用者を読み直す
    ''' </summary>
    Private Sub mnuUserSetting_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuUserSetting.Click
        Dim blnStartFlg As Boolean = TimerAutoRcv.Enabled
        TimerAutoRcv.Enabled = False

        Do
            PDZ10000.Gi_Edit_Parm = 3
            Dim frmList As New FDA02001
            frmList.ShowDialog()
            frmList.Dispose()
            '3:閉じる
            If PDZ10000.Gi_Edit_Parm = 3 Then Exit Do
            Dim frmEdit As New FDA02003
            frmEdit.ShowDialog()
            frmEdit.Dispose()
        Loop

        Dim sUser As String = cmbJigyosyo.Text
        LSub_AllUserInfoGet()
        cmbJigyosyo.Items.Clear()
        sstInfo.Nodes.Clear()
        For Each user As KDS_DL_USERINFO.UserInfoEntity In MDZ00000.Gl_UserInfo
            If Not cmbJigyosyo.Items.Contains(user.UserID) Then cmbJigyosyo.Items.Add(user.UserID)
        Next
        If cmbJigyosyo.Items.Contains(sUser) Then
            cmbJigyosyo.SelectedItem = sUser
        ElseIf cmbJigyosyo.Items.Count > 0 Then
            cmbJigyosyo.SelectedIndex = 0
        Else
            Lsub_Set_lsvInfo_UsrId_i()
            Lsub_Set_ToolBar()
        End If

        Lsub_AutoRcvTimerStart()
        If blnStartFlg AndAlso Not TimerAutoRcv.Enabled Then TimerAutoRcv.Enabled = True
    End Sub

#End Region

#Region "一覧"

    ''' <summary>
    ''' 選択中のフォルダの一覧を表示する
    ''' </summary>
    Private Sub Lsub_Set_lsvInfo()
        Dim cmnDM As New CommonManager
        Dim bDkn As Boolean = cmnDM.UserKindGet(cmbJigyosyo.Text) = CommonManager.UserKind.ISDNJIGYOSYOUSER

        If sstInfo.SelectedNode Is Nothing Then Exit Sub
        Dim sNode As String = sstInfo.SelectedNode.Text

        If InStr(1, sNode, CommonGlobalObject.NODE_VALUE_SOUSIN_KEKKA) <> 0 Then
            If bDkn Then Lsub_Set_lsvInfo_Result() Else Lsub_Set_lsvInfo_Result_i()
        ElseIf InStr(1, sNode, CommonGlobalObject.NODE_VALUE_SINSA_SIHARAI) <> 0 Then
            If bDkn Then Lsub_Set_lsvInfo_Sinsa() Else Lsub_Set_lsvInfo_Sinsa_i()
        ElseIf InStr(1, sNode, CommonGlobalObject.NODE_VALUE_RENRAKU_BUNSYO) <> 0 Then
            If bDkn Then Lsub_Set_lsvInfo_Renraku() Else Lsub_Set_lsvInfo_Renraku_i()
        ElseIf InStr(1, sNode, "ゴミ箱") <> 0 Then
            If bDkn Then Lsub_Set_lsvInfo_Trash() Else Lsub_Set_lsvInfo_Trash_i()
        Else
            If bDkn Then Lsub_Set_lsvInfo_UsrId() Else Lsub_Set_lsvInfo_UsrId_i()
        End If

        If lsvInfo.Items.Count = 0 Then
            iPos = 0
        Else
            iPos = lsvInfo.Items.Count - 1
        End If
    End Sub

    ''' <summary>一覧の列を設定する</summary>
    Private Sub Lsub_Set_Columns(ByVal ParamArray columns() As String)
        lsvInfo.Items.Clear()
        lsvInfo.Columns.Clear()
        For Each sColumn As String In columns
            lsvInfo.Columns.Add(sColumn, If(sColumn.EndsWith("日時") OrElse sColumn.EndsWith("番号") OrElse sColumn.EndsWith("名"), 150, 85))
        Next
    End Sub

    ''' <summary>一覧に1行追加する（未読は太字）</summary>
    Private Function Lfnc_Add_Row(ByVal entity As DataXmlEntity, ByVal ParamArray texts() As String) As ListViewItem
        Dim item As New ListViewItem(texts)
        item.Tag = entity
        Dim midoku As DataXmlItem = Lfnc_Get_MidokuFlg(entity)
        If midoku IsNot Nothing AndAlso midoku.Value = "1" Then item.Font = New Font(lsvInfo.Font, FontStyle.Bold)
        lsvInfo.Items.Add(item)
        Return item
    End Function

    ''' <summary>一覧の最後の行を選択し、ガイドを表示する</summary>
    Private Sub Lsub_Select_LastRow(ByVal sGuide As String)
        Call Lsub_Display_Guide(sGuide)
        If lsvInfo.Items.Count > 0 Then
            lsvInfo.Items(lsvInfo.Items.Count - 1).Selected = True
            lsvInfo.Items(lsvInfo.Items.Count - 1).EnsureVisible()
        End If
    End Sub

    ''' <summary>レコードの未読フラグ</summary>
    Private Shared Function Lfnc_Get_MidokuFlg(ByVal entity As Object) As DataXmlItem
        If TypeOf entity Is DataSendXmlSendDataEntity Then Return CType(entity, DataSendXmlSendDataEntity).MidokuFlg
        If TypeOf entity Is DataSendXmlCancelDataEntity Then Return CType(entity, DataSendXmlCancelDataEntity).CMidokuFlg
        If TypeOf entity Is DataResultXmlSinsaShiharaiEntity Then Return CType(entity, DataResultXmlSinsaShiharaiEntity).MidokuFlg
        If TypeOf entity Is DataContactXmlRenrakuEntity Then Return CType(entity, DataContactXmlRenrakuEntity).MidokuFlg
        If TypeOf entity Is DataContactPXmlRenrakuEntity Then Return CType(entity, DataContactPXmlRenrakuEntity).MidokuFlg
        Return Nothing
    End Function

    ''' <summary>「３ヶ月分表示」のとき、保存日時が３か月より前ならFalse</summary>
    Private Function Lfnc_In_Period(ByVal sDate As String) As Boolean
        If Not rdoThreeMonth.Checked Then Return True
        Return String.CompareOrdinal(sDate, DateTime.Now.AddMonths(-3).ToString("yyyyMMddHHmmss")) >= 0
    End Function

    ''' <summary>
    ''' 送信結果一覧（データベース利用者）。取消を送信した伝送の下に取消の行を表示する。
    ''' </summary>
    Private Sub Lsub_Set_lsvInfo_Result_i()
        Dim cmnDM As New CommonManager
        Lsub_Set_Columns("伝送整理番号", "作成日時", "送信日時", "送信ファイル名", "　状態", "　到達", "　受付", "　取消", "到達番号", "到達日時", "点検日時")

        Dim cancels As List(Of DataSendXmlCancelDataEntity) = New DataSendXmlCancelData(CommonGlobalObject.Gs_UserID).SearchList(Nothing, Nothing, False)
        For Each send As DataSendXmlSendDataEntity In New DataSendXmlSendData(CommonGlobalObject.Gs_UserID).SearchList(Nothing, Nothing, False, "送信日時")
            If Not Lfnc_In_Period(send.SendDate.Value) Then Continue For
            Dim cancel As DataSendXmlCancelDataEntity = cancels.Find(Function(c) c.KaritoutatuNo.Value = send.CancelSendSeiriNo.Value)
            Dim sCancel As String = send.Cancel.Value
            If sCancel = "↓" AndAlso cancel IsNot Nothing AndAlso cancel.CStatus.Value <> "" Then sCancel = cancel.CStatus.Value
            Lfnc_Add_Row(send, send.KaritoutatuNo.Value, cmnDM.FormatDate(send.CreateDate.Value), cmnDM.FormatDate(send.SendDate.Value),
                         send.SousinFileName.Value, send.Status.Value, send.Toutatu.Value, send.Accept.Value, sCancel, send.ToutatuNo.Value,
                         cmnDM.FormatDate(send.ToutatuDate.Value), cmnDM.FormatDate(send.TenkenDate.Value))
            If cancel IsNot Nothing Then
                cancels.Remove(cancel)
                Lfnc_Add_Row(cancel, cancel.KaritoutatuNo.Value, cmnDM.FormatDate(cancel.CCreateDate.Value), cmnDM.FormatDate(cancel.CSendDate.Value),
                             CommonGlobalObject.ELEMENT_VALUE_JYOUKIDENBUN_TORIKESI, cancel.CStatus.Value, cancel.CToutatu.Value, cancel.CAccept.Value, "",
                             cancel.CancelObjToutatuNo.Value, "", cmnDM.FormatDate(cancel.CancelAcceptDate.Value))
            End If
        Next

        Lsub_Select_LastRow("GDB02001.htm")
    End Sub

    ''' <summary>
    ''' 審査・支払一覧（データベース利用者）
    ''' </summary>
    Private Sub Lsub_Set_lsvInfo_Sinsa_i()
        Dim cmnDM As New CommonManager
        Lsub_Set_Columns("請求年月", "受信件数", "受信日時", "通知番号")

        For Each notice As DataResultXmlSinsaShiharaiEntity In New DataResultXmlSinsaShiharai(CommonGlobalObject.Gs_UserID).SearchList(Nothing, Nothing, False, "受信日時")
            If Not Lfnc_In_Period(notice.ReceDate.Value) Then Continue For
            Lfnc_Add_Row(notice, cmnDM.FormatYM(notice.Attr_YearMon.Value), notice.ReceCount.Value & PDZ10000.GCNS_KENSU,
                         cmnDM.FormatDate(notice.ReceDate.Value), notice.Attr_No.Value)
        Next

        Lsub_Select_LastRow("GDC01001.htm")
    End Sub

    ''' <summary>
    ''' 連絡文書一覧（データベース利用者）：連絡文書と印刷物
    ''' </summary>
    Private Sub Lsub_Set_lsvInfo_Renraku_i()
        Dim cmnDM As New CommonManager
        Lsub_Set_Columns("区分", "件名", "添付", "受信日時")

        Dim rows As New List(Of KeyValuePair(Of String, DataXmlEntity))
        For Each contact As DataContactXmlRenrakuEntity In New DataContactXmlRenraku(CommonGlobalObject.Gs_UserID).SearchList(Nothing, Nothing, False)
            rows.Add(New KeyValuePair(Of String, DataXmlEntity)(contact.CReceDate.Value, contact))
        Next
        For Each print As DataContactPXmlRenrakuEntity In New DataContactPXmlRenraku(CommonGlobalObject.Gs_UserID).SearchList(Nothing, Nothing, False)
            rows.Add(New KeyValuePair(Of String, DataXmlEntity)(print.PReceDate.Value, print))
        Next
        rows.Sort(Function(a, b) String.CompareOrdinal(a.Key, b.Key))

        For Each row As KeyValuePair(Of String, DataXmlEntity) In rows
            If Not Lfnc_In_Period(row.Key) Then Continue For
            If TypeOf row.Value Is DataContactXmlRenrakuEntity Then
                Dim contact As DataContactXmlRenrakuEntity = CType(row.Value, DataContactXmlRenrakuEntity)
                Lfnc_Add_Row(contact, CommonGlobalObject.NODE_VALUE_RENRAKU_BUNSYO, contact.CTitle.Value,
                             If(contact.CAttachFileFlg.Value = CommonGlobalObject.FILE_ARI_FLAG, CommonGlobalObject.ELEMENT_VALUE_FILE_ARI, CommonGlobalObject.ELEMENT_VALUE_FILE_NASI),
                             cmnDM.FormatDate(contact.CReceDate.Value))
            Else
                Dim print As DataContactPXmlRenrakuEntity = CType(row.Value, DataContactPXmlRenrakuEntity)
                Lfnc_Add_Row(print, CommonGlobalObject.NODE_VALUE_YINSATU, print.PTitle.Value,
                             If(print.PAttachFileFlg.Value = CommonGlobalObject.FILE_ARI_FLAG, CommonGlobalObject.ELEMENT_VALUE_FILE_ARI, CommonGlobalObject.ELEMENT_VALUE_FILE_NASI),
                             cmnDM.FormatDate(print.PReceDate.Value))
            End If
        Next

        Lsub_Select_LastRow("GDC02001.htm")
    End Sub

    ''' <summary>
    ''' ゴミ箱一覧（データベース利用者）。1列目の種類で削除先（Lsub_Trash_Clean_ByKey）が決まる。
    ''' </summary>
    Private Sub Lsub_Set_lsvInfo_Trash_i()
        Dim cmnDM As New CommonManager
        Lsub_Set_Columns("ゴミの種類", "捨てた日時", "内容")
        Dim sUser As String = CommonGlobalObject.Gs_UserID

        For Each send As DataSendXmlSendDataEntity In New DataSendXmlSendData(sUser).SearchList(Nothing, Nothing, True)
            Lfnc_Add_Row(send, CommonGlobalObject.NODE_VALUE_SOUSIN_KEKKA, cmnDM.FormatDate(send.DeleteDate.Value), send.SousinFileName.Value)
        Next
        For Each cancel As DataSendXmlCancelDataEntity In New DataSendXmlCancelData(sUser).SearchList(Nothing, Nothing, True)
            Lfnc_Add_Row(cancel, "送信結果（取消）", cmnDM.FormatDate(cancel.CDeleteDate.Value), cancel.CancelObjToutatuNo.Value)
        Next
        For Each notice As DataResultXmlSinsaShiharaiEntity In New DataResultXmlSinsaShiharai(sUser).SearchList(Nothing, Nothing, True)
            Lfnc_Add_Row(notice, CommonGlobalObject.NODE_VALUE_SINSA_SIHARAI, cmnDM.FormatDate(notice.DeleteDate.Value), cmnDM.FormatYM(notice.Attr_YearMon.Value))
        Next
        For Each contact As DataContactXmlRenrakuEntity In New DataContactXmlRenraku(sUser).SearchList(Nothing, Nothing, True)
            Lfnc_Add_Row(contact, CommonGlobalObject.NODE_VALUE_RENRAKU_BUNSYO, cmnDM.FormatDate(contact.DeleteDate.Value), contact.CTitle.Value)
        Next
        For Each print As DataContactPXmlRenrakuEntity In New DataContactPXmlRenraku(sUser).SearchList(Nothing, Nothing, True)
            Lfnc_Add_Row(print, CommonGlobalObject.NODE_VALUE_YINSATU, cmnDM.FormatDate(print.DeleteDate.Value), print.PTitle.Value)
        Next

        Lsub_Select_LastRow("GDZ00001.htm")
        iPos = Math.Max(lsvInfo.Items.Count - 1, 0)
    End Sub

    ''' <summary>
    ''' 選択行を既読にする
    ''' </summary>
    Private Sub Lsub_Set_lsvInfo_KidokuUpdate()
        If lsvInfo.SelectedItems.Count = 0 Then Exit Sub
        Dim row As ListViewItem = lsvInfo.SelectedItems(0)
        Dim midoku As DataXmlItem = Lfnc_Get_MidokuFlg(row.Tag)
        If midoku Is Nothing OrElse midoku.Value <> "1" Then Exit Sub

        '自動受信と排他
        Dim mutex As System.Threading.Mutex = WaitForAutoReceiveMutex()
        Try
            midoku.Value = ""
            If TypeOf row.Tag Is DataSendXmlSendDataEntity Then
                Call New DataSendXmlSendData(CommonGlobalObject.Gs_UserID).Update(CType(row.Tag, DataSendXmlSendDataEntity))
            ElseIf TypeOf row.Tag Is DataSendXmlCancelDataEntity Then
                Call New DataSendXmlCancelData(CommonGlobalObject.Gs_UserID).Update(CType(row.Tag, DataSendXmlCancelDataEntity))
            ElseIf TypeOf row.Tag Is DataResultXmlSinsaShiharaiEntity Then
                Call New DataResultXmlSinsaShiharai(CommonGlobalObject.Gs_UserID).Update(CType(row.Tag, DataResultXmlSinsaShiharaiEntity))
            ElseIf TypeOf row.Tag Is DataContactXmlRenrakuEntity Then
                Call New DataContactXmlRenraku(CommonGlobalObject.Gs_UserID).Update(CType(row.Tag, DataContactXmlRenrakuEntity))
            Else
                Call New DataContactPXmlRenraku(CommonGlobalObject.Gs_UserID).Update(CType(row.Tag, DataContactPXmlRenrakuEntity))
            End If
        Finally
            mutex.ReleaseMutex()
            mutex.Close()
        End Try

        row.Font = lsvInfo.Font
        Lsub_SetTreeViewDisp_Midoku_Kidoku()
    End Sub

#End Region

#Region "詳細"

    ''' <summary>
    ''' 送信結果の詳細（事前チェック情報）
    ''' </summary>
    Private Sub Lsub_Set_Result_Detail_i()
        Dim cmnDM As New CommonManager
        txt_Guide.Visible = False
        web_Guide.Visible = False
        TabControl1.Visible = True

        If TypeOf lsvInfo.SelectedItems(0).Tag Is DataSendXmlCancelDataEntity Then
            TabControl1.SelectedIndex = 1
            tab_Lsub_Set_Result_Detail_i()
            Exit Sub
        End If

        TabControl1.SelectedIndex = 0
        Dim send As DataSendXmlSendDataEntity = CType(lsvInfo.SelectedItems(0).Tag, DataSendXmlSendDataEntity)
        tab_Web_Txt2.Text = "到達番号　：" & send.ToutatuNo.Value & vbCrLf &
                            "状態　　　：" & send.Status.Value & vbCrLf &
                            "到達　　　：" & send.Toutatu.Value & " " & send.ToutatuMsgId.Value & " " & send.ToutatuMsg.Value & vbCrLf &
                            "点検結果　：" & send.TenkenResult.Value & vbCrLf &
                            "エラーコード：" & send.ErrCode.Value & vbCrLf &
                            "外部チェック結果：" & send.GaibuChkResult.Value & vbCrLf &
                            "様式チェック結果：" & send.YosikiChkResult.Value & vbCrLf &
                            "点検結果ファイル：" & send.TenkenReltFileName.Value

        Dim sTransmitInfo As String = Path.Combine(cmnDM.ConvertDrivePath(send.TenkenReltFilePath.Value), PDZ10000.GCNS_FILE_TRANSMITINFOXML)
        If send.TenkenReltFilePath.Value <> "" AndAlso File.Exists(sTransmitInfo) Then
            tab_Web_Browser.Navigate(sTransmitInfo)
        Else
            tab_Web_Browser.Navigate("about:blank")
        End If
    End Sub

    ''' <summary>
    ''' 取消送信結果の詳細（選択行の伝送の取消、または取消の行）
    ''' </summary>
    Private Sub tab_Lsub_Set_Result_Detail_i()
        Dim cmnDM As New CommonManager
        txt_Guide.Visible = False
        web_Guide.Visible = False
        TabControl1.Visible = True

        Dim cancel As DataSendXmlCancelDataEntity
        If TypeOf lsvInfo.SelectedItems(0).Tag Is DataSendXmlCancelDataEntity Then
            cancel = CType(lsvInfo.SelectedItems(0).Tag, DataSendXmlCancelDataEntity)
        Else
            Dim sNo As String = CType(lsvInfo.SelectedItems(0).Tag, DataSendXmlSendDataEntity).CancelSendSeiriNo.Value
            cancel = New DataSendXmlCancelData(CommonGlobalObject.Gs_UserID).SearchSingle(New Dictionary(Of String, String) From {{"仮到達番号", sNo}}, Nothing)
        End If

        If cancel Is Nothing OrElse cancel.KaritoutatuNo.Value = "" Then
            tab_Web_Txt.Text = PDZ10000.GCNS_GUIDE_NOMESSAGE
        Else
            tab_Web_Txt.Text = "取消対象の到達番号：" & cancel.CancelObjToutatuNo.Value & vbCrLf &
                               "状態　　　：" & cancel.CStatus.Value & vbCrLf &
                               "受付　　　：" & cancel.CAccept.Value & vbCrLf &
                               "取消受付日時：" & cmnDM.FormatDate(cancel.CancelAcceptDate.Value) & vbCrLf &
                               "エラーコード：" & cancel.CErrCode.Value & vbCrLf &
                               "メッセージ：" & cancel.CMsgId.Value & " " & cancel.CMsg.Value
        End If
    End Sub

    ''' <summary>
    ''' 連絡文書の詳細（ファイル利用者）：本文を表示する
    ''' </summary>
    Private Sub Lsub_Set_Renraku_Detail()
        Dim objDknXml As New clsDenso3
        txt_Guide.Visible = True
        web_Guide.Visible = False
        TabControl1.Visible = False
        txt_Guide.Text = PDZ10000.GCNS_GUIDE_NOMESSAGE

        objDknXml.DknFile = Ls_Tbl_OrignalPath(lsvInfo.SelectedItems(0).Index)
        If objDknXml.Contact_Body <> "" AndAlso File.Exists(objDknXml.Contact_Body) Then
            txt_Guide.Text = File.ReadAllText(objDknXml.Contact_Body, CommonManager.IniEncoding)
        End If
    End Sub

    ''' <summary>
    ''' 伝送データの削除（ファイル利用者）：作成時に保存した送信ファイルを削除する
    ''' </summary>
    Private Sub Dknfile_DataDelete(ByVal s_DknFile As String)
        Dim dknPrg As New clsDenso3
        dknPrg.DknFile = s_DknFile
        For i As Short = 0 To dknPrg.Create_MaxFile
            dknPrg.Create_AttachNo = i
            Dim sFile As String = Path.Combine(dknPrg.Create_FilePath, dknPrg.Create_AttachFile)
            If dknPrg.Create_AttachFile <> "" AndAlso File.Exists(sFile) Then File.Delete(sFile)
        Next
    End Sub

#End Region

#Region "ツールバー"

    ''' <summary>
    ''' 選択中のフォルダと行に合わせて、ツールバーとメニューの使用可否を設定する
    ''' </summary>
    Private Sub Lsub_Set_ToolBar()
        Dim cmnDM As New CommonManager
        Dim bUser As Boolean = cmbJigyosyo.Items.Count > 0 AndAlso sstInfo.SelectedNode IsNot Nothing
        Dim sNode As String = If(sstInfo.SelectedNode Is Nothing, "", sstInfo.SelectedNode.Text)
        Dim row As ListViewItem = If(lsvInfo.SelectedItems.Count > 0, lsvInfo.SelectedItems(0), Nothing)
        Dim bResult As Boolean = row IsNot Nothing AndAlso InStr(1, sNode, CommonGlobalObject.NODE_VALUE_SOUSIN_KEKKA) <> 0
        Dim bRenraku As Boolean = row IsNot Nothing AndAlso InStr(1, sNode, CommonGlobalObject.NODE_VALUE_RENRAKU_BUNSYO) <> 0
        Dim bSinsa As Boolean = row IsNot Nothing AndAlso InStr(1, sNode, CommonGlobalObject.NODE_VALUE_SINSA_SIHARAI) <> 0

        '送信取消：取消できる伝送の行
        Dim bCancel As Boolean = bResult AndAlso TypeOf row.Tag Is DataSendXmlSendDataEntity AndAlso
            Not {"到達エラー", "送信完了", "伝送エラー", "外部エラー"}.Contains(row.SubItems(4).Text) AndAlso
            row.SubItems(5).Text <> "×" AndAlso
            Not {"取消完了", "取消依頼", "取消中", "取消失敗"}.Contains(row.SubItems(7).Text)

        '添付確認：点検結果ファイルのある伝送、添付の有る連絡文書
        Dim bSave As Boolean = False
        If bResult AndAlso TypeOf row.Tag Is DataSendXmlSendDataEntity Then
            Dim sPath As String = cmnDM.ConvertDrivePath(CType(row.Tag, DataSendXmlSendDataEntity).TenkenReltFilePath.Value)
            bSave = sPath <> "" AndAlso Directory.Exists(sPath) AndAlso Directory.GetFileSystemEntries(sPath).Length > 0
        ElseIf bRenraku Then
            bSave = row.SubItems.Count > 2 AndAlso (row.SubItems(2).Text = CommonGlobalObject.ELEMENT_VALUE_FILE_ARI OrElse
                                                    row.SubItems.Count > 3 AndAlso row.SubItems(3).Text = CommonGlobalObject.ELEMENT_VALUE_FILE_ARI)
        End If

        Dim bPrint As Boolean = bRenraku AndAlso row.Text = CommonGlobalObject.NODE_VALUE_YINSATU
        Dim bTrash As Boolean = bResult OrElse bRenraku OrElse bSinsa

        btnSend.Enabled = bUser : mnuSend.Enabled = bUser
        btnRecieve.Enabled = bUser : mnuRecieve.Enabled = bUser
        mnuConnectTest.Enabled = bUser
        btnSendCancel.Enabled = bCancel : mnuSendCancel.Enabled = bCancel
        btnSave.Enabled = bSave : mnuSave.Enabled = bSave
        btnPrint.Enabled = bPrint : mnuPrint.Enabled = bPrint
        btnTrash.Enabled = bTrash : mnuTrash.Enabled = bTrash
    End Sub

#End Region

End Class
