Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions

''' <summary>
''' A form for adding, changing, deleting or viewing one user's transmission settings. The mode
''' comes from PDZ10000.Gi_Edit_Parm: 0 adds, 1 changes, 2 deletes, and any other value shows an
''' info title. The user comes from PDZ10000.Gs_Edit_User. On load it reads the auto-receive
''' interval from the shared ini, then fills and locks controls by mode and user kind, reading the
''' password and receive flags from the user's config file and, for DAIRININUSER users, the
''' registered office numbers. Office numbers are edited in LstJigyosyoNo, and the list view is
''' rebuilt from it after each add or delete, with Li_SelItemIndex keeping a row selected. Check-box
''' handlers cascade (silent mode gates the password and both receive options; auto receive gates
''' the interval), Lfnc_Item_Check_i validates input, and the folder, XML and delete helpers build
''' or remove the per-user MailBox tree.
''' </summary>
Public Class FDA02003
#Region "Private変数用宣言"
    ''' <summary>
    ''' Office numbers as loaded for the user by Lsub_JigyosyoInfo_Display, sorted, and kept apart
    ''' from LstJigyosyoNo, which the add and delete buttons change.
    ''' </summary>
    Private LstOrigJigyosyoNo As New List(Of String)()
    ''' <summary>
    ''' Index of the last selected list view row. It starts at 0 and is set by SelectedIndexChanged.
    ''' MouseUp uses it to restore a lost selection, and delete uses it to pick the row to select
    ''' next.
    ''' </summary>
    Private Li_SelItemIndex As Integer
    ''' <summary>
    ''' Auto-receive interval text read from the ini. It stays Nothing when reading threw, and
    ''' Nothing compares equal to vbNullString, so every reader below then falls back to 15.
    ''' </summary>
    Private Ls_AutoRcvInterval As String
    ''' <summary>
    ''' Working, sorted list of office numbers. The list view is cleared and refilled from it after
    ''' every add or delete, so row order always follows this list.
    ''' </summary>
    Private LstJigyosyoNo As List(Of String) = New List(Of String)
    Private LS_Kill_File As String
#End Region

#Region "フォームロード"
    ''' <summary>
    ''' Order matters: Lsub_Get_AutoRcvInterval must run before Lsub_Init_Item, which reads
    ''' Ls_AutoRcvInterval, and Lsub_Init_Item must fill the list view before the first row is
    ''' selected below.
    ''' </summary>
    Private Sub FDA02003_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The condition below reduces to a non-add mode for a user whose kind is neither
        ' IJIGYOSYOUSER nor DAIRININUSER; only those users are filled by
        ' Lsub_SetFromConfig_ConnectInfo, because Lsub_Init_Item handles the other two kinds.
        Dim dbcom As New KDS_DL_COMMON.CommonManager   'CommonManagerクラスをインスタンス化

        ''タブの操作制御
        Call Lsub_TabEnabled()

        'プロファイル情報の読み込み処理（自動受信間隔）
        Call Lsub_Get_AutoRcvInterval()

        ''項目クリア処理
        Call Lsub_Init_Item()

        ''通常の追加と代理追加では条件が異なる
        If (PDZ10000.Gi_Edit_Parm = 0) OrElse (Not (dbcom.UserKindGet(PDZ10000.Gs_Edit_User) = KDS_DL_COMMON.CommonManager.UserKind.IJIGYOSYOUSER) AndAlso Not (dbcom.UserKindGet(PDZ10000.Gs_Edit_User) = KDS_DL_COMMON.CommonManager.UserKind.DAIRININUSER)) Then

            ''その他の処理は変更と共通
            If PDZ10000.Gi_Edit_Parm <> 0 Then
                ''config情報の読み込み
                Call Lsub_SetFromConfig_ConnectInfo()
            End If
        End If

        '編集モードにより、入力欄を選択状態にする
        If PDZ10000.Gi_Edit_Parm = 0 Then
            ' In add mode focus starts in the user ID box. In change mode only an agent user gets
            ' focus in the office number box, since the user ID is locked for existing users.
            txtUserId_i.Select()
        ElseIf (PDZ10000.Gi_Edit_Parm = 1) Then
            If (dbcom.UserKindGet(PDZ10000.Gs_Edit_User) = KDS_DL_COMMON.CommonManager.UserKind.DAIRININUSER) Then
                JigyosyoNo.Select()
            End If
        End If

        '先頭の事業所を選択状態にする
        If (lsvJigyosyo.Items.Count > 0) Then
            ' Selecting the first row raises SelectedIndexChanged and sets Li_SelItemIndex to 0.
            ' With no rows, delete stays off, because cmdJigyosyoDel_Click reads SelectedItems(0).
            lsvJigyosyo.Items.Item(0).Selected = True
        Else
            cmdJigyosyoDel.Enabled = False
        End If

        'タイトル文字の設定
        Select Case PDZ10000.Gi_Edit_Parm
            ' The title follows the mode; any value other than 0, 1 or 2 gets the generic info
            ' title.
            Case 0
                Me.Text = "設定追加"
            Case 1
                Me.Text = "設定変更"
            Case 2
                Me.Text = "設定削除"
            Case Else
                Me.Text = "設定情報"
        End Select

        'ベンダモードの場合は、ヘルプボタンを非表示する。
        If MDZ00000.GFnc_GetReleaseType() = "Vendor" Then
            ' Help is hidden only when GFnc_GetReleaseType returns exactly "Vendor".
            cmdHelp.Visible = False
        End If
    End Sub
#End Region

