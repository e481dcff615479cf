' Wraps one .dkn file, which is an INI-format record for a single transmission, and exposes its
' values as properties grouped by INI section: create, send, connectivity test, accept, register,
' bulk delete, contact document, ledger exchange, program delivery, insurer result and trash. The
' caller sets the file path once through DknFile. After that, each key-backed property reads or
' writes that file on every access through subGetProfile and subSetProfile, with no caching of
' values. Path-valued keys are stored relative to the application's startup folder and turned back
' into full paths when read. Only the attachment arrays and success flags are held in memory, so
' the parsing properties (Create_MaxFile, TestRegist_Result, Regist_Result and the other *_Result
' properties) must run before the accessors that read what they fill.
Option Strict Off
Option Explicit On

Imports System.IO

''' <summary>
''' An instance works on one file at a time. Changing DknFile redirects all later key reads and
''' writes, but the arrays and success flags parsed from the previous file stay until the matching
''' parsing property runs again.
''' </summary>
Friend Class clsDenso3

    '   *******************************************
    '   * Declaration library for kernel firm use *
    '   *******************************************
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Both declarations use the ANSI entry points, which is also the default marshaling for a
    ''' Declare without a charset modifier. The write call creates the file, section and key as
    ''' needed. Its Integer result is ignored by subSetProfile, so callers get no status back.
    ''' </summary>
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    '   *******************************
    '   * INI mutual use section name *
    '   *******************************
    '作成
    Private Const LS_SEC_CREATE = "CREATE"
    '送信
    Private Const LS_SEC_SEND = "SEND"
    '疎通確認送信
    Private Const LS_SEC_TEST = "TEST"
    '疎通確認受付
    Private Const LS_SEC_TESTACCEPT = "TESTACCEPT"
    '疎通確認登録
    Private Const LS_SEC_TESTREGIST = "TESTREGIST"
    '受付依頼
    Private Const LS_SEC_ACCEPT = "ACCEPT"
    '登録・照会依頼
    Private Const LS_SEC_REGIST = "REGIST"
    '連絡文書
    Private Const LS_SEC_CONTACT = "CONTACT"
    '一括削除依頼
    Private Const LS_SEC_DELETEREGIST = "DELETEREGIST"
    '台帳情報交換
    Private Const LS_SEC_EXCHANGEINFO = "EXCHANGEINFO"
    'プログラム送信
    Private Const LS_SEC_PROGRAM = "PROGRAM"
    '保険者結果受取
    Private Const LS_SEC_RESULT = "RESULT"
    'ゴミ箱情報
    Private Const LS_SEC_TRASH = "TRASH"

    '   *******************************
    '   * INI mutual use keyword name *
    '   *******************************
    '種別
    Private Const LS_KEY_TYPE = "TYPE"
    '作成日時
    Private Const LS_KEY_DATE = "DATE"
    '添付ファイル
    Private Const LS_KEY_FILE = "FILE"
    'メールファイルパス
    Private Const LS_KEY_EML = "EML"
    '一括削除対象請求年月
    Private Const LS_KEY_DATADELETE = "DATADELETE"
    '一括削除処理区分
    Private Const LS_KEY_PROCESS = "PROCESS"
    '一括削除更新後保存フォルダパス
    Private Const LS_KEY_DELETETRASH = "DELETETRASH"
    'デンソーファイルパス
    Private Const LS_KEY_ORIGINAL = "ORIGINAL"
    '件名
    Private Const LS_KEY_SUBJECT = "SUBJECT"
    '原典ファイル件名
    Private Const LS_KEY_ORIGINAL_SUBJECT = "ORIGINAL-SUBJECT"
    '送信元IPアドレス
    Private Const LS_KEY_FROM = "FROM"
    '宛先IPアドレス
    Private Const LS_KEY_TO = "TO"
    '添付ファイル有無
    Private Const LS_KEY_ATTACH = "ATTACH"
    '個別データ連絡項目
    Private Const LS_KEY_X_IFArea = "X-IFArea"
    ''' <summary>
    ''' The Ex1 to Ex3 variants sit next to X-IFArea in the same section. In this class only Ex2 is
    ''' parsed, by the two *_Ex2_ErrCode properties; Ex1 and Ex3 are passed through as stored text.
    ''' </summary>
    Private Const LS_KEY_X_Ex1_IFArea = "X-Ex1-IFArea"
    Private Const LS_KEY_X_Ex2_IFArea = "X-Ex2-IFArea"
    Private Const LS_KEY_X_Ex3_IFArea = "X-Ex3-IFArea"
    'ファイルパス
    Private Const LS_KEY_FILEPATH = "FILEPATH"
    '添付ファイルパス
    Private Const LS_KEY_ATTACHLZH = "ATTACHLZH"
    '連絡文書
    Private Const LS_KEY_BODY = "BODY"
    '制約違反有無
    Private Const LS_KEY_CSVERR = "CSVERR"
    'XML依頼無し
    Private Const LS_KEY_XML = "XML"
    'データ取得日
    Private Const LS_KEY_DOWNLOAD_DATE = "DOWNLOAD-DATE"
    '保険者台帳保存フォルダパス
    Private Const LS_KEY_DOWNLOAD_PATH = "DOWNLOAD-PATH"
    '新規台帳更新反映データ
    Private Const LS_KEY_DOWNLOAD_DATA = "DOWNLOAD-DATA"
    'プログラム名
    Private Const LS_KEY_NAME = "NAME"
    '実行形式ファイル名
    Private Const LS_KEY_EXENAME = "EXENAME"
    '請求年月
    Private Const LS_KEY_SEIKYUDATE = "SEIKYUDATE"
    '受付番号
    Private Const LS_KEY_NUMBER = "NUMBER"

    '処理結果
    Public Const LS_KEY_721 = "721"
    ''' <summary>
    ''' The result-code keys below are used only with the RESULT section in this class. Their values
    ''' are read and written as uninterpreted strings. Only the public ones can be used as key names
    ''' outside the class.
    ''' </summary>
    Public Const LS_KEY_722 = "722"
    Public Const LS_KEY_731 = "731"
    Public Const LS_KEY_741 = "741"
    Public Const LS_KEY_742 = "742"
    Public Const LS_KEY_751 = "751"
    Public Const LS_KEY_752 = "752"
    Public Const LS_KEY_754 = "754"
    Public Const LS_KEY_761 = "761"
    Public Const LS_KEY_762 = "762"
    Public Const LS_KEY_763 = "763"
    Public Const LS_KEY_832 = "832"
    Public Const LS_KEY_833 = "833"
    Public Const LS_KEY_723 = "723"
    Public Const LS_KEY_732 = "732"
    Public Const LS_KEY_743 = "743"
    Public Const LS_KEY_755 = "755"
    Public Const LS_KEY_764 = "764"
    Public Const LS_KEY_765 = "765"
    Public Const LS_KEY_841 = "841"
    Public Const LS_KEY_842 = "842"
    Public Const LS_KEY_843 = "843"
    Public Const LS_KEY_844 = "844"
    ''' <summary>
    ''' From here on, the code keys are private and can be reached only through their matching
    ''' Result_ properties.
    ''' </summary>
    Private Const LS_KEY_533 = "533"
    Private Const LS_KEY_543 = "543"
    Private Const LS_KEY_553 = "553"
    Private Const LS_KEY_534 = "534"
    Private Const LS_KEY_544 = "544"
    Private Const LS_KEY_554 = "554"
    Private Const LS_KEY_537 = "537"
    Private Const LS_KEY_171 = "171"
    Private Const LS_KEY_172 = "172"
    Private Const LS_KEY_112 = "112"
    Private Const LS_KEY_121 = "121"
    Private Const LS_KEY_151 = "151"
    Private Const LS_KEY_161 = "161"
    Private Const LS_KEY_311 = "311"
    Private Const LS_KEY_211 = "211"
    Private Const LS_KEY_221 = "221"
    Private Const LS_KEY_222 = "222"
    Private Const LS_KEY_231 = "231"
    Private Const LS_KEY_321 = "321"
    Private Const LS_KEY_331 = "331"
    Private Const LS_KEY_351 = "351"
    Private Const LS_KEY_361 = "361"
    Private Const LS_KEY_393 = "393"
    Private Const LS_KEY_394 = "394"
    Private Const LS_KEY_3A1 = "3A1"
    Private Const LS_KEY_5A3 = "5A3"
    Private Const LS_KEY_5A4 = "5A4"
    Private Const LS_KEY_5C3 = "5C3"
    Private Const LS_KEY_5C4 = "5C4"
    Private Const LS_KEY_421 = "421"
    Private Const LS_KEY_431 = "431"
    Private Const LS_KEY_451 = "451"
    Private Const LS_KEY_452 = "452"
    Private Const LS_KEY_432 = "432"
    Private Const LS_KEY_114 = "114"
    Private Const LS_KEY_111 = "111"
    Private Const LS_KEY_631 = "631"
    Private Const LS_KEY_641 = "641"
    Private Const LS_KEY_651 = "651"
    Private Const LS_KEY_652 = "652"
    Private Const LS_KEY_523 = "523"
    Private Const LS_KEY_524 = "524"

    '   *******************************
    '   * INI unique keyword name     *
    '   *******************************
    'フォルダリスト用
    Private Const LS_KEY_KIND = "KIND"
    ''' <summary>
    ''' ORIGINAL-PATH is used only in the TRASH section. Trash_Kind classifies it by its raw stored
    ''' text, before any startup path is added.
    ''' </summary>
    Private Const LS_KEY_ORIGINAL_PATH = "ORIGINAL-PATH"

    '   *******************************
    '   * Private var definition      *
    '   *******************************

    Private Ls_ReturnCode As Integer
    ''' <summary>
    ''' Path of the .dkn file that every key-backed property passes straight to the profile API. It
    ''' should be a full path, because the Windows profile functions look for a bare file name in
    ''' the Windows directory rather than in the current folder.
    ''' </summary>
    Private Ls_DknFile As String

    Private Ls_Create_Date As String
    ''' <summary>
    ''' Filled only by Create_MaxFile. It holds one entry per comma-terminated name from
    ''' CREATE/FILE, followed by one empty slot that the parsing loop always leaves at the end.
    ''' </summary>
    Private Ls_AttachFile() As String
    ''' <summary>
    ''' Index used by Create_AttachFile, set through Create_AttachNo. Valid values run from 0 to the
    ''' last Create_MaxFile result.
    ''' </summary>
    Private Li_AttachNo As Short

    '★疎通確認受付系変数★
    Private Lb_TestAccept_Success As Boolean

    '★疎通確認登録系変数★
    Private Lb_TestRegist_Success As Boolean
    ''' <summary>
    ''' Parallel arrays filled by TestRegist_Result. Entry n of the file array belongs with entry n
    ''' of the code array, and both end with the same empty tail slot, so their bounds always match
    ''' after a parse.
    ''' </summary>
    Private Ls_TestRegistFile() As String
    Private Ls_TestRegistCode() As String
    ''' <summary>
    ''' Shared index for TestRegist_AttachFile and TestRegist_AttachFile_Code, so one assignment
    ''' selects a file and its code together.
    ''' </summary>
    Private Li_TestRegistNo As Short
    ''' <summary>
    ''' File name that TestRegist_Ex2_ErrCode searches for. It must be set before that property is
    ''' read; while it is still empty, InStr reports a match at position 1.
    ''' </summary>
    Private Ls_TestRegist_Ex2_FileName As String

    '★受付依頼系変数★
    Private Lb_Accept_Success As Boolean

    '★登録・照会依頼系変数★
    Private Lb_Regist_Success As Boolean
    ''' <summary>
    ''' Same layout and rules as the test-registration arrays, but filled by Regist_Result from the
    ''' REGIST section.
    ''' </summary>
    Private Ls_RegistFile() As String
    Private Ls_RegistCode() As String
    Private Li_RegistNo As Short
    ''' <summary>
    ''' Search text for Regist_Ex2_ErrCode, set through Regist_Ex2_FileName before that property is
    ''' read.
    ''' </summary>
    Private Ls_Regist_Ex2_FileName As String

    '★一括削除依頼系変数★
    Private Lb_DeleteRegist_Success As Boolean

    '   *******************************
    '   * Public constant definition  *
    '   *******************************
    Public Const LCNS_INI_DATA_DefaultData = "DefaultData"

    '******************************************************************************
    '*  処理概要）デンソーファイル名を返す
    '*  戻り値）デンソーファイル名を返す
    '*  補足説明）
    '******************************************************************************

    Public Property DknFile() As String
        Get
            DknFile = Ls_DknFile
        End Get
        Set(ByVal Value As String)
            ' Only stores the path. Nothing is read or created here, and arrays or flags parsed
            ' from an earlier file are kept until their parsing properties run again.
            Ls_DknFile = Value
        End Set
    End Property

    ''' <summary>
    ''' True when ".dkn" appears anywhere in the path, compared without regard to case, e.g.
    ''' "C:\x\0001.DKN" gives True. Only the path text is checked, not whether the file is on disk.
    ''' </summary>
    Public ReadOnly Property exist() As Boolean
        Get

            '拡張子がdknの場合
            If InStr(1, Ls_DknFile, ".dkn", CompareMethod.Text) <> 0 Then
                '真をかえす
                exist = True
            Else
                '偽をかえす
                exist = False
            End If

        End Get
    End Property

    '-----------------------------------------------------------------------------
    '【機能】デンソー番号を求める
    '【引数】
    '【戻値】デンソー番号
    '【機能説明】
    '【備考】
    '-----------------------------------------------------------------------------
    Public ReadOnly Property DensoNo() As String
        Get
            Dim Ls_DirPath As String
            Dim Ls_FileName As String
            Dim Li_kakutyousi As Short

            ' The two outputs are initialised before being passed ByRef. Gfnc_strFilePath clears
            ' them itself, so an empty path still leaves them empty.
            Ls_DirPath = ""
            Ls_FileName = ""

            ' デンソーファイルパスを引く
            Gfnc_strFilePath(Ls_DknFile, Ls_DirPath, Ls_FileName)
            ' デンソー番号を求める
            Li_kakutyousi = InStr(1, Ls_FileName, ".dkn", CompareMethod.Text)
            ' Ls_FileName now holds the text after the last backslash. The number is everything
            ' before the first ".dkn" in it, matched without case; a non-zero Short counts as True
            ' under Option Strict Off. Example: "C:\data\000123.dkn" gives the file name
            ' "000123.dkn", InStr returns 7, and Mid keeps characters 1 to 6, "000123". A name
            ' without ".dkn", an empty path or a path ending in a backslash gives "".
            If Li_kakutyousi Then
                DensoNo = Mid(Ls_FileName, 1, Li_kakutyousi - 1)
            Else
                DensoNo = ""
            End If

        End Get
    End Property

    '******************************************************************************
    '*  処理概要）★作成★
    '*  戻り値）
    '*  補足説明）
    '******************************************************************************
    Public Property Create_Type() As String
        Get
            ' Key-backed properties share one pattern: the getter passes a default to
            ' subGetProfile and the setter writes the value as given. With a default of "", a
            ' missing key and an empty value both read back as "".
            Create_Type = subGetProfile(LS_SEC_CREATE, LS_KEY_TYPE, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CREATE, LS_KEY_TYPE, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Create_Date() As String
        Get
            ' DATE keys use "0" as the default, so a missing date reads as the text "0" rather
            ' than "". The *_Result properties rely on this to tell an unrecorded step from a
            ' recorded one, so a stored date must never be the single character 0.
            Create_Date = subGetProfile(LS_SEC_CREATE, LS_KEY_DATE, "0", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CREATE, LS_KEY_DATE, Value, Ls_DknFile)
        End Set
    End Property
    Public WriteOnly Property Create_AttachFiles() As String
        Set(ByVal Value As String)
            ' Written exactly as given. Create_MaxFile stores only names that are followed by a
            ' comma, so the list should end every name with one, e.g. "a.csv,b.csv,". Text after
            ' the last comma is never returned by Create_AttachFile.
            subSetProfile(LS_SEC_CREATE, LS_KEY_FILE, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Create_DataDeleteNo() As String
        Get
            Create_DataDeleteNo = subGetProfile(LS_SEC_CREATE, LS_KEY_DATADELETE, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CREATE, LS_KEY_DATADELETE, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Create_Delete_Process() As String
        Get
            Create_Delete_Process = subGetProfile(LS_SEC_CREATE, LS_KEY_PROCESS, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CREATE, LS_KEY_PROCESS, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Create_Delete_Trash() As String
        Get
            Create_Delete_Trash = subGetProfile(LS_SEC_CREATE, LS_KEY_DELETETRASH, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CREATE, LS_KEY_DELETETRASH, Value, Ls_DknFile)
        End Set
    End Property
    Public ReadOnly Property Create_MaxFile() As Short
        Get
            Dim Ls_AttachFiles As String
            Dim Ln_From As Integer
            Dim Ln_To As Integer
            ' Reads FILE again and rebuilds Ls_AttachFile on every call. It must therefore be read
            ' before Create_AttachFile is used, and read again after DknFile or the FILE key
            ' changes.
            Ls_AttachFiles = subGetProfile(LS_SEC_CREATE, LS_KEY_FILE, "", Ls_DknFile)
            Ln_From = 1
            Ln_To = 1
            ' Start with a single slot. Each name found fills the current last slot and then grows
            ' the array by one with Preserve, so the array always ends with one empty slot.
            ReDim Ls_AttachFile(0)
            ' Ln_To starts at 1 only so the loop is entered. The loop stops as soon as InStr finds
            ' no further comma, including when Ln_From has moved past the end of the text, where
            ' InStr returns 0.
            Do While Ln_To > 0
                Ln_To = InStr(Ln_From, Ls_AttachFiles, ",")
                If Ln_To > 0 Then
                    Ls_AttachFile(UBound(Ls_AttachFile)) = Mid(Ls_AttachFiles, Ln_From, Ln_To - Ln_From)
                    ReDim Preserve Ls_AttachFile(UBound(Ls_AttachFile) + 1)
                End If
                ' The next search starts just after the comma just found. When Ln_To is 0 this
                ' line still runs, but the loop condition ends the loop immediately.
                Ln_From = Ln_To + 1
            Loop
            ' Returns the highest valid index, one below the upper bound because of the empty tail
            ' slot. Trace: "a.csv,b.csv," stores a.csv and b.csv, UBound is 2, result 1.
            ' "a.csv,b.csv" stores only a.csv and returns 0. An empty FILE value gives -1, so a
            ' loop 0 To Create_MaxFile runs no times.
            Create_MaxFile = UBound(Ls_AttachFile) - 1
        End Get
    End Property
    ''' <summary>
    ''' Only stores the index; no range check happens here.
    ''' </summary>
    Public WriteOnly Property Create_AttachNo() As Short
        Set(ByVal Value As Short)
            '値退避
            Li_AttachNo = Value
        End Set
    End Property
    Public ReadOnly Property Create_AttachFile() As String
        Get
            ' Indexes the array built by the last Create_MaxFile call. Index Create_MaxFile + 1 is
            ' the empty tail slot and returns "". Any other index outside 0 to Create_MaxFile
            ' raises an index error.
            Create_AttachFile = Ls_AttachFile(Li_AttachNo)
        End Get
    End Property
    '   ★原典★
    '   ★原典 ここから
    Public Property Create_Original() As String
        Get
            Dim Ls_Directory As String
            Ls_Directory = subGetProfile(LS_SEC_CREATE, LS_KEY_ORIGINAL, "0", Ls_DknFile)
            ' Keys passed through LFNC_ADD_AppPath are kept relative to the startup folder in the
            ' file. The getter puts the current startup path back in front, so a stored value
            ' still resolves after the application folder moves.
            Create_Original = LFNC_ADD_AppPath(Ls_Directory)
        End Get
        Set(ByVal Value As String)
            ' The setter cuts off as many leading characters as the startup path is long, without
            ' comparing them. With startup path "C:\App", the value "C:\App\before\1.dkn" is
            ' stored as "\before\1.dkn" and read back as "C:\App\before\1.dkn". Values must
            ' therefore lie under the startup folder, or they are stored cut short.
            subSetProfile(LS_SEC_CREATE, LS_KEY_ORIGINAL, LFNC_REMOVE_AppPath(Value), Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）宛先IPアドレス
    '   *  戻り値）宛先IPアドレス
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Create_To() As String
        Get
            ' TO and FROM hold address text and are stored as given, with no startup-path
            ' conversion.
            Create_To = subGetProfile(LS_SEC_CREATE, LS_KEY_TO, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CREATE, LS_KEY_TO, Value, Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）送信元IPアドレス
    '   *  戻り値）送信元IPアドレス
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Create_From() As String
        Get
            Create_From = subGetProfile(LS_SEC_CREATE, LS_KEY_FROM, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CREATE, LS_KEY_FROM, Value, Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）件名
    '   *  戻り値）件名
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Create_Subject() As String
        Get
            Create_Subject = subGetProfile(LS_SEC_CREATE, LS_KEY_SUBJECT, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CREATE, LS_KEY_SUBJECT, Value, Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）個別データ連絡項目 
    '   *  戻り値）個別データ連絡項目 
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Create_X_IFArea() As String
        Get
            Create_X_IFArea = subGetProfile(LS_SEC_CREATE, LS_KEY_X_IFArea, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CREATE, LS_KEY_X_IFArea, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Create_FilePath() As String
        Get
            Dim Ls_Directory As String
            Ls_Directory = subGetProfile(LS_SEC_CREATE, LS_KEY_FILEPATH, "", Ls_DknFile)
            ' FILEPATH goes through the same relative-path conversion as ORIGINAL, so it
            ' round-trips only for paths under the startup folder.
            Create_FilePath = LFNC_ADD_AppPath(Ls_Directory)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CREATE, LS_KEY_FILEPATH, LFNC_REMOVE_AppPath(Value), Ls_DknFile)
        End Set
    End Property
    Public Property Create_AttachLzh() As String
        Get
            ' ATTACHLZH, unlike FILEPATH, is stored and returned exactly as given, with no
            ' startup-path conversion.
            Create_AttachLzh = subGetProfile(LS_SEC_CREATE, LS_KEY_ATTACHLZH, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CREATE, LS_KEY_ATTACHLZH, Value, Ls_DknFile)
        End Set
    End Property


    '******************************************************************************
    '*  処理概要）送信系
    '*  戻り値）
    '*  補足説明）
    '******************************************************************************
    Public Property Send_Date() As String
        Get
            ' Every section has its own DATE key under the same key name; only the section
            ' constant passed here keeps the send date apart from the others.
            Send_Date = subGetProfile(LS_SEC_SEND, LS_KEY_DATE, "0", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_SEND, LS_KEY_DATE, Value, Ls_DknFile)
        End Set
    End Property

    '******************************************************************************
    '*  処理概要）疎通確認送信系
    '*  戻り値）
    '*  補足説明）
    '******************************************************************************
    Public Property Test_Date() As String
        Get
            Test_Date = subGetProfile(LS_SEC_TEST, LS_KEY_DATE, "0", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_TEST, LS_KEY_DATE, Value, Ls_DknFile)
        End Set
    End Property

    '******************************************************************************
    '*  処理概要）★疎通確認受付系★
    '*  戻り値）
    '*  補足説明）
    '******************************************************************************
    Public Property TestAccept_Date() As String
        Get
            TestAccept_Date = subGetProfile(LS_SEC_TESTACCEPT, LS_KEY_DATE, "0", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_TESTACCEPT, LS_KEY_DATE, Value, Ls_DknFile)
        End Set
    End Property
    Public Property TestAccept_Eml() As String
        Get
            Dim Ls_Directory As String
            Ls_Directory = subGetProfile(LS_SEC_TESTACCEPT, LS_KEY_EML, "", Ls_DknFile)
            ' EML paths are stored relative to the startup folder. An empty stored value comes
            ' back as "" rather than as the bare startup path.
            TestAccept_Eml = LFNC_ADD_AppPath(Ls_Directory)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_TESTACCEPT, LS_KEY_EML, LFNC_REMOVE_AppPath(Value), Ls_DknFile)
        End Set
    End Property
    Public Property TestAccept_X_IFArea() As String
        Get
            TestAccept_X_IFArea = subGetProfile(LS_SEC_TESTACCEPT, LS_KEY_X_IFArea, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_TESTACCEPT, LS_KEY_X_IFArea, Value, Ls_DknFile)
        End Set
    End Property
    Public Property TestAccept_X_Ex1_IFArea() As String
        Get
            TestAccept_X_Ex1_IFArea = subGetProfile(LS_SEC_TESTACCEPT, LS_KEY_X_Ex1_IFArea, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_TESTACCEPT, LS_KEY_X_Ex1_IFArea, Value, Ls_DknFile)
        End Set
    End Property

    Public ReadOnly Property TestAccept_Result() As Boolean
        Get
            Dim Ls_Temp As String
            ' A DATE other than the "0" default means an answer has been recorded, and only then
            ' is X-IFArea examined. The return value says whether an answer exists; whether it
            ' succeeded is left in Lb_TestAccept_Success for TestAccept_Success.
            If subGetProfile(LS_SEC_TESTACCEPT, LS_KEY_DATE, "0", Ls_DknFile) <> "0" Then
                Ls_Temp = subGetProfile(LS_SEC_TESTACCEPT, LS_KEY_X_IFArea, "", Ls_DknFile)
                ' Any occurrence of "Success" in X-IFArea counts, e.g. "x,Success,1" sets the
                ' flag; a value without that text clears it.
                If InStr(1, Ls_Temp, "Success") > 0 Then
                    Lb_TestAccept_Success = True
                Else
                    Lb_TestAccept_Success = False
                End If
                TestAccept_Result = True
            Else
                ' With no recorded date, the flag is not touched. It keeps False on a new
                ' instance, or whatever an earlier call left, possibly for a previous DknFile.
                TestAccept_Result = False
            End If
        End Get
    End Property

    Public ReadOnly Property TestAccept_Success() As Boolean
        Get
            ' Returns the flag from the last TestAccept_Result call, so read TestAccept_Result
            ' first.
            TestAccept_Success = Lb_TestAccept_Success
        End Get
    End Property

    '******************************************************************************
    '*  処理概要）疎通確認登録系
    '*  戻り値）
    '*  補足説明）
    '******************************************************************************
    Public Property TestRegist_Date() As String
        Get
            TestRegist_Date = subGetProfile(LS_SEC_TESTREGIST, LS_KEY_DATE, "0", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_TESTREGIST, LS_KEY_DATE, Value, Ls_DknFile)
        End Set
    End Property
    Public Property TestRegist_Eml() As String
        Get
            Dim Ls_Directory As String
            Ls_Directory = subGetProfile(LS_SEC_TESTREGIST, LS_KEY_EML, "", Ls_DknFile)
            TestRegist_Eml = LFNC_ADD_AppPath(Ls_Directory)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_TESTREGIST, LS_KEY_EML, LFNC_REMOVE_AppPath(Value), Ls_DknFile)
        End Set
    End Property
    Public Property TestRegist_X_IFArea() As String
        Get
            TestRegist_X_IFArea = subGetProfile(LS_SEC_TESTREGIST, LS_KEY_X_IFArea, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_TESTREGIST, LS_KEY_X_IFArea, Value, Ls_DknFile)
        End Set
    End Property
    Public Property TestRegist_X_Ex1_IFArea() As String
        Get
            TestRegist_X_Ex1_IFArea = subGetProfile(LS_SEC_TESTREGIST, LS_KEY_X_Ex1_IFArea, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_TESTREGIST, LS_KEY_X_Ex1_IFArea, Value, Ls_DknFile)
        End Set
    End Property
    Public Property TestRegist_X_Ex2_IFArea() As String
        Get
            TestRegist_X_Ex2_IFArea = subGetProfile(LS_SEC_TESTREGIST, LS_KEY_X_Ex2_IFArea, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_TESTREGIST, LS_KEY_X_Ex2_IFArea, Value, Ls_DknFile)
        End Set
    End Property
    Public Property TestRegist_X_Ex3_IFArea() As String
        Get
            TestRegist_X_Ex3_IFArea = subGetProfile(LS_SEC_TESTREGIST, LS_KEY_X_Ex3_IFArea, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_TESTREGIST, LS_KEY_X_Ex3_IFArea, Value, Ls_DknFile)
        End Set
    End Property
    '******************************************************************************
    '*  処理概要）結果判定
    '*  戻り値）
    '*  補足説明）★ 処理仕様書に記載がなく、勝手に決めた形なので、 
    '*           2004/05/19 要注意。（うまく動作するかも未確認）
    '******************************************************************************
    Public ReadOnly Property TestRegist_Result() As Boolean
        Get
            Dim Ls_Temp As String
            Dim Ln_comma1 As Integer
            Dim Ln_comma2 As Integer

            '=============================
            ' ★処理仕様書に記載がないので、
            '   勝手に 0 をいれる
            '=============================
            If subGetProfile(LS_SEC_TESTREGIST, LS_KEY_DATE, "0", Ls_DknFile) <> "0" Then
                ' A comma is appended so the last field is also comma-terminated. Every field can
                ' then be cut out as the text between one comma and the next.
                Ls_Temp = subGetProfile(LS_SEC_TESTREGIST, LS_KEY_X_IFArea, "", Ls_DknFile) & ","
                Ln_comma1 = 1
                Ln_comma2 = 1
                ' Skip the first field: Ln_comma2 moves past its comma and Ln_comma1 finds the
                ' comma that ends the second field.
                Ln_comma1 = InStr(Ln_comma2, Ls_Temp, ",")
                Ln_comma2 = Ln_comma1 + 1
                Ln_comma1 = InStr(Ln_comma2, Ls_Temp, ",")
                ' The second field must equal "Success" exactly, which is stricter than the
                ' substring test used by TestAccept_Result.
                If Mid(Ls_Temp, Ln_comma2, Ln_comma1 - Ln_comma2) = "Success" Then
                    Lb_TestRegist_Success = True
                Else
                    Lb_TestRegist_Success = False
                End If
                ' Skip the third field; afterwards Ln_comma2 points at the first character of the
                ' first file name.
                Ln_comma2 = Ln_comma1 + 1
                Ln_comma1 = InStr(Ln_comma2, Ls_Temp, ",")
                Ln_comma2 = Ln_comma1 + 1
                ' Both arrays are rebuilt on every call, so pairs parsed earlier, even from
                ' another file, are discarded here.
                ReDim Ls_TestRegistFile(0)
                ReDim Ls_TestRegistCode(0)
                ' The remaining fields are read as pairs, file name then code. Each value goes
                ' into the last slot of its array, which then grows by one. The loop ends once
                ' Ln_comma2 has moved past the appended comma, so the fields after the third are
                ' expected to come in complete pairs.
                Do While Ln_comma2 < Len(Ls_Temp)
                    Ln_comma1 = InStr(Ln_comma2, Ls_Temp, ",")
                    If Ln_comma1 > 0 Then
                        Ls_TestRegistFile(UBound(Ls_TestRegistFile)) = Mid(Ls_Temp, Ln_comma2, Ln_comma1 - Ln_comma2)
                        ReDim Preserve Ls_TestRegistFile(UBound(Ls_TestRegistFile) + 1)
                    End If
                    Ln_comma2 = Ln_comma1 + 1
                    Ln_comma1 = InStr(Ln_comma2, Ls_Temp, ",")
                    If Ln_comma1 > 0 Then
                        Ls_TestRegistCode(UBound(Ls_TestRegistCode)) = Mid(Ls_Temp, Ln_comma2, Ln_comma1 - Ln_comma2)
                        ReDim Preserve Ls_TestRegistCode(UBound(Ls_TestRegistCode) + 1)
                    End If
                    Ln_comma2 = Ln_comma1 + 1
                Loop
                ' Example: X-IFArea "A,Success,3,f1.csv,E01,f2.csv,E02" sets the flag, leaves
                ' files {f1.csv, f2.csv, ""} and codes {E01, E02, ""}, and returns True;
                ' TestRegist_MaxFile then gives 1. As with the other results, True only means a
                ' date was recorded.
                TestRegist_Result = True
            Else
                TestRegist_Result = False
            End If
        End Get
    End Property
    Public ReadOnly Property TestRegist_Success() As Boolean
        Get
            ' Valid only after TestRegist_Result, which is the only place this flag is set.
            TestRegist_Success = Lb_TestRegist_Success
        End Get
    End Property
    Public ReadOnly Property TestRegist_MaxFile() As Short
        Get
            ' Highest valid pair index: the upper bound minus the empty tail slot. It is -1 when
            ' no pairs followed the third field, e.g. "A,Success,3". The arrays must already have
            ' been filled by TestRegist_Result.
            TestRegist_MaxFile = UBound(Ls_TestRegistFile) - 1
        End Get
    End Property
    Public WriteOnly Property TestRegist_AttachNo() As Short
        Set(ByVal Value As Short)
            '値退避
            Li_TestRegistNo = Value
        End Set
    End Property
    Public ReadOnly Property TestRegist_AttachFile() As String
        Get
            ' The index set through TestRegist_AttachNo selects this file name and, through
            ' TestRegist_AttachFile_Code, its paired code.
            TestRegist_AttachFile = Ls_TestRegistFile(Li_TestRegistNo)
        End Get
    End Property
    Public ReadOnly Property TestRegist_AttachFile_Code() As String
        Get
            TestRegist_AttachFile_Code = Ls_TestRegistCode(Li_TestRegistNo)
        End Get
    End Property
    Public WriteOnly Property TestRegist_Ex2_FileName() As String
        Set(ByVal Value As String)
            Ls_TestRegist_Ex2_FileName = Value
        End Set
    End Property
    Public ReadOnly Property TestRegist_Ex2_ErrCode() As String
        Get
            Dim Ls_Error_Pos As String
            ' Finds the name set through TestRegist_Ex2_FileName in X-Ex2-IFArea, skips the one
            ' separator character after it and returns the next six characters. Example: in
            ' "f1.csv,E00001,f2.csv,E00002" the name "f2.csv" is found at 15, so reading starts at
            ' 15+6+1=22 and returns "E00002". A name that is not present gives "". The position is
            ' held in a String and converted implicitly under Option Strict Off.
            Ls_Error_Pos = InStr(1, TestRegist_X_Ex2_IFArea, Ls_TestRegist_Ex2_FileName)
            If Ls_Error_Pos = 0 Then
                TestRegist_Ex2_ErrCode = ""
            Else
                TestRegist_Ex2_ErrCode = Mid(TestRegist_X_Ex2_IFArea, Ls_Error_Pos + Len(Ls_TestRegist_Ex2_FileName) + 1, 6)
            End If
        End Get
    End Property
    Public Property TestRegist_CsvErr() As Boolean
        Get
            ' Only the exact stored value "1" reads as True. Anything else, including a missing
            ' key, reads as False.
            If subGetProfile(LS_SEC_TESTREGIST, LS_KEY_CSVERR, "", Ls_DknFile) = "1" Then
                TestRegist_CsvErr = True
            Else
                TestRegist_CsvErr = False
            End If
        End Get
        Set(ByVal Value As Boolean)
            ' Only True is ever written. Assigning False leaves an existing "1" in place, so the
            ' flag cannot be cleared through this property.
            If Value = True Then
                subSetProfile(LS_SEC_TESTREGIST, LS_KEY_CSVERR, "1", Ls_DknFile)
            End If
        End Set
    End Property
    Public Property TestRegist_Xml() As Boolean
        Get
            ' Same one-way rule as TestRegist_CsvErr: "1" reads as True, and False is never
            ' written.
            If subGetProfile(LS_SEC_TESTREGIST, LS_KEY_XML, "", Ls_DknFile) = "1" Then
                TestRegist_Xml = True
            Else
                TestRegist_Xml = False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                subSetProfile(LS_SEC_TESTREGIST, LS_KEY_XML, "1", Ls_DknFile)
            End If
        End Set
    End Property
    Public Property TestRegist_FilePath() As String
        Get
            Dim Ls_Directory As String
            Ls_Directory = subGetProfile(LS_SEC_TESTREGIST, LS_KEY_FILEPATH, "", Ls_DknFile)
            TestRegist_FilePath = LFNC_ADD_AppPath(Ls_Directory)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_TESTREGIST, LS_KEY_FILEPATH, LFNC_REMOVE_AppPath(Value), Ls_DknFile)
        End Set
    End Property

    '******************************************************************************
    '*  処理概要）★受付依頼★
    '*  戻り値）
    '*  補足説明）
    '******************************************************************************
    Public Property Accept_Date() As String
        Get
            Accept_Date = subGetProfile(LS_SEC_ACCEPT, LS_KEY_DATE, "0", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_ACCEPT, LS_KEY_DATE, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Accept_Eml() As String
        Get
            Dim Ls_Directory As String
            Ls_Directory = subGetProfile(LS_SEC_ACCEPT, LS_KEY_EML, "", Ls_DknFile)
            Accept_Eml = LFNC_ADD_AppPath(Ls_Directory)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_ACCEPT, LS_KEY_EML, LFNC_REMOVE_AppPath(Value), Ls_DknFile)
        End Set
    End Property
    Public Property Accept_X_IFArea() As String
        Get
            Accept_X_IFArea = subGetProfile(LS_SEC_ACCEPT, LS_KEY_X_IFArea, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_ACCEPT, LS_KEY_X_IFArea, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Accept_X_Ex1_IFArea() As String
        Get
            Accept_X_Ex1_IFArea = subGetProfile(LS_SEC_ACCEPT, LS_KEY_X_Ex1_IFArea, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_ACCEPT, LS_KEY_X_Ex1_IFArea, Value, Ls_DknFile)
        End Set
    End Property
    '******************************************************************************
    '*  処理概要）結果判定
    '*  戻り値）
    '*  補足説明）
    '******************************************************************************
    Public ReadOnly Property Accept_Result() As Boolean
        Get
            Dim Ls_Temp As String
            ' Same rule as TestAccept_Result, applied to the ACCEPT section: the return value
            ' reports a recorded date, and the substring test on X-IFArea sets Lb_Accept_Success.
            If subGetProfile(LS_SEC_ACCEPT, LS_KEY_DATE, "0", Ls_DknFile) <> "0" Then
                Ls_Temp = subGetProfile(LS_SEC_ACCEPT, LS_KEY_X_IFArea, "", Ls_DknFile)
                If InStr(1, Ls_Temp, "Success") > 0 Then
                    Lb_Accept_Success = True
                Else
                    Lb_Accept_Success = False
                End If
                Accept_Result = True
            Else
                Accept_Result = False
            End If

        End Get
    End Property
    Public ReadOnly Property Accept_Success() As Boolean
        Get
            ' Meaningful only after Accept_Result has run for the current file.
            Accept_Success = Lb_Accept_Success
        End Get
    End Property

    '******************************************************************************
    '*  処理概要）★登録・照会依頼★
    '*  戻り値）
    '*  補足説明）
    '******************************************************************************
    Public Property Regist_Date() As String
        Get
            Regist_Date = subGetProfile(LS_SEC_REGIST, LS_KEY_DATE, "0", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_REGIST, LS_KEY_DATE, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Regist_Eml() As String
        Get
            Dim Ls_Directory As String
            Ls_Directory = subGetProfile(LS_SEC_REGIST, LS_KEY_EML, "", Ls_DknFile)
            Regist_Eml = LFNC_ADD_AppPath(Ls_Directory)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_REGIST, LS_KEY_EML, LFNC_REMOVE_AppPath(Value), Ls_DknFile)
        End Set
    End Property
    Public Property Regist_X_IFArea() As String
        Get
            Regist_X_IFArea = subGetProfile(LS_SEC_REGIST, LS_KEY_X_IFArea, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_REGIST, LS_KEY_X_IFArea, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Regist_X_Ex1_IFArea() As String
        Get
            Regist_X_Ex1_IFArea = subGetProfile(LS_SEC_REGIST, LS_KEY_X_Ex1_IFArea, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_REGIST, LS_KEY_X_Ex1_IFArea, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Regist_X_Ex2_IFArea() As String
        Get
            Regist_X_Ex2_IFArea = subGetProfile(LS_SEC_REGIST, LS_KEY_X_Ex2_IFArea, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_REGIST, LS_KEY_X_Ex2_IFArea, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Regist_X_Ex3_IFArea() As String
        Get
            Regist_X_Ex3_IFArea = subGetProfile(LS_SEC_REGIST, LS_KEY_X_Ex3_IFArea, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_REGIST, LS_KEY_X_Ex3_IFArea, Value, Ls_DknFile)
        End Set
    End Property
    '******************************************************************************
    '*  処理概要）結果判定
    '*  戻り値）
    '*  補足説明）★ 処理仕様書に記載がなく、勝手に決めた形なので、 
    '*           2004/05/19 要注意。（うまく動作するかも未確認）
    '******************************************************************************
    Public ReadOnly Property Regist_Result() As Boolean
        Get
            Dim Ls_Temp As String
            Dim Ln_comma1 As Integer
            Dim Ln_comma2 As Integer


            '=============================
            ' ★処理仕様書に記載がないので、
            '   勝手に 0 をいれる
            '=============================
            If subGetProfile(LS_SEC_REGIST, LS_KEY_DATE, "0", Ls_DknFile) <> "0" Then
                ' Parses the REGIST X-IFArea with the same layout and steps as TestRegist_Result.
                ' The first field is skipped, the second must equal "Success", the third is
                ' skipped, and the rest are file/code pairs.
                Ls_Temp = subGetProfile(LS_SEC_REGIST, LS_KEY_X_IFArea, "", Ls_DknFile) & ","
                Ln_comma1 = 1
                Ln_comma2 = 1
                Ln_comma1 = InStr(Ln_comma2, Ls_Temp, ",")
                Ln_comma2 = Ln_comma1 + 1
                Ln_comma1 = InStr(Ln_comma2, Ls_Temp, ",")
                If Mid(Ls_Temp, Ln_comma2, Ln_comma1 - Ln_comma2) = "Success" Then
                    Lb_Regist_Success = True
                Else
                    Lb_Regist_Success = False
                End If
                Ln_comma2 = Ln_comma1 + 1
                Ln_comma1 = InStr(Ln_comma2, Ls_Temp, ",")
                Ln_comma2 = Ln_comma1 + 1
                ' The Regist arrays are reset before parsing, so Regist_MaxFile and the attachment
                ' accessors reflect only this call.
                ReDim Ls_RegistFile(0)
                ReDim Ls_RegistCode(0)
                Do While Ln_comma2 < Len(Ls_Temp)
                    Ln_comma1 = InStr(Ln_comma2, Ls_Temp, ",")
                    If Ln_comma1 > 0 Then
                        Ls_RegistFile(UBound(Ls_RegistFile)) = Mid(Ls_Temp, Ln_comma2, Ln_comma1 - Ln_comma2)
                        ReDim Preserve Ls_RegistFile(UBound(Ls_RegistFile) + 1)
                    End If
                    Ln_comma2 = Ln_comma1 + 1
                    Ln_comma1 = InStr(Ln_comma2, Ls_Temp, ",")
                    If Ln_comma1 > 0 Then
                        Ls_RegistCode(UBound(Ls_RegistCode)) = Mid(Ls_Temp, Ln_comma2, Ln_comma1 - Ln_comma2)
                        ReDim Preserve Ls_RegistCode(UBound(Ls_RegistCode) + 1)
                    End If
                    Ln_comma2 = Ln_comma1 + 1
                Loop
                Regist_Result = True
            Else
                Regist_Result = False
            End If
        End Get
    End Property
    Public ReadOnly Property Regist_Success() As Boolean
        Get
            Regist_Success = Lb_Regist_Success
        End Get
    End Property
    Public ReadOnly Property Regist_MaxFile() As Short
        Get
            ' Returns -1 when no pairs were parsed. It must follow Regist_Result, which creates
            ' the arrays.
            Regist_MaxFile = UBound(Ls_RegistFile) - 1
        End Get
    End Property
    Public WriteOnly Property Regist_AttachNo() As Short
        Set(ByVal Value As Short)
            '値退避
            Li_RegistNo = Value
        End Set
    End Property
    Public ReadOnly Property Regist_AttachFile() As String
        Get
            ' Reads the same index as Regist_AttachFile_Code, so the file name and its code always
            ' come from the same pair.
            Regist_AttachFile = Ls_RegistFile(Li_RegistNo)
        End Get
    End Property
    Public ReadOnly Property Regist_AttachFile_Code() As String
        Get
            Regist_AttachFile_Code = Ls_RegistCode(Li_RegistNo)
        End Get
    End Property
    Public WriteOnly Property Regist_Ex2_FileName() As String
        Set(ByVal Value As String)
            Ls_Regist_Ex2_FileName = Value
        End Set
    End Property
    Public ReadOnly Property Regist_Ex2_ErrCode() As String
        Get
            Dim Ls_Error_Pos As String
            ' Same extraction as TestRegist_Ex2_ErrCode: the six characters that start one
            ' character after the name set through Regist_Ex2_FileName, or "" when the name is
            ' absent.
            Ls_Error_Pos = InStr(1, Regist_X_Ex2_IFArea, Ls_Regist_Ex2_FileName)
            If Ls_Error_Pos = 0 Then
                Regist_Ex2_ErrCode = ""
            Else
                Regist_Ex2_ErrCode = Mid(Regist_X_Ex2_IFArea, Ls_Error_Pos + Len(Ls_Regist_Ex2_FileName) + 1, 6)
            End If
        End Get
    End Property
    ''' <summary>
    ''' 再送のとき True（[REGIST] RETRY = "1"）
    ''' </summary>
    Public ReadOnly Property Regist_reTRY() As Boolean
        Get
            ' A missing key reads as the "" default and so as False. The key name is written
            ' inline, and no setter exists here.
            Return subGetProfile(LS_SEC_REGIST, "RETRY", "", Ls_DknFile) = "1"
        End Get
    End Property
    Public Property Regist_CsvErr() As Boolean
        Get
            If subGetProfile(LS_SEC_REGIST, LS_KEY_CSVERR, "", Ls_DknFile) = "1" Then
                Regist_CsvErr = True
            Else
                Regist_CsvErr = False
            End If
        End Get
        Set(ByVal Value As Boolean)
            ' One-way like the other "1" flags: False leaves the stored value unchanged.
            If Value = True Then
                subSetProfile(LS_SEC_REGIST, LS_KEY_CSVERR, "1", Ls_DknFile)
            End If
        End Set
    End Property
    Public Property Regist_Xml() As Boolean
        Get
            If subGetProfile(LS_SEC_REGIST, LS_KEY_XML, "", Ls_DknFile) = "1" Then
                Regist_Xml = True
            Else
                Regist_Xml = False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                ' XML in REGIST follows the same rule: only "1" reads True, and only True is
                ' written.
                subSetProfile(LS_SEC_REGIST, LS_KEY_XML, "1", Ls_DknFile)
            End If
        End Set
    End Property
    Public Property Regist_FilePath() As String
        Get
            Dim Ls_Directory As String
            Ls_Directory = subGetProfile(LS_SEC_REGIST, LS_KEY_FILEPATH, "", Ls_DknFile)
            Regist_FilePath = LFNC_ADD_AppPath(Ls_Directory)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_REGIST, LS_KEY_FILEPATH, LFNC_REMOVE_AppPath(Value), Ls_DknFile)
        End Set
    End Property

    '******************************************************************************
    '*  処理概要）★一括削除依頼★
    '*  戻り値）
    '*  補足説明）
    '******************************************************************************
    Public Property DeleteRegist_Date() As String
        Get
            DeleteRegist_Date = subGetProfile(LS_SEC_DELETEREGIST, LS_KEY_DATE, "0", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_DELETEREGIST, LS_KEY_DATE, Value, Ls_DknFile)
        End Set
    End Property
    Public Property DeleteRegist_Eml() As String
        Get
            Dim Ls_Directory As String
            Ls_Directory = subGetProfile(LS_SEC_DELETEREGIST, LS_KEY_EML, "", Ls_DknFile)
            DeleteRegist_Eml = LFNC_ADD_AppPath(Ls_Directory)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_DELETEREGIST, LS_KEY_EML, LFNC_REMOVE_AppPath(Value), Ls_DknFile)
        End Set
    End Property

    Public Property DeleteRegist_X_IFArea() As String
        Get
            DeleteRegist_X_IFArea = subGetProfile(LS_SEC_DELETEREGIST, LS_KEY_X_IFArea, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_DELETEREGIST, LS_KEY_X_IFArea, Value, Ls_DknFile)
        End Set
    End Property
    Public Property DeleteRegist_X_Ex1_IFArea() As String
        Get
            DeleteRegist_X_Ex1_IFArea = subGetProfile(LS_SEC_DELETEREGIST, LS_KEY_X_Ex1_IFArea, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_DELETEREGIST, LS_KEY_X_Ex1_IFArea, Value, Ls_DknFile)
        End Set
    End Property
    '******************************************************************************
    '*  処理概要）結果判定
    '*  戻り値）
    '*  補足説明）
    '******************************************************************************
    Public ReadOnly Property DeleteRegist_Result() As Boolean
        Get
            Dim Ls_Temp As String
            ' Same result rule as Accept_Result for the DELETEREGIST section; the substring test
            ' fills Lb_DeleteRegist_Success.
            If subGetProfile(LS_SEC_DELETEREGIST, LS_KEY_DATE, "0", Ls_DknFile) <> "0" Then
                Ls_Temp = subGetProfile(LS_SEC_DELETEREGIST, LS_KEY_X_IFArea, "", Ls_DknFile)
                If InStr(1, Ls_Temp, "Success") > 0 Then
                    Lb_DeleteRegist_Success = True
                Else
                    Lb_DeleteRegist_Success = False
                End If
                DeleteRegist_Result = True
            Else
                DeleteRegist_Result = False
            End If

        End Get
    End Property
    Public ReadOnly Property DeleteRegist_Success() As Boolean
        Get
            ' Reflects the last DeleteRegist_Result call, even if DknFile has changed since then.
            DeleteRegist_Success = Lb_DeleteRegist_Success
        End Get
    End Property

    '******************************************************************************
    '*  処理概要）★連絡文書★
    '*  戻り値）
    '*  補足説明）
    '******************************************************************************

    Public Property Contact_Date() As String
        Get
            ' The CONTACT date uses the "0" default, so an unrecorded date reads as "0".
            Contact_Date = subGetProfile(LS_SEC_CONTACT, LS_KEY_DATE, "0", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CONTACT, LS_KEY_DATE, Value, Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）連絡文書 送信元
    '   *  戻り値）連絡文書 送信元
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Contact_From() As String
        Get
            Contact_From = subGetProfile(LS_SEC_CONTACT, LS_KEY_FROM, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CONTACT, LS_KEY_FROM, Value, Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）連絡文書 件名
    '   *  戻り値）連絡文書 件名
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Contact_Subject() As String
        Get
            Contact_Subject = subGetProfile(LS_SEC_CONTACT, LS_KEY_SUBJECT, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CONTACT, LS_KEY_SUBJECT, Value, Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）連絡文書 原典ファイル件名
    '   *  戻り値）連絡文書 原典ファイル件名
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Contact_Original_Subject() As String
        Get
            ' ORIGINAL-SUBJECT is a separate key from SUBJECT in the same section; both hold plain
            ' text with no path conversion.
            Contact_Original_Subject = subGetProfile(LS_SEC_CONTACT, LS_KEY_ORIGINAL_SUBJECT, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CONTACT, LS_KEY_ORIGINAL_SUBJECT, Value, Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）連絡文書 メールファイルパス
    '   *  戻り値）連絡文書 メールファイルパス
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Contact_Eml() As String
        Get
            Dim Ls_Directory As String
            Ls_Directory = subGetProfile(LS_SEC_CONTACT, LS_KEY_EML, "", Ls_DknFile)
            Contact_Eml = LFNC_ADD_AppPath(Ls_Directory)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CONTACT, LS_KEY_EML, LFNC_REMOVE_AppPath(Value), Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）連絡文書 添付
    '   *  戻り値）連絡文書 添付
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Contact_Attach() As Boolean
        Get
            ' Only the exact value "1" reads as True, and the setter writes only "1", so an
            ' attachment flag cannot be reset through this property.
            If subGetProfile(LS_SEC_CONTACT, LS_KEY_ATTACH, "", Ls_DknFile) = "1" Then
                Contact_Attach = True
            Else
                Contact_Attach = False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value = True Then
                subSetProfile(LS_SEC_CONTACT, LS_KEY_ATTACH, "1", Ls_DknFile)
            End If
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）連絡文書 連絡文書
    '   *  戻り値）連絡文書 連絡文書
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Contact_Body() As String
        Get
            Dim Ls_Directory As String
            Ls_Directory = subGetProfile(LS_SEC_CONTACT, LS_KEY_BODY, "", Ls_DknFile)
            ' BODY goes through the startup-path conversion, so it is handled as a path under the
            ' application folder, not as the letter text itself.
            Contact_Body = LFNC_ADD_AppPath(Ls_Directory)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CONTACT, LS_KEY_BODY, LFNC_REMOVE_AppPath(Value), Ls_DknFile)
        End Set
    End Property

    Public Property Contact_File() As String
        Get
            Dim Ls_Directory As String
            Ls_Directory = subGetProfile(LS_SEC_CONTACT, LS_KEY_FILE, "", Ls_DknFile)
            ' The CONTACT FILE key is a single relative path here, unlike CREATE/FILE, which
            ' Create_MaxFile splits on commas.
            Contact_File = LFNC_ADD_AppPath(Ls_Directory)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CONTACT, LS_KEY_FILE, LFNC_REMOVE_AppPath(Value), Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）連絡文書 ファイルパス
    '   *  戻り値）連絡文書 ファイルパス
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Contact_FilePath() As String
        Get
            Dim Ls_Directory As String
            Ls_Directory = subGetProfile(LS_SEC_CONTACT, LS_KEY_FILEPATH, "", Ls_DknFile)
            Contact_FilePath = LFNC_ADD_AppPath(Ls_Directory)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_CONTACT, LS_KEY_FILEPATH, LFNC_REMOVE_AppPath(Value), Ls_DknFile)
        End Set
    End Property

    '******************************************************************************
    '*  処理概要）★台帳情報交換★
    '*  戻り値）
    '*  補足説明）
    '******************************************************************************

    '   ******************************************************************************
    '   *  処理概要）台帳情報交換 作成日時
    '   *  戻り値）台帳情報交換 作成日時
    '   *  補足説明）
    '   ******************************************************************************
    Public Property ExchangeInfo_Date() As String
        Get
            ' The EXCHANGEINFO date follows the "0" default rule of the other DATE keys.
            ExchangeInfo_Date = subGetProfile(LS_SEC_EXCHANGEINFO, LS_KEY_DATE, "0", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_EXCHANGEINFO, LS_KEY_DATE, Value, Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）台帳情報交換 メールファイルパス
    '   *  戻り値）台帳情報交換 メールファイルパス
    '   *  補足説明）
    '   ******************************************************************************
    Public Property ExchangeInfo_Eml() As String
        Get
            Dim Ls_Directory As String
            Ls_Directory = subGetProfile(LS_SEC_EXCHANGEINFO, LS_KEY_EML, "", Ls_DknFile)
            ExchangeInfo_Eml = LFNC_ADD_AppPath(Ls_Directory)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_EXCHANGEINFO, LS_KEY_EML, LFNC_REMOVE_AppPath(Value), Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）台帳情報交換 個別データ連絡項目
    '   *  戻り値）台帳情報交換 個別データ連絡項目
    '   *  補足説明）
    '   ******************************************************************************
    Public Property ExchangeInfo_X_IFArea() As String
        Get
            ExchangeInfo_X_IFArea = subGetProfile(LS_SEC_EXCHANGEINFO, LS_KEY_X_IFArea, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_EXCHANGEINFO, LS_KEY_X_IFArea, Value, Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）台帳情報交換 データ取得日
    '   *  戻り値）台帳情報交換 データ取得日
    '   *  補足説明）
    '   ******************************************************************************
    Public Property ExchangeInfo_DownLoad_Date() As String
        Get
            ' DOWNLOAD-DATE also uses "0" as its default, so a missing value reads as "0", not "".
            ExchangeInfo_DownLoad_Date = subGetProfile(LS_SEC_EXCHANGEINFO, LS_KEY_DOWNLOAD_DATE, "0", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_EXCHANGEINFO, LS_KEY_DOWNLOAD_DATE, Value, Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）台帳情報交換 保険者台帳保存フォルダパス
    '   *  戻り値）台帳情報交換 保険者台帳保存フォルダパス
    '   *  補足説明）
    '   ******************************************************************************
    Public Property ExchangeInfo_DownLoad_Path() As String
        Get
            ' Stored and returned exactly as given. Unlike the EML and FILEPATH keys,
            ' DOWNLOAD-PATH gets no startup-path conversion, so the caller gets back the same text
            ' it wrote.
            ExchangeInfo_DownLoad_Path = subGetProfile(LS_SEC_EXCHANGEINFO, LS_KEY_DOWNLOAD_PATH, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_EXCHANGEINFO, LS_KEY_DOWNLOAD_PATH, Value, Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）台帳情報交換 新規台帳更新反映データ
    '   *  戻り値）台帳情報交換 新規台帳更新反映データ
    '   *  補足説明）
    '   ******************************************************************************
    Public Property ExchangeInfo_DownLoad_Data() As String
        Get
            ExchangeInfo_DownLoad_Data = subGetProfile(LS_SEC_EXCHANGEINFO, LS_KEY_DOWNLOAD_DATA, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_EXCHANGEINFO, LS_KEY_DOWNLOAD_DATA, Value, Ls_DknFile)
        End Set
    End Property

    '******************************************************************************
    '*  処理概要）★プログラム送信★
    '*  戻り値）
    '*  補足説明）
    '******************************************************************************

    '   ******************************************************************************
    '   *  処理概要）プログラム送信 Name
    '   *  戻り値）プログラム送信 Name
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Program_Name() As String
        Get
            ' PROGRAM keys hold plain text; NAME and EXENAME get no path conversion.
            Program_Name = subGetProfile(LS_SEC_PROGRAM, LS_KEY_NAME, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_PROGRAM, LS_KEY_NAME, Value, Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）プログラム送信 実行形式ファイル名
    '   *  戻り値）プログラム送信 実行形式ファイル名
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Program_ExeName() As String
        Get
            Program_ExeName = subGetProfile(LS_SEC_PROGRAM, LS_KEY_EXENAME, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_PROGRAM, LS_KEY_EXENAME, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Program_DATE() As String
        Get
            ' The program date uses the "0" default like the other DATE keys.
            Program_DATE = subGetProfile(LS_SEC_PROGRAM, LS_KEY_DATE, "0", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_PROGRAM, LS_KEY_DATE, Value, Ls_DknFile)
        End Set
    End Property

    '******************************************************************************
    '*  処理概要）★保険者結果受取★
    '*  戻り値）
    '*  補足説明）
    '******************************************************************************

    Public Property Result_SeikyuDATE() As String
        Get
            ' SEIKYUDATE defaults to "" rather than "0", so an empty result here means the key is
            ' missing or empty.
            Result_SeikyuDATE = subGetProfile(LS_SEC_RESULT, LS_KEY_SEIKYUDATE, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_SEIKYUDATE, Value, Ls_DknFile)
        End Set
    End Property


    '   ******************************************************************************
    '   *  処理概要）保険者結果受取 Number
    '   *  戻り値）保険者結果受取 Number
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Result_Number() As String
        Get
            Result_Number = subGetProfile(LS_SEC_RESULT, LS_KEY_NUMBER, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_NUMBER, Value, Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）保険者結果受取 メールファイルパス
    '   *  戻り値）保険者結果受取 メールファイルパス
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Result_Eml() As String
        Get
            Dim Ls_Directory As String
            Ls_Directory = subGetProfile(LS_SEC_RESULT, LS_KEY_EML, "", Ls_DknFile)
            ' The RESULT section's EML and FILEPATH keys use the same relative-path conversion as
            ' the other sections.
            Result_Eml = LFNC_ADD_AppPath(Ls_Directory)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_EML, LFNC_REMOVE_AppPath(Value), Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）保険者結果受取 処理受付日時
    '   *  戻り値）保険者結果受取 処理受付日時
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Result_DATE() As String
        Get
            ' The RESULT date reads as "0" when missing, consistent with the other DATE keys.
            Result_DATE = subGetProfile(LS_SEC_RESULT, LS_KEY_DATE, "0", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_DATE, Value, Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）保険者結果受取 ファイルパス
    '   *  戻り値）保険者結果受取 ファイルパス
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Result_FilePath() As String
        Get
            Dim Ls_Directory As String
            Ls_Directory = subGetProfile(LS_SEC_RESULT, LS_KEY_FILEPATH, "", Ls_DknFile)
            Result_FilePath = LFNC_ADD_AppPath(Ls_Directory)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_FILEPATH, LFNC_REMOVE_AppPath(Value), Ls_DknFile)
        End Set
    End Property


    '処理結果
    '   ******************************************************************************
    '   *  処理概要）保険者結果受取 処理結果（資格得喪）  

    '   *  戻り値）保険者結果受取 処理結果（資格得喪）  
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Result_721() As String
        Get
            ' Each result-code property maps one-to-one to the RESULT key of the same code. Values
            ' are read and written as plain strings, with "" when the key is absent.
            Result_721 = subGetProfile(LS_SEC_RESULT, LS_KEY_721, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_721, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_722() As String
        Get
            Result_722 = subGetProfile(LS_SEC_RESULT, LS_KEY_722, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_722, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_731() As String
        Get
            Result_731 = subGetProfile(LS_SEC_RESULT, LS_KEY_731, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_731, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_741() As String
        Get
            Result_741 = subGetProfile(LS_SEC_RESULT, LS_KEY_741, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_741, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_742() As String
        Get
            Result_742 = subGetProfile(LS_SEC_RESULT, LS_KEY_742, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_742, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_751() As String
        Get
            Result_751 = subGetProfile(LS_SEC_RESULT, LS_KEY_751, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_751, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_752() As String
        Get
            Result_752 = subGetProfile(LS_SEC_RESULT, LS_KEY_752, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_752, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_754() As String
        Get
            Result_754 = subGetProfile(LS_SEC_RESULT, LS_KEY_754, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_754, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_761() As String
        Get
            Result_761 = subGetProfile(LS_SEC_RESULT, LS_KEY_761, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_761, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_762() As String
        Get
            Result_762 = subGetProfile(LS_SEC_RESULT, LS_KEY_762, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_762, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_763() As String
        Get
            Result_763 = subGetProfile(LS_SEC_RESULT, LS_KEY_763, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_763, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_832() As String
        Get
            Result_832 = subGetProfile(LS_SEC_RESULT, LS_KEY_832, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_832, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_833() As String
        Get
            Result_833 = subGetProfile(LS_SEC_RESULT, LS_KEY_833, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_833, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_723() As String
        Get
            Result_723 = subGetProfile(LS_SEC_RESULT, LS_KEY_723, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_723, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_732() As String
        Get
            Result_732 = subGetProfile(LS_SEC_RESULT, LS_KEY_732, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_732, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_743() As String
        Get
            Result_743 = subGetProfile(LS_SEC_RESULT, LS_KEY_743, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_743, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_755() As String
        Get
            Result_755 = subGetProfile(LS_SEC_RESULT, LS_KEY_755, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_755, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_764() As String
        Get
            Result_764 = subGetProfile(LS_SEC_RESULT, LS_KEY_764, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_764, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_765() As String
        Get
            Result_765 = subGetProfile(LS_SEC_RESULT, LS_KEY_765, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_765, Value, Ls_DknFile)
        End Set
    End Property


    Public Property Result_841() As String
        Get
            Result_841 = subGetProfile(LS_SEC_RESULT, LS_KEY_841, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_841, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_842() As String
        Get
            Result_842 = subGetProfile(LS_SEC_RESULT, LS_KEY_842, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_842, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_843() As String
        Get
            Result_843 = subGetProfile(LS_SEC_RESULT, LS_KEY_843, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_843, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_844() As String
        Get
            Result_844 = subGetProfile(LS_SEC_RESULT, LS_KEY_844, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_844, Value, Ls_DknFile)
        End Set
    End Property


    '   ******************************************************************************
    '   *  処理概要）保険者結果受取 処理結果（エラー）  
    '   *  戻り値）保険者結果受取 処理結果（エラー）
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Result_533() As String
        Get
            ' The following codes use the private key constants, so these properties are their
            ' only access path; storage and defaults are the same as above.
            Result_533 = subGetProfile(LS_SEC_RESULT, LS_KEY_533, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_533, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_543() As String
        Get
            Result_543 = subGetProfile(LS_SEC_RESULT, LS_KEY_543, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_543, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_553() As String
        Get
            Result_553 = subGetProfile(LS_SEC_RESULT, LS_KEY_553, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_553, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_534() As String
        Get
            Result_534 = subGetProfile(LS_SEC_RESULT, LS_KEY_534, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_534, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_544() As String
        Get
            Result_544 = subGetProfile(LS_SEC_RESULT, LS_KEY_544, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_544, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_554() As String
        Get
            Result_554 = subGetProfile(LS_SEC_RESULT, LS_KEY_554, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_554, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_537() As String
        Get
            Result_537 = subGetProfile(LS_SEC_RESULT, LS_KEY_537, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_537, Value, Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）保険者結果受取 処理結果（個別） 
    '   *  戻り値）保険者結果受取 処理結果（個別） 
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Result_171() As String
        Get
            ' These individual result codes follow the same one-key mapping with a "" default.
            Result_171 = subGetProfile(LS_SEC_RESULT, LS_KEY_171, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_171, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_172() As String
        Get
            Result_172 = subGetProfile(LS_SEC_RESULT, LS_KEY_172, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_172, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_112() As String
        Get
            Result_112 = subGetProfile(LS_SEC_RESULT, LS_KEY_112, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_112, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_121() As String
        Get
            Result_121 = subGetProfile(LS_SEC_RESULT, LS_KEY_121, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_121, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_151() As String
        Get
            Result_151 = subGetProfile(LS_SEC_RESULT, LS_KEY_151, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_151, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_161() As String
        Get
            Result_161 = subGetProfile(LS_SEC_RESULT, LS_KEY_161, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_161, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_311() As String
        Get
            Result_311 = subGetProfile(LS_SEC_RESULT, LS_KEY_311, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_311, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_211() As String
        Get
            Result_211 = subGetProfile(LS_SEC_RESULT, LS_KEY_211, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_211, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_221() As String
        Get
            Result_221 = subGetProfile(LS_SEC_RESULT, LS_KEY_221, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_221, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_222() As String
        Get
            Result_222 = subGetProfile(LS_SEC_RESULT, LS_KEY_222, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_222, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_231() As String
        Get
            Result_231 = subGetProfile(LS_SEC_RESULT, LS_KEY_231, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_231, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_321() As String
        Get
            Result_321 = subGetProfile(LS_SEC_RESULT, LS_KEY_321, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_321, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_331() As String
        Get
            Result_331 = subGetProfile(LS_SEC_RESULT, LS_KEY_331, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_331, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_351() As String
        Get
            Result_351 = subGetProfile(LS_SEC_RESULT, LS_KEY_351, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_351, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_361() As String
        Get
            Result_361 = subGetProfile(LS_SEC_RESULT, LS_KEY_361, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_361, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_393() As String
        Get
            Result_393 = subGetProfile(LS_SEC_RESULT, LS_KEY_393, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_393, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_394() As String
        Get
            Result_394 = subGetProfile(LS_SEC_RESULT, LS_KEY_394, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_394, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_3A1() As String
        Get
            Result_3A1 = subGetProfile(LS_SEC_RESULT, LS_KEY_3A1, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_3A1, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_5A3() As String
        Get
            Result_5A3 = subGetProfile(LS_SEC_RESULT, LS_KEY_5A3, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_5A3, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_5A4() As String
        Get
            Result_5A4 = subGetProfile(LS_SEC_RESULT, LS_KEY_5A4, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_5A4, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_5C3() As String
        Get
            Result_5C3 = subGetProfile(LS_SEC_RESULT, LS_KEY_5C3, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_5C3, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_5C4() As String
        Get
            Result_5C4 = subGetProfile(LS_SEC_RESULT, LS_KEY_5C4, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_5C4, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_421() As String
        Get
            Result_421 = subGetProfile(LS_SEC_RESULT, LS_KEY_421, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_421, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_431() As String
        Get
            Result_431 = subGetProfile(LS_SEC_RESULT, LS_KEY_431, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_431, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_451() As String
        Get
            Result_451 = subGetProfile(LS_SEC_RESULT, LS_KEY_451, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_451, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_452() As String
        Get
            Result_452 = subGetProfile(LS_SEC_RESULT, LS_KEY_452, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_452, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_432() As String
        Get
            Result_432 = subGetProfile(LS_SEC_RESULT, LS_KEY_432, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_432, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_114() As String
        Get
            Result_114 = subGetProfile(LS_SEC_RESULT, LS_KEY_114, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_114, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_111() As String
        Get
            Result_111 = subGetProfile(LS_SEC_RESULT, LS_KEY_111, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_111, Value, Ls_DknFile)
        End Set
    End Property

    Public Property Result_631() As String
        Get
            Result_631 = subGetProfile(LS_SEC_RESULT, LS_KEY_631, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_631, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_641() As String
        Get
            Result_641 = subGetProfile(LS_SEC_RESULT, LS_KEY_641, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_641, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_651() As String
        Get
            Result_651 = subGetProfile(LS_SEC_RESULT, LS_KEY_651, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_651, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_652() As String
        Get
            Result_652 = subGetProfile(LS_SEC_RESULT, LS_KEY_652, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_652, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_523() As String
        Get
            Result_523 = subGetProfile(LS_SEC_RESULT, LS_KEY_523, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_523, Value, Ls_DknFile)
        End Set
    End Property
    Public Property Result_524() As String
        Get
            Result_524 = subGetProfile(LS_SEC_RESULT, LS_KEY_524, "", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_RESULT, LS_KEY_524, Value, Ls_DknFile)
        End Set
    End Property

    '******************************************************************************
    '*  処理概要）★ゴミ箱情報★
    '*  戻り値）
    '*  補足説明）
    '******************************************************************************
    '   ******************************************************************************
    '   *  処理概要）ゴミ箱 作成日時
    '   *  戻り値）ゴミ箱 作成日時
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Trash_Date() As String
        Get
            ' The TRASH date uses the "0" default like the other DATE keys.
            Trash_Date = subGetProfile(LS_SEC_TRASH, LS_KEY_DATE, "0", Ls_DknFile)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_TRASH, LS_KEY_DATE, Value, Ls_DknFile)
        End Set
    End Property
    '   ******************************************************************************
    '   *  処理概要）ゴミ箱 元ファイル名（フルパス）
    '   *  戻り値）ゴミ箱 送信ファイル保存場所
    '   *  補足説明）
    '   ******************************************************************************
    Public Property Trash_ORIGINAL_PATH() As String
        Get
            Dim Ls_Directory As String
            Ls_Directory = subGetProfile(LS_SEC_TRASH, LS_KEY_ORIGINAL_PATH, "", Ls_DknFile)
            ' Stored relative to the startup folder; Trash_Kind looks at that relative text, not
            ' at this full path.
            Trash_ORIGINAL_PATH = LFNC_ADD_AppPath(Ls_Directory)
        End Get
        Set(ByVal Value As String)
            subSetProfile(LS_SEC_TRASH, LS_KEY_ORIGINAL_PATH, LFNC_REMOVE_AppPath(Value), Ls_DknFile)
        End Set
    End Property

    '   ******************************************************************************
    '   *  処理概要）ゴミ箱 種別作成
    '   *  戻り値）ゴミ箱 種別
    '   *  補足説明）
    '   ******************************************************************************
    Public ReadOnly Property Trash_Kind() As String
        Get
            Dim Ls_Directory As String
            Dim Ls_Kind As String
            ' Reads the raw stored value instead of Trash_ORIGINAL_PATH, so folder names that
            ' happen to appear in the startup path itself cannot affect the classification.
            Ls_Directory = subGetProfile(LS_SEC_TRASH, LS_KEY_ORIGINAL_PATH, "", Ls_DknFile)

            ' The tests run in this order, without regard to case, and the first hit wins. For
            ' example, "\after\delete\x.dkn" is classed as a send result because "after" is tested
            ' before "delete". The labels returned are display texts for: waiting to send, send
            ' result, send result (cancelled), examination and payment, print, contact document,
            ' program, insurer ledger and unknown.
            If InStr(1, Ls_Directory, "before", CompareMethod.Text) Then
                Ls_Kind = "送信待ち"
            ElseIf InStr(1, Ls_Directory, "after", CompareMethod.Text) Then
                Ls_Kind = "送信結果"
            ElseIf InStr(1, Ls_Directory, "delete", CompareMethod.Text) Then
                Ls_Kind = "送信結果（取消）"
            ElseIf InStr(1, Ls_Directory, "result", CompareMethod.Text) Then
                Ls_Kind = "審査・支払"
            ElseIf InStr(1, Ls_Directory, "contactp", CompareMethod.Text) Then
                Ls_Kind = "印刷"
            ElseIf InStr(1, Ls_Directory, "contact", CompareMethod.Text) Then
                Ls_Kind = "連絡文書"
            ElseIf InStr(1, Ls_Directory, "Download", CompareMethod.Text) Then
                Ls_Kind = "プログラム"
            ElseIf InStr(1, Ls_Directory, "exchange", CompareMethod.Text) Then
                Ls_Kind = "保険者台帳"
            Else
                ' Any path matching none of the words, including an empty or missing value, gets
                ' the unknown label.
                Ls_Kind = "不明"
            End If

            Trash_Kind = Ls_Kind
        End Get
    End Property


    '   *****************************************************************************
    '   *  機能        ：アプリケーションパスを削除
    '   *  補足        ：
    '   *  備考        ：
    '   *  機能説明    ：
    '   *  戻り値      ：文字列
    '   *  変数        ：
    '   *****************************************************************************
    Private Function LFNC_REMOVE_AppPath(ByRef sNewValue As String) As String
        Dim Li_Len As Short

        ' Only the length of the startup path is used; the prefix is removed without comparing its
        ' text.
        Li_Len = Len(System.Windows.Forms.Application.StartupPath)

        ' Mid starting past the end returns "", so a value no longer than the startup path is
        ' stored as empty and later reads back as "".
        LFNC_REMOVE_AppPath = Mid(sNewValue, Li_Len + 1)

    End Function

    '   *****************************************************************************
    '   *  機能        ：アプリケーションパスを付加する
    '   *  補足        ：
    '   *  備考        ：
    '   *  機能説明    ：
    '   *  戻り値      ：文字列
    '   *  変数        ：
    '   *****************************************************************************
    Private Function LFNC_ADD_AppPath(ByRef sNewValue As String) As String

        ' An empty stored value stays empty instead of becoming the bare startup path, which keeps
        ' a missing key reading as "". The join adds no separator, so a stored value is expected
        ' to start with one, as LFNC_REMOVE_AppPath leaves it when the startup path has no
        ' trailing backslash.
        If sNewValue = "" Then
            LFNC_ADD_AppPath = ""
        Else
            LFNC_ADD_AppPath = System.Windows.Forms.Application.StartupPath & sNewValue
        End If

    End Function
    ''' <summary>
    ''' Reads one key from the given INI file into a 1024-character buffer filled with nulls and
    ''' returns it as a trimmed string. Values longer than the buffer come back cut short. A default
    ''' that is not empty is returned when the key is missing, because the API copies the default
    ''' and reports its length. Example: a missing DATE with default "0" gives "0".
    ''' </summary>
    Private Function subGetProfile(ByRef sp_SectionName As String, ByRef sp_KeyName As String, ByRef sp_DefaultData As String, ByVal sp_IniFilename As String) As String

        Dim Ls_KeyData As String
        Dim Ls_ReturnCode As Integer
        Dim ls_SubString As String

        '   変数クリア
        Ls_KeyData = New String(Chr(0), 1024)

        '   INIファイル読込 
        Ls_ReturnCode = GetPrivateProfileString(sp_SectionName, sp_KeyName, sp_DefaultData, Ls_KeyData, Len(Ls_KeyData), sp_IniFilename)

        '   データ取得 
        If Ls_ReturnCode > 0 Then

            '   定数区切りコードの検索 
            If InStr(1, Ls_KeyData, Chr(0)) = 0 Then
                ' With no null in the buffer the text is used whole. Otherwise it is cut at the
                ' first null, which ends the value the API wrote.
                ls_SubString = Ls_KeyData
            Else
                '不要な文字列をカット
                ls_SubString = Left(Ls_KeyData, InStr(1, Ls_KeyData, Chr(0)) - 1)
            End If

            ' A stored value equal to LCNS_INI_DATA_DefaultData is reported as "", the same as a
            ' missing key, so that exact word cannot be read back. A zero count from the API,
            ' meaning an empty value or a missing key with an empty default, also gives "".
            If ls_SubString = LCNS_INI_DATA_DefaultData Then
                subGetProfile = ""
            Else
                subGetProfile = ls_SubString
            End If

        Else
            '   異常終了 
            subGetProfile = ""
        End If

    End Function

    ''' <summary>
    ''' Writes straight through to the file on each call. An empty string is written as an empty
    ''' value, so the key stays present rather than being removed.
    ''' </summary>
    Private Sub subSetProfile(ByRef sp_SectionName As String, ByRef sp_KeyName As String, ByRef sp_AddString As String, ByVal sp_IniFilename As String)
        '   後書き 
        WritePrivateProfileString(sp_SectionName, sp_KeyName, sp_AddString, sp_IniFilename)
    End Sub

    '******************************************************************************
    '*  処理概要）ファイルパス取得
    '*  戻り値）
    '*  補足説明）
    '******************************************************************************
    Private Function Gfnc_strFilePath(ByRef Word As String, ByRef rPath As String, ByRef rFile As String) As Integer
        ' Splits a path at its last backslash. Returns 0 for empty input or a path ending in a
        ' backslash, with both outputs empty. Returns 1 when there is no backslash, with the whole
        ' input as the file name. Returns 2 otherwise, with the folder and the file name split
        ' apart.
        Dim i As Integer, Wln As Integer, Wx As Integer

        ' Outputs are cleared first, so every early exit leaves them empty.
        rPath = "" : rFile = ""
        Wln = Len(Word) '文字数を求める
        ' Empty input returns 0 at once; DensoNo then finds no ".dkn" in the empty file name and
        ' returns "".
        If Wln = 0 Then
            '戻り値の設定
            Gfnc_strFilePath = 0
            Exit Function
        End If

        'ファイルパスを検索
        Wx = InStr(1, Word, "\")
        If Wx = 0 Then
            '戻り値の設定
            Gfnc_strFilePath = 1
            rFile = Word
            rPath = ""

        Else
            '末尾から'\'を検索
            For i = 1 To Wln
                ' Each pass asks whether a backslash remains at or after position i; the first i
                ' with none is one past the last backslash. Example: "C:\a\123.dkn" has
                ' backslashes at 3 and 5, and i=6 finds none, so Wx becomes 5.
                Wx = InStr(i, Word, "\")
                If Wx = 0 Then
                    ' i - 1 is the position of the last backslash, because the previous pass still
                    ' found one there.
                    Wx = i - 1 '最後の'\'の位置
                    Exit For
                End If
            Next i
            'パスの取得
            If Wln = Wx Then
                '戻り値の設定
                Gfnc_strFilePath = 0
            Else
                '戻り値の設定
                Gfnc_strFilePath = 2
                ' Reached only when the last backslash is not the final character. If the path
                ' ends in a backslash, every pass finds one, Wx ends equal to the length, and the
                ' function returns 0 instead. The folder excludes the final backslash and the file
                ' name starts just after it, e.g. "C:\a" and "123.dkn".
                rPath = Left(Word, Wx - 1)
                rFile = Mid(Word, Wx + 1)
            End If
        End If
    End Function

End Class
