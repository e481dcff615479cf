''' <summary>
''' Result entity that carries the serial number alongside the inherited result and error fields.
''' </summary>
Public Class SerialNoEntity
    Inherits KDS_DL_RESULTINFO.DataSourceResultInfoEntity

    ''' <summary>シリアルNo</summary>
    ''' <remarks></remarks>
    Public SerialNo As String

End Class
