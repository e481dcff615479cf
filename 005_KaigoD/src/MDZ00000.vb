Option Explicit On
Module MDZ00000

    ''' <summary>
    ''' Shared list of user-info entities, created empty when the module loads so that callers can
    ''' add to it without a null check.
    ''' </summary>
    Public Gl_UserInfo As List(Of KDS_DL_USERINFO.UserInfoEntity) = New List(Of KDS_DL_USERINFO.UserInfoEntity)

    ' ***************************************************************************************
    ' * 機能      : Mainエントリポイント
    ' *           : 
    ' * 機能説明  : 
    ' *           : 
    ' * 備考      :
    ' *           : 
    ' ***************************************************************************************
    <STAThread()>
    Public Sub Main()
        ' ' ユーザー定義例外イベントハンドラ
        AddHandler System.Windows.Forms.Application.ThreadException, New Threading.ThreadExceptionEventHandler(AddressOf ThreadExceptionHandler)
        ' ' 未処理の例外イベントハンドラ
        AddHandler System.Threading.Thread.GetDomain.UnhandledException, New UnhandledExceptionEventHandler(AddressOf UnhandledExceptionHandler)
        ' ***** 共通クラス生成 *****
        Dim obj_Common As KDS_DL_COMMON.CommonManager = New KDS_DL_COMMON.CommonManager
        ' Receives every running process that has this executable's process name, the current
        ' process included.
        Dim all_Process() As System.Diagnostics.Process
        Dim lng_ExecCon As Long
        ''処理二重起動チェック
        all_Process = Processes.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess().ProcessName)
        ' UBound returns the last index, so a lone instance yields 0 and each additional running
        ' copy raises it by one.
        lng_ExecCon = UBound(all_Process)

        ' Any value above 0 means another copy is already running. The message is shown and End
        ' stops the program before any INI path or global flag is set.
        If lng_ExecCon > 0 Then
            Call GFnc_Message("ED0001", "二重に処理が起動されました。" & vbCrLf & "処理を終了します。", MessageBoxDefaultButton.Button1)
            End
        End If

        ' Gs_InitialININame must be set here, before the ProfileGet calls below and before
        ' GFnc_GetReleaseType, which reads it.
        Gs_InitialININame = Application.StartupPath & "\" & "Kaigo_D.ini"
        Gs_InetININame = Application.StartupPath & "\" & "Inet.ini"

        ' ***** コマンドライン情報のセットを行う *****
        GS_PARM = Command()

        ' ***** 不正使用チェック *****
        Call GSub_IllegalityUseCheck()

        'デバッグログフラグ取得
        If obj_Common.ProfileGet("LAST", "DEBUGLOG", "", Gs_InitialININame).ToUpper = "ON" Then
            ' Logging is enabled only by the text "ON" in any letter case; a missing key returns
            ' the empty default and leaves it off.
            CommonGlobalObject.Gb_DebugLog = True
        Else
            CommonGlobalObject.Gb_DebugLog = False
        End If

        'Silentモードログフラグ取得
        If obj_Common.ProfileGet("LAST", "SILENTMODELOG", "", Gs_InitialININame).ToUpper = "ON" Then
            ' Same rule as the debug flag: only "ON" in any letter case turns silent-mode logging
            ' on.
            CommonGlobalObject.Gb_SilentModeLog = True
        Else
            CommonGlobalObject.Gb_SilentModeLog = False
        End If

        ' The LAST/JIGYOSHO value becomes both the user ID and the log user ID. If the key is
        ' absent, both are empty strings.
        CommonGlobalObject.Gs_UserID = obj_Common.ProfileGet("LAST", "JIGYOSHO", "", Gs_InitialININame)
        CommonGlobalObject.Gs_LogUserID = CommonGlobalObject.Gs_UserID

        ' Serial-number handling runs only when GFnc_GetReleaseType does not return "Vendor", that
        ' is, unless OPTION/VENDOR is "TRUE".
        If GFnc_GetReleaseType() <> "Vendor" Then
            'シリアルNoの取得
            Dim SupportDao As New KDS_DL_SUPPORT.SupportDao
            Dim selSerialNo As New KDS_DL_SUPPORT.SerialNoEntity
            ' SerialNoGet reports success through Result. On failure its ErrorCode and
            ' ErrorMessage are shown, and startup continues without the serial check.
            selSerialNo = SupportDao.SerialNoGet()
            If selSerialNo.Result = True Then
                ' A successful read with a null or empty serial number opens FDZ10001 modally with
                ' DispMode 1, then disposes it before startup continues.
                If String.IsNullOrEmpty(selSerialNo.SerialNo) = True Then
                    Dim shikibetuIDForm As New FDZ10001
                    shikibetuIDForm.DispMode = 1
                    shikibetuIDForm.ShowDialog()
                    shikibetuIDForm.Dispose()
                End If
            Else
                ' ***** Message取得関数コール *****
                Call GFnc_Message(selSerialNo.ErrorCode, selSerialNo.ErrorMessage, MessageBoxDefaultButton.Button1)
            End If
        End If

        'プログラム更新チェック
        Call GSub_UpdateFileDownload()

        ' Also skipped for vendor installs. It runs after the update check, so it is never reached
        ' when GSub_UpdateFileDownload launched an updater and exited the process.
        If GFnc_GetReleaseType() <> "Vendor" Then
            '通知情報取得
            Call GSub_Notificasion()
        End If

        '請求="711"
        '給付="821"
        '再審="71b"
        '提供終了="831"
        LSub_SikibetuDictionaryGet()

        ' Main blocks here until FDA01001 closes, so the program runs for as long as this dialog
        ' is open. It is disposed straight after.
        FDA01001.ShowDialog()
        FDA01001.Dispose()

        ' ***** メッセージループ関数処理 *****
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' ユーザー定義例外イベントハンドラ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub ThreadExceptionHandler(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        ' Handles exceptions raised on the Windows Forms UI thread. Every exception is logged with
        ' first argument 1, but only the first one shows a message and exits.
        Dim obj_CommonLog As KDS_DL_COMMONLOG.CommonLogManager = New KDS_DL_COMMONLOG.CommonLogManager

        'ログ出力
        obj_CommonLog.OutputLog(1, e.Exception, "")

        'メッセージを一度だけ表示し、プログラムを終了
        If Gb_UnhandledExShowed = False Then
            Call GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。" & vbCrLf & vbCrLf & e.Exception.ToString, MessageBoxDefaultButton.Button1)
            Gb_UnhandledExShowed = True
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' 未処理の例外イベントハンドラ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub UnhandledExceptionHandler(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)

        ' For exceptions reaching the AppDomain UnhandledException event, this handler only logs;
        ' it shows no message and does not call Exit.
        Dim obj_CommonLog As KDS_DL_COMMONLOG.CommonLogManager = New KDS_DL_COMMONLOG.CommonLogManager

        ' 受け取ったException をキャスト.
        Dim objException As System.Exception = CType(e.ExceptionObject, Exception)

        'ログ出力
        obj_CommonLog.OutputLog(1, objException, "")

    End Sub

    ' ***************************************************************************************
    ' * 機能      : 不正使用チェック
    ' *           : 
    ' * 戻り値    : 
    ' * 機能説明  : 不正使用
    ' *           : 
    ' * 備考      :
    ' *           : 
    ' ***************************************************************************************
    Private Sub GSub_IllegalityUseCheck()
        'Wend 1.6.1 ADD Start
        Dim obj_Common As KDS_DL_COMMON.CommonManager = New KDS_DL_COMMON.CommonManager
        Dim ls_SupportLastLogin As String
        ' The path is built separately from Gs_InitialININame but names the same Kaigo_D.ini in
        ' the startup folder.
        Dim ls_IniName As String = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "Kaigo_D.ini")
        'Wend 1.6.1 ADD End

        '2013/8/21 スターターキット対応
        'インストール関連ファイルで、ベンダーフラグであれば使用期間チェックは行わない
        If (obj_Common.ProfileGet("OPTION", "VENDOR", "", ls_IniName).ToUpper = "TRUE") Then
            ' When OPTION/VENDOR reads "TRUE" in any letter case, both usage-period checks below
            ' are skipped.
            Exit Sub
        End If
        '<<スターターキット対応

        If Today > Date.Parse("2027/4/30") Then
            ' The local named FDS05001 holds an FDS09006 instance, shown modally once the first
            ' cutoff has passed. This method then returns to Main without reaching the second
            ' check.
            Dim FDS05001 As New FDS09006
            FDS05001.ShowDialog()
            FDS05001.Dispose()
            Exit Sub
        End If

        '2017/10/27納品後作業 テーブル作り直しで一時使用不可とする
        If Today > Date.Parse("2027/2/27") Then
            'サポート期限切れ後のログインを3ヶ月許容するテーブルの作り直し中なので「KDS09005：おそれいりますが」表示
            'ただし3ヶ月は表示を続ける
            ls_SupportLastLogin = obj_Common.ProfileGet("LAST", "SUPPORTLIMIT_HIDE_MANTH", "", ls_IniName)
            ' After the second cutoff, LAST/SUPPORTLIMIT_HIDE_MANTH decides whether FDS09005
            ' appears. An empty value always shows it.
            If ls_SupportLastLogin = "" Then
                Dim Fds0900501 As New FDS09005
                Fds0900501.ShowDialog()
                Fds0900501.Dispose()
                Exit Sub
            ElseIf (ls_SupportLastLogin < CStr(Today.Year) & Format(Today.Month, "00")) Then
                ' The stored value is compared as text against the current year plus the two-digit
                ' month (yyyyMM). Any value sorting below that string shows the dialog, and one
                ' equal or later suppresses it, so the stored value must use the same six-digit
                ' form.
                Dim Fds0900502 As New FDS09005
                Fds0900502.ShowDialog()
                Fds0900502.Dispose()
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' プログラム更新チェック
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GSub_UpdateFileDownload()

        Dim updateB As Integer
        Dim downloadPath As String
        Dim targetFileName As String
        Dim targetIni As String
        Dim execFile As String

        Dim clsUpdateFileDownload As New KDS_BL_UPDATEFILEDOWNLOAD.UpdateFileDownloadManager

        ' Only a return value of 1 starts the install path below; any other value lets startup
        ' continue unchanged.
        updateB = clsUpdateFileDownload.UpdateFileDownload(KDS_BL_UPDATEFILEDOWNLOAD.Enums.BlKind.Knz, KDS_DL_MANUAL.Enums.DlKind.Kds)

        If updateB = 1 Then
            Dim obj_CommonManager As New KDS_DL_COMMON.CommonManager
            ' The Download folder sits beside the startup folder, reached through ".." from it.
            downloadPath = Application.StartupPath & "\..\Download"
            targetIni = System.IO.Path.Combine(downloadPath, "skaigo100_d_v.ini")
            ' The Version/FILE key of skaigo100_d_v.ini names the downloaded updater. If the key
            ' is empty, execFile is just the folder path plus "\", File.Exists returns False for
            ' it, and the not-found message follows.
            targetFileName = obj_CommonManager.ProfileGet("Version", "FILE", "", targetIni)
            execFile = downloadPath & "\" & targetFileName

            'ファイルが存在する場合は実行して終了
            If System.IO.File.Exists(execFile) Then
                ' Shell does not wait for the updater. The 500 ms pause comes before
                ' Environment.Exit(0) ends this process, so nothing after this call in Main runs.
                Call Shell(execFile, AppWinStyle.NormalFocus, False)
                Threading.Thread.Sleep(500)
                'プログラムを終了
                System.Environment.Exit(0)
            Else
                ' The message includes the full expected path, and startup then continues with the
                ' current program.
                Call GFnc_Message("ED6002", String.Format("ダウンロードした更新プログラムが見つかりません。" & vbCrLf & "ファイル名={0}" & vbCrLf & vbCrLf & "[ツール]メニューの[プログラム更新]を実行してください。", execFile), MessageBoxDefaultButton.Button1)
            End If

        End If

    End Sub
    ''' <summary>
    ''' すべてのデータを取得する。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GSub_Notificasion()
        Dim nm As New KDS_BL_NOTIFICATION.NotificationManager
        ' The single call passes True; whatever it fetches or shows is handled inside
        ' NotificationManager.
        nm.Notification(True)
    End Sub

    ''' <summary>
    ''' Fills dictSikibetu with code-to-label pairs. Main calls it once, just before FDA01001 opens.
    ''' Keys are stored exactly as written, with uppercase letters such as "71B".
    ''' </summary>
    Private Sub LSub_SikibetuDictionaryGet()

        '請求
        dictSikibetu.Add("711", "請求")
        '給付
        dictSikibetu.Add("821", "給付")
        '再審
        dictSikibetu.Add("71B", "再審")
        '提供終了
        dictSikibetu.Add("831", "提供終了")
        ' Two codes, "711" and "71P", map to the same "請求" label.
        dictSikibetu.Add("71P", "請求")
        '総合
        dictSikibetu.Add("71R", "総合")

    End Sub

    'Unlhaへの定数と設定項目________________________________________________________________________________________
    'エラー番号
    Const ERROR_DISK_SPACE As Integer = &H8005                 '1 展開するディレクトリのﾃﾞｨｽクスペースが足りない
    ''' <summary>
    ''' The codes run consecutively from &amp;H8005 upward. ErrString turns each code that has a
    ''' Case into fixed text; the rest fall to its unknown-error branch.
    ''' </summary>
    Const ERROR_READ_ONLY As Integer = &H8006                 '2 展開先のファイルがﾘｰﾄﾞｵﾝﾘｰ
    Const ERROR_USER_SKIP As Integer = &H8007                  '3 ユーザーにより解凍がｷｬﾝｾﾙされた
    Const ERROR_UNKNOWN_TYPE As Integer = &H8008               '4 格納ファイルｷﾀｲﾌﾟがMS-DOSで扱えないテゃｲプ(BINARY,TEXT以外)
    Const ERROR_METHOD As Integer = &H8009                     '5 格納ﾓｰﾄﾞが対応していない
    Const ERROR_PASSWORD_FILE As Integer = &H800A              '6 パスワードがかかっている
    Const ERROR_VERSION As Integer = &H800B                    '7 対応していないバージンの格納形式
    Const ERROR_FILE_CRC As Integer = &H800C                   '8 格納ファイルのCRCエラー
    Const ERROR_FILE_OPEN As Integer = &H800D                  '9 ファイルが開けない
    Const ERROR_MORE_FRESH As Integer = &H800E                 '10 より新しいファイルが存在
    Const ERROR_NOT_EXIST As Integer = &H800F                  '11 ファイルは存在しない
    Const ERROR_ALREADY_EXIST As Integer = &H8010              '12 すでに同じファイルが存在
    Const ERROR_TOO_MANY_FILES As Integer = &H8011             '13 アーカイブに含まれるファイル数の制限を超えている
    Const ERROR_MAKEDIRECTORY As Integer = &H8012              '14 ディレクトリが作成できない
    Const ERROR_CANNOT_WRITE As Integer = &H8013               '15 ファイルの書き込みができない
    Const ERROR_HUFFMAN_CODE As Integer = &H8014               '16 ハフマンコードが壊れている(アーカイブ中のデータが壊れている)
    Const ERROR_COMMENT_HEADER As Integer = &H8015             '17 コメントヘッダが壊れている(アーカイブ中のデータ磨展開できない)
    Const ERROR_HEADER_CRC As Integer = &H8016                 '18 アーカイブファイルのヘッダCRCエラー(アーカイブ中のデータが壊れている)
    Const ERROR_HEADER_BROKEN As Integer = &H8017              '19 アーカイブファイルヘッダが壊れている
    Const ERROR_ARC_FILE_OPEN As Integer = &H8018              '20 アーカイブファイルが開けない
    Const ERROR_NOT_ARC_FILE As Integer = &H8019               '21 アーカイブファイル型式ではない
    Const ERROR_CANNOT_READ As Integer = &H801A                '22 アークフィイルの読み込みエラー
    Const ERROR_FILE_STYLE As Integer = &H801B                 '23 指定のファイルはアーカイバー形式ないのでテゃｴ゚ﾝ出来ない
    Const ERROR_COMMAND_NAME As Integer = &H801C               '24 コマンドの指定間違い
    Const ERROR_MORE_HEAP_MEMORY As Integer = &H801D           '25 ヒープメモリが不足
    Const ERROR_ENOUGH_MEMORY As Integer = &H801E              '26 メモリ不足
    Const ERROR_ALREADY_RUNNING As Integer = &H801F            '27 既に解凍中(呼ばれている)
    Const ERROR_USER_CANCEL As Integer = &H8020                '28 ユーザによる解凍中断
    ''' <summary>
    ''' This code and those after it up to ERROR_TMP_COPY have no Case in ErrString, except
    ''' ERROR_TMP_OPEN and ERROR_NOT_FIND_ARC_FILE. For example, &amp;H8021 yields the unknown-error
    ''' text ending in "&amp;H8021".
    ''' </summary>
    Const ERROR_HARC_ISNOT_OPENED As Integer = &H8021          '29 該当のindex値"HARCINDEX"のアーカイブがオープンされていない
    Const ERROR_NOT_SEARCH_MODE As Integer = &H8022            '30 指定したindex値"HARCINDEX"のアーカイブがサーチモードかない
    Const ERROR_NOT_SUPPORT As Integer = &H8023                '31 サポートしていない"COMMAND"コマンドが実行された
    Const ERROR_TIME_STAMP As Integer = &H8024                 '32 格納ファイルのタイムスタンプがシステムの持てる値を超えている
    Const ERROR_TMP_OPEN As Integer = &H8025                   '33 作業ファイルが開けない
    Const ERROR_LONG_FILE_NAME As Integer = &H8026             '34 ファイル名が長すぎる
    Const ERROR_ARC_READ_ONLY As Integer = &H8027              '35 アーカイブファイル,ドライブがリードオンリー
    Const ERROR_SAME_NAME_FILE As Integer = &H8028             '36 アーカイブ内に同じ名前のファイルがある
    Const ERROR_NOT_FIND_ARC_FILE As Integer = &H8029          '37 アーカイブが見つからない
    Const ERROR_RESPONSE_READ As Integer = &H802A              '38 レスポンスファイルが読み込めない
    Const ERROR_NOT_FILENAME As Integer = &H802B               '39 コマンドラインとレスポンスファイルのファイル名指定がねぇ
    Const ERROR_TMP_COPY As Integer = &H802C                   '40 テンポラリファイルからのコピーでエラー*

    '________________________________________________________________________________________________________________

    '解凍構造体宣言
    Private Declare Function Unlha Lib "UnLHA32.DLL" Alias "Unlha" (ByVal hwnd As Integer, ByVal szCmdLine As String, ByVal szOutput As String, ByVal dwSize As Integer) As Integer
    ''' <summary>
    ''' subUnlhaCheckArchive calls this with mode 2 and treats any nonzero result as success.
    ''' </summary>
    Private Declare Function UnlhaCheckArchive Lib "UnLHA32.DLL" (ByVal szFilename As String, ByVal iMode As Integer) As Integer
    Private Declare Function UnlhaGetBackGroundMode Lib "UnLHA32.DLL" () As Integer
    Private Declare Function UnlhaSetBackGroundMode Lib "UnLHA32.DLL" (ByVal BackGroundMode As Integer) As Integer
    ''' <summary>
    ''' ArchivePackFolder uses this ANSI SetCurrentDirectory to enter the work directory before
    ''' archiving and to return afterwards.
    ''' </summary>
    Private Declare Function SetCurrentDirectory Lib "kernel32" Alias "SetCurrentDirectoryA" (ByVal CurrentDir As String) As Integer

    '最終出力メッセージ
    Private mstrOutPut As String

    ''' <summary>
    ''' Nothing in this module assigns mlnghWnd, so the CommandLine setter passes its default value
    ''' 0 as the window handle.
    ''' </summary>
    Private mlnghWnd As Integer '解凍：ウィンドウハンドル
    ''' <summary>
    ''' mstrCommandLine and mlngReturnCode are written only by the CommandLine setter. They are read
    ''' back through the CommandLine getter and through ReturnCode and ErrString.
    ''' </summary>
    Private mstrCommandLine As String   '解凍：コマンドライン文字列
    Private mlngReturnCode As Integer   '解凍：リターンコード

    ''' <summary>
    ''' strMsg and intType are reset at the start of each ArchivePackFolder call and set there only
    ''' when the DLL reports a nonzero code.
    ''' </summary>
    Private strMsg As String 'エラーメッセージ用変数

    Private intType As Short 'ウィンドウの描画で使用