#Region "操作制御"
    ''' <summary>
    ''' Enables help, OK and cancel in every mode except delete (2). In delete mode they keep the
    ''' state set in the designer.
    ''' </summary>
    Private Sub Lsub_TabEnabled()
        If PDZ10000.Gi_Edit_Parm <> 2 Then
            cmdHelp.Enabled = True
            cmdOK.Enabled = True
            cmdCancel.Enabled = True
        End If
    End Sub
#End Region

#Region "自動受信間隔の読み込み処理"
    Private Sub Lsub_Get_AutoRcvInterval()
        Try
            Dim sys As New KDS_DL_COMMON.CommonManager
            ' ProfileGet is given "15" as the default for a missing key, and the path is relative
            ' to the start-up folder. Any exception is swallowed, leaving the field Nothing.
            Ls_AutoRcvInterval = sys.ProfileGet("CONFIG", "AUTORCVINTERVAL", "15", System.Windows.Forms.Application.StartupPath & "\..\Application\kaigo_d_s.ini")
        Catch excpt As Exception
        End Try
    End Sub
#End Region

#Region "項目クリア処理"
    ''' <summary>
    ''' Add mode (0) starts from a blank form with the password and receive options locked. Other
    ''' modes load the existing user by kind, and users of any other kind are left to
    ''' Lsub_SetFromConfig_ConnectInfo from the load handler.
    ''' </summary>
    Private Sub Lsub_Init_Item()
        '追加の場合の処理
        If PDZ10000.Gi_Edit_Parm = 0 Then
            ''ユーザID（個人）
            Call Gsub_Change_Color_Yellow(txtUserId_i, 1)

            ''パスワード
            txtPassWord_i.BackColor = Color.LightGray
            ' The password stays disabled until silent mode is checked, which
            ' chkSilentMode_CheckedChanged handles.
            txtPassWord_i.Enabled = False

            ''起動時自動受信可能
            chkStartupRcv.Enabled = False
            chkStartupRcv.Checked = False

            ''自動受信可能
            chkAutoRcv.Enabled = False
            chkAutoRcv.Checked = False

            ''自動受信間隔
            numAutoRcvInterval.Enabled = False
            If (Ls_AutoRcvInterval <> vbNullString) Then
                ' Precondition: the ini value must be numeric and within the control's Minimum to
                ' Maximum range, since CDec and NumericUpDown.Value accept nothing else. For
                ' example, "15" gives 15.
                numAutoRcvInterval.Value = CDec(Ls_AutoRcvInterval)
            Else
                numAutoRcvInterval.Value = 15
            End If

            ''事業所設定
            frmJigyosyoSet.Visible = False
        Else
            Dim db_com As New KDS_DL_COMMON.CommonManager        'CommonManagerクラスをインスタンス化

            ' An individual business user sees the locked ID and password settings with no office
            ' panel.
            If db_com.UserKindGet(PDZ10000.Gs_Edit_User) = KDS_DL_COMMON.CommonManager.UserKind.IJIGYOSYOUSER Then
                ''ユーザID
                txtUserId_i.Text = PDZ10000.Gs_Edit_User
                txtUserId_i.Enabled = False

                ''事業所設定
                frmJigyosyoSet.Visible = False

                'パスワードの取得
                Call Lsub_Get_Password_i()

            ElseIf db_com.UserKindGet(PDZ10000.Gs_Edit_User) = KDS_DL_COMMON.CommonManager.UserKind.DAIRININUSER Then
                ''ユーザID
                txtUserId_i.Text = PDZ10000.Gs_Edit_User
                ' An agent user also gets the office panel, filled from the stored office numbers.
                txtUserId_i.Enabled = False

                ''事業所設定
                frmJigyosyoSet.Visible = True

                'パスワードの取得
                Call Lsub_Get_Password_i()

                'lsvJigyosyoにdataを表示
                Call Lsub_JigyosyoInfo_Display()

                'イベント発生による再表示を回避
                If PDZ10000.Gi_Edit_Parm = 1 Then
                    ' Only change mode lets office numbers be edited; delete and info modes show
                    ' the list read-only.
                    JigyosyoNo.Enabled = True
                    cmdJigyosyoAdd.Enabled = True
                    cmdJigyosyoDel.Enabled = True
                    lsvJigyosyo.Enabled = True
                Else
                    JigyosyoNo.Enabled = False
                    cmdJigyosyoAdd.Enabled = False
                    cmdJigyosyoDel.Enabled = False
                    lsvJigyosyo.Enabled = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the user's own config file at StartupPath\config\&lt;user id&gt;, in a section named
    ''' by the user ID. A non-empty PASS entry means silent mode is on, while an empty or missing
    ''' one means it is off.
    ''' </summary>
    Private Sub Lsub_Get_Password_i()
        Dim Ls_ProfValue As String, Ls_ProfString As String
        Dim sys As New KDS_DL_COMMON.CommonManager   ''CommonManagerクラスをインスタンス化

        ''修正（2010.07.13） iniファイルからconfigファイルへ変更
        Ls_ProfString = System.Windows.Forms.Application.StartupPath & "\config\" & PDZ10000.Gs_Edit_User

        ''修正（2010.07.02） 自動受信設定を追加
        Ls_ProfValue = sys.ProfileGet(PDZ10000.Gs_Edit_User, "PASS", "", Ls_ProfString)

        ''変更の場合
        If PDZ10000.Gi_Edit_Parm = 1 Then
            ' Setting chkSilentMode.Checked first raises chkSilentMode_CheckedChanged when the
            ' value changes, which checks both receive boxes and resets the interval. The profile
            ' reads below must follow it so the stored values win.
            If (Ls_ProfValue <> vbNullString) Then
                '暗号化解除
                chkSilentMode.Checked = True
                ' The stored PASS value is passed through XorBack with a fixed key to get the text
                ' shown; the read-only branch below uses the same key.
                txtPassWord_i.Text = sys.XorBack(Ls_ProfValue, "67256321")

                ''パスワード
                txtPassWord_i.BackColor = Color.Yellow
                txtPassWord_i.Enabled = True

                ''起動時自動受信可能
                chkStartupRcv.Enabled = True

                ''修正（2010.11.19） 設定元ファイルを選択
                Ls_ProfValue = sys.ProfileGet(PDZ10000.Gs_Edit_User, "STARTUPRCV", "", Ls_ProfString)
                If (Ls_ProfValue <> vbNullString) Then
                    ' Only a case-insensitive "TRUE" checks the box. For example, "true" or "True"
                    ' gives checked, while "1", "yes" or an empty value gives unchecked.
                    If String.Equals(Ls_ProfValue.ToUpper, "TRUE") Then
                        chkStartupRcv.Checked = True
                    Else
                        chkStartupRcv.Checked = False
                    End If
                Else
                    chkStartupRcv.Checked = False
                End If

                ''自動受信可能
                chkAutoRcv.Enabled = True

                ''修正（2010.11.19） 設定元ファイルを選択
                Ls_ProfValue = sys.ProfileGet(PDZ10000.Gs_Edit_User, "AUTORCV", "", Ls_ProfString)
                If (Ls_ProfValue <> vbNullString) Then
                    If String.Equals(Ls_ProfValue.ToUpper, "TRUE") Then
                        chkAutoRcv.Checked = True
                    Else
                        chkAutoRcv.Checked = False
                    End If
                Else
                    chkAutoRcv.Checked = False
                End If

                ''修正（2010.07.02） 追加
                ''一定間隔で自動受信
                If (chkAutoRcv.Checked = True) Then
                    ' The interval is editable only while auto receive is on;
                    ' chkAutoRcv_CheckedChanged applies the same rule on later clicks.
                    numAutoRcvInterval.Enabled = True
                Else
                    numAutoRcvInterval.Enabled = False
                End If

                ''自動受信間隔
                If (Ls_AutoRcvInterval <> vbNullString) Then
                    numAutoRcvInterval.Value = CDec(Ls_AutoRcvInterval)
                Else
                    numAutoRcvInterval.Value = 15
                End If
            Else

                ''送受信中は確認メッセージの表示を省略
                chkSilentMode.Checked = False

                ''パスワード
                txtPassWord_i.Text = ""
                txtPassWord_i.BackColor = Color.LightGray
                txtPassWord_i.Enabled = False

                ''起動時自動受信可能
                chkStartupRcv.Enabled = False
                chkStartupRcv.Checked = False

                ''自動受信可能
                chkAutoRcv.Enabled = False
                chkAutoRcv.Checked = False

                ''自動受信間隔
                numAutoRcvInterval.Enabled = False
                If (Ls_AutoRcvInterval <> vbNullString) Then
                    numAutoRcvInterval.Value = CDec(Ls_AutoRcvInterval)
                Else
                    numAutoRcvInterval.Value = 15
                End If
            End If
        Else
            ' Delete and info modes read the same values as change mode but show the password on a
            ' white background. The block after this branch then disables every control,
            ' overriding whatever the check-box handlers enabled.
            If (Ls_ProfValue <> vbNullString) Then
                ''送受信中は確認メッセージの表示を省略
                chkSilentMode.Checked = True
                '暗号化解除
                txtPassWord_i.Text = sys.XorBack(Ls_ProfValue, "67256321")
                txtPassWord_i.BackColor = SystemColors.Window

                ''修正（2010.07.02） 自動受信設定を追加
                ''起動時自動受信

                ''修正（2010.11.19） 設定元ファイルを選択
                Ls_ProfValue = sys.ProfileGet(PDZ10000.Gs_Edit_User, "STARTUPRCV", "", Ls_ProfString)
                If (Ls_ProfValue <> vbNullString) Then
                    If String.Equals(Ls_ProfValue.ToUpper, "TRUE") Then
                        chkStartupRcv.Checked = True
                    Else
                        chkStartupRcv.Checked = False
                    End If
                Else
                    chkStartupRcv.Checked = False
                End If

                '自動受信可能

                ''修正（2010.11.19） 設定元ファイルを選択
                Ls_ProfValue = sys.ProfileGet(PDZ10000.Gs_Edit_User, "AUTORCV", "", Ls_ProfString)
                If (Ls_ProfValue <> vbNullString) Then
                    If String.Equals(Ls_ProfValue.ToUpper, "TRUE") Then
                        chkAutoRcv.Checked = True
                    Else
                        chkAutoRcv.Checked = False
                    End If
                Else
                    chkAutoRcv.Checked = False
                End If

                ''修正（2010.07.02） 追加
                ''自動受信間隔
                If (Ls_AutoRcvInterval <> vbNullString) Then
                    numAutoRcvInterval.Value = CDec(Ls_AutoRcvInterval)
                Else
                    numAutoRcvInterval.Value = 15
                End If
            Else

                ''送受信中は確認メッセージの表示を省略
                chkSilentMode.Checked = False

                'パスワード
                txtPassWord_i.Text = ""
                txtPassWord_i.BackColor = Color.LightGray

                ''修正（2010.07.02） 自動受信設定を追加
                ''起動時自動受信
                chkStartupRcv.Checked = False

                ''自動受信可能
                chkAutoRcv.Checked = False

                ''自動受信間隔
                If (Ls_AutoRcvInterval <> vbNullString) Then
                    numAutoRcvInterval.Value = CDec(Ls_AutoRcvInterval)
                Else
                    numAutoRcvInterval.Value = 15
                End If
            End If

            ''送受信中は確認メッセージの表示を省略
            chkSilentMode.Enabled = False

            ''パスワード
            txtPassWord_i.Enabled = False

            ''修正（2010.07.02） 自動受信設定を追加
            ''起動時自動受信
            chkStartupRcv.Enabled = False

            ''自動受信可能
            chkAutoRcv.Enabled = False

            ''自動受信間隔
            numAutoRcvInterval.Enabled = False
        End If
    End Sub
