''' <summary>
''' 列挙体
''' </summary>
Public Class Enums

    ''' <summary>
    ''' ダウンロード種別（プログラム更新・マニュアル更新に渡す）
    ''' </summary>
    Public Enum DlKind
        ''' <summary>
        ''' 介護伝送ソフト。
        ''' </summary>
        Kds = 8
    End Enum

End Class
