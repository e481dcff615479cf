' Runs the send, receive, send-cancel and connection-test actions, each taking the logged-in user
' ID. For send, cancel and test, the office number comes from one of two places. For an office
' user it is the last ten characters of the ID. For an agent user it is the globally selected
' office. That number and the user ID then pick the matching entry from MDZ00000.Gl_UserInfo.
' Gsub_Send opens a multi-select CSV dialog whose FileOk handler checks the chosen files and
' records the outcome in bFileCheck, which Gsub_Send reads after ShowDialog returns. The work
' itself goes to DataSendManager or OBDARIX.DataReceiveManager, with FDS09902 shown over FDA01001
' while it runs whenever the settings entry has a password.
Option Strict On

Imports System.Windows.Forms
Imports System.IO

Imports KDS_DL_COMMON.CommonGlobalObject
Imports KDS_BL_SEND
Imports KDS_DL_COMMON
Imports KDS_DL_SUPPORT
Imports KDS_DL_USERINFO

'**********************************************************************
''' <summary>
''' Kaigo_D.FDA01001Manager
''' </summary>
''' <remarks>
''' 送受信画面(Manager)
''' </remarks>
'**********************************************************************
Public Class FDA01001Manager

#Region " メンバー定数 "

#End Region

#Region " メンバー変数 "

    ''' <summary> ファイル存在チェック）</summary>
    Private bFileCheck As Boolean

#End Region

#Region " コンストラクタ "
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' 処理なし

    End Sub
#End Region

#Region " コントロール "

    ''' <summary> ファイル選択 ダイアログ </summary>
    Private WithEvents dlgSelFile_i As OpenFileDialog

