''' <summary>
''' 処理結果情報（データソース層の戻り値）
''' </summary>
Public Class DataSourceResultInfoEntity

    ''' <summary>正常終了ならTrue</summary>
    Public Result As Boolean

    ''' <summary>エラーコード</summary>
    Public ErrorCode As String = ""

    ''' <summary>エラーメッセージ</summary>
    Public ErrorMessage As String = ""

End Class
