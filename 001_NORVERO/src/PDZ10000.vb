''' <summary>
''' Holds the program's shared state and its shared names: public flags and strings that any part of
''' the project can read or overwrite, and a large set of constant names. The names cover file
''' names, INI section and key names, folder names, tree-node and list labels, mail header prefixes
''' and subjects, and fixed-width report titles. Because the container is a Module, every member is
''' shared and can be used unqualified from any code in the project. The fields are therefore global
''' state with no locking or reset logic here; flags start at False and strings at Nothing until
''' some caller assigns them. It also declares three Win32 entry points, for window z-order, shell
''' launching and thread sleep, and holds no methods of its own.
''' </summary>
Public Module PDZ10000

    '' 汎用共通部品・定数モジュール
    '***************************************************************************
    '**　機能：　共通定数
    '***************************************************************************
    '//変数の定義

    '' サーバーからのステータス ''
    Public Gb_UnhandledExShowed As Boolean = False  '//  Application_ThreadExceptionすでに表示した？

    '' PDZ11800 による 受信の定義 ''
    Public Gb_StartupRcvFlg As Boolean = False '//起動時受信するか？(ConfigReg)
    ''' <summary>
    ''' Like the other receive flags it starts False, and nothing in this module sets or clears it,
    ''' so whichever routine raises it is also responsible for lowering it.
    ''' </summary>
    Public Gb_AutoRcvFlg As Boolean = False
    ''' <summary>
    ''' As a module field this flag is a single value for the whole process, so two overlapping
    ''' manual receives would share one flag.
    ''' </summary>
    Public Gb_ManualRcvFlg As Boolean = False '//手動受信中


    '' libcsv32.dll ''
    Public Gs_InitialININame As String       '初期ファイル名

    ''' <summary>
    ''' String fields declared without an initializer start as Nothing, not "". VB string
    ''' concatenation treats Nothing as empty, but calling a member such as Length on it throws
    ''' until the field is assigned.
    ''' </summary>
    Public Gs_InetININame As String          'インターネット接続用ファイル名
    Public Gs_API_Password As String
    Public Gb_API_ContinueFlg As Boolean

    ''' <summary>
    ''' Starts as Nothing, like the other uninitialised strings in this module.
    ''' </summary>
    Public GS_PARM As String

    '//電文集計 通常版を表示する。
    Public Gi_Edit_Parm As Short
    ''' <summary>
    ''' Gi_Edit_Parm above is a Short, so it holds values only from -32768 to 32767.
    ''' </summary>
    Public Gs_Edit_User As String

    Public bPrnFlg As Boolean

    '添付ファイル名配列
    Public Gary_AttachFile() As String
    'Lzhファイルフラグ
    Public Gb_LZH_F As Boolean
    '暗号化ファイル名（件名）
    Public Gs_Save_File_OLD As String
    ''' <summary>
    ''' The OLD, NEW and LZH names are separate fields. Nothing in this module keeps them consistent
    ''' with each other or with Gs_Save_Path_LZH, so callers must update them together.
    ''' </summary>
    Public Gs_Save_File_NEW As String
    Public Gs_Save_File_LZH As String
    '暗号化ファイルパス名
    Public Gs_Save_Path_LZH As String
    '' 取込元ファイルパス(INI)
    Public Gs_File_Path_OLD As String

    ''' <summary>
    ''' Declared As Object, so member calls on it are bound at run time. A misspelled member
    ''' compiles and fails only when that line executes.
    ''' </summary>
    Public GfsoTff As Object
    ''' <summary>
    ''' A single shared writer for the whole process. Whoever opens it must also flush and close it,
    ''' because a StreamWriter buffers text and unwritten buffer contents are lost if it is never
    ''' closed.
    ''' </summary>
    Public GtsHtm As System.IO.StreamWriter


    ''//　変数

    'ファイル名＆ディレクトリ名
    '' 送信用ディレクトリー群
    '' 送信箱・データー

    Public Const GCNS_KaigoD_DAT_NAME As String = "Kaigo_D.dat"
    ''' <summary>
    ''' These INI and DAT names are bare file names with no folder. Callers have to join them to a
    ''' directory, for example with GCNS_SEPERATE between folder and name.
    ''' </summary>
    Public Const GCNS_KaigoD_INI_NAME As String = "Kaigo_D.ini"
    Public Const GCNS_INTERNET_INI_NAME As String = "Inet.ini"
    Public Const GCNS_CONVERT_INI_NAME As String = "Convert.ini"
    ''' <summary>
    ''' Three separate error-code tables share the errcode prefix, plain, _i and _api, and each is a
    ''' distinct file to look up.
    ''' </summary>
    Public Const GCNS_ERRCODE_DAT_NAME As String = "errcode.dat"
    Public Const GCNS_ERRCODE_I_DAT_NAME As String = "errcode_i.dat"
    Public Const GCNS_ERRCODE_API_DAT_NAME As String = "errcode_api.dat"

    Public Const GCNS_CLI_PRT_FILENAME_C As String = "cdensoj.ini"
    Public Const GCNS_KAIGO_D_S_INI As String = "kaigo_d_s.ini"


    ''' <summary>
    ''' The _D and _L constants come in parallel pairs that differ by a single letter, e.g.
    ''' skaigo90_d_v.ini against skaigo90_l_v.ini. Code that switches between the two variants has
    ''' to pick the matching member of each pair.
    ''' </summary>
    Public Const GCNS_SVR_VERSION_FILENAME_D As String = "skaigo90_d_v.ini"
    Public Const GCNS_MANUALKOUSEI_FILENAME_D As String = "kaigo90_d_mk.xml"
    Public Const GCNS_CLI_VERSION_FILENAME_D As String = "kaigo_d_v.ini"

    ' LAN
    Public Const GCNS_CLI_VERSION_FILENAME_L As String = "kaigo_l_v.ini"
    Public Const GCNS_SVR_VERSION_FILENAME_L As String = "skaigo90_l_v.ini"
    Public Const GCNS_MANUALKOUSEI_FILENAME_L As String = "kaigo90_l_mk.xml"
    Public Const GCNS_PGM_Kaigo_L = "Kaigo_L.exe"
    Public Const GCNS_SVR_VERSION_MANUAL_D As String = "skaigo90_d_m.xml"
    Public Const GCNS_SVR_VERSION_MANUAL_L As String = "skaigo90_l_m.xml"

    ''' <summary>
    ''' The name ends in the same text as GCNS_EXTENSION_CSV, so an extension test on ".csv" also
    ''' matches this test file.
    ''' </summary>
    Public Const GCNS_CONNECT_TEST_FILENAM As String = "KE99TEST.csv"


    '' 共通？？
    Public Const GCNS_FILE_ALL As String = "*.*"
    ''' <summary>
    ''' This form starts with a separator, so it can be appended to a path that has no trailing
    ''' backslash: "C:\A" &amp; "\..\" gives "C:\A\..\", which resolves to C:\. GCNS_CONNECTUP_DIR2
    ''' assumes the path already ends in "\".
    ''' </summary>
    Public Const GCNS_CONNECTUP_DIR As String = "\..\" '' 1階層上へ
    Public Const GCNS_CONNECTUP_DIR2 As String = "..\" '' 1階層上へ


    '' 処理用ディレクトリー群
    '' 文字
    Public Const GCNS_EQUAL As String = "="
    ''' <summary>
    ''' A backslash, the Windows path separator; field separation uses GCNS_COMMA instead.
    ''' </summary>
    Public Const GCNS_SEPERATE As String = "\"
    Public Const GCNS_COMMA As String = ","
    Public Const GCNS_SLASH As String = "/"
    ''' <summary>
    ''' Despite its name this is not a bare hyphen. It is a full-width space, a half-width space and
    ''' a full-width minus, the same three-character pattern as the GCNS_LSV_ marks, so it fills a
    ''' list cell the same way they do.
    ''' </summary>
    Public Const GCNS_HYPHEN As String = "　 －"
    Public Const GCNS_UNDERBAR As String = "_"
    ''' <summary>
    ''' Holds the same text as GCNS_CONNECTUP_DIR, but the two are separate constants and changing
    ''' one leaves the other as it is.
    ''' </summary>
    Public Const GCNS_CONNECTUP_FOLDER As String = "\..\" '' 1階層上
    Public Const GCNS_COLON As String = ":"


    '' ファイル名群

    '' CSV Err
    Public Const GCNS_FILE_CSVERR As String = "CsvErr.txt"

    '' 送信情報（テキスト）
    Public Const GCNS_FILE_TRANSMITINFOTXT As String = "TransmitInfo.txt"

    '' 送信情報（汎用さんしょう)
    Public Const GCNS_FILE_TRANSMITINFOXML As String = "TransmitInfo.xml"

    '' densoXSL
    Public Const GCNS_FILE_DENSOXSL As String = "Denso.xsl"

    ''' <summary>
    ''' The extension constants include the leading dot, while the GCNS_TYPE_ constants below do
    ''' not. So "a" &amp; GCNS_EXTENSION_LZH builds "a.lzh", and GCNS_TYPE_LZH matches only an
    ''' extension whose dot has already been removed.
    ''' </summary>
    Public Const GCNS_EXTENSION_DKN As String = ".dkn" '' koukoukai
    Public Const GCNS_EXTENSION_CSV As String = ".csv"
    Public Const GCNS_EXTENSION_LZH As String = ".lzh"
    Public Const GCNS_EXTENSION_TXT As String = ".txt"
    Public Const GCNS_EXTENSION_ZIP As String = ".zip"
    Public Const GCNS_EXTENSION_KCPS As String = ".kcps"

    Public Const GCNS_TYPE_LZH As String = "lzh"
    Public Const GCNS_TYPE_ZIP As String = "zip"
    Public Const GCNS_TYPE_CSV As String = "csv"

    '' 関連PGユニット名
    Public Const GCNS_APP_DIR_KAIGO_K As String = "Kaigo_K" '' 厚生局
    ''' <summary>
    ''' Same text as GCNS_DIR_Application further down; the two names are interchangeable in value
    ''' but independent to edit.
    ''' </summary>
    Public Const GCNS_EXE_DIR_NAME As String = "Application"

    '' 送信通知
    Public Const GCNS_BODY_PRNT_INFOR As String = "審査状況一覧の送付"


    '' - 文字値 - 主にINIファイルのやりとり
    Public Const GCNS_SCTION_LAST As String = "LAST"        '' section名
    Public Const GCNS_KEY_TRANSCEIVERLOG As String = "TRANSCEIVERLOG"
    Public Const GCNS_KEY_DEBUGLOG As String = "DEBUGLOG"
    Public Const GCNS_KEY_JIGYOSHO As String = "JIGYOSHO"
    Public Const GCNS_KEY_DENSONO As String = "DENSONO"
    Public Const GCNS_KEY_JIGYOSHO_BAN As String = "JIGYOSHO_BAN"
    Public Const GCNS_KEY_SILENTMODELOG As String = "SILENTMODELOG"


    Public Const GCNS_SCTION_POSITION As String = "POSITION" '' section名
    Public Const GCNS_KEY_TOP As String = "TOP"
    Public Const GCNS_KEY_LEFT As String = "LEFT"
    Public Const GCNS_KEY_WIDTH As String = "WIDTH"
    Public Const GCNS_KEY_HEIGHT As String = "HEIGHT"


    Public Const GCNS_SCTION_OPTION As String = "OPTION" '' section名
    Public Const GCNS_KEY_VENDOR As String = "VENDOR"


    Public Const GCNS_CFGKEY_PASS As String = "PASS"
    Public Const GCNS_CFGKEY_STARTUPRCV As String = "STARTUPRCV"
    Public Const GCNS_CFGKEY_AUTORCV As String = "AUTORCV"

    'ini file name
    Public Const GCNS_APP_NAME_BACKUP As String = "BACKUP" '' APP名 
    Public Const GCNS_KEY_NAME_BACKUPDATE As String = "BACKUPDATE"
    Public Const GCNS_KEY_NAME_MAXBACKUP As String = "MAXBACKUP"

    ''' <summary>
    ''' GCNS_SCTION_CONFIG further down holds the same "CONFIG" text, so both constants address one
    ''' section while they match.
    ''' </summary>
    Public Const GCNS_APP_NAME_CONFIG As String = "CONFIG"

    Public Const GCNS_KEY_NAME_REFINE As String = "REFINE"
    Public Const GCNS_KEY_NAME_AUTORCVINTERVAL As String = "AUTORCVINTERVAL"


    Public Const GCNS_SCTION_CONFIG As String = "CONFIG" '' SECTION名 
    ''' <summary>
    ''' The key name carries a V9 suffix, so a value stored under a key without that suffix is not
    ''' read through this constant.
    ''' </summary>
    Public Const GCNS_KEY_SERIALNO As String = "SerialNoV9"

    Public Const GCNS_KEY_DISPHPDATE As String = "DispHPDate"
    Public Const GCNS_KEY_NEWNOTIDATE As String = "NewNotiDate"


    ''' <summary>
    ''' These constants are key names only; the URLs, phone numbers and storage settings themselves
    ''' are read from the INI file at run time.
    ''' </summary>
    Public Const GCNS_SCTION_CONST As String = "CONST" '' section名
    Public Const GCNS_KEY_KAIGOHELPURL_IDX As String = "KaigoHelpURL_IDX"
    Public Const GCNS_KEY_KAIGOHELPURL_TOP As String = "KaigoHelpURL_TOP"
    Public Const GCNS_KEY_KAIGOHELPURL_FAQD As String = "KaigoHelpURL_FAQD"
    Public Const GCNS_KEY_KAIGOHELPURL_FAQL As String = "KaigoHelpURL_FAQL"
    Public Const GCNS_KEY_KAIGOSOFTURL As String = "KaigoSoftURL"
    Public Const GCNS_KEY_KAIGOURL_TOP As String = "KaigoURL_TOP"
    Public Const GCNS_KEY_KAIGOMASTERURL As String = "KaigoMasterURL"

    Public Const GCNS_KEY_TELNO As String = "TelNo"
    Public Const GCNS_KEY_FAXNO As String = "FaxNo"
    ''' <summary>
    ''' The key contains a hyphen, so it must be written exactly as "E-Mail" in the INI file.
    ''' </summary>
    Public Const GCNS_KEY_EMAIL As String = "E-Mail"

    Public Const GCNS_KEY_STORAGEURL As String = "StorageURL"
    Public Const GCNS_KEY_ACCOUNTNAME As String = "AccountName"
    Public Const GCNS_KEY_PUB_CONTAINERNAME As String = "Pub_containerName"

    Public Const GCNS_KEY_SERVERTIMEOUT As String = "ServerTimeout"
    Public Const GCNS_KEY_MAXEXECTIME As String = "MaximumExecutionTime"

    Public Const GCNS_APP_DIR_COMMON As String = "Common" '' Common
    ''' <summary>
    ''' The KDS_ INI names are bare names like those above, to be combined with a folder such as
    ''' GCNS_APP_DIR_COMMON.
    ''' </summary>
    Public Const GCNS_KDSCONST_INI_NAME As String = "KDS_Constant.ini"
    Public Const GCNS_KDSCONFG_INI_NAME As String = "KDS_Config.ini"
    Public Const GCNS_KDSBROWSER_INI_NAME As String = "KDS_Browser.ini"
    Public Const GCNS_KDSBROWSERCONFIG_INI_NAME As String = "KDS_BrowserConfig.ini"

    Public Const GCNS_SCTION_BROWSERSET As String = "Browser"
    Public Const GCNS_KEY_BROWSER As String = "Browser"
    Public Const GCNS_SCTION_CODENAME As String = "CodeName"

    Public Const GCNS_INI_CAPACITY As Integer = 1024

    '' - Duplicate Check values -

    '' 漢字
    Public Const GCNS_JP_RENGOKAI As String = "連合会"      ''<Sender> "国保連合会"?


    ''' <summary>
    ''' Folder names mix letter case, e.g. "kaigo" against "Kaigo_D" and "log" against "Log".
    ''' Windows paths are case-insensitive, so these still resolve to the same folders whatever the
    ''' case on disk.
    ''' </summary>
    Public Const GCNS_DIR_kaigo As String = "kaigo"
    Public Const GCNS_DIR_Application As String = "Application"
    Public Const GCNS_DIR_config As String = "config"

    Public Const GCNS_DIR_Datasend As String = "Datasend"
    Public Const GCNS_DIR_MailBox As String = "MailBox"
    Public Const GCNS_DIR_Datarcv As String = "Datarcv"
    Public Const GCNS_DIR_Before As String = "Before"
    Public Const GCNS_DIR_After As String = "After"
    Public Const GCNS_DIR_Data As String = "Data"
    Public Const GCNS_DIR_Delete As String = "Delete"
    Public Const GCNS_DIR_Trash As String = "Trash"
    Public Const GCNS_DIR_Contact As String = "Contact"
    ''' <summary>
    ''' The value ends in a lowercase p ("Contactp") even though the constant name uses a capital P.
    ''' </summary>
    Public Const GCNS_DIR_ContactP As String = "Contactp"
    Public Const GCNS_DIR_ContactPBody As String = "ContactpBody"
    Public Const GCNS_DIR_ContactPAttach As String = "ContactpAttach"
    Public Const GCNS_DIR_Result As String = "Result"
    Public Const GCNS_DIR_Exchange As String = "Exchange"
    Public Const GCNS_DIR_Document As String = "Document"
    Public Const GCNS_DIR_ContactBody As String = "ContactBody"
    Public Const GCNS_DIR_Attachment As String = "Attachment"
    Public Const GCNS_DIR_SendAttach As String = "SendAttach"
    Public Const GCNS_DIR_ResultAttach As String = "ResultAttach"
    Public Const GCNS_DIR_ContactAttach As String = "ContactAttach"
    Public Const GCNS_DIR_RegistAttach As String = "RegistAttach"
    Public Const GCNS_DIR_TestRegistAttach As String = "TestRegistAttach"
    Public Const GCNS_DIR_TestAttach As String = "TestAttach"
    Public Const GCNS_DIR_OLDMailBox As String = "OLDMailBox"
    Public Const GCNS_DIR_Log As String = "Log" '' SharedLogLan?
    Public Const GCNS_DIR_Download As String = "Download"
    Public Const GCNS_DIR_Temp As String = "Temp"
    Public Const GCNS_DIR_Temp_Print As String = "Temp_Print" '' [Common]
    Public Const GCNS_DIR_Check As String = "Check"
    Public Const GCNS_DIR_CheckLha As String = "CheckLha"
    Public Const GCNS_DIR_CheckLha2 As String = "CheckLha2"
    Public Const GCNS_DIR_guide As String = "guide" '' [Common]
    Public Const GCNS_DIR_html As String = "html"
    Public Const GCNS_DIR_html_i As String = "html_i"
    Public Const GCNS_DIR_Manual As String = "Manual"

