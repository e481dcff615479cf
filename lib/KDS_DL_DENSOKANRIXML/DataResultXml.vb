''' <summary>
''' 結果管理XML（DataResult.xml）：通知文書、審査・支払通知、ステータス管理
''' </summary>
Public Class DataResultXml
    Inherits DataXmlRootFile

    ''' <summary>
    ''' One file holds three kinds of record: notice, review/payment and status. Each kind is
    ''' reached through its own store, and all of them use this name.
    ''' </summary>
    Friend Const FILE_NAME As String = "DataResult.xml"

    ''' <param name="sFolder">メールボックスのフォルダ名（利用者IDまたは事業所番号）</param>
    Public Sub New(ByVal sFolder As String)
        MyBase.New(sFolder, FILE_NAME)
    End Sub

End Class

''' <summary>
''' 結果管理XMLのルート（利用者ID）
''' </summary>
Public Class DataResultXmlEntity
    Inherits DataXmlRootEntity
End Class

''' <summary>
''' 通知文書（受信済みの最新通知番号。1件だけ）
''' </summary>
Public Class DataResultXmlTutiBunsyo
    Inherits DataXmlStore(Of DataResultXmlTutiBunsyoEntity)

    Public Sub New(ByVal sFolder As String)
        ' Sees only the notice records in DataResult.xml.
        MyBase.New(sFolder, DataResultXml.FILE_NAME)
    End Sub

End Class

''' <summary>
''' 通知文書のレコード
''' </summary>
Public Class DataResultXmlTutiBunsyoEntity
    Inherits DataXmlEntity

    ''' <summary>
    ''' This entity has no attribute items, so Update matches the first notice record and overwrites
    ''' it, or adds one if there is none. This is what keeps a single notice record.
    ''' </summary>
    Public NewNoticeNo As New DataXmlItem("最新通知番号")

    Public Sub New()
        MyBase.New("通知文書")
    End Sub

End Class

''' <summary>
''' 審査・支払通知
''' </summary>
Public Class DataResultXmlSinsaShiharai
    Inherits DataXmlStore(Of DataResultXmlSinsaShiharaiEntity)

    Public Sub New(ByVal sFolder As String)
        MyBase.New(sFolder, DataResultXml.FILE_NAME)
    End Sub

End Class

''' <summary>
''' 審査・支払通知のレコード
''' </summary>
Public Class DataResultXmlSinsaShiharaiEntity
    Inherits DataXmlEntity

    ''' <summary>
    ''' The notice number and the review month are both attribute items. Update needs both to match,
    ''' and Clean takes their values in this order.
    ''' </summary>
    Public Attr_No As New DataXmlItem("通知番号", CommonGlobalObject.XmlItemType.ATTRIBUTE)
    Public Attr_YearMon As New DataXmlItem("審査年月", CommonGlobalObject.XmlItemType.ATTRIBUTE)
    Public ReceDate As New DataXmlItem("受信日時")
    Public FileName As New DataXmlItem("ファイル名")
    Public FilePath As New DataXmlItem("ファイルパス")
    Public ReceCount As New DataXmlItem("受信件数")
    Public MidokuFlg As New DataXmlItem("未読フラグ")
    Public DeleteFlag As New DataXmlItem(DataXmlFile.DELETE_FLAG)
    Public DeleteDate As New DataXmlItem("削除日時")
    ''' <summary>
    ''' A child list, written as repeated 添付ファイル elements inside the record and filled back in by
    ''' ReadFrom.
    ''' </summary>
    Public AttachFileList As New List(Of DataResultXmlAttachFileEntity)

    Public Sub New()
        MyBase.New("審査支払通知")
    End Sub

End Class

''' <summary>
''' 審査・支払通知の添付ファイル（種別ごとの件数）
''' </summary>
Public Class DataResultXmlAttachFileEntity
    Inherits DataXmlEntity

    ''' <summary>
    ''' A child record has only plain elements, so it has no key of its own.
    ''' </summary>
    Public DataKind As New DataXmlItem("種別")
    Public AttachFileCount As New DataXmlItem("件数")

    Public Sub New()
        MyBase.New("添付ファイル")
    End Sub

End Class

''' <summary>
''' ステータス管理（審査年月ごとの状況）
''' </summary>
Public Class DataResultXmlStatusKanri
    Inherits DataXmlStore(Of DataResultXmlStatusKanriEntity)

    Public Sub New(ByVal sFolder As String)
        MyBase.New(sFolder, DataResultXml.FILE_NAME)
    End Sub

End Class

''' <summary>
''' ステータス管理のレコード
''' </summary>
Public Class DataResultXmlStatusKanriEntity
    Inherits DataXmlEntity

    ''' <summary>
    ''' The review month is the only key, so Update keeps one status record per month.
    ''' </summary>
    Public Attr_YearMon As New DataXmlItem("審査年月", CommonGlobalObject.XmlItemType.ATTRIBUTE)
    Public StatusLevel As New DataXmlItem("ステータスレベル")
    Public SsResult As New DataXmlItem("審査結果")
    Public PayNotice As New DataXmlItem("支払通知")

    Public Sub New()
        ' The element name of status records.
        MyBase.New("ステータス管理")
    End Sub

End Class