#End Region

    '********************************************************************************
    ''' <summary>
    ''' Gsub_Send
    ''' </summary>
    ''' <remarks>
    ''' データ送信を行う
    '''  送信するパスの決定</remarks>
    '********************************************************************************
    Public Sub Gsub_Send(ByVal strUserId As String)

        ' strGyoumushaId names the per-user subfolder tried first. strPATH_SEND becomes the
        ' dialog's starting folder and is later compared with PATH_DATASEND to detect a send from
        ' a subfolder.
        Dim strGyoumushaId As String = String.Empty
        Dim strPATH_SEND As String = String.Empty
        Dim strJigyosyoNo As String = String.Empty

        Dim clsCOM_MGR As New CommonManager

        ' UserKindGet is called again in the ElseIf. A user of neither kind leaves the office
        ' number and folder empty, so the dialog opens with no initial directory.
        Try
            ' For an office user the office number is the last ten characters of the user ID, so
            ' an ID shorter than ten characters throws and ends in the Catch.
            If CommonManager.UserKind.IJIGYOSYOUSER = clsCOM_MGR.UserKindGet(strUserId) Then
                '事業所ユーザ
                strJigyosyoNo = strUserId.Substring(strUserId.Length - 10)
                ' For an office user the whole user ID is the name of the first subfolder tried
                ' under PATH_DATASEND.
                strGyoumushaId = strUserId

                '送信フォルダの決定
                strPATH_SEND = Path.Combine(PATH_DATASEND, strGyoumushaId)
                ' Fallback when PATH_DATASEND\<user ID> is missing. If the two characters at index
                ' 2 equal the two at index 4 of the user ID, the root itself is used. Otherwise
                ' the KJ folder is tried, and the root is the last resort.
                If Not Directory.Exists(strPATH_SEND) Then
                    '事業所フォルダ
                    If String.Equals(strUserId.Substring(2, 2), strUserId.Substring(4, 2)) Then
                        strPATH_SEND = PATH_DATASEND
                    Else
                        ' The KJ folder name is "KJ", then the first two characters of the office
                        ' number, then the whole number. For office number 1234567890 it is
                        ' KJ121234567890.
                        strPATH_SEND = Path.Combine(PATH_DATASEND, String.Format("{0}{1}{2}", "KJ", strJigyosyoNo.Substring(0, 2), strJigyosyoNo))
                        If Not Directory.Exists(strPATH_SEND) Then
                            strPATH_SEND = PATH_DATASEND
                        End If
                    End If
                End If

            ElseIf CommonManager.UserKind.DAIRININUSER = clsCOM_MGR.UserKindGet(strUserId) Then
                '代理人ユーザ
                strJigyosyoNo = Gs_SeletedJigyosyoNo
                ' An agent user must have chosen an office beforehand. Without one the user is
                ' warned, and neither the dialog nor the send happens.
                If String.IsNullOrEmpty(strJigyosyoNo) Then
                    Call GFnc_Message("WD2011", "送信する事業所が選択されていません。" & ControlChars.CrLf & ControlChars.CrLf &
                                      "代理人ユーザの中で、送信する事業所番号の" & ControlChars.CrLf &
                                      "フォルダを選択後、送信してください。", MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                ' For agent users the office number doubles as the subfolder name, followed by the
                ' same KJ-then-root fallback as for office users.
                strGyoumushaId = strJigyosyoNo

                '送信フォルダの決定
                strPATH_SEND = Path.Combine(PATH_DATASEND, strJigyosyoNo)
                If Not Directory.Exists(strPATH_SEND) Then
                    '事業所フォルダ
                    strPATH_SEND = Path.Combine(PATH_DATASEND, String.Format("{0}{1}{2}", "KJ", strJigyosyoNo.Substring(0, 2), strJigyosyoNo))
                    If Not Directory.Exists(strPATH_SEND) Then
                        strPATH_SEND = PATH_DATASEND
                    End If
                End If

            End If

            ' A new dialog is made on each call. Because the field is declared WithEvents,
            ' assigning it hooks dlgSelFile_i_FileOk, which runs inside ShowDialog when the user
            ' presses OK.
            Me.dlgSelFile_i = New OpenFileDialog()
            ' ダイアログの初期値を設定
            Me.dlgSelFile_i.InitialDirectory = strPATH_SEND
            Me.dlgSelFile_i.FileName = Nothing
            'ファイル拡張子自動付加しない
            Me.dlgSelFile_i.AddExtension = False
            ' ダイアログのフィルタを設定
            Me.dlgSelFile_i.Filter = "ＣＳＶ ファイル (*.csv)|*.csv|テスト機能CSVファイル(*.csv)|*.csv"

            ' 既定のフィルタを設定
            Me.dlgSelFile_i.FilterIndex = 1
            ' ダイアログに読み取り専用チェックボックスを表示する
            Me.dlgSelFile_i.ShowReadOnly = True
            ' ダイアログに複数ファイル設定
            Me.dlgSelFile_i.Multiselect = True

            ' 存在しないファイルが指定された場合、警告を表示しない
            Me.dlgSelFile_i.CheckFileExists = False
            ' ファイル拡張子自動付加
            Me.dlgSelFile_i.AddExtension = True

            ' Filter index 1 is the normal CSV and 2 the test-function CSV. The index left
            ' selected is read back below and passed to DataSend. CheckFileExists is off, so typed
            ' names of missing files reach the FileOk handler.
            Dim result As DialogResult = Me.dlgSelFile_i.ShowDialog()

            ' Only Cancel or No stops here. On OK the FileOk handler has already run and set
            ' bFileCheck.
            If result = DialogResult.Cancel Or result = DialogResult.No Then
                Exit Sub
            End If

            ' bFileCheck is False when FileOk rejected a file. The dialog still closed because
            ' that handler leaves e.Cancel False, so the whole send is abandoned here rather than
            ' the dialog reopening.
            If Not bFileCheck Then
                Exit Sub
            End If
            'データ送信
            Dim Str_filename As String = String.Join(",", Me.dlgSelFile_i.FileNames) & ","

            '自事業所の設定情報を取得する（ユーザID、事業所番号を元に取得）
            Dim ensetting As New KDS_DL_USERINFO.UserInfoEntity
            ' Finds the settings entry matching both user ID and office number. With no match,
            ' ensetting keeps the new blank entity, never another user's or office's settings.
            For Each entry As KDS_DL_USERINFO.UserInfoEntity In MDZ00000.Gl_UserInfo
                If entry.UserID = strUserId AndAlso entry.JigyosyoNo = strJigyosyoNo Then
                    ensetting = entry
                    Exit For
                End If
            Next

            ' サポート情報を取得）
            Dim supdao As New KDS_DL_SUPPORT.SupportDao
            Dim ensupport As New SupportInfoEntity
            ' The support entity created above is replaced by the DAO result. Only its
            ' Kaigo_D_Version_API value is used, passed on to DataSend.
            ensupport = supdao.SupportInfoGet()

            '選択されたサブフォルダ内のファイルかどうか調査
            Dim sendFromSubFolder As Boolean = False
            ' Str_filename joins the selected paths with commas and adds a trailing comma. For
            ' example, C:\d\a.csv and C:\d\b.csv become C:\d\a.csv,C:\d\b.csv, and splitting that
            ' gives both paths plus an empty last element.
            Dim files As String() = Str_filename.Split(","c)
            For Each filepath As String In files
                ' テスト機能ファイルでない　かつ　選択されいるフォルダがデータ送信の直下以外の場合
                If dlgSelFile_i.FilterIndex <> 2 AndAlso
                     Not String.Equals(strPATH_SEND.ToUpper, PATH_DATASEND.ToUpper) Then
                    ' The flag can be set only with filter 1 and only when the resolved folder is
                    ' not PATH_DATASEND itself. In that case any selected path containing the
                    ' folder sets it, ignoring case. For example, folder
                    ' PATH_DATASEND\KJ121234567890 with a file inside it gives True.
                    If filepath.ToUpper.Contains(strPATH_SEND.ToUpper) Then
                        sendFromSubFolder = True
                        Exit For
                    End If
                End If
            Next

            ' パスワードが設定されているか
            If String.IsNullOrEmpty(ensetting.Password) = False Then
                ' FDS09902 is shown modeless with FDA01001 as owner and refreshed at once so it
                ' paints before the blocking DataSend call. The same password test closes it
                ' afterwards.
                FDS09902.Show(FDA01001)
                FDS09902.Refresh()
            End If

            Dim cls_send As New DataSendManager
            ' FilterIndex tells DataSend which kind of file is sent: 1 normal, 2 test function.
            ' Gsub_ConnectTest passes 3 through this same parameter.
            cls_send.DataSend(ensetting, Str_filename, ensupport.Kaigo_D_Version_API, Me.dlgSelFile_i.FilterIndex, sendFromSubFolder)

            If String.IsNullOrEmpty(ensetting.Password) = False Then
                FDS09902.Close()
            End If

        Catch ex As Exception
            ' Any exception in the Try, including one from DataSend, is shown with its full text,
            ' and the method then returns normally.
            Call GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" & ControlChars.CrLf &
                              "伝送通信ソフトを終了し、再度実施してください。" & ControlChars.CrLf & ControlChars.CrLf &
                              ex.ToString, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    '********************************************************************************
    ''' <summary>
    ''' dlgSelFile_i_FileOk
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    '********************************************************************************
    Private Sub dlgSelFile_i_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dlgSelFile_i.FileOk

        Dim name As String = ""
        Dim strEXT1 As String = ""
        Dim path As String = ""
        Dim strFilterName As String = ""

        ' 送信データ確認 
        bFileCheck = True

        ' Checks each selected file in order and stops at the first failure, so each attempt shows
        ' at most one warning. bFileCheck, set True just above, stays True only if every file
        ' passes.
        For dat = 0 To dlgSelFile_i.FileNames.Length - 1
            path = dlgSelFile_i.FileNames(dat)

            ' The extension is everything after the last dot. A path with no dot yields the whole
            ' path, which then fails the csv test.
            strEXT1 = path.Substring(path.LastIndexOf(".") + 1)
            '名称取得
            Dim str_Path As String = path.Substring(0, path.LastIndexOfAny({"\"c, "/"c}))
            ' Both parts split at the last \ or /: str_Path is the folder, and name is the file
            ' name including its leading separator.
            name = path.Substring(path.LastIndexOfAny({"\"c, "/"c}))


            ' Commas are refused in folder and file names because Gsub_Send joins the selected
            ' paths into one comma-separated string.
            If str_Path.IndexOf(",") <> -1 Then
                Call GFnc_Message("WD2001", String.Format("カンマ（，）付きフォルダのファイルは選択できません。" & ControlChars.CrLf &
                                  "{0}" & ControlChars.CrLf & ControlChars.CrLf &
                                  "フォルダ名を変更し、再度ファイル送信してください。",
                                  path), MessageBoxDefaultButton.Button1)
                ' e.Cancel stays False so the dialog closes despite the error. bFileCheck False is
                ' what makes Gsub_Send skip the send.
                e.Cancel = False
                bFileCheck = False
                Exit Sub
            End If

            If name.IndexOf(",") <> -1 Then
                Call GFnc_Message("WD2002", String.Format("カンマ（，）付きのファイルは選択できません。" & ControlChars.CrLf &
                                  "{0}" & ControlChars.CrLf & ControlChars.CrLf &
                                  "ファイル名を変更し、再度ファイル送信してください。",
                                  path), MessageBoxDefaultButton.Button1)
                e.Cancel = False
                bFileCheck = False
                Exit Sub
            End If

            '選択されたファイルの種別と拡張子が異なる場合は、内容を間違え処理を中止する

            If Not String.Equals(strEXT1.ToLower, "csv") Then
                ' The extension test ignores case, so X.CSV passes. The warning quotes the label
                ' of whichever filter is selected.
                If dlgSelFile_i.FilterIndex = 2 Then
                    strFilterName = "テスト機能CSVファイル(*.csv)"
                Else
                    strFilterName = "ＣＳＶ ファイル (*.csv)"
                End If
                Call GFnc_Message("WD2003", String.Format("選択されたファイル名の拡張子とファイルの種別が一致しません。" & ControlChars.CrLf & "もう一度確認してください。" & ControlChars.CrLf & "ファイル名：{0}" & ControlChars.CrLf & "ファイルの種別：{1}",
                                  path,
                                  strFilterName), MessageBoxDefaultButton.Button1)
                e.Cancel = False
                bFileCheck = False
                Exit Sub
            End If

            '選択されたファイルが存在するかチェックする
            If Not System.IO.File.Exists(path) Then
                ' CheckFileExists is off in Gsub_Send, so this is where a missing file is caught.
                Call GFnc_Message("ED2001", "指定したファイルは存在しません。" & ControlChars.CrLf & ControlChars.CrLf &
                                                "正しいCSVファイルを選択して、再度ファイル送信してください。", MessageBoxDefaultButton.Button1)
                e.Cancel = False
                bFileCheck = False
                Exit Sub
            End If

            ' サイズチェック（テスト機能ファイル以外）
            If dlgSelFile_i.FilterIndex <> 2 AndAlso FileLen(path) = 0 Then
                ' Zero-byte files are refused except with filter 2, so test-function files may be
                ' empty.
                Call GFnc_Message("WD2005", "０バイトのファイルの為、ファイル送信が行えません。" & ControlChars.CrLf & ControlChars.CrLf &
                                                    "正しいCSVファイルを選択して、再度ファイル送信してください。", MessageBoxDefaultButton.Button1)
                e.Cancel = False
                bFileCheck = False
                Exit Sub
            End If

        Next dat

    End Sub

    '********************************************************************************
    ''' <summary>
    ''' Gsub_Recieve
    ''' </summary>
    ''' <remarks>
    ''' データ受信を行う
    ''' </remarks>
    '********************************************************************************
    Public Sub Gsub_Recieve(ByVal strUserId As String)


        Dim ens_setting As New List(Of KDS_DL_USERINFO.UserInfoEntity)

        Try
            '受信
            Dim ensettingOnlyUserId As New KDS_DL_USERINFO.UserInfoEntity
            ' Collects every settings entry whose UserID matches, whatever its office number, and
            ' hands the whole list to DataRecieve in one call.
            For Each ensettingOnlyUserId In MDZ00000.Gl_UserInfo
                If ensettingOnlyUserId.UserID = strUserId Then
                    ens_setting.Add(ensettingOnlyUserId)
                End If
            Next
            'データ受信処理
            If String.IsNullOrEmpty(ens_setting(0).Password) = False Then
                FDS09902.Show(FDA01001)
                FDS09902.Refresh()
            End If
            Dim cls_recieve As New OBDARIX.DataReceiveManager()
            cls_recieve.DataRecieve(ens_setting, True)

            If String.IsNullOrEmpty(ens_setting(0).Password) = False Then
                FDS09902.Close()
            End If

        Catch ex As Exception
            Call GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" & ControlChars.CrLf &
                              "伝送通信ソフトを終了し、再度実施してください。" & ControlChars.CrLf & ControlChars.CrLf &
                              ex.ToString, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    '********************************************************************************
    ''' <summary>
    ''' Gsub_SendCancel
    ''' </summary>
    ''' <remarks>
    ''' 送信取消を行う</remarks>
    '********************************************************************************
    Public Sub Gsub_SendCancel(ByVal strUserId As String, ByVal strSendCancelTotatuNo As String)

        Dim strJigyosyoNo As String = String.Empty

        Dim clsCOM_MGR As New CommonManager

        Try
            ' The office number is resolved as in Gsub_Send. Here an agent user without a selected
            ' office is not stopped, so the lookup below can then match only an entry with an
            ' empty office number; otherwise ensetting stays blank.
            If CommonManager.UserKind.IJIGYOSYOUSER = clsCOM_MGR.UserKindGet(strUserId) Then
                '事業所ユーザ
                strJigyosyoNo = strUserId.Substring(strUserId.Length - 10)
            ElseIf CommonManager.UserKind.DAIRININUSER = clsCOM_MGR.UserKindGet(strUserId) Then
                '代理人ユーザ
                strJigyosyoNo = Gs_SeletedJigyosyoNo
            End If

            '自事業所の設定情報を取得する（ユーザID、事業所番号を元に取得）
            Dim ensetting As New KDS_DL_USERINFO.UserInfoEntity
            For Each entry As KDS_DL_USERINFO.UserInfoEntity In MDZ00000.Gl_UserInfo
                If entry.UserID = strUserId AndAlso entry.JigyosyoNo = strJigyosyoNo Then
                    ensetting = entry
                    Exit For
                End If
            Next

            ' パスワードが設定されているか
            If String.IsNullOrEmpty(ensetting.Password) = False Then
                FDS09902.Show(FDA01001)
                FDS09902.Refresh()
            End If

            Dim cls_send As New DataSendManager
            ' The settings entry found above and strSendCancelTotatuNo are passed unchanged to
            ' DataSendCancel.
            cls_send.DataSendCancel(ensetting, strSendCancelTotatuNo)

            If String.IsNullOrEmpty(ensetting.Password) = False Then
                FDS09902.Close()
            End If

        Catch ex As Exception
            Call GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" & ControlChars.CrLf &
                              "伝送通信ソフトを終了し、再度実施してください。" & ControlChars.CrLf & ControlChars.CrLf &
                              ex.ToString, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    '********************************************************************************
    ''' <summary>
    ''' Gsub_ConnectTest
    ''' </summary>
    ''' <remarks>
    ''' 接続テストを行う
    ''' </remarks>
    '********************************************************************************
    Public Sub Gsub_ConnectTest(ByVal strUserId As String)

        Dim strGyoumushaId As String = String.Empty
        Dim strPATH_SEND As String = String.Empty
        Dim strJigyosyoNo As String = String.Empty

        Dim clsCOM_MGR As New CommonManager

        Try
            ' Only the office number is needed here, but an agent user must still have selected an
            ' office.
            If CommonManager.UserKind.IJIGYOSYOUSER = clsCOM_MGR.UserKindGet(strUserId) Then
                '事業所ユーザ
                strJigyosyoNo = strUserId.Substring(strUserId.Length - 10)
            ElseIf CommonManager.UserKind.DAIRININUSER = clsCOM_MGR.UserKindGet(strUserId) Then
                '代理人ユーザ
                strJigyosyoNo = Gs_SeletedJigyosyoNo
                If String.IsNullOrEmpty(strJigyosyoNo) Then
                    Call GFnc_Message("WD2011", "送信する事業所が選択されていません。" & ControlChars.CrLf & ControlChars.CrLf &
                                      "代理人ユーザの中で、送信する事業所番号の" & ControlChars.CrLf &
                                      "フォルダを選択後、送信してください。", MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
            End If
            ' 接続テスト用ファイル（直下に格納）を選択させるかどうか 
            '　この実装では直下に格納の為、確認のみ
            If GFnc_Message("QD2201", "接続確認用のテスト送信を行います。よろしいですか？", MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                Exit Sub
            End If
            '選択ファイル名称バッファ 
            Dim Str_filename As String = Path.Combine(Application.StartupPath, "KE99TEST.csv")
            '自事業所の設定情報を取得する（ユーザID、事業所番号を元に取得）
            Dim ensetting As New KDS_DL_USERINFO.UserInfoEntity
            ' After the QD2201 confirmation, the test sends KE99TEST.csv from the startup folder,
            ' with the settings entry looked up by user ID and office number as in Gsub_Send.
            For Each entry As KDS_DL_USERINFO.UserInfoEntity In MDZ00000.Gl_UserInfo
                If entry.UserID = strUserId AndAlso entry.JigyosyoNo = strJigyosyoNo Then
                    ensetting = entry
                    Exit For
                End If
            Next

            ' サポート情報を取得）
            Dim supdao As New SupportDao
            Dim ensupport As New SupportInfoEntity
            ensupport = supdao.SupportInfoGet()

            ' パスワードが設定されているか
            If String.IsNullOrEmpty(ensetting.Password) = False Then
                FDS09902.Show(FDA01001)
                FDS09902.Refresh()
            End If

            ' 接続テストファイルであることを認識させるため DataSendの引数(DialogFilterIndex)を３とする
            Dim cls_send As New DataSendManager
            ' Filter index 3 marks the file as the connection test. sendFromSubFolder is False
            ' because the file does not come from the send folders.
            cls_send.DataSend(ensetting, Str_filename, ensupport.Kaigo_D_Version_API, 3, False)

            If String.IsNullOrEmpty(ensetting.Password) = False Then
                FDS09902.Close()
            End If

        Catch ex As Exception
            Call GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" & ControlChars.CrLf &
                              "伝送通信ソフトを終了し、再度実施してください。" & ControlChars.CrLf & ControlChars.CrLf &
                              ex.ToString, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

End Class