#Region "Duplicate Check values"
    'Treenode 
    Public Const GCNS_NODE_SOSHINBAKO As String = "送信箱"
    ''' <summary>
    ''' Same text as GCNS_LSV_SOSHINMACHI, but a separate constant, so renaming the tree label does
    ''' not rename the list label.
    ''' </summary>
    Public Const GCNS_NODE_SOSHIMACHI As String = "送信待ち"
    Public Const GCNS_NODE_SOSHIKEKKA As String = "送信結果"
    Public Const GCNS_NODE_JUSHINBAKO As String = "受信箱"
    Public Const GCNS_NODE_SINSASIHARAI As String = "審査・支払"
    Public Const GCNS_NODE_RENRAKUBUSYO As String = "連絡文書"
    Public Const GCNS_NODE_PRINT As String = "印刷"
    Public Const GCNS_NODE_PROGRAM As String = "プログラム"
    Public Const GCNS_NODE_HOKENSYADAICHO As String = "保険者台帳"
    ''' <summary>
    ''' The tree node uses katakana ゴミ箱, while GCNS_LSV_TRASH uses hiragana ごみ箱. An ordinal string
    ''' comparison between the two returns not equal.
    ''' </summary>
    Public Const GCNS_NODE_GOMIBAKO As String = "ゴミ箱"
    'vet3
    Public Const GCNS_NODE_CANCELDATA As String = "送信結果（取消）"
    'vet3
