''' <summary>
''' 列挙体
''' </summary>
Public Class Enums

    ''' <summary>
    ''' 業務種別
    ''' </summary>
    Public Enum BlKind
        ''' <summary>
        ''' 介護伝送ソフト（Kaigo_D）が渡す種別（FDA01001.9 は同じ値を 1 と書いて渡す）
        ''' </summary>
        Knz = 1
    End Enum

End Class
