''' <summary>
''' 伝送請求APIの代替（stand-in）: 処理結果の区分。
''' </summary>
Namespace [Enum]

    Public Enum Result
        Success
        Warning
        FatalError
    End Enum

End Namespace