#End Region
    ''''''''''''''''''''''  guide
    Public Const GCNS_GUIDE_USERID As String = "GDA00000.htm"
    ''' <summary>
    ''' Same code as the guide page above it plus a V before the extension, giving a second page for
    ''' the same topic.
    ''' </summary>
    Public Const GCNS_GUIDE_USERID_VEN As String = "GDA00000V.htm"
    'isdn
    Public Const GCNS_GUIDE_USERID_ISDN As String = "GDA00001.htm"
    'isdn
    'support
    Public Const GCNS_GUIDE_USERID_SUPPORT As String = "GDA00002.htm"
    'support
    Public Const GCNS_GUIDE_USERID_NOUSER As String = "GDA01000.htm"

    ''' <summary>
    ''' Guide page names follow a letter-plus-digits pattern: GDB pages go with the send-box nodes
    ''' and GDC pages with the receive-box nodes.
    ''' </summary>
    Public Const GCNS_GUIDE_SOSHINBAKO As String = "GDB00001.htm"
    Public Const GCNS_GUIDE_SOSHINMACHI As String = "GDB01001.htm"
    Public Const GCNS_GUIDE_SOSHINKEKKA As String = "GDB02001.htm"

    Public Const GCNS_GUIDE_JUSHINBAKO As String = "GDC00001.htm"
    'vet3
    Public Const GCNS_GUIDE_SHINSASHIHARAI As String = "GDC01001.htm"
    ''' <summary>
    ''' Nine digits before the extension, against eight on the other guide pages, so code that
    ''' builds these names from a fixed-width number cannot produce this one.
    ''' </summary>
    Public Const GCNS_GUIDE_SSSH_STATUS As String = "GDC010011.htm"
    'vet3
    Public Const GCNS_GUIDE_RENRAKUBUNSYO As String = "GDC02001.htm"
    Public Const GCNS_GUIDE_PROGRAM As String = "GDC03001.htm"
    Public Const GCNS_GUIDE_HOKENSHADAICHO As String = "GDC04001.htm"
    Public Const GCNS_GUIDE_PRINT As String = "GDC05001.htm"

    Public Const GCNS_GUIDE_TRASH As String = "GDZ00001.htm"

    '' --- ListView値 
    '' - Update ccheck values

#Region "Duplicate Check"
    ''' <summary>
    ''' Each mark is padded with a full-width space and a half-width space ahead of the symbol, so a
    ''' cell comparison must include that prefix, not just the symbol.
    ''' </summary>
    Public Const GCNS_LSV_CIRCLE As String = "　 ○"     'vet3
    Public Const GCNS_LSV_X As String = "　 ×"          'vet3
    Public Const GCNS_LSV_Triangle As String = "　 △"  'vet3
    Public Const GCNS_LSV_YAJIRUSI As String = "　 ↓"  'vet3

    Public Const GCNS_LSV_SOSHINMACHI As String = "送信待ち"
    Public Const GCNS_LSV_ARI As String = "有り"
    Public Const GCNS_LSV_KAKUNIN As String = "下枠参照"

    Public Const GCNS_LSV_TORIKESHI As String = "取消電文"                              'vet3
    Public Const GCNS_LSV_UPTORIKESHI As String = "上記電文取消"  'vet3
    Public Const GCNS_LSV_ERROR As String = "エラー"                                 'vet3
    Public Const GCNS_LSV_WAIT As String = "待ち"                                     'vet3

    Public Const GCNS_LSV_ERASESUCCESS As String = "取消完了"  'vet3
    Public Const GCNS_LSV_ERASEFAIL As String = "取消失敗"  'vet3
    Public Const GCNS_LSV_NORMALEND As String = "正常終了"  'vet3

    ' ゴミ箱
    Public Const GCNS_LSV_TRASH As String = "ごみ箱"
    ' 審査・支払状況
    Public Const GCNS_LSV_MISHORI As String = "未処理"
#Region "審査支払"
    'vet3
    Public Const GCNS_LSV_SHORIZUMI As String = "処理済"  'vet3
    ''' <summary>
    ''' The parentheses here are full-width, while GCNS_LSV_KENMEINASI uses half-width ones, so a
    ''' search for either kind finds only its own set.
    ''' </summary>
    Public Const GCNS_LSV_KANRYOU_GAITOUU As String = "完了（該当無）" 'vet3
    Public Const GCNS_LSV_KANRYOU_JYUSINZUMI As String = "完了（受信済）"  'vet3
    'vet3
#End Region


    '送信取消
    Public Const GCNS_LSV_ERASEREQUEST As String = "取消依頼"
    Public Const GCNS_LSV_ERASEING As String = "取消中"
    Public Const GCNS_LSV_KENMEINASI As String = "(件名なし)"

#End Region


    '' --- DataType
    '''' <Xif type="KMR10KR001" idx="IDX100">
    Public Const GCNS_TYPE_NORMAL As String = "Normal"
    Public Const GCNS_TYPE_DELETE As String = "Delete"

    '' --- Process
    Public Const GCNS_PROCESS_CREATE As String = "Create"
    Public Const GCNS_PROCESS_SEND As String = "Send"
    Public Const GCNS_PROCESS_END As String = "End"

    Public Const GCNS_XIF_SUCCESS As String = "Success"

    '' --- commom.vbより