#Region "ArchivePackFolder"

#Region "subUnlha"
    ' *******************************************************************************
    ' * 機能     :  UnLha32.dll への制御を行う関数
    ' *          : ・UnLha32.dll動作モードの決定
    ' *          : ・UnLha32.dll処理パラメーターの決定
    ' *          : ・UnLha32.dll処理文字列の決定
    ' *          : ・UnLha32.dll の呼び出し制御
    ' * 返り値   :
    ' * 機能説明 :
    ' *          :
    ' * 備考     :
    ' *          :
    ' *******************************************************************************

    ' ***************************************************************************************
    ' * 機能      : UnLha32による解凍(解凍コマンド)
    ' *           : 
    ' * 戻り値    : Boolean = UnLHA32による処理が正常終了したか?
    ' *           :         =True  OK
    ' *           :          =False NG
    ' * 機能説明  : UnLha32による解凍を行う
    ' *           : 
    ' * 備考      : 送信人　出力パス = UnLHA32.dllが書庫を展開するパス 絶対パス
    ' *           : UnLhaCommand   = UnLHA32.dllの動作モード設定コマンド
    ' *           : UnLHA32.dllを呼び出し時の処理分岐条件に使用する
    ' ***************************************************************************************
    Function subUnlha(ByRef lp_hWnd As Integer, _
                      ByRef sp_LzhFile As String, _
                      ByRef sp_lzhPath As String) As Boolean
        ' Any runtime error jumps to subUnlhaErrors, which then records Err.Number and
        ' Err.Description in OutPut.
        On Error GoTo subUnlhaErrors

        '** ローカル変数宣言 *****************************************************************
        Dim Unlha_Dll_Result As Integer
        Dim Out_File_Path As String
        Dim Lzh_Filename_Path As String
        Dim Processing_Option As String '解凍処理

        ' With an empty string, Len gives 0, so Unlha receives a zero-size output buffer and no
        ' DLL output text is captured by this call.
        Dim UnlhaGetChar As String = ""

        '初期値設定
        Unlha_Dll_Result = Nothing

        ' The command line is this extract verb followed by a fixed switch string, then the
        ' archive name and then the output directory.
        Processing_Option = "e"
        Dim Switch_Option As String = "-a1 -c0 -m1 -n1 -x1  -n1 -c1 -jse2"

        'lha関数実行用の文字列
        Dim lhaCmdLine As String

        '書庫ファイル名
        If InStr(sp_LzhFile, " ") <> 0 Then
            ' A path containing a space is wrapped in double quotes so the DLL reads it as one
            ' argument. For example, C:\My Box\a.lzh becomes "C:\My Box\a.lzh".
            Lzh_Filename_Path = """" & sp_LzhFile & """"
        Else
            Lzh_Filename_Path = sp_LzhFile
        End If

        '解凍先ディレクトリ

        If Right(RTrim(sp_lzhPath), 1) = "\" Then
            ' The output directory must end with "\". C:\Out becomes C:\Out\, and a path with a
            ' space gets the backslash inside the quotes.
            If InStr(sp_lzhPath, " ") <> 0 Then
                Out_File_Path = """" & sp_lzhPath & """"
            Else
                Out_File_Path = sp_lzhPath
            End If
        Else
            If InStr(sp_lzhPath, " ") <> 0 Then
                Out_File_Path = """" & sp_lzhPath & "\" & """"
            Else
                Out_File_Path = sp_lzhPath & "\"
            End If
        End If

        '2013/9/12 解凍先ディレクトリに\\が入ってくることがあり、解凍に失敗することがあるため、\\だった場合\に変換する

        If Right(Out_File_Path, 2) = "\\" Then
            ' Drops one character when the path ends in "\\". For example, an input of C:\Out\\
            ' passes the first branch unchanged and becomes C:\Out\. A quoted path ends in a quote
            ' mark, so this step does not touch it.
            Out_File_Path = Left(Out_File_Path, Len(Out_File_Path) - 1)
        End If

        'unlha32.dllに渡す文字列を生成
        lhaCmdLine = Processing_Option & " " & _
                     Switch_Option & " " & _
                     Lzh_Filename_Path & "   " & _
                     Out_File_Path & " "

        'unLHA32.dllで解凍を実行
        Unlha_Dll_Result = Unlha(lp_hWnd, lhaCmdLine, UnlhaGetChar, Len(UnlhaGetChar))
        ' Only 0 from Unlha counts as success; any nonzero DLL code returns False.
        If Unlha_Dll_Result = 0 Then
            subUnlha = True
        Else
            subUnlha = False
        End If

