''' <summary>
''' 送信管理XML（DataSend.xml）：送信データと取消データ
''' </summary>
Public Class DataSendXml
    Inherits DataXmlRootFile

    ''' <summary>
    ''' Holds both send and cancel records. The two stores below use this name, and each tells its
    ''' records apart by element name.
    ''' </summary>
    Friend Const FILE_NAME As String = "DataSend.xml"

    ''' <param name="sFolder">メールボックスのフォルダ名（利用者IDまたは事業所番号）</param>
    Public Sub New(ByVal sFolder As String)
        MyBase.New(sFolder, FILE_NAME)
    End Sub

End Class

''' <summary>
''' 送信管理XMLのルート（利用者ID）
''' </summary>
Public Class DataSendXmlEntity
    Inherits DataXmlRootEntity
End Class

''' <summary>
''' 送信データ（送信結果）
''' </summary>
Public Class DataSendXmlSendData
    Inherits DataXmlStore(Of DataSendXmlSendDataEntity)

    Public Sub New(ByVal sFolder As String)
        MyBase.New(sFolder, DataSendXml.FILE_NAME)
    End Sub

End Class

''' <summary>
''' 送信データのレコード
''' </summary>
Public Class DataSendXmlSendDataEntity
    Inherits DataXmlEntity

    ''' <summary>
    ''' The provisional arrival number is the only attribute, so it is the key that Update matches
    ''' and that Clean filters on.
    ''' </summary>
    Public KaritoutatuNo As New DataXmlItem("仮到達番号", CommonGlobalObject.XmlItemType.ATTRIBUTE)
    ''' <summary>
    ''' The user ID is an element, not an attribute, so SearchList can filter on it through
    ''' elemCondition, but it is not part of the key.
    ''' </summary>
    Public UserId As New DataXmlItem("ユーザID")
    Public ToutatuNo As New DataXmlItem("到達番号")
    Public SousinFileName As New DataXmlItem("送信ファイル名")
    Public SousinFilePath As New DataXmlItem("送信ファイルパス")
    Public CreateDate As New DataXmlItem("作成日時")
    Public SendDate As New DataXmlItem("送信日時")
    Public ToutatuDate As New DataXmlItem("到達日時")
    ''' <summary>
    ''' The state is a plain element, so the elemCondition of SearchList can filter on it.
    ''' </summary>
    Public Status As New DataXmlItem("状態")
    Public Toutatu As New DataXmlItem("到達")
    Public ToutatuMsgId As New DataXmlItem("到達メッセージID")
    Public ToutatuMsg As New DataXmlItem("到達メッセージ")
    Public Cancel As New DataXmlItem("取消")
    Public TenkenDate As New DataXmlItem("点検日時")
    Public TenkenResult As New DataXmlItem("点検結果")
    Public ErrCode As New DataXmlItem("エラーコード")
    Public GaibuChkResult As New DataXmlItem("外部チェック結果")
    Public YosikiChkResult As New DataXmlItem("様式チェック結果")
    Public TenkenReltFileName As New DataXmlItem("点検結果ファイル名")
    Public TenkenReltFilePath As New DataXmlItem("点検結果ファイルパス")
    Public Accept As New DataXmlItem("受付")
    Public CancelSendSeiriNo As New DataXmlItem("取消送信整理番号")
    Public MidokuFlg As New DataXmlItem("未読フラグ")
    ''' <summary>
    ''' Setting this to "1" moves the record to the trash. SearchList with bDeleted True then
    ''' returns it, and Clean can remove it.
    ''' </summary>
    Public DeleteFlag As New DataXmlItem(DataXmlFile.DELETE_FLAG)
    Public DeleteDate As New DataXmlItem("削除日時")

    Public Sub New()
        ' The element name that separates send records from cancel records in the same file.
        MyBase.New("送信データ")
    End Sub

End Class

''' <summary>
''' 取消データ（送信結果の取消）
''' </summary>
Public Class DataSendXmlCancelData
    Inherits DataXmlStore(Of DataSendXmlCancelDataEntity)

    Public Sub New(ByVal sFolder As String)
        MyBase.New(sFolder, DataSendXml.FILE_NAME)
    End Sub

End Class

''' <summary>
''' 取消データのレコード
''' </summary>
Public Class DataSendXmlCancelDataEntity
    Inherits DataXmlEntity

    ''' <summary>
    ''' Has the same attribute name as the send record's key, but it is matched only against 取消データ
    ''' elements, so keys of the two kinds never collide.
    ''' </summary>
    Public KaritoutatuNo As New DataXmlItem("仮到達番号", CommonGlobalObject.XmlItemType.ATTRIBUTE)
    Public UserId As New DataXmlItem("ユーザID")
    ''' <summary>
    ''' The arrival number of the send record being cancelled, stored as a plain element.
    ''' </summary>
    Public CancelObjToutatuNo As New DataXmlItem("取消対象の到達番号")
    Public CCreateDate As New DataXmlItem("作成日時")
    Public CSendDate As New DataXmlItem("送信日時")
    Public CToutatu As New DataXmlItem("到達")
    Public CMsgId As New DataXmlItem("メッセージID")
    Public CMsg As New DataXmlItem("メッセージ")
    Public CStatus As New DataXmlItem("状態")
    Public CAccept As New DataXmlItem("受付")
    Public CancelAcceptDate As New DataXmlItem("取消受付日時")
    Public CErrCode As New DataXmlItem("エラーコード")
    Public CMidokuFlg As New DataXmlItem("未読フラグ")
    ''' <summary>
    ''' The field name has a C prefix, but the XML name is the same DELETE_FLAG element, so the
    ''' trash works the same way for both kinds.
    ''' </summary>
    Public CDeleteFlag As New DataXmlItem(DataXmlFile.DELETE_FLAG)
    Public CDeleteDate As New DataXmlItem("削除日時")
    ''' <summary>取消（一覧で伝送の行と同じく参照される。取消データでは空）</summary>
    Public Cancel As New DataXmlItem("取消")

    Public Sub New()
        ' The element name of cancel records.
        MyBase.New("取消データ")
    End Sub

End Class
