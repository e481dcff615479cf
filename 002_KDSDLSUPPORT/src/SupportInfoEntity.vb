''' <summary>
''' Support details for display. SerialNo is copied from SerialNoGet and the contacts come from
''' KDS_Constant.ini. Kaigo_D_Version and Kaigo_L_Version hold "major.minor.inner" strings, or ""
''' when the product key is absent. Kaigo_D_Version_API holds the zero-padded form with a "-0"/"-1"
''' suffix.
''' </summary>
Public Class SupportInfoEntity
    Inherits SerialNoEntity

    ''' <summary>電話番号</summary>
    ''' <remarks></remarks>
    Public Tel As String

    ''' <summary>FAX番号</summary>
    ''' <remarks></remarks>
    Public Fax As String

    ''' <summary>E-Mail</summary>
    ''' <remarks></remarks>
    Public Email As String

    ''' <summary>OS</summary>
    ''' <remarks></remarks>
    Public OS As String

    ''' <summary>サービスパック</summary>
    ''' <remarks></remarks>
    Public ServicePack As String

    ''' <summary>ブラウザ情報</summary>
    ''' <remarks></remarks>
    Public BrowserInfo As String

    ''' <summary>Kaigo_D Version</summary>
    ''' <remarks></remarks>
    Public Kaigo_D_Version As String

    ''' <summary>Kaigo_L Version</summary>
    ''' <remarks></remarks>
    Public Kaigo_L_Version As String

    ''' <summary>HP(ソフトウエア)</summary>
    ''' <remarks></remarks>
    Public SoftwareHPAdress As String

    ''' <summary>HP(マスタ)</summary>
    ''' <remarks></remarks>
    Public MasterHPAdress As String

    ''' <summary>HP(介護情報ヘルプ)</summary>
    ''' <remarks></remarks>
    Public KaigoTOPAdress As String

    ''' <summary>Kaigo_D API Version</summary>
    ''' <remarks></remarks>
    Public Kaigo_D_Version_API As String

End Class