' This label also follows the normal path, so every call ends by overwriting OutPut. After a
' successful run, the text shows Code=0 and an empty reason.
subUnlhaErrors:
        OutPut = "Code=" & Err.Number & vbCrLf & " Reason=" & Err.Description
    End Function

#End Region

    ''' <summary>
    ''' OutPut holds the latest message: DLL output from the CommandLine setter, a validation or
    ''' error text from ArchivePackFolder, or the Code/Reason text from subUnlha. Each writer
    ''' replaces the previous value.
    ''' </summary>
    Public Property OutPut() As String
        Get
            OutPut = mstrOutPut
        End Get
        Set(ByVal value As String)
            mstrOutPut = value
        End Set
    End Property

#Region "subUnlhaCheckArchive"

    Function subUnlhaCheckArchive(ByRef sp_LzhFile As String) As Boolean

        '** ローカル変数宣言 *****************************************************************
        Dim Unlha_Dll_Result As Integer

        ' Mode 2 is passed as a fixed value. A nonzero result makes the function return True, and
        ' zero returns False.
        Unlha_Dll_Result = UnlhaCheckArchive(sp_LzhFile, 2)
        If Unlha_Dll_Result <> 0 Then
            subUnlhaCheckArchive = True
        Else
            subUnlhaCheckArchive = False
        End If

    End Function
#End Region

    '全ファイルを指定フォルダへ圧縮してエラーが発生した場合は何らかのエラーを返す
    Public Function ArchivePackFolder(ByVal strArchiveFolder As String, _
                                      ByVal strOutPath As String, _
                                      ByVal strWorkDir As String, _
                                      ByVal lngOptionCheck As Integer, _
                                      ByVal lngFileCheck As Integer) As Integer

        ' ArchivePackFolder works in these steps: pick the switches, split strOutPath into
        ' directory and name, validate the paths, and copy the source folder into the work
        ' directory. It then runs the "u" command through the CommandLine setter, deletes the
        ' copy, and restores the current directory.
        Dim obj_Common As New KDS_DL_COMMON.CommonManager

        Dim mFso As Object
        '上位メソッドからの呼び出し

        Dim strFileName As String
        Dim strCurrentDir As String
        Dim strOptionName As String

        Dim strArchiveFolder2 As String

        strArchiveFolder2 = strArchiveFolder

        On Error GoTo ArchivePackFolderErrors
        ' The result starts at -1, so every early exit and the error handler return failure. Only
        ' a zero DLL return code sets 0.
        ArchivePackFolder = -1

        strFileName = ""
        strCurrentDir = ""
        strOptionName = ""

        strMsg = ""
        intType = 0

        'オプションの選択
        If lngOptionCheck = 0 Then
            ' lngOptionCheck 0 selects -n1 and nonzero selects -n0. lngFileCheck 0 selects -jn and
            ' nonzero selects -c1. For example, 0 and 1 give " -n1 -c1 ".
            If lngFileCheck = 0 Then
                strOptionName = " -n1 -jn "
            Else
                strOptionName = " -n1 -c1 "
            End If
        Else
            If lngFileCheck = 0 Then
                strOptionName = " -n0 -jn "
            Else
                strOptionName = " -n0 -c1 "
            End If
        End If

        '2018/01/09 圧縮先指定でファイル名を変更することができるように
        If Extension(strOutPath) = "" Then
            ' Mid from position 1 for the full length returns the whole FileNameGet result, so
            ' both branches produce the same name and directory pair.
            strFileName = obj_Common.FileNameGet(strOutPath)
            strOutPath = obj_Common.FilePathGet(strOutPath)
        Else
            strFileName = Mid(obj_Common.FileNameGet(strOutPath), 1, Len(obj_Common.FileNameGet(strOutPath)))
            strOutPath = obj_Common.FilePathGet(strOutPath)
        End If

        '圧縮先ディレクトリ存在チェック
        If obj_Common.FolderExistCheck(strOutPath) = False Then
            ArchivePackFolder = -1
            OutPut = "指定された圧縮先が存在しません。圧縮処理を中断します。"
            Exit Function
        End If

        '上書き指定でない場合
        If lngFileCheck = 0 Then
            '書庫ファイルの存在チェック（拡張子のない書庫名には .lzh が付く）
            If obj_Common.FileExistCheck(obj_Common.FilePathEdit(strOutPath) & strFileName & If(Extension(strFileName) = "", ".lzh", "")) = True Then
                ' Applies only when lngFileCheck is 0. ".lzh" is added to the checked name only
                ' when strFileName has no extension: "data" checks data.lzh, while "data.lzh" is
                ' checked as given.
                ArchivePackFolder = -1
                OutPut = "指定された圧縮先に同名のLZHファイルが存在します。圧縮処理を中断します。"
                Exit Function
            End If
        End If
        '指定書庫格納先のディレクトリの存在チェック
        If obj_Common.FolderExistCheck(strArchiveFolder) = False Then
            ArchivePackFolder = -1
            OutPut = "指定されたフォルダが存在しません。圧縮処理を中断します。"
            Exit Function
        End If

        ' An empty folder name leads to the else branch below, which returns -1 with the
        ' input-error message.
        If strArchiveFolder <> "" Then
            'ワークディレクトリの存在チェック
            If obj_Common.FolderExistCheck(strWorkDir) = False Then
                ArchivePackFolder = -1
                OutPut = "指定された作業ディレクトリが存在しません。圧縮処理を中断します。"
                Exit Function
            End If

            '圧縮対象のフォルダをワークディレクトリ上にコピー
            If Right(strArchiveFolder, 1) = "\" Then
                ' The trailing backslash is removed so that CopyFolder, GetParent and FileNameGet
                ' act on the folder itself. For example, C:\Data\Send\ becomes C:\Data\Send.
                strArchiveFolder2 = Left(strArchiveFolder, strArchiveFolder.Length - 1)
            End If

            mFso = CreateObject("Scripting.FileSystemObject")
            ' Because the destination ends in "\", CopyFolder copies the folder into the work
            ' directory under its own name, overwriting existing files. For example, C:\Data\Send
            ' goes to <work>\Send. That copy is deleted after archiving.
            mFso.CopyFolder(strArchiveFolder2, strWorkDir & "\", True)

            '現在のディレクトリ退避
            strCurrentDir = CurDir()
            '書庫チェックの為、フォルダの移動。
            Call SetCurrentDirectory(obj_Common.AddQuotesToFN(strWorkDir))
            '***** UnLha32.dll動作モードの決定 *****
            'バックグラウンドモード設定
            BackGroundMode = False
            ' Assigning CommandLine is what runs the DLL: the setter calls Unlha and stores the
            ' output text and return code that ReturnCode reads next. The arguments are the quoted
            ' archive path, the quoted parent folder as base directory, and the folder name
            ' followed by \*.*.
            CommandLine = "u -+ -a1 -f1 -jm2 -jp1  -gm1 -ed3" & _
                           strOptionName & _
                           obj_Common.AddQuotesToFN(obj_Common.FilePathEdit(strOutPath)) & _
                           obj_Common.AddQuotesToFN(strFileName) & " " & _
                           obj_Common.AddQuotesToFN(System.IO.Directory.GetParent(strArchiveFolder2).ToString & "\") & " " & _
                           obj_Common.AddQuotesToFN(obj_Common.FileNameGet(strArchiveFolder2)) & "\*.*"

            'エラーチェック実施
            If ReturnCode <> 0 Then
                ' On failure, OutPut is replaced with ErrString's text for the code, discarding
                ' the DLL output the setter stored.
                strMsg = ErrString
                intType = MsgBoxStyle.Exclamation
                OutPut = strMsg

                ArchivePackFolder = -1
            Else
                ArchivePackFolder = 0
            End If

            'フォルダ削除の方法によっては不要 ※Rmdirを使うなら　=====================
            CreateObject("Scripting.FileSystemObject").DeleteFolder(obj_Common.FilePathEdit(strWorkDir) & obj_Common.FileNameGet(strArchiveFolder2), True)

            '上位ディレクトリに戻る
            Call SetCurrentDirectory(strCurrentDir)

            ' The work copy has already been deleted and the directory restored before this exit,
            ' whether the DLL succeeded or failed.
            Exit Function
        Else
            OutPut = "入力情報に不備があります。圧縮処理を中断します。"
            ArchivePackFolder = -1
            Exit Function
        End If

ArchivePackFolderErrors:
        ' This label is reached only through On Error, because every branch above exits first. The
        ' directory is restored only if strCurrentDir was already saved.
        ArchivePackFolder = -1
        OutPut = Err.Description
        '移動していれば元のディレクトリに戻る
        If strCurrentDir <> "" Then Call SetCurrentDirectory(strCurrentDir)
    End Function
#End Region

    ' 機能      : UnLha32に渡すコマンドラインのオプションの末尾のアーカイブファイル名から拡張子を求める
    ' *           : 
    ' * 戻り値    : String = 末尾のアーカイブファイル名から求めた拡張子
    ' * 機能説明  : UnLha32に渡すコマンドラインのオプションの末尾のアーカイブファイル名から拡張子を求める
    ' *           : 
    ' * 備考      : (例)アーカイブファイル(C:\TEST.LZH)の場合
    ' *           : GFnc_Extension("C:\TEST.LZH")="LZH" となる。
    ' *           : strFileName:対象アーカイブファイル
    ' *           : warning: 戻り値はすべて大文字となっているため、大文字小文字を正確に比較する場合は、
    ' *           : 　　　　 StrComp関数を、バイナリーモードで比較するか、
    ' *           : 　　　　 StrComp関数を使わずに、StrConv(拡張子,vbUpperCase) [V6以降]= "LZH" というような比較をしてください
    ' *           : V6まで:StrComp(文字列１,文字列２,大文字小文字区別なし) [StrComp関数の第3引数は省略可能。省略した場合は、大文字小文字を区別する]
    ' *           : V7以降:StrComp(文字列１,文字列２,0:バイナリー比較,1:大文字小文字区別なし)
    ' *           : [StrComp関数の第3引数は省略可能。省略した場合は、大文字小文字を区別する]
    ' ***************************************************************************************
    Public Function Extension(ByRef strFileName As String) As String
        Dim intPos As Short
        Dim strChk As String

        Extension = ""
        'Visual Basicのファイル内での拡張子位置に関する規約
        '1: <ファイル名>
        '２: <ファイル名><.拡張子>
        'ただしファイル名には「.」を使用してはいけない。使った場合　『「.」の後ろが拡張子である』と判断されてしまう
        '逆に言えば、「.」が含まれている場合は＜ファイル名＞に拡張子の「.」が含まれていない限りその後ろは拡張子とみなされる
        '次のステートメントは複数の拡張子（\..mydoc.2003）が存在する場合、最後の拡張子（“.2003”）のみを取得する。
        '（すなわち、拡張子は“2003”として返されます。）もし拡張子のないファイルの場合は、これは長さ零の文字列２）を返す
        For intPos = Len(strFileName) To 1 Step -1
            ' The scan runs right to left. At the first "." it returns the uppercased rest of the
            ' name; at "\" or "/" it stops with "". For example, C:\TEST.LZH gives "LZH",
            ' C:\v.2\file gives "", and "name." gives "".
            strChk = Mid(strFileName, intPos, 1)
            If strChk = "." Then
                Extension = StrConv(Mid(strFileName, intPos + 1), vbUpperCase)
                Exit For
            ElseIf strChk = "\" OrElse strChk = "/" Then
                Exit For
            End If
        Next
    End Function

    ''UnLha32.dllをプロセス単位でなくパッケージ(実行モジュール)単位で動作させるかを設定します。
    ''デフォルトの動作モードは、プロセス単位となっています。
    ''バックグラウンドモードの設定により、UnLha32.dllの動向が異なります。

    Private Property BackGroundMode() As Boolean
        Get
            ' Any nonzero value from the DLL reads as True. The setter passes 1 or 0, and
            ' ArchivePackFolder only ever sets False.
            If UnlhaGetBackGroundMode() Then
                BackGroundMode = True
            Else
                BackGroundMode = False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                Call UnlhaSetBackGroundMode(1)
            Else
                Call UnlhaSetBackGroundMode(0)
            End If
        End Set
    End Property

    Private Property CommandLine() As String
        Get
            CommandLine = mstrCommandLine
        End Get
        Set(ByVal value As String)
            Dim strBuffer As String
            Dim lngReturnCode As Integer

            ' The output goes to a 20800-character buffer filled with Chr(0). The text kept in
            ' mstrOutPut is everything before the first Chr(0).
            strBuffer = New String(Chr(0), 20800)
            lngReturnCode = Unlha(mlnghWnd, value, strBuffer, Len(strBuffer))

            mstrOutPut = Left(strBuffer, InStr(strBuffer, Chr(0)) - 1)
            mstrCommandLine = value
            ' Only the return code drives error handling; the getter merely returns the last
            ' command string that was sent.
            mlngReturnCode = lngReturnCode
        End Set
    End Property

    Private ReadOnly Property ReturnCode() As Integer
        Get
            ReturnCode = mlngReturnCode

        End Get
    End Property

    Private ReadOnly Property ErrString() As String
        Get
            ' Code 0 gives "" and each listed code gives fixed text. Any other value gives
            ' "未知のｴﾗｰです。&H" plus the code in hex; for example, &H8024 ends in "&H8024".
            Select Case ReturnCode
                Case ERROR_DISK_SPACE       'ERROR_DISK_SPACE ディスクの空きが足りません。
                    ErrString = "展開する為のﾃﾞｨｽｸの空きが足りません。"
                Case ERROR_READ_ONLY        'リードオンリー
                    ErrString = "展開先のﾌｧｲﾙはﾘｰﾄﾞｵﾝﾘｰです。"
                Case ERROR_USER_SKIP        'ユーザースキップ
                    ErrString = "ﾕｰｻﾞｰによって展開をｽｷｯﾌﾟされました。"
                Case ERROR_UNKNOWN_TYPE     '不明のタイプ
                    ErrString = "格納ﾌｧｲﾙの種類がMS-DOSで扱える形式(BINARY 及び TEXT)以外です。"
                Case ERROR_METHOD           '未対応の圧縮方法
                    ErrString = "UnLHA32.DLLで扱えない格納ﾓｰﾄﾞで格納されています。"
                Case ERROR_PASSWORD_FILE    'パスワードで保護されたファイル
                    ErrString = "格納ﾌｧｲﾙにﾊﾟｽﾜｰﾄﾞがかかっています。"
                Case ERROR_VERSION          '未対応のバージョン
                    ErrString = "格納ﾌｧｲﾙがUnLHA32.DLLが対応していないﾊﾞｰｼﾞｮﾝの形式です。"
                Case ERROR_FILE_CRC         'ファイルコピー中にチェックサムエラー
                    ErrString = "格納ﾌｧｲﾙのﾁｪｯｸｻﾑが合っていません。"
                Case ERROR_FILE_OPEN        'ファイルを開くことができない
                    ErrString = "展開時にﾌｧｲﾙを開けませんでした。"
                Case ERROR_MORE_FRESH       '新しいファイルが存在する
                    ErrString = "より新しいﾌｧｲﾙが展開先に存在しています。"
                Case ERROR_NOT_EXIST        'ファイルが見つかりません
                    ErrString = "ﾌｧｲﾙは解凍先に存在していません。"
                Case ERROR_ALREADY_EXIST    '既に存在する
                    ErrString = "ﾌｧｲﾙが展開先に既に存在しています。"
                Case ERROR_TOO_MANY_FILES   '作成するファイルが多すぎる→制限を超えている
                    ErrString = "格納ﾌｧｲﾙ数が限界を超えている。処理は正常に行われているが、限界を超えた部分については情報は得られない。"
                Case ERROR_MAKEDIRECTORY    'ディレクトリ作成ができない
                    ErrString = "ﾃﾞｨﾚｸﾄﾘが作成できません。"
                Case ERROR_CANNOT_WRITE     '書き込みエラー
                    ErrString = "展開中に書き込みｴﾗｰが生じました。"
                Case ERROR_HUFFMAN_CODE     'ハフマンコードが不正な長さを指定している(ハフマンコードが壊れている)
                    ErrString = "Lzhﾌｧｲﾙのﾊﾌﾏﾝｺｰﾄﾞが壊れています。"
                Case ERROR_COMMENT_HEADER   'コメントヘッダーが壊れている
                    ErrString = "Lzhﾌｧｲﾙのｺﾒﾝﾄﾍｯﾀﾞが壊れています。"
                Case ERROR_HEADER_CRC       'ヘッダのCRCエラー
                    ErrString = "Lzhﾌｧｲﾙのﾍｯﾀﾞのﾁｪｯｸｻﾑが合っていません。"
                Case ERROR_HEADER_BROKEN    '書庫ファイルヘッダーが壊れている
                    ErrString = "Lzhﾌｧｲﾙのﾍｯﾀﾞが壊れています。"
                Case ERROR_ARC_FILE_OPEN    '書庫ファイルが開けない
                    ErrString = "Lzhﾌｧｲﾙを開く事が出来ません。"
                Case ERROR_NOT_ARC_FILE     '不正な書庫ファイル指定
                    ErrString = "Lzhﾌｧｲﾙ名の指定がされていません。"
                Case ERROR_CANNOT_READ      '書庫ファイルの読み込みエラー
                    ErrString = "Lzhﾌｧｲﾙの読み込み時に読み込みｴﾗｰが出ました。"
                Case ERROR_FILE_STYLE       '書庫ファイルではない
                    ErrString = "指定されたﾌｧｲﾙはLzhﾌｧｲﾙではありません。"
                Case ERROR_COMMAND_NAME     'コマンドの指定間違い
                    ErrString = "ｺﾏﾝﾄﾞ指定が間違っています。"
                Case ERROR_MORE_HEAP_MEMORY 'ヒープすなわちProgramImage外のデータを格納には、使われて、又、分けられる
                    ErrString = "作業用のためのﾋｰﾌﾟﾒﾓﾘが不足しています。"
                Case ERROR_ENOUGH_MEMORY    '書庫サイズにより、共有メモリが不足の場合発生する. 
                    ErrString = "ｸﾞﾛｰﾊﾞﾙﾒﾓﾘが不足しています。"
                Case ERROR_ALREADY_RUNNING  '多重起動ではない
                    ErrString = "既に別のﾌﾟﾛｾｽからUnLHA32.DLLが呼ばれています。"
                Case ERROR_USER_CANCEL      '解凍処理の途中でストップ要求が入った。
                    ErrString = "ﾕｰｻﾞｰによって解凍を中断されました。"
                Case ERROR_TMP_OPEN         '一時ファイルオープン失敗
                    ErrString = "作業ﾌｧｲﾙがｵｰﾌﾟﾝできません。"
                Case ERROR_NOT_FIND_ARC_FILE '書庫ファイルが見つかりません
                    ErrString = "指定された書庫ﾌｧｲﾙがみつかりません。"
                Case 0
                    ErrString = ""
                Case Else
                    '未知のエラー番号の場合の処理
                    ErrString = "未知のｴﾗｰです。&H" & Hex(mlngReturnCode)
            End Select
        End Get
    End Property


    ''' <summary>
    ''' リリースタイプの値を取得する
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GFnc_GetReleaseType() As String

        Dim obj_CommonManager As New KDS_DL_COMMON.CommonManager

        GFnc_GetReleaseType = Space(0)
        ' Returns "Vendor" only when OPTION/VENDOR in Gs_InitialININame reads "TRUE" in any letter
        ' case, and "" otherwise. The INI file is read again on every call, and Main calls this
        ' twice.
        If obj_CommonManager.ProfileGet("OPTION", "VENDOR", "", Gs_InitialININame).ToUpper = "TRUE" Then
            GFnc_GetReleaseType = "Vendor"
        Else
            GFnc_GetReleaseType = ""
        End If

    End Function

End Module