#End Region

#Region "登録済みの事業所一覧を表示"
    ''' <summary>
    ''' Asks AgentJigyosyoXml for the numbers registered under the shown user ID, sorts them,
    ''' appends them to LstJigyosyoNo and adds one row per number. Rows here get text only, with no
    ''' key; cmdJigyosyoAdd_Click later rebuilds them with keys.
    ''' </summary>
    Private Sub Lsub_JigyosyoInfo_Display()
        Dim xmlDA As New KDS_DL_DENSOKANRIXML.AgentJigyosyoXml
        LstOrigJigyosyoNo = xmlDA.SubGetAgentJigyosyoNo(txtUserId_i.Text)

        LstOrigJigyosyoNo.Sort()
        For Each pr_Jigyosyo As String In LstOrigJigyosyoNo
            ' This appends rather than replaces, so LstJigyosyoNo holds only the loaded numbers
            ' when it starts empty, as it does on the single call from form load.
            LstJigyosyoNo.Add(pr_Jigyosyo)
        Next

        LstOrigJigyosyoNo.ForEach(Sub(x) lsvJigyosyo.Items.Add(x))
    End Sub

#End Region

#Region "config情報の読み込み処理"
    Private Sub Lsub_SetFromConfig_ConnectInfo()
        ' With Resume Next, a failing line is skipped and the following lines still run, so the
        ' form opens with whatever could be set.
        On Error Resume Next

        ''ユーザID（個人）
        txtUserId_i.Text = PDZ10000.Gs_Edit_User
        ' Shows the user ID and locks every setting. Silent mode, password text and the receive
        ' check marks are not set here, so those boxes keep their current values.
        txtUserId_i.Enabled = False

        ''送受信中は確認メッセージの表示を省略
        chkSilentMode.Enabled = False

        ''パスワード
        txtPassWord_i.Enabled = False
        txtPassWord_i.BackColor = Color.LightGray

        ''起動時自動受信
        chkAutoRcv.Enabled = False
        chkStartupRcv.Enabled = False

        ''自動受信間隔
        If (Ls_AutoRcvInterval <> vbNullString) Then
            numAutoRcvInterval.Value = CDec(Ls_AutoRcvInterval)
        Else
            numAutoRcvInterval.Value = 15
        End If
        numAutoRcvInterval.Enabled = False

        ''事業所設定
        frmJigyosyoSet.Visible = False
    End Sub
#End Region

#Region "キーイベント"
    ''' <summary>
    ''' On every key release the typed ID is classified again. The office panel shows only for
    ''' DAIRININUSER; hiding it also clears the office number box, but rows already in the list view
    ''' stay.
    ''' </summary>
    Private Sub txtUserId_i_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUserId_i.KeyUp
        Dim pr_MngClass As New KDS_DL_COMMON.CommonManager

        If Not pr_MngClass.UserKindGet(txtUserId_i.Text) = KDS_DL_COMMON.CommonManager.UserKind.DAIRININUSER Then
            JigyosyoNo.Text = String.Empty
            frmJigyosyoSet.Visible = False
        Else
            frmJigyosyoSet.Visible = True
        End If

    End Sub
