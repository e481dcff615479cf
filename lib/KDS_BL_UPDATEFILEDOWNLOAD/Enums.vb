''' <summary>
''' 列挙体
''' </summary>
Public Class Enums

    ''' <summary>
    ''' 業務種別
    ''' </summary>
    Public Enum BlKind
        ''' <summary>
        ''' 介護伝送ソフト（Kaigo_D）が渡す種別
        ''' </summary>
        Knz = 1
    End Enum

End Class
