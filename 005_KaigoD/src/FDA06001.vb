' Runs the backup and restore dialog. The caller sets action to BackupAction or RestoreAction
' before the form loads, and Load arranges the controls for that mode. Backup builds a list of
' install-relative paths in copyFiles and copies them into the staging folder under
' Save\Lzh\Kaigo_D. It then packs that folder into a timestamped .kaigo archive and copies the
' archive to the default Backup folder or a chosen drive root. Restore lists valid archives in
' cmbDateTime, keeping each matching file name at the same index in resFiles; it unpacks the
' chosen archive, moves the files it will replace into Save\Before, then moves the unpacked tree
' over the install root. Each file-system step goes through the same three-attempt retry loop, and
' the last exception propagates to DoBackup or DoRestore, which report it.
Option Explicit On
Imports System.IO
Imports System.Threading
Imports System.Globalization

Public Class FDA06001
#Region "定義"
    ''' <summary>
    ''' Mode values compared against action. The caller assigns one of them to action before the
    ''' form loads, since Load and every handler branch on it. If action matches neither, Load
    ''' leaves the title, labels and OK text in their designer state.
    ''' </summary>
    Public BackupAction As Integer = 0
    Public RestoreAction As Integer = 1
    Public action As Integer
    ''' <summary>
    ''' Install-relative paths, each starting with "\", that Backup copies and Restore moves aside.
    ''' A trailing "\" marks a whole folder; otherwise the entry is a single file. AddCopyFiles and
    ''' Restore each rebuild it before use.
    ''' </summary>
    Dim copyFiles As New ArrayList
    ''' <summary>
    ''' Archive file names, kept in step with cmbDateTime.Items so that the combo's SelectedIndex
    ''' picks the matching file in DoRestore.
    ''' </summary>
    Dim resFiles As New ArrayList
    ''' <summary>
    ''' Every retry loop below makes this many attempts and gives up after the last.
    ''' </summary>
    Public Const RETRY_COUNT = 3
    ''' <summary>
    ''' Pause in milliseconds between retry attempts. A step that fails every time waits two seconds
    ''' in total, because the last attempt rethrows without sleeping.
    ''' </summary>
    Public Const SLEEP_TIME = 1000
    Dim sErrMsg As String

    ''' <summary>
    ''' Appending "\" before GetDirectoryName yields the startup folder itself. Cutting at its last
    ''' separator gives sCurPath, the parent folder that every path in copyFiles is appended to. For
    ''' X:\Root\Application this gives X:\Root.
    ''' </summary>
    Private Shared sAppPath As String = Path.GetDirectoryName(Application.StartupPath & "\")
    Private Shared iCount As String = sAppPath.LastIndexOf(Path.DirectorySeparatorChar)
    Private Shared sCurPath As String = sAppPath.Substring(0, iCount)
    ''' <summary>
    ''' The trailing "\" matters: file names are appended straight onto this path.
    ''' </summary>
    Private Shared sDefPath As String = sCurPath & "\Backup\"
    ''' <summary>
    ''' Staging folder. It is emptied before each backup and restore and again at the end of a
    ''' successful one; workDirKaigoD below it is the tree that is packed or unpacked.
    ''' </summary>
    Private Shared workDir As String = sCurPath & "\Save\Lzh"
    Private Shared workDirKaigoD As String = workDir & "\Kaigo_D"
#End Region

    ''' <summary>
    ''' Creates the default Backup folder first, with up to RETRY_COUNT attempts a second apart. If
    ''' the last attempt fails, the form reports it and closes before any mode setup. Otherwise it
    ''' shows the date list only in restore mode.
    ''' </summary>
    Private Sub FDA06001_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '既定フォルダ存在確認
        If Directory.Exists(sDefPath) = False Then
            For nCnt As Integer = 1 To RETRY_COUNT
                Try
                    'フォルダ作成
                    Directory.CreateDirectory(sDefPath)
                Catch ex As Exception
                    If nCnt >= RETRY_COUNT Then
                        MDZ99999.GFnc_Message("ED9911", "フォルダの作成に失敗しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
                        Me.Close()
                        Exit Sub
                    End If
                    Thread.Sleep(SLEEP_TIME)
                    Continue For
                End Try
                Exit For
            Next
        End If

        If action = RestoreAction Then
            Me.Text = "リストア"
            cmdOk.Text = "リストア"
            ' OK stays off until cmbDateTime_SelectedIndexChanged sees a real selection, which is
            ' what keeps DoRestore's index into resFiles valid.
            cmdOk.Enabled = False
            lblDateTime.Visible = True
            cmbDateTime.Visible = True

            '既定フォルダに存在するバックアップファイルのコンボボックスへの追加
            SetTargetDateFiles(sDefPath)

        ElseIf action = BackupAction Then
            lblDateTime.Visible = False
            cmbDateTime.Visible = False
            Me.Text = "バックアップ"
            cmdOk.Text = "バックアップ"
        End If

        '既定フォルダのパス表示　（フォルダ名表示すると幅が合わないのでパス表示）
        SetFolderPath()

        'リリース区分取得
        Dim sRelease As String = MDZ00000.GFnc_GetReleaseType()
        ' The help button is hidden only when the release type reads exactly "Vendor".
        If sRelease = "Vendor" Then  'V11.0.0
            cmdHelpOpen.Visible = False
        End If

    End Sub

#Region "リストアファイルコンボボックスへの設定"
    ''' <summary>
    ''' キーコンボにファイル一覧をセット
    ''' </summary>
    ''' <param name="path">対象フォルダパス</param>
    ''' <remarks></remarks>
    Private Sub SetTargetDateFiles(ByVal path As String)
        resFiles = New ArrayList
        Dim kaigoDFiles As IList = GetTargetFiles(path)

        cmbDateTime.Items.Clear()
        '対象ファイルが見つかった場合
        If kaigoDFiles.Count > 0 Then
            For Each targetFile As String In kaigoDFiles
                ' Names shorter than the 14-character stamp are skipped before Substring could
                ' throw.
                If targetFile.Length >= 14 Then
                    Dim dateString As String = targetFile.Substring(0, 14)
                    Dim fileName As String = targetFile
                    If CheckFileName(fileName) And File.Exists(path & fileName) And ToJapaneseTime(dateString) <> "" Then
                        cmbDateTime.Items.Add(ToJapaneseTime(dateString))
                        resFiles.Add(targetFile)
                    End If
                End If
            Next
        End If
        ' Enabled even when nothing was found, which re-enables the combo that
        ' rdoSelDrv_CheckedChanged disabled.
        cmbDateTime.Enabled = True
    End Sub

    ''' <summary>
    ''' 外部からフォルダパスを指定してのファイル一覧取得
    ''' </summary>
    ''' <param name="dir">フォルダパス</param>
    ''' <returns>見つかったファイル一覧</returns>
    ''' <remarks></remarks>
    Private Function GetTargetFiles(ByVal dir As String) As IList
        Dim retList As New ArrayList
        Try
            Dim ary As String()
            'ファイル一覧取得
            ary = System.IO.Directory.GetFiles(dir, "*.kaigo")

            Dim i As Integer
            For i = ary.Length - 1 To 0 Step -1
                ' Both branches keep only the file name.
                If rdoSelDef.Checked = True Then
                    ' 既定フォルダのバックアップの時
                    retList.Add(Path.GetFileName(ary(i))) ' ファイル名のみ
                Else
                    retList.Add(Path.GetFileName(ary(i)))    ' ファイル名のみ
                End If
            Next

            Return retList
        Catch ex As Exception
            MDZ99999.GFnc_Message("ED8003", "リストアファイル取得中にエラーが発生しました。" & vbCrLf & vbCrLf _
                         & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
            Return New ArrayList
        End Try
    End Function

    ''' <summary>
    ''' バックアップファイル名のチェック
    ''' </summary>
    ''' <param name="fileName">ファイル名</param>
    ''' <returns>名称が正しければ「true」正しくない場合は「false」</returns>
    ''' <remarks>バックアップファイル名のチェック
    ''' 名称： xxxxxx-D.kaigo     xxxxxx=正式バージョン</remarks>
    Private Function CheckFileName(ByVal fileName As String) As Boolean
        Try
            Dim fileName1 As String
            If fileName.IndexOf(".") <> -1 Then
                fileName1 = fileName.Substring(0, fileName.LastIndexOf("."))
            Else
                Return False
            End If

            '一つ目の"-"を含まない
            Dim version As String

            ' With a single hyphen LastIndexOf equals IndexOf, so the name is rejected. A stamp
            ' followed by "--D.kaigo" has hyphens at 14 and 15, giving an empty version that still
            ' passes.
            If fileName.LastIndexOf("-") > fileName.IndexOf("-") Then
                version = fileName.Substring(fileName.IndexOf("-") + 1, fileName.LastIndexOf("-") - fileName.IndexOf("-") - 1)
            Else
                Return False
            End If

            'kaigoのチェック
            If fileName.Substring(fileName.LastIndexOf(".") + 1).ToUpper <> "KAIGO" Then
                Return False
            End If

            'Dのチェック　拡張子文字数 1文字少ない
            If fileName1.Length > 2 Then
                If fileName1.Substring(fileName1.Length - 2).ToUpper <> "-D" Then
                    Return False
                End If
            Else
                Return False
            End If

            'Versionチェック10文字を超える場合はNG
            If version.Length > 10 Then
                Return False
            End If

            '先頭から14バイトを日付変換に掛ける
            If fileName.Length > 14 Then
                ' The hyphen must sit right after a 14-character numeric stamp. Whether that stamp
                ' is a real date is tested separately through ToJapaneseTime in the listing code.
                If fileName.IndexOf("-") = 14 And IsNumeric(fileName.Substring(0, 14)) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    '日付文字列を日本語変換（2010/06/09）
    Public Shared Function ToJapaneseTime(ByVal yyyyMMddHHmmss As String) As String
        If yyyyMMddHHmmss Is Nothing OrElse yyyyMMddHHmmss.Equals("") Then
            Return ""
        End If

        Try
            Dim sToNow As String = New DateTime(Integer.Parse(yyyyMMddHHmmss.Substring(0, 4)), Integer.Parse(yyyyMMddHHmmss.Substring(4, 2)), Integer.Parse(yyyyMMddHHmmss.Substring(6, 2)),
                        Integer.Parse(yyyyMMddHHmmss.Substring(8, 2)), Integer.Parse(yyyyMMddHHmmss.Substring(10, 2)), Integer.Parse(yyyyMMddHHmmss.Substring(12, 2))).ToString("yyyy年MM月dd日 HH時mm分ss秒")
            Return sToNow
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 和暦カレンダーを設定したカルチャの取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetJapaneseCulture() As CultureInfo
        Dim retCulture As CultureInfo = New CultureInfo("ja-JP", True)
        retCulture.DateTimeFormat.Calendar = New JapaneseCalendar ' 和暦カレンダー
        Return retCulture
    End Function

    ''' <summary>
    ''' 既定フォルダパスの設定
    ''' </summary>
    ''' <remarks>関数名：SetFolderPath
    ''' 引数　　：なし
    ''' 戻り値　：なし
    ''' </remarks>
    Private Sub SetFolderPath()
        Dim folderPath As String = sDefPath
        If folderPath.Length > 30 Then
            folderPath = folderPath.Substring(0, 30) & "..."
        End If

        '画面ラベルファイル名の設定
        lblDefFolder.Text = folderPath
    End Sub

#End Region

#Region "保存先選択ハンドラ"
    ''' <summary>
    ''' 既定フォルダを保存先として選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rdoSelDef_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoSelDef.CheckedChanged

        If action = RestoreAction Then
            If rdoSelDef.Checked = True Then
                cmbDrive.SelectedIndex = -1
                cmbDateTime.SelectedIndex = -1
                cmbDateTime.Text = ""
                cmbDrive.Enabled = False
                cmdOk.Enabled = False

                '既定フォルダに存在するバックアップファイルのコンボボックスへの追加
                SetTargetDateFiles(sDefPath)
            End If
        ElseIf action = BackupAction Then
            cmbDrive.Items.Clear()
            cmbDrive.Enabled = False
            cmbDrive.Text = ""
            cmdOk.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' 外部媒体を選択時の動作
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub rdoSelDrv_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoSelDrv.CheckedChanged
        If rdoSelDrv.Checked = True Then
            cmbDrive.Items.Clear()

            'コンボボックスにドライブをセット
            SetUseDrives()
            cmbDrive.Enabled = True
            cmdOk.Enabled = False
            If action = RestoreAction Then
                cmbDateTime.Items.Clear()
                cmbDateTime.Text = ""
                cmbDateTime.Enabled = False
            End If
            cmbDrive.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Adds the Name of every drive the system reports, including fixed ones. These are root paths
    ''' ending in a separator, so SetTargetDateFiles, DoBackup and DoRestore can use them directly
    ''' as folder prefixes. With no drives the combo is disabled.
    ''' </summary>
    Private Sub SetUseDrives()
        Dim drivelist As System.IO.DriveInfo() = System.IO.DriveInfo.GetDrives()

        If drivelist.Length > 0 Then

            For Each d As IO.DriveInfo In drivelist
                cmbDrive.Items.Add(d.Name)
            Next
            '画面コントロール制御
            cmbDrive.Enabled = True
        Else
            '画面コントロール制御
            cmbDrive.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' ＵＳＢドライブ選択時のイベントハンドラ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmbDrive_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDrive.SelectedIndexChanged
        If cmbDrive.SelectedItem Is Nothing Then
            Exit Sub
        End If

        '選択したドライブから該当ファイルの検索
        If action = BackupAction Then
            If cmbDrive.SelectedIndex >= 0 Then
                cmdOk.Enabled = True
            Else
                cmdOk.Enabled = False
            End If

        Else
            '選択フォルダからバックアップファイルの検索
            cmbDateTime.Items.Clear()
            cmbDateTime.SelectedIndex = -1
            cmbDateTime.Text = ""
            cmdOk.Enabled = False

            'コンボボックスの更新
            SetTargetDateFiles(cmbDrive.Text)
            If cmbDateTime.Items.Count > 0 Then
                cmbDateTime.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enables OK only for a real selection, so DoRestore always receives a non-negative index into
    ''' resFiles.
    ''' </summary>
    Private Sub cmbDateTime_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDateTime.SelectedIndexChanged
        'コンボボックスの選択時に「実行」ボタンをイネーブルにする
        If cmbDateTime.SelectedItem Is Nothing Then
            Exit Sub
        End If

        If cmbDateTime.SelectedIndex >= 0 Then
            cmdOk.Enabled = True
        Else
            cmdOk.Enabled = False
        End If
    End Sub

#End Region

#Region "「実行」ボタン押下ハンドラ"
    ''' <summary>
    ''' Locks the controls, shows the wait cursor and asks for confirmation before running DoBackup
    ''' or DoRestore. Those functions unlock the controls themselves in Finally, while a declined
    ''' confirmation unlocks them here.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        '「実行」押下（バックアップ実行)
        If action = BackupAction Then
            'ボタン制御
            cmdOk.Enabled = False      '「実行」ボタン
            cmdCancel.Enabled = False  '「取消」ボタン
            If rdoSelDrv.Checked = True Then
                cmbDrive.Enabled = False
            End If
            'マウスを砂時計表示
            Me.Cursor = Cursors.WaitCursor

            Dim SupportDao As New KDS_DL_SUPPORT.SupportDao
            Dim InpSup As New KDS_DL_SUPPORT.SupportInfoEntity
            Dim Kaigo_D_Version As String = String.Empty

            ' If reading the support info fails, the version stays empty and the archive is named
            ' with the stamp then "--D.kaigo", which CheckFileName still accepts.
            InpSup = SupportDao.SupportInfoGet()
            If InpSup.Result = True Then
                Kaigo_D_Version = InpSup.Kaigo_D_Version
            End If


            'メッセージ表示　「QD8001 = バックアップを開始します。よろしいですか？」
            If MDZ99999.GFnc_Message("QD8001", "バックアップを開始します。よろしいですか？", MessageBoxDefaultButton.Button1) = DialogResult.OK Then
                'バックアップファイル名
                Dim sBupFileName As String = Date.Now.ToString("yyyyMMddHHmmss") & "-" & Kaigo_D_Version & "-D.kaigo"
                ' The first 8 characters are the yyyyMMdd part of the stamp. They are written to
                ' kaigo_d_s.ini only after DoBackup succeeds.
                Dim sBupFileNameHead8 As String = sBupFileName.Substring(0, 8)
                If DoBackup(sBupFileName) Then
                    'バックアップが成功した場合、kaigo_d_s.iniの[BACKUP]BACKUPDATEにバックアップファイル名の先頭８桁を設定
                    Dim CommonM As New KDS_DL_COMMON.CommonManager
                    Dim iniPath As String = Application.StartupPath + "\" + "kaigo_d_s.ini"


                    CommonM.ProfileSet("BACKUP", "BACKUPDATE", sBupFileNameHead8, iniPath)

                    MDZ99999.GFnc_Message("ID8001", "バックアップが完了しました。", MessageBoxDefaultButton.Button1)
                End If
            Else
                'ボタン制御
                cmdOk.Enabled = True
                cmdCancel.Enabled = True  '「取消」ボタン
                If rdoSelDrv.Checked = True Then
                    cmbDrive.Enabled = True
                End If
            End If

            'リストア　「実行」押下
        ElseIf action = RestoreAction Then
            ' Restore also locks the date list, so the selected index cannot change while
            ' DoRestore reads it.
            cmdOk.Enabled = False
            cmdCancel.Enabled = False
            cmbDateTime.Enabled = False
            If rdoSelDrv.Checked = True Then
                cmbDrive.Enabled = False
            End If

            'マウスを砂時計表示
            Me.Cursor = Cursors.WaitCursor

            'クック先の確認　→　上書きするか？（よろしいですか？）
            If MDZ99999.GFnc_Message("QD8002", "リストアを開始します。よろしいですか？", MessageBoxDefaultButton.Button1) = DialogResult.OK Then
                If DoRestore() Then
                    MDZ99999.GFnc_Message("ID8002", "リストアが完了しました。" & vbCrLf & vbCrLf & "伝送通信ソフトを終了しますので、再度起動してください。", MessageBoxDefaultButton.Button1)
                    ' Restore has replaced the settings files in use, so the program exits after
                    ' the message instead of going back to the dialog: the main window ends it
                    ' (under Mono, Application.Exit inside this dialog ends only the dialog's loop).
                    Thread.Sleep(500)
                    Me.DialogResult = DialogResult.Abort
                End If
            Else
                cmdOk.Enabled = True
                cmdCancel.Enabled = True
                cmbDateTime.Enabled = True
                If rdoSelDrv.Checked = True Then
                    cmbDrive.Enabled = True
                End If
            End If
        End If
        'マウス制御
        Me.Cursor = Cursors.Default

    End Sub
#End Region

#Region "バックアップ処理"

    ''' <summary>
    ''' バックアップ呼出し処理
    ''' </summary>
    ''' <remarks>DoBackup</remarks>
    Private Function DoBackup(ByVal sBupFileName As String) As Boolean
        Dim backupPath As String
        If rdoSelDef.Checked = True Then
            backupPath = sDefPath
        Else
            backupPath = cmbDrive.Text
        End If

        Try
            '対象フォルダ保持のコピーリストを作成
            copyFiles = New ArrayList
            AddCopyFiles()

            If Backup(backupPath, sBupFileName) = False Then
                'エラーメッセージ
                MDZ99999.GFnc_Message("ED8001", _
                    String.Format("バックアップに失敗しました。" & vbCrLf & "Code={0}  Reason={1}" & vbCrLf & _
                                  vbCrLf & "伝送通信ソフトを終了し、再度実施してください。", "", MDZ00000.OutPut), MessageBoxDefaultButton.Button1)
                Me.Focus()
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            'エラーメッセージ
            MDZ99999.GFnc_Message("ED8001", _
                    String.Format("バックアップに失敗しました。" & vbCrLf & "Code={0}  Reason={1}" & vbCrLf & _
                                  vbCrLf & "伝送通信ソフトを終了し、再度実施してください。", Err.Number, Err.Description), MessageBoxDefaultButton.Button1)
            Return False
        Finally
            'フォーム制御
            cmdOk.Enabled = True
            cmdCancel.Enabled = True
            If rdoSelDrv.Checked = True Then
                cmbDrive.Enabled = True
            End If
        End Try
    End Function

    ''' <summary>
    ''' バックアップファイル対象コピーリスト作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddCopyFiles()
        Dim sFileName As String
        Dim clDownload As String = sCurPath & "\Download"

        '【注意】Downloadフォルダは後にコピー対象とする
        copyFiles.Add("\Application\kaigo_d_s.ini")
        copyFiles.Add("\Application\config\")
        copyFiles.Add("\MailBox\")
        copyFiles.Add("\Datarcv\")

        'Inet.iniの設定がある場合
        sFileName = sCurPath & "\Application\Inet.ini"

        If File.Exists(sFileName) = True Then
            copyFiles.Add("\Application\Inet.ini")
        End If

        '分流工事
        'CDENSOjini.iniの設定がある場合
        sFileName = sCurPath & "\Application\cdensoj.ini"
        If File.Exists(sFileName) Then

            copyFiles.Add("\Application\cdensoj.ini")
        End If

        If action = BackupAction And Directory.Exists(clDownload) Then
            '最新の本体のセットアップファイル名を取得
            Dim ary As String()
            ary = System.IO.Directory.GetFiles(clDownload, "Update_D*.exe")

            If ary.Length > 0 Then
                '最新バージョンのファイルを取得
                GetLatestVersion(ary)
            End If

            'KDSAutoUpdater
            If File.Exists(Path.Combine(clDownload, "DATA_PROG_DOWNLOAD.xml")) Then
                copyFiles.Add(Path.Combine("\Download", "DATA_PROG_DOWNLOAD.xml"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' 最新バージョンのダウンロードファイルを限定
    ''' </summary>
    ''' <param name="exeFiles"></param>
    ''' <remarks>最新バージョンのダウンロードファイル(ファイル名降順Update_D<Version>.exe)を限定</remarks>
    Private Sub GetLatestVersion(ByVal exeFiles As String())
        Dim sResVer As String = "", res As String, sVer As String, retVer As String
        Dim sMinVer As Integer = 520   '20140821 Ver5.2.0対応(V5.1.0->V5.2.0)

        res = ""    'ファイル名
        retVer = "" 'Ver

        For nCnt As Integer = 0 To exeFiles.Length - 1
            res = exeFiles(nCnt).Substring(exeFiles(nCnt).LastIndexOf("\") + 1)
            retVer = res.Substring(8, res.Length - 12)           '　バージョン部分を抽出

            Try
                sVer = Integer.Parse(retVer)

                If sVer >= sMinVer Then
                    sMinVer = sVer
                    sResVer = res
                End If
            Catch
            End Try
        Next

        If sResVer <> "" Then
            copyFiles.Add("\Download\" & sResVer)
            ' The .dkn companion is taken only when it exists beside the chosen installer.
            If File.Exists(sCurPath & "\Download\" & sResVer & ".dkn") Then
                copyFiles.Add("\Download\" & sResVer & ".dkn")
            End If
        End If
    End Sub

    ''' <summary>
    ''' バックアップ処理
    ''' </summary>
    ''' <param name="backupDir">バックアップフォルダパス</param>
    ''' <param name="sBupFileName">保存ファイル名</param>
    ''' <returns>成功した場合、TRUE</returns>
    ''' <remarks></remarks>
    Private Function Backup(ByVal backupDir As String, ByVal sBupFileName As String) As Boolean
        Try
            Dim srcPath As String = ""
            Dim dstPath As String = ""

            If Directory.Exists(workDir) Then
                DelDirectory(workDir)
            End If

            ''Windows7が一度には作れない為再起動対応
            For nCnt As Integer = 1 To RETRY_COUNT
                ' Same retry shape used throughout: Exit For on success, sleep and retry on
                ' failure, rethrow on the last attempt.
                Try
                    Directory.CreateDirectory(workDirKaigoD)
                    Exit For
                Catch ex As Exception
                    If nCnt >= RETRY_COUNT Then
                        Throw ex
                    End If
                    Thread.Sleep(SLEEP_TIME)
                    Continue For
                End Try
            Next

            ''対象ファイルをバックアップフォルダへコピー
            For nCnt As Integer = 0 To copyFiles.Count - 1
                ' For \Application\config\ the source is sCurPath\Application\config\ and the
                ' target is workDir\Kaigo_D\Application\config\.
                srcPath = sCurPath & copyFiles(nCnt)
                dstPath = workDirKaigoD & copyFiles(nCnt)

                ' A trailing separator selects the folder branch, where CopyDirectory copies the
                ' whole tree and overwrites files already there.
                If copyFiles(nCnt).LastIndexOf("\") = copyFiles(nCnt).Length - 1 Then
                    'コピー先ディレクトリ作成
                    For nCnt2 As Integer = 1 To RETRY_COUNT
                        Try
                            'フォルダコピー
                            My.Computer.FileSystem.CopyDirectory(srcPath, dstPath, True)
                            Exit For
                        Catch ex As Exception
                            If nCnt2 >= RETRY_COUNT Then
                                Throw ex
                            End If
                            Thread.Sleep(SLEEP_TIME)
                            Continue For
                        End Try
                    Next
                Else
                    ' A single file needs its parent folder in the staging tree first, because
                    ' File.Copy does not create missing folders.
                    If Directory.Exists(dstPath.Substring(0, dstPath.LastIndexOf("\"))) = False Then
                        'コピー先ディレクトリ作成
                        For nCnt2 As Integer = 1 To RETRY_COUNT
                            Try
                                'ディレクトリ作成
                                Directory.CreateDirectory(dstPath.Substring(0, dstPath.LastIndexOf("\")))
                                Exit For
                            Catch ex As Exception
                                If nCnt2 >= RETRY_COUNT Then
                                    Throw ex
                                End If
                                Thread.Sleep(SLEEP_TIME)
                                Continue For
                            End Try
                        Next
                    End If

                    'ファイルコピー
                    For nCnt2 As Integer = 1 To RETRY_COUNT
                        Try
                            File.Copy(srcPath, dstPath, True)
                            Exit For
                        Catch ex As Exception
                            If nCnt2 >= RETRY_COUNT Then
                                Throw ex
                            End If
                            Thread.Sleep(SLEEP_TIME)
                            Continue For
                        End Try
                    Next
                End If
            Next

            ' Only the default folder is created here; a drive root is not created.
            If rdoSelDef.Checked = True Then
                '既定のバックアップフォルダが存在しない場合
                If Directory.Exists(backupDir) = False Then
                    '既定のバックアップフォルダの作成（単にフォルダを作成するだけ）
                    For nCnt1 As Integer = 1 To RETRY_COUNT
                        Try
                            Directory.CreateDirectory(backupDir)
                            Exit For
                        Catch ex As Exception
                            If nCnt1 >= RETRY_COUNT Then
                                Throw ex
                            End If
                            Thread.Sleep(SLEEP_TIME)
                            Continue For
                        End Try
                    Next
                End If
            End If

            ''Lzh圧縮
            srcPath = workDir & "\" & sBupFileName
            ' Any non-zero packer result makes Backup return False without copying the archive
            ' out.
            If MDZ00000.ArchivePackFolder(workDirKaigoD, srcPath, workDir, 0, 0) <> 0 Then
                Return False
            Else
                ' No separator is added between backupDir and the name, so for X:\ the archive
                ' lands at the drive root.
                dstPath = backupDir & sBupFileName
                For nCnt2 As Integer = 1 To RETRY_COUNT
                    Try
                        File.Copy(srcPath, dstPath, True)
                        Exit For
                    Catch ex As Exception
                        If nCnt2 >= RETRY_COUNT Then
                            Throw ex
                        End If
                        Thread.Sleep(SLEEP_TIME)
                        Continue For
                    End Try
                Next
            End If

            ' When saving to a drive, .exe entries are also copied loose next to the archive,
            ' flattened to their file name only.
            If rdoSelDrv.Checked = True Then
                For nCnt As Integer = 0 To copyFiles.Count - 1
                    If copyFiles(nCnt).Substring(copyFiles(nCnt).Length - 4).ToUpper = ".EXE" Then
                        srcPath = sCurPath & copyFiles(nCnt)
                        dstPath = backupDir & copyFiles(nCnt).Substring(copyFiles(nCnt).LastIndexOf("\") + 1)
                        For nCnt2 As Integer = 1 To RETRY_COUNT
                            Try
                                File.Copy(srcPath, dstPath, True)
                                Exit For
                            Catch ex As Exception
                                If nCnt2 >= RETRY_COUNT Then
                                    Throw ex
                                End If
                                Thread.Sleep(SLEEP_TIME)
                                Continue For
                            End Try
                        Next
                    End If
                Next
            End If

            '生成したlzhファイル _NNなし
            DelDirectory(workDir)
            Return True

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' ディレクトリの削除（サブディレクトリ含）
    ''' </summary>
    ''' <param name="sDeleteFolder">削除するフォルダの絶対パス</param>
    ''' <returns>成功した場合は「True」失敗した場合は「False」</returns>
    ''' <remarks></remarks>
    Private Function DelDirectory(ByVal sDeleteFolder As String) As Boolean
        Dim oDirectory As New IO.DirectoryInfo(sDeleteFolder)

        oDirectory.Attributes = CType(0, IO.FileAttributes)

        Try
            ''ファイルの場合
            '指定されたディレクトリにあるすべてのファイルを取得
            Dim arStrFilePath() As String = IO.Directory.GetFiles(sDeleteFolder)

            'ファイルを削除
            For i As Integer = 0 To arStrFilePath.Length - 1
                '属性をクリア
                Dim o As New IO.FileInfo(arStrFilePath(i))

                o.Attributes = CType(0, IO.FileAttributes)

                For nCnt As Integer = 1 To RETRY_COUNT
                    Try
                        IO.File.Delete(arStrFilePath(i))
                        Exit For
                    Catch ex As Exception
                        If nCnt >= RETRY_COUNT Then
                            Throw ex
                        End If
                        Thread.Sleep(SLEEP_TIME)
                        Continue For
                    End Try
                Next
            Next

            '' フォルダーの場合
            '指定されたディレクトリにあるすべてのディレクトリを取得
            Dim arStrDirectory() As String = IO.Directory.GetDirectories(sDeleteFolder)

            'サブディレクトリを再帰的に削除
            For Each dirName As String In arStrDirectory

                ' Recursion empties the child first, then the recursive Delete removes it. The
                ' attribute reset on the child lets a read-only folder be deleted.
                DelDirectory(dirName)

                '属性をクリア
                Dim o As New IO.DirectoryInfo(dirName)

                o.Attributes = CType(0, IO.FileAttributes)

                For nCnt As Integer = 1 To RETRY_COUNT
                    Try
                        IO.Directory.Delete(dirName, True)
                        Exit For
                    Catch ex As Exception
                        If nCnt >= RETRY_COUNT Then
                            Throw ex
                        End If
                        Thread.Sleep(SLEEP_TIME)
                        Continue For
                    End Try
                Next

            Next

            Return True

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#Region "リストア処理"

    ''' <summary>
    ''' リストア呼出し処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Function DoRestore() As Boolean
        Dim res As String = Nothing
        Dim srcPath As String

        If rdoSelDef.Checked Then
            srcPath = sDefPath
        Else
            srcPath = cmbDrive.Text
        End If

        Try
            res = resFiles(cmbDateTime.SelectedIndex).ToString
            If Restore(srcPath, res) = False Then
                '「リストアに失敗しました」
                MDZ99999.GFnc_Message("ED8002", String.Format("リストアに失敗しました。" & vbCrLf & "Code={0}  Reason={1}" & vbCrLf & vbCrLf & _
                                      "開いているフォルダ（エクスプローラ）は一旦全て閉じて、" & vbCrLf & _
                                      "伝送通信ソフトを終了し、再度実施してください。", "", MDZ00000.OutPut), MessageBoxDefaultButton.Button1)
                Me.Focus()
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            '「リストアに失敗しました」
            MDZ99999.GFnc_Message("ED8002", String.Format("リストアに失敗しました。" & vbCrLf & "Code={0}  Reason={1}" & vbCrLf & vbCrLf & _
                                  "開いているフォルダ（エクスプローラ）は一旦全て閉じて、" & vbCrLf & _
                                  "伝送通信ソフトを終了し、再度実施してください。", Err.Number, Err.Description), MessageBoxDefaultButton.Button1)
            Return False
        Finally
            'フォーム制御
            cmdOk.Enabled = True
            cmdCancel.Enabled = True
            cmbDateTime.Enabled = True

            If rdoSelDrv.Checked = True Then
                cmbDrive.Enabled = True
            End If
        End Try
    End Function

    ''' <summary>
    ''' リストア処理
    ''' </summary>
    ''' <param name="restorePath">リストアファイル格納パス</param>
    ''' <param name="restoreFileName">リストアファイル名</param>
    ''' <returns>成功した場合、TRUE</returns>
    ''' <remarks></remarks>
    Public Function Restore(ByVal restorePath As String, ByVal restoreFileName As String) As Boolean
        Try
            Dim srcFiles As String = restorePath & restoreFileName '選択されたバックアップファイル
            Dim backupDir As String = sCurPath & "\Save\Before"     '上書き前ファイルのバックアップフォルダ
            Dim srcPath As String = ""                               'コピー元
            Dim dstPath As String = ""                               'コピー先
            Dim replaceDir As String = ""                            '置き換えフォルダ名


            '選択ファイルの名称チェック
            If CheckFileName(restoreFileName) = False Or File.Exists(srcFiles) = False Then
                MDZ99999.GFnc_Message("ED8003", "リストアファイル取得中にエラーが発生しました。" & vbCrLf & vbCrLf _
                             & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
                Return False
            End If

            If Directory.Exists(workDir) Then
                DelDirectory(workDir)
            End If

            replaceDir = workDir & "\"

            'リストアファイルの解凍
            If MDZ00000.subUnlha(Me.Handle.ToInt32, srcFiles, replaceDir) = False Then
                Return False
            End If

            'バックアップフォルダの削除
            If Directory.Exists(backupDir) Then
                DelDirectory(backupDir)
            End If

            '復帰対象外（分流工事)
            copyFiles = New ArrayList
            If File.Exists(replaceDir & "Kaigo_D\Application\cdensoj.ini") Then
                copyFiles.Add("\Application\cdensoj.ini")
            End If

            If File.Exists(replaceDir & "Kaigo_D\Application\Inet.ini") Then
                copyFiles.Add("\Application\Inet.ini")
            End If

            If File.Exists(replaceDir & "Kaigo_D\Application\kaigo_d_s.ini") Then
                copyFiles.Add("\Application\kaigo_d_s.ini")
            End If

            If Directory.Exists(replaceDir & "Kaigo_D\Application\config") Then
                copyFiles.Add("\Application\config\")
            End If
            ' Every file in the archive's Download folder is listed singly, so only current
            ' Download files with the same names are moved aside.
            If Directory.Exists(replaceDir & "Kaigo_D\Download") Then
                Dim kaigoFiles As String() = Directory.GetFiles(replaceDir & "Kaigo_D\Download\")
                For Each kaigoFile As String In kaigoFiles
                    copyFiles.Add("\Download\" & kaigoFile.Substring(kaigoFile.LastIndexOf("\") + 1))
                Next
            End If

            If Directory.Exists(replaceDir & "Kaigo_D\MailBox") Then
                copyFiles.Add("\MailBox\")
            End If
            If Directory.Exists(replaceDir & "Kaigo_D\Datarcv") Then
                copyFiles.Add("\Datarcv\")
            End If

            For nCnt As Integer = 0 To copyFiles.Count - 1
                srcPath = sCurPath & copyFiles(nCnt)
                dstPath = backupDir & copyFiles(nCnt)

                ' Folder entries are moved whole into Save\Before only when that folder exists at
                ' this point. If it did not exist, file entries earlier in the list, such as the
                ' ini files, create it when their parent folder is made.
                If copyFiles(nCnt).LastIndexOf("\") = copyFiles(nCnt).Length - 1 Then
                    If Directory.Exists(backupDir) Then
                        'フォルダのコピー
                        '既存ディレクトリの退避
                        For nCnt2 As Integer = 1 To RETRY_COUNT
                            Try
                                My.Computer.FileSystem.MoveDirectory(srcPath, dstPath, True)
                                Exit For
                            Catch ex As Exception
                                If nCnt2 >= RETRY_COUNT Then
                                    Throw ex
                                End If
                                Thread.Sleep(SLEEP_TIME)
                                Continue For
                            End Try
                        Next
                    End If
                Else
                    '上書き前ファイルのバックアップフォルダが存在しない場合
                    If Directory.Exists(dstPath.Substring(0, dstPath.LastIndexOf("\"))) = False Then
                        For nCnt2 As Integer = 1 To RETRY_COUNT
                            Try
                                'ディレクトリ作成
                                Directory.CreateDirectory(dstPath.Substring(0, dstPath.LastIndexOf("\")))
                                Exit For
                            Catch ex As Exception
                                If nCnt2 >= RETRY_COUNT Then
                                    Throw ex
                                End If
                                Thread.Sleep(SLEEP_TIME)
                                Continue For
                            End Try
                        Next
                    End If

                    ''ファイルの移動
                    If Directory.Exists(backupDir) = True And File.Exists(srcPath) Then
                        For nCnt2 As Integer = 1 To RETRY_COUNT
                            Try
                                File.Move(srcPath, dstPath)
                                Exit For
                            Catch ex As Exception
                                If nCnt2 >= RETRY_COUNT Then
                                    Throw ex
                                End If
                                Thread.Sleep(SLEEP_TIME)
                                Continue For
                            End Try
                        Next
                    End If
                End If
            Next

            '解凍した中身を移動 Restore区分「0」の設定
            dstPath = sCurPath
            srcPath = replaceDir & "Kaigo_D"
            For nCnt2 As Integer = 1 To RETRY_COUNT
                Try
                    My.Computer.FileSystem.MoveDirectory(srcPath, dstPath, True)
                    Exit For
                Catch ex As Exception
                    If nCnt2 >= RETRY_COUNT Then
                        Throw ex
                    End If
                    Thread.Sleep(SLEEP_TIME)
                    Continue For
                End Try
            Next

            '生成したlzhファイル＆解凍ファイルの削除（_NNがある場合は _NNを飛ばしてコピー）
            DelDirectory(workDir)

            Return True

        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#Region "フォーム制御"

    ''' <summary>
    ''' 「取消」ボタン押下時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        If action = BackupAction Then
            'ボタン制御
            cmbDrive.Enabled = False
            cmdOk.Enabled = False      '「実行」ボタン
            cmdCancel.Enabled = False  '「取消」ボタン

            'バックアップの世代チェック
            BackupCountCheck()
        End If

        Me.Close()
    End Sub

#Region "既定フォルダに保存されている旧バックアップデータの削除"
    'バックアップ世代数の制御（初期値：6世代）
    Private Sub BackupCountCheck()
        Dim mCom As New KDS_DL_COMMON.CommonManager
        Dim bupGyo As String = ""
        Dim bupGyoInt As Integer
        Dim res As String = ""
        Dim kaigoFileList As New ArrayList

        '既定フォルダに保存されている旧バックアップデータの削除

        'kaigo_d_s.iniのバックアップ世代数の取得
        bupGyo = mCom.ProfileGet("BACKUP", "MAXBACKUP", "", sCurPath & "\Application\kaigo_d_s.ini")
        ' A numeric value of one or two characters is used; empty, longer or non-numeric values
        ' fall back to 6. A value of 0 passes, and then every counted archive is deleted once at
        ' least one exists.
        If bupGyo <> "" And IsNumeric(bupGyo) And bupGyo.Length <= 2 Then
            bupGyoInt = Integer.Parse(bupGyo)
        Else
            bupGyoInt = 6   '初期値
        End If

        '①該当Folderデータの読込

        ' 既定フォルダがあるとき
        If Directory.Exists(sDefPath) Then
            '範囲指定　年月日から年月日まで＊＊＊＊＊＊＊.kaigo
            For Each kaigoFile As String In Directory.GetFiles(sDefPath, "*.kaigo")
                Dim target As String
                target = Path.GetFileName(kaigoFile)
                ''日付＋バージョン（上５桁）＋kaigoの名称
                '名称チェック
                '拡張子kaigo ファイル存在日付存在をチェック
                If CheckFileName(target) And File.Exists(sDefPath & target) And target.Length > 14 Then
                    '日付変換簡易化のチェック簡易化
                    If ToJapaneseTime(target.Substring(0, 14)) <> "" Then
                        ' Full paths are collected so that BackupFileDelete can delete them
                        ' directly.
                        kaigoFileList.Add(kaigoFile)
                    End If
                End If
            Next

            '②処理内容
            '日付比較/古い年月日から古い順に削除する
            '指定件数で超える場合
            If kaigoFileList.Count > bupGyoInt Then
                If MDZ99999.GFnc_Message("QD8003", "伝送通信ソフトのバックアップフォルダに保存している" & vbCrLf & _
                                               "古いバックアップデータを削除します。" & vbCrLf & vbCrLf & _
                                               "よろしいですか？", MessageBoxDefaultButton.Button1) = DialogResult.OK Then

                    'ファイル削除（第2引数　保存件数）（第3引数　エラー内容を返す）
                    If BackupFileDelete(kaigoFileList, bupGyoInt, res) = False Then
                        'メッセージ「ED9912 = ファイルの削除に失敗しました。」
                        MDZ99999.GFnc_Message("ED9912", "ファイルの削除に失敗しました。" & vbCrLf & _
                                              "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' 複数のkaigoバックアップファイルを一括削除メソッド
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BackupFileDelete(ByVal kaigoFileList As ArrayList, ByVal iCount As Integer, ByRef sErrMsg As String) As Boolean
        Try
            kaigoFileList.Sort()
            For i As Integer = 0 To kaigoFileList.Count - iCount - 1
                ''属性をクリア
                Dim oInfo As New FileInfo(kaigoFileList(i))

                ' Clearing the attributes lets a read-only archive be deleted.
                oInfo.Attributes = CType(0, FileAttributes)

                '指定の1ファイルを削除
                For nCnt As Integer = 1 To RETRY_COUNT
                    Try
                        File.Delete(kaigoFileList(i))
                        Exit For
                    Catch ex As Exception
                        If nCnt >= RETRY_COUNT Then
                            Throw ex
                        End If
                        Thread.Sleep(SLEEP_TIME)
                        Continue For
                    End Try
                Next
            Next

            Return True
        Catch ex As Exception
            sErrMsg = " Code=" & Err.Number & vbCrLf + " Reason=" & Err.Description
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' 操作説明書表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdHelpOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelpOpen.Click
        Try
            Dim oInst As FDA06001Manager

            oInst = New FDA06001Manager()

            'マニュアルオープン
            oInst.Gsub_ManualOpen(cmdHelpOpen.Tag.ToString)

        Catch ex As Exception
            'メッセージ表示
            MDZ99999.GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。" & _
                                  vbCrLf & vbCrLf & ex.ToString(), MessageBoxDefaultButton.Button1)
        End Try
    End Sub

#End Region

End Class