#End Region

#Region "イベントリンク"
    ''' <summary>
    ''' Checking silent mode enables the password and both receive options and checks both boxes by
    ''' default; unchecking disables and unchecks them. Either way the interval is reset to the ini
    ''' value or 15. Setting chkAutoRcv.Checked here also raises chkAutoRcv_CheckedChanged.
    ''' </summary>
    Private Sub chkSilentMode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSilentMode.CheckedChanged
        If (chkSilentMode.Checked = True) Then

            ''パスワード
            txtPassWord_i.BackColor = Color.Yellow
            txtPassWord_i.Enabled = True

            ''起動時自動受信可能
            chkStartupRcv.Enabled = True
            chkStartupRcv.Checked = True

            ''自動受信可能
            chkAutoRcv.Enabled = True
            chkAutoRcv.Checked = True

            ''自動受信間隔
            numAutoRcvInterval.Enabled = True
            If (Ls_AutoRcvInterval <> vbNullString) Then
                numAutoRcvInterval.Value = CDec(Ls_AutoRcvInterval)
            Else
                numAutoRcvInterval.Value = 15
            End If
        Else
            ''パスワード
            txtPassWord_i.BackColor = Color.LightGray
            txtPassWord_i.Enabled = False

            ''起動時自動受信可能
            chkStartupRcv.Enabled = False
            chkStartupRcv.Checked = False

            ''自動受信可能
            chkAutoRcv.Enabled = False
            chkAutoRcv.Checked = False

            ''自動受信間隔
            numAutoRcvInterval.Enabled = False
            If (Ls_AutoRcvInterval <> vbNullString) Then
                numAutoRcvInterval.Value = CDec(Ls_AutoRcvInterval)
            Else
                numAutoRcvInterval.Value = 15
            End If
        End If

    End Sub

    '自動受信間隔の有効無効
    Private Sub chkAutoRcv_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoRcv.CheckedChanged
        '自動受信間隔
        If (chkAutoRcv.Checked = True) Then
            ' Turning auto receive on keeps the current interval. Turning it off resets it to the
            ' ini value or 15, so a value typed while it was on is discarded.
            numAutoRcvInterval.Enabled = True
        Else
            numAutoRcvInterval.Enabled = False

            ''自動受信間隔
            If (Ls_AutoRcvInterval <> vbNullString) Then
                numAutoRcvInterval.Value = CDec(Ls_AutoRcvInterval)
            Else
                numAutoRcvInterval.Value = 15
            End If
        End If
    End Sub
    ''' <summary>
    ''' Checks run in order: empty, pattern, length, duplicate. Each failure shows its message,
    ''' focuses the box, marks it yellow and exits; each pass marks it with the window colour.
    ''' </summary>
    Private Sub cmdJigyosyoAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdJigyosyoAdd.Click
        '事業所番号が入力されているか
        If Trim(JigyosyoNo.Text) = "" Then
            MDZ99999.GFnc_Message("WD1004", "事業所番号が未入力です。" & vbCrLf & vbCrLf & "代理請求する事業所番号を入力してください。", MessageBoxDefaultButton.Button1)
            JigyosyoNo.Focus()
            Gsub_Change_Color_Yellow(JigyosyoNo, 1)
            Exit Sub
        Else
            Gsub_Change_Color_Yellow(JigyosyoNo, 2)
        End If

        '事業所番号フォーマットが正しいか
        If Regex.IsMatch(JigyosyoNo.Text, "^[0-9]{2}[0-9A-HJ-NPR-Z]{1}[0-9]*$") = False Then
            ' The pattern needs two digits, a third character that is a digit or an uppercase
            ' letter other than I, O and Q, then only digits. For example, "12A4567890" passes and
            ' "12I4567890" fails.
            MDZ99999.GFnc_Message("WD1005", "事業所番号が正しく入力されていません。" & vbCrLf & vbCrLf & "代理請求する事業所番号を10桁で入力してください。" & vbCrLf & vbCrLf & "事業所番号の3桁目：規定英数字（0～9、A～H、J～N、P、R～Z）" & vbCrLf & "事業所番号の3桁目以外：半角数字（0～9）", MessageBoxDefaultButton.Button1)
            JigyosyoNo.Focus()
            Gsub_Change_Color_Yellow(JigyosyoNo, 1)
            Exit Sub
        Else
            Gsub_Change_Color_Yellow(JigyosyoNo, 2)
        End If

        ' The pattern sets no length, so only a minimum of 10 is enforced here. For example,
        ' "123456789" passes the pattern but fails this check.
        If JigyosyoNo.Text.Length < 10 Then
            MDZ99999.GFnc_Message("WD1005", "事業所番号が正しく入力されていません。" & vbCrLf & vbCrLf & "代理請求する事業所番号を10桁で入力してください。" & vbCrLf & vbCrLf & "事業所番号の3桁目：規定英数字（0～9、A～H、J～N、P、R～Z）" & vbCrLf & "事業所番号の3桁目以外：半角数字（0～9）", MessageBoxDefaultButton.Button1)
            JigyosyoNo.Focus()
            Gsub_Change_Color_Yellow(JigyosyoNo, 1)
            Exit Sub
        Else
            Gsub_Change_Color_Yellow(JigyosyoNo, 2)
        End If

        '重複チェック
        If lsvJigyosyo.FindItemWithText(JigyosyoNo.Text) IsNot Nothing Then
            ' FindItemWithText does a prefix search, so a row that merely begins with the typed
            ' number also counts as already registered.
            MDZ99999.GFnc_Message("WD1006", String.Format("{0}は、登録済みです。", JigyosyoNo.Text), MessageBoxDefaultButton.Button1)
            JigyosyoNo.Focus()
            Gsub_Change_Color_Yellow(JigyosyoNo, 1)
            Exit Sub
        Else
            Gsub_Change_Color_Yellow(JigyosyoNo, 2)
        End If

        ' The number is added to the working list and sorted, then the view is rebuilt with each
        ' number as both key and text, so the key lookup below finds the new row.
        LstJigyosyoNo.Add(JigyosyoNo.Text)
        LstJigyosyoNo.Sort()

        lsvJigyosyo.Items.Clear()

        LstJigyosyoNo.ForEach(Sub(item) lsvJigyosyo.Items.Add(item, item, 0))

        ' This must run before JigyosyoNo.Clear(), which empties the text used as the key.
        ' Selecting the row raises SelectedIndexChanged, which updates Li_SelItemIndex.
        lsvJigyosyo.Items(JigyosyoNo.Text).Selected = True
        JigyosyoNo.Clear()

        If lsvJigyosyo.Items.Count > 0 Then
            cmdJigyosyoDel.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Cancel on the confirmation leaves everything unchanged. Precondition: a row is selected,
    ''' which the load handler, the add handler and lsvJigyosyo_MouseUp keep true while rows exist.
    ''' </summary>
    Private Sub cmdJigyosyoDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdJigyosyoDel.Click

        If MDZ99999.GFnc_Message("QD1003", "選択した事業所を削除します。よろしいですか？", MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then Exit Sub
        ' The removed number is left in the office number box, so one click on add puts it back.
        ' List.Remove drops only the first match; add rejects duplicate numbers, so there is one
        ' match.
        JigyosyoNo.Text = lsvJigyosyo.SelectedItems(0).Text
        LstJigyosyoNo.Remove(JigyosyoNo.Text)

        lsvJigyosyo.Items.Clear()

        LstJigyosyoNo.ForEach(Sub(item) lsvJigyosyo.Items.Add(item, item, 0))

        If lsvJigyosyo.Items.Count > 0 Then
            ' Selection moves to the row before the removed one, clamped at 0. For example,
            ' removing row 2 of 4 selects row 1 of the 3 left, and removing row 0 selects the new
            ' row 0. If no rows remain, delete is disabled until the next add.
            Li_SelItemIndex -= 1
            If Li_SelItemIndex < 0 Then
                Li_SelItemIndex = 0
            End If
            lsvJigyosyo.Items(Li_SelItemIndex).Selected = True
        Else
            cmdJigyosyoDel.Enabled = False
        End If
    End Sub

    Private Sub lsvJigyosyo_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lsvJigyosyo.MouseUp
        ' Clicking blank space in the list clears the selection; this restores the row stored in
        ' Li_SelItemIndex, so delete always has a target.
        If lsvJigyosyo.Items.Count > 0 Then
            If lsvJigyosyo.SelectedItems.Count = 0 Then
                lsvJigyosyo.Items.Item(Li_SelItemIndex).Selected = True
            End If
        End If
    End Sub

    Private Sub lsvJigyosyo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lsvJigyosyo.SelectedIndexChanged

        If lsvJigyosyo.SelectedItems.Count > 0 Then
            ' Only real selections are recorded; a cleared selection leaves the previous index in
            ' place.
            Li_SelItemIndex = lsvJigyosyo.SelectedIndices(0)
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles cmdOK.Click
        Call Lsub_Commit_Press_i()
    End Sub
#End Region

#Region "入力項目チェック処理（追加対象）"
    ''' <summary>
    ''' KBN 3 skips every check, and KBN 1 also rejects an ID whose config file already exists. It
    ''' returns False at the first failure after showing a message and focusing the field, and True
    ''' when every check passes.
    ''' </summary>
    Private Function Lfnc_Item_Check_i(ByVal KBN As Short) As Boolean

        If KBN = 3 Then Return True

        ''********************************
        ''　　ユーザID（個人）の設定
        ''********************************
        '入力されているか
        If Trim(txtUserId_i.Text) = "" Then
            MDZ99999.GFnc_Message("WD1001", "ユーザＩＤが未入力です。" & vbCrLf & vbCrLf & "「電子請求登録結果に関するお知らせ」に記載されている" & vbCrLf & "ユーザＩＤを入力してください。", MessageBoxDefaultButton.Button1)
            txtUserId_i.Focus()
            Gsub_Change_Color_Yellow(txtUserId_i, 1)
            Return False
        Else
            Gsub_Change_Color_Yellow(txtUserId_i, 2)
        End If

        'ユーザIDフォーマットが正しいか
        If Regex.IsMatch(txtUserId_i.Text, "^(KJ|HD)[0-9A-Z]*$") = False Then
            ' The ID must start with "KJ" or "HD" followed only by digits or uppercase letters;
            ' the length per prefix is checked next.
            MDZ99999.GFnc_Message("WD1002", "ユーザＩＤが正しく入力されていません。" & vbCrLf & vbCrLf & "「電子請求登録結果に関するお知らせ」に記載されている" & vbCrLf & _
                "’KJ’で始まる１４桁、または’HD’で始まる１２桁の" & vbCrLf & "ユーザＩＤを入力してください。", MessageBoxDefaultButton.Button1)
            txtUserId_i.Focus()
            Gsub_Change_Color_Yellow(txtUserId_i, 1)
            Return False
        Else
            Gsub_Change_Color_Yellow(txtUserId_i, 2)
        End If

        'ユーザIDのフォーマットが正しいか（KJで始まる14桁、HDは始まる12桁か）
        If ((Microsoft.VisualBasic.Left(txtUserId_i.Text, 2) = "KJ" And Len(txtUserId_i.Text) <> 14) Or (Microsoft.VisualBasic.Left(txtUserId_i.Text, 2) = "HD" And Len(txtUserId_i.Text) <> 12)) Then
            ' KJ IDs must be 14 characters and HD IDs 12. For example, "HD1234567890" is 12
            ' characters and passes, while "KJ123" fails. And and Or do not short-circuit, so
            ' every part is evaluated.
            MDZ99999.GFnc_Message("WD1002", "ユーザＩＤが正しく入力されていません。" & vbCrLf & vbCrLf & "「電子請求登録結果に関するお知らせ」に記載されている" & vbCrLf & _
                "’KJ’で始まる１４桁、または’HD’で始まる１２桁の" & vbCrLf & "ユーザＩＤを入力してください。", MessageBoxDefaultButton.Button1)
            txtUserId_i.Focus()
            Gsub_Change_Color_Yellow(txtUserId_i, 1)
            Return False
        Else
            Gsub_Change_Color_Yellow(txtUserId_i, 2)
        End If

        '既に同名のユーザは存在していないか
        Dim strName As String = System.IO.Path.Combine(CommonGlobalObject.PATH_CONFIG, txtUserId_i.Text)
        If KBN = 1 And System.IO.File.Exists(strName) Then
            MDZ99999.GFnc_Message("WD1006", String.Format("{0}は、登録済みです。", txtUserId_i.Text), MessageBoxDefaultButton.Button1)
            txtUserId_i.Focus()
            Gsub_Change_Color_Yellow(txtUserId_i, 1)
            Return False
        End If

        ''********************************
        ''     パスワードの設定
        ''********************************
        If chkSilentMode.Checked = True Then
            '入力されているか
            If Trim(txtPassWord_i.Text) = "" Then
                ' A password is required only with silent mode, matching Lsub_Get_Password_i,
                ' where a stored password turns silent mode on.
                MDZ99999.GFnc_Message("WD1007", "パスワードが未入力です。" & vbCrLf & vbCrLf & "「送受信中は確認メッセージの表示を省略する」にチェックを" & vbCrLf & _
                    "付けた場合、電子請求受付システムにログインするパスワード" & vbCrLf & "を入力してください。", MessageBoxDefaultButton.Button1)
                txtPassWord_i.Focus()
                Gsub_Change_Color_Yellow(txtPassWord_i, 1)
                Return False
            Else
                Gsub_Change_Color_Yellow(txtPassWord_i, 2)
            End If
        End If

        ''*************************************
        ''     事業所設定（代理人ユーザのみ）
        ''*************************************
        If ("HD" = Microsoft.VisualBasic.Left(txtUserId_i.Text, 2) AndAlso lsvJigyosyo.Items.Count < 1) Then
            ' An HD ID must have at least one office number in the list view.
            MDZ99999.GFnc_Message("WD1003", "代理請求する事業所が1件も登録されていません。" & vbCrLf & vbCrLf & "事業所番号を入力し、[→]ボタンで登録してください。", MessageBoxDefaultButton.Button1)
            JigyosyoNo.Focus()
            Return False
        Else
            ' Each row is passed with the user ID to SubChkJigyosyoNoExist on a new
            ' AgentJigyosyoXml, and Any stops at the first row reported. Then OK on the
            ' confirmation accepts the input and Cancel fails the check.
            If "HD" = Microsoft.VisualBasic.Left(txtUserId_i.Text, 2) AndAlso lsvJigyosyo.Items.Cast(Of ListViewItem)().Any(Function(item) New KDS_DL_DENSOKANRIXML.AgentJigyosyoXml().SubChkJigyosyoNoExist(txtUserId_i.Text, item.Text)) Then
                If MDZ99999.GFnc_Message("QD1002", "他の代理人ユーザで同じ事業所番号が使用されています。" & vbCrLf & vbCrLf & "このまま登録してよろしいですか？" & vbCrLf & vbCrLf & "登録した場合は他の代理人ユーザから重複する事業所番号を" & vbCrLf & "削除してください。", MessageBoxDefaultButton.Button1) = DialogResult.OK Then
                    Return True
                End If
                Return False
            End If
        End If

        Return True

    End Function
