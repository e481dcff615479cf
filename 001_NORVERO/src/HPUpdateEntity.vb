Imports KDS_DL_RESULTINFO

''' <summary>
''' Adds HPUpdateTime, which is set only when Result is True.
''' </summary>
Public Class HPUpdateEntity
    Inherits DataSourceResultInfoEntity

    ''' <summary>
    ''' HP更新日時
    ''' </summary>
    ''' <remarks></remarks>
    Public HPUpdateTime As DateTime
End Class