#Region "Duplicate Check Value"
    ''' <summary>
    ''' Every header prefix ends in a colon and a space, so a value is appended directly:
    ''' GCNS_HEAD_TO &amp; "x" gives "To: x". A parser that strips the prefix must remove its full
    ''' length, 4 characters for "To: ".
    ''' </summary>
    Public Const GCNS_HEAD_TO As String = "To: "
    Public Const GCNS_HEAD_FROM As String = "From: "
    Public Const GCNS_HEAD_SUBJECT As String = "Subject: "
    Public Const GCNS_HEAD_X_IFAREA As String = "X-IFArea: "
    Public Const GCNS_HEAD_DATE As String = "Date: "

    ''' <summary>
    ''' Subjects are matched as exact text. The Transmit forms and the Test forms differ in their
    ''' first word, so a test accept never equals GCNS_SUBJECT_ACCEPT.
    ''' </summary>
    Public Const GCNS_SUBJECT_DATASEND As String = "Transmit DataSend"
    Public Const GCNS_SUBJECT_DELETE As String = "Transmit DataDelete" '' ?
    Public Const GCNS_SUBJECT_ACCEPT As String = "Transmit Accept"
    Public Const GCNS_SUBJECT_TESTACCEPT As String = "Test Accept"

    Public Const GCNS_SUBJECT_REGIST As String = "Transmit Regist" '' proto
    Public Const GCNS_SUBJECT_TESTREGIST As String = "Test Regist" '' proto
    Public Const GCNS_SUBJECT_DELETEREGIST As String = "Transmit DeleteRegist" '' ?

    Public Const GCNS_SUBJECT_RESULT As String = "Transmit Result"
    Public Const GCNS_SUBJECT_CONTACT As String = "Transmit Contact"
    Public Const GCNS_SUBJECT_EXCHANGE As String = "Transmit ExchangeInfo"


    '' Namespace と 名称

    Public Const GCNS_RESULT_721 As String = "介護保険審査決定増減表　　　　　　　　　　　　　　　　　　　　　　" '' Kaigo.Result.721
    '' 単位数内訳？
    Public Const GCNS_RESULT_731 As String = "介護保険審査増減単位数通知書　　　　　　　　　　　　　　　　　　　"
    ''' <summary>
    ''' The titles in this group are padded with trailing full-width spaces to one width of 33
    ''' full-width characters. For example, 742 has 31 characters of text plus 2 spaces, and 754 has
    ''' 30 plus 3. Comparing against a trimmed title therefore fails.
    ''' </summary>
    Public Const GCNS_RESULT_741 As String = "請求明細書・給付管理票返戻（保留）一覧表　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_751 As String = "介護給付費等支払決定額通知書　　　　　　　　　　　　　　　　　　　" 'フィードバックON
    Public Const GCNS_RESULT_752 As String = "介護給付費等支払決定額内訳書　　　　　　　　　　　　　　　　　　　" 'フィードバックON
    Public Const GCNS_RESULT_761 As String = "介護給付費過誤決定通知書　　　　　　　　　　　　　　　　　　　　　" 'フィードバックON
    Public Const GCNS_RESULT_762 As String = "介護給付費再審査決定通知書　　　　　　　　　　　　　　　　　　　　" 'フィードバックON
    Public Const GCNS_RESULT_832 As String = "サービス提供終了確認情報登録対象者一覧表　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_833 As String = "サービス提供終了確認者台帳情報　　　　　　　　　　　　　　　　　　"
    '総合事業経過措置Ｖ７
    Public Const GCNS_RESULT_722 As String = "介護予防・日常生活支援総合事業（経過措置）審査決定増減表　　　　　"
    ''' <summary>
    ''' The transitional-measure titles keep the same 33-character width: 722 has 28 characters of
    ''' text plus 5 spaces, and 763 has 29 plus 4.
    ''' </summary>
    Public Const GCNS_RESULT_742 As String = "介護予防・日常生活支援総合事業（経過措置）請求明細書返戻一覧表　　"
    Public Const GCNS_RESULT_754 As String = "介護予防・日常生活支援総合事業費（経過措置）支払決定額内訳書　　　"
    Public Const GCNS_RESULT_763 As String = "介護予防・日常生活支援総合事業費（経過措置）過誤決定通知書　　　　"
    '総合事業経過措置Ｖ７

    Public Const GCNS_RESULT_723 As String = "介護予防・日常生活支援総合事業審査決定増減表　　　　　　　　　　　"
    Public Const GCNS_RESULT_732 As String = "介護予防・日常生活支援総合事業審査増減単位数通知書　　　　　　　　" '' 単位数内訳？
    Public Const GCNS_RESULT_743 As String = "介護予防・日常生活支援総合事業請求明細書返戻（保留）一覧表　　　　"
    Public Const GCNS_RESULT_755 As String = "介護予防・日常生活支援総合事業費支払決定額内訳書　　　　　　　　　" ''フィードバックON
    Public Const GCNS_RESULT_764 As String = "介護予防・日常生活支援総合事業費過誤決定通知書　　　　　　　　　　"
    Public Const GCNS_RESULT_765 As String = "介護予防・日常生活支援総合事業費再審査決定通知書　　　　　　　　　" ''フィードバックON

    ''' <summary>
    ''' This group pads to a shorter fixed width than the 7xx titles, so titles from the two groups
    ''' do not line up against each other.
    ''' </summary>
    Public Const GCNS_RESULT_533 As String = "受給者情報更新結果　　　　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_543 As String = "保険者情報更新結果　　　　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_553 As String = "市町村固有情報更新結果　　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_534 As String = "受給者台帳　　　　　　　　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_544 As String = "保険者台帳　　　　　　　　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_554 As String = "市町村固有情報　　　　　　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_537 As String = "受給者情報突合結果　　　　　　　　　　　　　　　　"

    ''' <summary>
    ''' This title mixes a half-width space and "(" with a full-width "）". Any exact match has to
    ''' reproduce that mix, and it also shifts the character count the padding makes up.
    ''' </summary>
    Public Const GCNS_RESULT_171 As String = "介護給付費過誤決定通知書 (保険者分）　　　　　　　"
    Public Const GCNS_RESULT_172 As String = "介護給付費再審査決定通知書 (保険者分）　　　　　　"
    Public Const GCNS_RESULT_112 As String = "給付管理票情報　　　　　　　　　　　　　　　　　　" '' Kaigo.Data.112
    Public Const GCNS_RESULT_121 As String = "介護給付費資格照合表情報　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_151 As String = "介護給付費等請求額通知書　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_161 As String = "介護給付費等審査決定請求明細表　　　　　　　　　　"
    Public Const GCNS_RESULT_311 As String = "要介護認定期限到来者一覧表　　　　　　　　　　　　"
    Public Const GCNS_RESULT_211 As String = "償還連絡票　　　　　　　　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_221 As String = "償還払支給決定者一覧表　　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_222 As String = "償還払不支給決定者一覧表　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_231 As String = "振込依頼書 (償還）　　　　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_321 As String = "介護給付費通知一覧表　　　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_331 As String = "高額介護サービス費給付対象者一覧表　　　　　　　　"
    Public Const GCNS_RESULT_351 As String = "高額介護サービス費支給（不支給）決定者一覧表　　　"
    Public Const GCNS_RESULT_361 As String = "振込依頼書 (高額）　　　　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_393 As String = "振込者一覧表　　　　　　　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_394 As String = "振込不能者一覧表　　　　　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_3A1 As String = "主治医意見書料支払一覧表　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_5A3 As String = "共同処理用保険者情報更新結果　　　　　　　　　　　"
    Public Const GCNS_RESULT_5A4 As String = "共同処理用保険者情報　　　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_5C3 As String = "共同処理用受給者情報更新結果　　　　　　　　　　　"
    Public Const GCNS_RESULT_5C4 As String = "共同処理用受給者情報　　　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_421 As String = "被保険者証作成一覧表　　　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_431 As String = "被保険者証作成情報エラーリスト　　　　　　　　　　"
    Public Const GCNS_RESULT_451 As String = "保険料納付通知書等作成一覧表 (普通徴収者）　　　　"
    Public Const GCNS_RESULT_452 As String = "保険料納付通知書等作成一覧表 (特別徴収者）　　　　"
    Public Const GCNS_RESULT_432 As String = "第１号被保険者保険料徴収情報エラーリスト　　　　　"

    Public Const GCNS_RESULT_114 As String = "保険者保有給付実績更新結果　　　　　　　　　　　　"
    Public Const GCNS_RESULT_111 As String = "給付実績情報　　　　　　　　　　　　　　　　　　　"

    Public Const GCNS_RESULT_631 As String = "介護給付費等請求額通知書情報（公費負担者分）　　　"
    Public Const GCNS_RESULT_641 As String = "介護給付費公費受給者別一覧表情報　　　　　　　　　"
    Public Const GCNS_RESULT_651 As String = "介護給付費過誤決定通知書情報（公費負担者分）　　　"
    Public Const GCNS_RESULT_652 As String = "介護給付費再審査決定通知書情報（公費負担者分）　　"
    Public Const GCNS_RESULT_523 As String = "事業所情報更新結果情報　　　　　　　　　　　　　　"
    Public Const GCNS_RESULT_524 As String = "事業所台帳情報　　　　　　　　　　　　　　　　　　" ''Vet2

#End Region

#Region "Duplicate Check Value"
    '' - Duplicate Check values -
    ''''''''''''' コンソール
    'ClientSoft Runtimer
    Public Const GCNS_KAIGO_D As Integer = 1 '' C=1, L=2, LanVendor=3
    ''' <summary>
    ''' The two program kinds are told apart by these integers, 1 and 2.
    ''' </summary>
    Public Const GCNS_KAIGO_L As Integer = 2
    'LAN
    Public Const GCNS_DIR_KAIGO_D As String = "Kaigo_D"
    Public Const GCNS_DIR_KAIGO_L As String = "Kaigo_L"
    Public Const GCNS_DIR_KAIGO_D_TEMP As String = "Temp_Log"
    Public Const GCNS_DIR_KAIGO_D_log As String = "log"
    ''' <summary>
    ''' The value ends with an underscore, so it serves as a name prefix to which more text is
    ''' appended, not as a complete name.
    ''' </summary>
    Public Const GCNS_DIR_KAIGO_D_LOGZIP As String = "Kaigo_D_Log_"

    '制御部のレコード総数
    Public Const GCNS_CTLRECNO As Integer = 12
    'またはＫＥに統一されている
    Public Const GCNS_TESTB As String = "*TEST*"

    ''' <summary>
    ''' Like GCNS_CTLRECNO above, this is a fixed record count that callers compare against.
    ''' </summary>
    Public Const GCNS_DATARECNO As Integer = 3

    Public Const GCNS_GUIDE_NOMESSAGE As String = "表示項目はありません｡"

    ''' <summary>
    ''' Used as a custom numeric format, each 0 is a digit placeholder and the kanji are copied
    ''' literally. Formatting 12345678901234 gives "1234年56月78日90時12分34秒", and a shorter number is
    ''' zero-padded from the left, e.g. 123 gives "0000年00月00日00時01分23秒".
    ''' </summary>
    Public Const GCNS_DATE_FORMAT As String = "0000年00月00日00時00分00秒"
    ''' <summary>
    ''' A counter word meant to follow a number, e.g. 5 &amp; GCNS_KENSU gives "5件".
    ''' </summary>
    Public Const GCNS_KENSU As String = "件"

#End Region

#Region "Duplicate Check  Config Version"
    Public Const GCNS_RELEASE_TYPE_VENDOR As String = "Vendor"
#End Region

    Public Const GS_XORKey As String = "67256321"
    Public Const GS_AzrencKey As String = "13498726"
    ''' <summary>
    ''' The LCNS_ prefix differs from the GCNS_ constants, but it is still Public and visible
    ''' project-wide.
    ''' </summary>
    Public Const LCNS_INI_DATA_DefaultData As String = "DefaultData"

    ''' <summary>
    ''' Key names for the Version section; the values themselves come from the INI file.
    ''' </summary>
    Public Const GCNS_SCTION_VERSION As String = "Version"
    Public Const GCNS_KEY_FILE As String = "FILE"
    Public Const GCNS_KEY_NAME As String = "NAME"
    Public Const GCNS_KEY_URL As String = "URL"
    Public Const GCNS_KEY_ACKEY As String = "ACKEY"
    Public Const GCNS_KEY_PRICONT As String = "PRICONT"
    Public Const GCNS_KEY_ACTNAME As String = "ACTNAME"
    ' Kaigoソフトトップページ
    Public Const GCNS_KAIGOTOP_URL As String = "https://www.kokuho.or.jp/kaigosoft/index.html"

#Region " 基準年月 "

    ' 基準年月（ENDデータ名用）
    Public Const GCNS_Base_Date As DateTime = #1/1/2000 12:00:00 AM#

#End Region

#Region "iniファイルアクセッサ関数 Win32API宣言"
    ''' <summary>
    ''' The window handles are declared as Integer. hWndInsertAfter picks the z-order position, and
    ''' the flags decide which of x, y, cx and cy are honoured.
    ''' </summary>
    Public Declare Function SetWindowPos Lib "user32" _
                   (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, _
                    ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, _
                    ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    ''' <summary>
    ''' With SWP_NOSIZE Or SWP_NOMOVE, that is 1 Or 2 = 3, SetWindowPos ignores x, y, cx and cy and
    ''' changes only the window's z-order.
    ''' </summary>
    Public Const SWP_NOSIZE As Integer = &H1
    Public Const SWP_NOMOVE As Integer = &H2

    '' IE
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    ''' <summary>
    ''' Sleep blocks the calling thread for the given number of milliseconds. Sleep(1000) called on
    ''' the UI thread freezes the window for one second.
    ''' </summary>
    Public Declare Sub Sleep Lib "kernel32" Alias "Sleep" (ByVal dwMilliseconds As Integer) '' 1/1000
#End Region


    ''//　変数
#Region "  共通変数の定義  "


#End Region


    ' iniファイル操作関数は、KDS_Com_Ini.dllを参照
    ' 使用した場合、ロードされるiniファイルはKDS_Com_Ini::Init()で設定される（現状、OverRideは不要）

    Public dictSikibetu As Dictionary(Of String, String) = New Dictionary(Of String, String)

End Module