#End Region

#Region "ユーザフォルダの作成処理（追加分）"
    ''' <summary>
    ''' Creates the MailBox tree for one user under PATH_MAILBOX in list order, parent before
    ''' children. Folders that already exist are skipped, so a rerun creates only what is missing.
    ''' The first failure is logged and returns False; folders already made stay.
    ''' </summary>
    Private Function Lsub_Set_UsrDir_i(ByVal s_FolderName As String) As Boolean

        Dim pr_LogWriteClass As New KDS_DL_COMMONLOG.CommonLogManager '@0602

        ''******************************************************************
        ''  フォルダ構成は以下の通り
        ''  （MailBoxは伝送通信ソフトのインストールフォルダの上位フォルダ）
        ''
        ''
        ''                    ┌log(受信ログ）
        ''      MailBox─＼＼┼Document(受信データー時保管フォルダ）
        ''                      ┼ContactBody（お知らせＮo送信）
        ''                      ┼ContactPBody（通常お知らせ）
        ''                      ┼Attachment（添付ファイル格納用）
        ''********************************************************************
        Dim dirList As New List(Of String) From {
            "{0}",  ''{0}に入るのはs_FolderName
            "{0}\log",
            "{0}\Document",
            "{0}\ContactBody",
            "{0}\ContactpBody",
            "{0}\Attachment",
            "{0}\Attachment\SendAttach",
            "{0}\Attachment\ResultAttach",
            "{0}\Attachment\ContactAttach",
            "{0}\Attachment\ContactpAttach",
            "{0}\Attachment\RegistAttach",
            "{0}\Attachment\TestAttach",
            "{0}\Attachment\TestRegistAttach"
        }
        For Each dr As String In dirList
            ' For example, s_FolderName "HD1234567890" with the entry "{0}\Attachment\SendAttach"
            ' gives PATH_MAILBOX\HD1234567890\Attachment\SendAttach.
            Dim dirPath As String = System.IO.Path.Combine(CommonGlobalObject.PATH_MAILBOX, String.Format(dr, s_FolderName))
            If Not System.IO.Directory.Exists(dirPath) Then

                Try
                    MkDir(dirPath)
                Catch ex As Exception
                    pr_LogWriteClass.OutputLog(1, ex, "")
                    Return False
                End Try
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Creates the four per-user XML stores, each from an entity with only UserId set. An exception
    ''' from any Create is logged and returns False, without undoing stores created before it.
    ''' </summary>
    Private Function Lsub_CreateDataXml(ByVal sUserId As String) As Boolean

        Dim pr_LogWriteClass As New KDS_DL_COMMONLOG.CommonLogManager '@0602

        Try
            ''DataSendXml.xml作成
            Dim dataSendXml As New KDS_DL_DENSOKANRIXML.DataSendXml(sUserId)
            Dim dataSendEntity As New KDS_DL_DENSOKANRIXML.DataSendXmlEntity
            dataSendEntity.UserId.Value = sUserId
            dataSendXml.Create(dataSendEntity)

            ''DataResult.xml作成
            Dim dataResultXml As New KDS_DL_DENSOKANRIXML.DataResultXml(sUserId)
            Dim dataResultEntity As New KDS_DL_DENSOKANRIXML.DataResultXmlEntity
            dataResultEntity.UserId.Value = sUserId
            dataResultXml.Create(dataResultEntity)

            ''DataContact.xml作成
            Dim dataContactXml As New KDS_DL_DENSOKANRIXML.DataContactXml(sUserId)
            Dim dataContactPEntity As New KDS_DL_DENSOKANRIXML.DataContactPXmlEntity
            dataContactPEntity.UserId.Value = sUserId
            dataContactXml.Create(dataContactPEntity)

            ''DataContactP.xml作成
            Dim dataContactPXml As New KDS_DL_DENSOKANRIXML.DataContactPXml(sUserId)
            Dim dataContactPEntity2 As New KDS_DL_DENSOKANRIXML.DataContactPXmlEntity
            dataContactPEntity2.UserId.Value = sUserId
            dataContactPXml.Create(dataContactPEntity2)

            Return True
        Catch ex As Exception
            pr_LogWriteClass.OutputLog(1, ex, "")
            Return False
        End Try

    End Function
#End Region

#Region "フォルダ削除処理（追加不可分）"
    ''' <summary>
    ''' Deletes PATH_MAILBOX\&lt;sUserId&gt; through FolderDelete, where a non-zero result means
    ''' failure and shows a message. A missing folder is left alone with no message.
    ''' </summary>
    Private Sub Lsub_Del_UsrDir_i(ByVal sUserId As String)
        Dim sys As New KDS_DL_COMMON.CommonManager   ''CommonManagerクラスをインスタンス化

        Dim dirPath As String = System.IO.Path.Combine(CommonGlobalObject.PATH_MAILBOX, sUserId)
        If System.IO.Directory.Exists(dirPath) Then
            Dim li_ret As Integer = sys.FolderDelete(dirPath)
            If li_ret <> 0 Then
                MDZ99999.GFnc_Message("ED1002", "ユーザの削除に失敗しました。" & vbCrLf & vbCrLf & "伝送通信ソフトや開いているフォルダ（エクスプローラ）は" & vbCrLf & "一旦全て閉じ、再度削除してください。" & vbCrLf & "なお、削除したユーザがユーザ設定の現在登録されている" & vbCrLf & "ユーザに表示されていない場合は、対処は不要です。", MessageBoxDefaultButton.Button1)
            End If
        End If

    End Sub
#End Region

#Region "フォルダ削除処理（削除専用）"
    ''' <summary>
    ''' Deletes the folder named by the user ID text under the start-up-relative ..\MailBox. Dir
    ''' with the Directory attribute returns a non-empty name only when the folder exists. Any
    ''' runtime error jumps to the label and shows the same failure message.
    ''' </summary>
    Private Sub Lsub_Del_UsrDir()
        Dim sys As New KDS_DL_COMMON.CommonManager   ''CommonManagerクラスをインスタンス化
        Dim Ls_DirName As String

        ''MailBoxフォルダをCD
        On Error GoTo Error_Del_UsrDir

        Ls_DirName = System.Windows.Forms.Application.StartupPath & "\..\MailBox\" & txtUserId_i.Text

        If Dir(Ls_DirName, FileAttribute.Directory) <> vbNullString Then
            Dim li_ret As Integer = sys.FolderDelete(Ls_DirName)
            If li_ret <> 0 Then
                MDZ99999.GFnc_Message("ED1002", "ユーザの削除に失敗しました。" & vbCrLf & vbCrLf & "伝送通信ソフトや開いているフォルダ（エクスプローラ）は" & vbCrLf & "一旦全て閉じ、再度削除してください。" & vbCrLf & "なお、削除したユーザがユーザ設定の現在登録されている" & vbCrLf & "ユーザに表示されていない場合は、対処は不要です。", MessageBoxDefaultButton.Button1)
            End If
        End If

        ' This exit keeps the success path from falling into the error label.
        Exit Sub
