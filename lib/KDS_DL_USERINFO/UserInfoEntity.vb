''' <summary>
''' 利用者情報（config\の利用者ファイル1件、代理人は事業所ごとに1件）
''' </summary>
Public Class UserInfoEntity

    ''' <summary>利用者ID</summary>
    Public Property UserID As String = ""

    ''' <summary>事業所番号</summary>
    Public Property JigyosyoNo As String = ""

    ''' <summary>都道府県番号</summary>
    Public Property TodofukenNo As String = ""

    ''' <summary>パスワード</summary>
    Public Property Password As String = ""

    ''' <summary>起動時受信</summary>
    Public Property StartupRcv As Boolean

    ''' <summary>自動受信</summary>
    Public Property AutoRcv As Boolean

End Class
