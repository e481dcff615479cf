''' <summary>
''' 伝送請求APIの代替（stand-in）: 各APIの結果。呼出元が読む項目だけを持つ。
''' </summary>
Namespace ResultClass
    ''' <summary>各APIの結果に共通の項目</summary>
    Public MustInherit Class ApiResult
        Public result As [Enum].Result
        Public message As String = ""
        Public messageId As String = ""
    End Class

    ''' <summary>署名送信ステータス取得の結果</summary>
    Public Class ShomeiStatusResult
        Inherits ApiResult
        ''' <summary>請求ごとの状態</summary>
        Public seikyuInfoList As New List(Of SeikyuInfo)
    End Class

    ''' <summary>請求1件の状態</summary>
    Public Class SeikyuInfo
        ''' <summary>到達番号</summary>
        Public totatsuNo As String = ""
        ''' <summary>処理対象年月</summary>
        Public shoriTaishoNengetsu As String = ""
        ''' <summary>基本ステータスコード（5C01～5C12）</summary>
        Public kihonStatusCode As String = ""
        ''' <summary>従ステータスコード（0、1、2、9）</summary>
        Public subStatusCode As String = ""
        ''' <summary>様式エラーのメッセージID</summary>
        Public formErrorMessageId As String = ""
        ''' <summary>様式エラーのメッセージ</summary>
        Public formErrorMessage As String = ""
    End Class

    ''' <summary>署名送信点検結果取得の結果</summary>
    Public Class ShomeiTenkenResult
        Inherits ApiResult
        ''' <summary>点検結果ファイル（無ければNothing）</summary>
        Public tenkenKekka As Stream
        ''' <summary>点検結果ファイル名</summary>
        Public tenkenKekkaFileName As String = ""
    End Class

    ''' <summary>署名送信取消結果取得の結果</summary>
    Public Class ShomeiTorikeshiKekkaResult
        Inherits ApiResult
        ''' <summary>取消結果ファイル</summary>
        Public torikeshiKekkaInfoList As New List(Of TorikeshiKekkaInfo)
    End Class

    ''' <summary>取消結果ファイル1件</summary>
    Public Class TorikeshiKekkaInfo
        ''' <summary>ファイル</summary>
        Public torikeshiKekka As Stream
        ''' <summary>ファイル名</summary>
        Public torikeshiKekkaFileName As String = ""
    End Class

    ''' <summary>通知文書一覧取得の結果</summary>
    Public Class TsuchiBunshoListResult
        Inherits ApiResult
        ''' <summary>通知文書</summary>
        Public tsuchiBunshoInfoList As New List(Of TsuchiBunshoInfo)
    End Class

    ''' <summary>通知文書1件</summary>
    Public Class TsuchiBunshoInfo
        ''' <summary>通知番号（桁数固定）</summary>
        Public tsuchiBunshoNo As String = ""
        ''' <summary>処理対象年月</summary>
        Public shoriTaishoNengetsu As String = ""
    End Class

    ''' <summary>通知文書ファイルダウンロードの結果</summary>
    Public Class TsuchiBunshoFileResult
        Inherits ApiResult
        ''' <summary>通知文書をまとめたファイル（無ければNothing）</summary>
        Public tsuchiBunshoFile As Stream
        ''' <summary>ファイル名</summary>
        Public tsuchiBunshoFileName As String = ""
    End Class

    ''' <summary>お知らせ情報一覧取得の結果</summary>
    Public Class OshiraseInfoResult
        Inherits ApiResult
        ''' <summary>お知らせ</summary>
        Public oshiraseInfoList As New List(Of OshiraseInfo)
    End Class

    ''' <summary>お知らせ1件</summary>
    Public Class OshiraseInfo
        ''' <summary>お知らせ番号</summary>
        Public oshiraseNo As String = ""
        ''' <summary>件名</summary>
        Public title As String = ""
        ''' <summary>本文</summary>
        Public oshiraseNaiyo As String = ""
        ''' <summary>表示用更新日時</summary>
        Public updateTimeForDisplay As DateTime
        ''' <summary>送信先事業所番号（空なら利用者あて）</summary>
        Public soshinSakiJigyoshoNo As String = ""
        ''' <summary>既読</summary>
        Public kidokuFlag As Boolean
        ''' <summary>添付ファイル</summary>
        Public tempFileInfoList As New List(Of TempFileInfo)
    End Class

    ''' <summary>お知らせの添付ファイル1件</summary>
    Public Class TempFileInfo
        ''' <summary>ファイル番号</summary>
        Public fileNo As Integer
        ''' <summary>ファイル名</summary>
        Public fileName As String = ""
    End Class

    ''' <summary>お知らせ添付ファイルダウンロードの結果</summary>
    Public Class OshiraseTempFileResult
        Inherits ApiResult
        ''' <summary>添付ファイル（無ければNothing）</summary>
        Public tempFile As Stream
    End Class

    ''' <summary>お知らせ既読情報更新の結果</summary>
    Public Class OshiraseKidokuResult
        Inherits ApiResult
    End Class

    ''' <summary>復号の結果</summary>
    Public Class FukugoResult
        Inherits ApiResult
    End Class

    ''' <summary>署名送信（請求ファイルの送信）の結果</summary>
    Public Class ShomeiSoshinResult
        Inherits ApiResult
        ''' <summary>到達番号</summary>
        Public totatsuNo As String = ""
    End Class

    ''' <summary>署名送信取消（取消依頼）の結果</summary>
    Public Class ShomeiSoshinTorikeshiResult
        Inherits ApiResult
    End Class

End Namespace