Error_Del_UsrDir:
        MDZ99999.GFnc_Message("ED1002", "ユーザの削除に失敗しました。" & vbCrLf & vbCrLf & "伝送通信ソフトや開いているフォルダ（エクスプローラ）は" & vbCrLf & "一旦全て閉じ、再度削除してください。" & vbCrLf & "なお、削除したユーザがユーザ設定の現在登録されている" & vbCrLf & "ユーザに表示されていない場合は、対処は不要です。", MessageBoxDefaultButton.Button1)
    End Sub
#End Region

#Region "キャンセルボタン押下"
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' 3 is not one of the modes this form titles, and it is the KBN value for which
        ' Lfnc_Item_Check_i returns True at once.
        PDZ10000.Gi_Edit_Parm = 3
        Me.Close()
    End Sub
#End Region

#Region "ヘルプボタン押下"
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        Try
            ' The help target comes from cmdHelp.Tag. A Nothing Tag makes ToString throw, and that
            ' or any other exception is shown with ex.ToString.
            Dim pr_Manager As New FDA02003Manager

            ''マニュアル起動
            Call pr_Manager.Gsub_ManualOpen(cmdHelp.Tag.ToString)
        Catch ex As Exception
            MDZ99999.GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。" & vbCrLf & vbCrLf & ex.ToString, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

#End Region

#Region "変更ファンクション"
    ''' <summary>
    ''' Target is Object and bound at run time under Option Strict Off, so any control with a
    ''' BackColor works. KBN values other than 1 and 2 leave the colour unchanged.
    ''' </summary>
    Private Sub Gsub_Change_Color_Yellow(ByRef Target As Object, ByRef KBN As Short)
        '
        ' 機能    : 背景色を白色か黄色に変更する
        ' 返り値  : なし
        '
        Select Case KBN
            Case 1      '黄色
                Target.BackColor = Color.Yellow
            Case 2      '白色
                Target.BackColor = SystemColors.Window
        End Select

    End Sub
#End Region

End Class
