Option Explicit On
Option Strict On

Imports System.IO

''' <summary>
''' 全てのモジュールから参照されるグローバル項目を定義する
''' </summary>
Public Module CommonGlobalObject

#Region "列挙体(Enum)"

    ''' <summary>
    ''' 比較文字表示対象切り分け
    ''' </summary>
    Public Enum CompareType
        ''' <summary>
        ''' Text is 0 and therefore the value of a CompareType that is never set; Tag is 1.
        ''' </summary>
        Text
        Tag
    End Enum

    ''' <summary>
    ''' 処理結果
    ''' </summary>
    Public Enum Result
        ''' <summary>
        ''' Numbering starts at 1, so Error is 2, Cancel 3 and FormError 4, and a Result that was
        ''' never assigned holds 0, which matches no member.
        ''' </summary>
        Success = 1         '1:成功
        [Error]             '2:失敗
        [Cancel]            '3:キャンセル
        FormError           '4:フォームエラー
    End Enum

    ''' <summary>
    ''' 利用者種別
    ''' </summary>
    Public Enum UserKind
        ''' <summary>
        ''' NONE is 0, the value of an unassigned UserKind; the others follow as 1, 2 and 3, so
        ''' inserting or reordering members changes any numeric value that is stored or compared.
        ''' </summary>
        NONE                '未設定
        ISDNJIGYOSYOUSER    'ISDN事業所利用者（旧2回線用・デモ版（ISDN通信・データベース未導入））
        IJIGYOSYOUSER       'インターネット事業所利用者
        DAIRININUSER        '介護支援専門員利用者（代理人）
    End Enum

    ''' <summary>
    ''' XMLの項目の種別
    ''' </summary>
    Public Enum XmlItemType
        ''' <summary>
        ''' ELEMENT is 0, the value of an unset XmlItemType; ATTRIBUTE is 1 and TEXT is 2.
        ''' </summary>
        ELEMENT
        ATTRIBUTE
        TEXT
    End Enum

    ''' <summary>
    ''' XMLの項目のソートタイプ
    ''' </summary>
    Public Enum XmlEleSortType
        ''' <summary>
        ''' ASC is 0, so it is the value of an unset XmlEleSortType; DESC is 1.
        ''' </summary>
        ASC
        DESC
    End Enum

    ''' <summary>
    ''' 状態種別
    ''' </summary>
    Public Enum StatusKind
        ''' <summary>
        ''' KIHONSTATUS is 0 and SUBSTATUS is 1, so an unset StatusKind means the basic status.
        ''' </summary>
        KIHONSTATUS  '基本状態
        SUBSTATUS   '従状態

    End Enum

#End Region

#Region "定数"


    ''' <summary>
    ''' ISDN事業所利用者
    ''' </summary>
    Public Const ISDN_JIGYOSYO_USER As String = "J"
    ''' <summary>
    ''' インターネット事業所利用者
    ''' </summary>
    Public Const INTERNET_JIGYOSYO_USER As String = "KJ"
    ''' <summary>
    ''' インターネット介護支援専門員
    ''' </summary>
    Public Const INTERNET_DAIRININ_USER As String = "HD"
    ''' <summary>
    ''' 代理人情報ファイル名
    ''' </summary>
    Public Const DAIRININ_JIGYOSYO_XML_FILE As String = "DAIRININ_JIGYOSYO.xml"
    ''' <summary>
    ''' プログラム更新ダウンロード情報ファイル名
    ''' </summary>
    Public Const DATA_PROG_DOWNLOAD_XML_FILE As String = "DATA_PROG_DOWNLOAD.xml"
    ''' <summary>
    ''' I/F制御ファイル名
    ''' </summary>
    Public Const INTERFACE_XML_FILE As String = "interface.xml"
    ''' <summary>
    ''' ステータス定義ファイル名
    ''' </summary>
    Public Const STATUS_XML_FILE As String = "status_map.xml"

    ''' <summary>
    ''' ハイフン(ステータス)
    ''' </summary>
    Public Const ELEMENT_VALUE_HYPHEN As String = "－"
    ''' <summary>
    ''' 丸(ステータス)
    ''' </summary>
    Public Const ELEMENT_VALUE_MARU As String = "○"
    ''' <summary>
    ''' ばつ(ステータス)
    ''' </summary>
    Public Const ELEMENT_VALUE_BATU As String = "×"
    ''' <summary>
    ''' 下矢印(ステータス)
    ''' </summary>
    Public Const ELEMENT_VALUE_YAJIRUSI As String = "↓"
    ''' <summary>
    ''' 三角(ステータス)
    ''' </summary>
    Public Const ELEMENT_VALUE_SANKAKU As String = "△"

    ''' <summary>
    ''' Status display texts written with full-width characters; a look-alike half-width character
    ''' makes a different string that will not equal these constants.
    ''' </summary>
    Public Const ELEMENT_VALUE_TOUTATU_KANRYOU As String = "到達完了"
    ''' <summary>
    ''' This text, ELEMENT_VALUE_TOUTATU_KANRYOU and ELEMENT_VALUE_TOUTATU_ERROR all contain 到達, so
    ''' only a whole-string comparison separates them.
    ''' </summary>
    Public Const ELEMENT_VALUE_RENGOUKAI_TOUTATU As String = "連合会到達"
    Public Const ELEMENT_VALUE_UKETUKE_TYU As String = "受付中"
    Public Const ELEMENT_VALUE_YOUSIKI_ERROR As String = "様式エラー有"
    Public Const ELEMENT_VALUE_UKETUKE_KANRYOU As String = "受付完了"
    Public Const ELEMENT_VALUE_SOUSIN_KANRYOU As String = "送信完了"
    Public Const ELEMENT_VALUE_TOUTATU_ERROR As String = "到達エラー"
    Public Const ELEMENT_VALUE_DENSOU_ERROR As String = "伝送エラー"
    Public Const ELEMENT_VALUE_GAIBU_ERROR As String = "外部エラー"
    ''' <summary>
    ''' Same text as NODE_VALUE_SOUSIN_MACHI, so a plain string comparison cannot tell this status
    ''' value from the root node label.
    ''' </summary>
    Public Const ELEMENT_VALUE_SOUSIN_MACHI As String = "送信待ち"
    Public Const ELEMENT_VALUE_SEIJYOU_SYUURYOU As String = "正常終了"
    ''' <summary>
    ''' The cancel texts all contain 取消, and so does ELEMENT_VALUE_JYOUKIDENBUN_TORIKESI, so
    ''' completed, requested, in-progress, failed and data-cancelled can only be told apart by
    ''' comparing whole strings.
    ''' </summary>
    Public Const ELEMENT_VALUE_TORIKESI_KANRYOU As String = "取消完了"
    Public Const ELEMENT_VALUE_TORIKESI_IRAI As String = "取消依頼"
    Public Const ELEMENT_VALUE_TORIKESI_TYU As String = "取消中"
    Public Const ELEMENT_VALUE_TORIKESI_FAIL As String = "取消失敗"
    Public Const ELEMENT_VALUE_JYOUKIDENBUN_TORIKESI As String = "上記データ取消"

    ''' <summary>
    ''' Display text only; FILE_ARI_FLAG is a separate constant that holds "1", not this text.
    ''' </summary>
    Public Const ELEMENT_VALUE_FILE_ARI As String = "有り"
    Public Const ELEMENT_VALUE_FILE_NASI As String = "無し"

    ''' <summary>
    ''' ノードの文字(ルートノード)
    ''' </summary>
    Public Const NODE_VALUE_SOUSIN_MACHI As String = "送信待ち"
    ''' <summary>
    ''' ノードの文字(ルートノード)
    ''' </summary>
    Public Const NODE_VALUE_SOUSIN_KEKKA As String = "送信結果"
    ''' <summary>
    ''' ノードの文字(ルートノード)
    ''' </summary>
    Public Const NODE_VALUE_SINSA_SIHARAI As String = "審査・支払"
    ''' <summary>
    ''' ノードの文字(ルートノード)
    ''' </summary>
    Public Const NODE_VALUE_RENRAKU_BUNSYO As String = "連絡文書"
    ''' <summary>
    ''' ノードの文字(ルートノード)
    ''' </summary>
    Public Const NODE_VALUE_YINSATU As String = "印刷"
    ''' <summary>
    ''' ノードの文字(ルートノード)
    ''' </summary>
    Public Const NODE_VALUE_PROGRAM As String = "プログラム"

    ''' <summary>
    ''' 基本ステータスコード(事業所情報未取得)
    ''' </summary>
    Public Const KIHON_STATUSCD_5C01 As String = "5C01"
    ''' <summary>
    ''' 基本ステータスコード(到達完了)
    ''' </summary>
    Public Const KIHON_STATUSCD_5C02 As String = "5C02"
    ''' <summary>
    ''' 基本ステータスコード(受付中)
    ''' </summary>
    Public Const KIHON_STATUSCD_5C03 As String = "5C03"
    ''' <summary>
    ''' 基本ステータスコード(受付完了)
    ''' </summary>
    Public Const KIHON_STATUSCD_5C04 As String = "5C04"
    ''' <summary>
    ''' 基本ステータスコード(到達エラー)
    ''' </summary>
    Public Const KIHON_STATUSCD_5C05 As String = "5C05"
    ''' <summary>
    ''' 基本ステータスコード(伝送エラー)
    ''' </summary>
    Public Const KIHON_STATUSCD_5C06 As String = "5C06"
    ''' <summary>
    ''' 基本ステータスコード(外部エラー)
    ''' </summary>
    Public Const KIHON_STATUSCD_5C07 As String = "5C07"
    ''' <summary>
    ''' 基本ステータスコード(送信待ち)
    ''' </summary>
    Public Const KIHON_STATUSCD_5C08 As String = "5C08"
    ''' <summary>
    ''' 基本ステータスコード(正常終了)
    ''' </summary>
    Public Const KIHON_STATUSCD_5C09 As String = "5C09"
    ''' <summary>
    ''' 基本ステータスコード(取消依頼)
    ''' </summary>
    Public Const KIHON_STATUSCD_5C10 As String = "5C10"
    ''' <summary>
    ''' 基本ステータスコード(取消中)
    ''' </summary>
    Public Const KIHON_STATUSCD_5C11 As String = "5C11"
    ''' <summary>
    ''' 基本ステータスコード(取消完了)
    ''' </summary>
    Public Const KIHON_STATUSCD_5C12 As String = "5C12"

    ''' <summary>
    ''' 従ステータスコード(なし)
    ''' </summary>
    Public Const SUB_STATUSCD_0 As String = "0"
    ''' <summary>
    ''' 従ステータスコード(一時保存)
    ''' </summary>
    Public Const SUB_STATUSCD_1 As String = "1"
    ''' <summary>
    ''' 従ステータスコード(受付)
    ''' </summary>
    Public Const SUB_STATUSCD_2 As String = "2"
    ''' <summary>
    ''' 従ステータスコード(データ取消)
    ''' </summary>
    Public Const SUB_STATUSCD_9 As String = "9"

    ''' <summary>
    ''' I/Fコード(システムメッセージ)
    ''' </summary>
    Public Const IF_KINDCD_22 As String = "22"
    ''' <summary>
    ''' I/Fコード(支払関係)
    ''' </summary>
    Public Const IF_KINDCD_23 As String = "23"
    ''' <summary>
    ''' I/Fコード(審査関係)
    ''' </summary>
    Public Const IF_KINDCD_24 As String = "24"
    ''' <summary>
    ''' I/Fコード(連絡情報)
    ''' </summary>
    Public Const IF_KINDCD_25 As String = "25"
    ''' <summary>
    ''' I/Fコード(書類一括送信)
    ''' </summary>
    Public Const IF_KINDCD_32 As String = "32"
    ''' <summary>
    ''' I/Fコード(ダウンロード情報受信)
    ''' </summary>
    Public Const IF_KINDCD_33 As String = "33"

    ''' <summary>
    ''' レベル１
    ''' </summary>
    Public Const STATUS_LEVEL_1 As String = "1"

    ''' <summary>
    ''' レベル２
    ''' </summary>
    Public Const STATUS_LEVEL_2 As String = "2"

    ''' <summary>
    ''' レベル３
    ''' </summary>
    Public Const STATUS_LEVEL_3 As String = "3"

    ''' <summary>
    ''' レベル４
    ''' </summary>
    Public Const STATUS_LEVEL_4 As String = "4"

    ''' <summary>
    ''' 幅 260
    ''' 説明：リンク用時間幅
    ''' </summary>
    Public Const TIME_WIDTH As Integer = 260

    ''' <summary>
    ''' ON
    ''' 説明：メモリ表示用ON
    ''' </summary>
    Public Const SET_FLAG_ON As String = "ON"

    ''' <summary>
    ''' OFF
    ''' 説明：メモリ表示用OFF
    ''' </summary>
    Public Const SET_FLAG_OFF As String = "OFF"

    ''' <summary>
    ''' 復号後の添付ファイルの拡張子
    ''' </summary>
    Public Const DECRYPTION_EXT As String = ".kcps"

    ''' <summary>
    ''' ファイル有フラグ
    ''' </summary>
    Public Const FILE_ARI_FLAG As String = "1"

    ''' <summary>
    ''' コンマ
    ''' </summary>
    Public Const KONMA As String = ","
    ''' <summary>
    ''' 受付番号の長さ
    ''' </summary>
    Public Const ACCEPT_NO_LENGH As Integer = 14

    ''' <summary>
    ''' プログラムチェック（FILE)
    ''' </summary>
    Public Const PROGRAM_CHECK_FILE As String = "FILE"

    ''' <summary>
    ''' プログラムチェック（Version)
    ''' </summary>
    Public Const PROGRAM_CHECK_VERSION As String = "Version"

    ''' <summary>
    ''' ベンダー名称
    ''' </summary>
    Public Const VENDOR_NAME As String = "VENDOR"

    ''' <summary>
    ''' サポート期限
    ''' </summary>
    Public Const SUPPORT_LIMIT As String = "SUPPORTLIMIT"

    ''' <summary>
    ''' サポート期限案内非表示
    ''' </summary>
    Public Const SUPPORT_LIMIT_HIDE_MANTH As String = "SUPPORTLIMIT_HIDE_MANTH"

    ''' <summary>
    ''' サポート期限
    ''' </summary>
    Public Const SUPPORT_LIMIT_DATE As String = "2027/4/30"

    ''' <summary>
    ''' サポート期限案内
    ''' </summary>
    Public Const SUPPORT_NOTICE_DATE As String = "2027/2/27"


    ''' <summary>
    ''' ISDNサービス停止案内
    ''' </summary>
    Public Const ISDN_NOTICE_DATE As String = "2017/8/1"

    ''' <summary>
    ''' 受付番号＿初期値４
    ''' </summary>
    Public Const ACCEPT_NO_INIT4 As String = "5251"

    ''' <summary>
    ''' メソッドID実行有害チェック用文字列
    ''' </summary>
    Public Const METHOD_EXEC_VALIDATE_STR As String = "fru(TWSUffodO=f&owYb"

    ''' <summary>
    ''' システム連携IFで取得する可能性があるシステムエラーのエラーコード
    ''' </summary>
    Public GARY_API_SPEC_ERRCD() As String = {
        "S1MNM5C06E",   'データベース排他ロックエラー
        "S1MNM5C09E",   '作成区分エラー
        "S1MNM5C10E"    'データ戻りエラー
    }


    ''' <summary>
    ''' システム連携IFで取得する可能性があるシステムエラーのエラーコード(ログイン時リトライしない場合)
    ''' </summary>
    Public GARY_API_BREAK_ERRCD() As String = {
        "S1MNM0030E",   '利用者資格確認エラー
        "S1MNM5C27E",   'システム停止エラー
        "S1MNM5C28E",   '保留メンテナンスエラー
        "S1MNM4C72E"    '認証トークンチェックエラー
    }

#End Region

    ''' <summary>
    ''' パス：アプリケーションルート
    ''' </summary>
    Public PATH_KAIGO_D As String = Path.GetFullPath(Path.Combine(Application.StartupPath, "..\\"))

    ''' <summary>
    ''' パス：ドライブ名
    ''' </summary>
    Public PATH_ROOT_KAIGO_D As String = Path.GetPathRoot(CommonGlobalObject.PATH_KAIGO_D)

    ''' <summary>
    ''' パス：メールボックスファイル格納パス
    ''' </summary>
    Public PATH_MAILBOX As String = System.IO.Path.Combine(PATH_KAIGO_D, "MailBox") + "\"

    ''' <summary>
    ''' パス：ダウンロードファイル格納パス
    ''' </summary>
    Public PATH_DOWNLOAD As String = System.IO.Path.Combine(PATH_KAIGO_D, "Download") + "\"

    ''' <summary>
    ''' パス：受信データのファイル格納パス
    ''' </summary>
    Public PATH_DATARCV As String = System.IO.Path.Combine(PATH_KAIGO_D, "Datarcv") + "\"

    ''' <summary>
    ''' パス：送信時のデータバックアップ格納パス
    ''' </summary>
    Public PATH_BACKUP As String = System.IO.Path.Combine(PATH_KAIGO_D, "Backup") + "\"

    ''' <summary>
    ''' パス：送信するデータを暗号化する為に一時的に移動するファイルパス
    ''' </summary>
    Public PATH_DATASEND As String = System.IO.Path.Combine(PATH_KAIGO_D, "Datasend") + "\"

    ''' <summary>
    ''' パス：ガイドファイル設定パス
    ''' </summary>
    Public PATH_GUIDE As String = System.IO.Path.Combine(PATH_KAIGO_D, "guide") + "\"

    ''' <summary>
    ''' パス：一時ファイル作成パス
    ''' </summary>
    Public PATH_TEMP As String = Path.Combine(PATH_KAIGO_D, "Temp") + "\"

    ''' <summary>
    ''' パス：一時印刷帳票作成パス
    ''' </summary>
    Public PATH_TEMP_PRINT As String = Path.Combine(PATH_KAIGO_D, "Temp_Print") + "\"

    ''' <summary>
    ''' パス：各種設定XMLパス
    ''' </summary>
    Public PATH_CONFIG As String = Path.Combine(Application.StartupPath, "config") + "\"

    ''' <summary>
    ''' ログインユーザーID
    ''' </summary>
    Public Gs_UserID As String = String.Empty

    ''' <summary>
    ''' ログイン中ユーザID
    ''' </summary>
    Public Gs_LogUserID As String = String.Empty

    ''' <summary>
    ''' ログイン中ユーザID（再ログインを含めた現在のログインユーザID)
    ''' </summary>
    Public Gs_LogCurrUserID As String = String.Empty

    ''' <summary>
    ''' 排他ロック
    ''' </summary>
    Public Go_LockObj As Object = New Object()

    ''' <summary>
    ''' 基本ステータスID
    ''' </summary>
    Public Gh_KihonStatusInfo As Hashtable = New Hashtable()

    ''' <summary>
    ''' 従ステータスID
    ''' </summary>
    Public Gh_SubStatusInfo As Hashtable = New Hashtable()

    ''' <summary>
    ''' 選択されている事業所
    ''' </summary>
    Public Gs_SeletedJigyosyoNo As String = String.Empty

    ''' <summary>
    ''' TTBS問い合わせ処理選択時番号
    ''' </summary>
    Public Glst_TtbsNo As List(Of String) = New List(Of String)

    ''' <summary>
    ''' TTBS問い合わせ処理選択時処理年月
    ''' </summary>
    Public Gh_TtbsSyoriYm As Dictionary(Of String, String) = New Dictionary(Of String, String)

    ''' <summary>
    ''' データ受信・送信 処理対象フラグ
    ''' </summary>
    Public Gb_ReceSend_Flg As Boolean = False

    ''' <summary>
    '''javascript呼び出しAPIエラー処理済みフラグ
    ''' </summary>
    Public Gb_ApiErr_Flg As Boolean = False

    ''' <summary>
    ''' Both flags start False. As module fields they hold one value shared by every form and thread
    ''' in the process, with no locking of their own.
    ''' </summary>
    Public Gb_DebugLog As Boolean = False
    Public Gb_SilentModeLog As Boolean = False

End Module
