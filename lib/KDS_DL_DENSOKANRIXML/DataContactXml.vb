''' <summary>
''' 連絡文書XML（DataContact.xml）
''' </summary>
Public Class DataContactXml
    Inherits DataXmlRootFile

    ''' <summary>
    ''' Both the root-file class and the record store below use this name, so they work on the same
    ''' DataContact.xml.
    ''' </summary>
    Friend Const FILE_NAME As String = "DataContact.xml"

    ''' <param name="sFolder">メールボックスのフォルダ名（利用者IDまたは事業所番号）</param>
    Public Sub New(ByVal sFolder As String)
        ' The file sits in the mailbox folder named by sFolder.
        MyBase.New(sFolder, FILE_NAME)
    End Sub

End Class

''' <summary>
''' 連絡文書
''' </summary>
Public Class DataContactXmlRenraku
    Inherits DataXmlStore(Of DataContactXmlRenrakuEntity)

    Public Sub New(ByVal sFolder As String)
        ' Works on the same file as DataContactXml, but it only sees elements whose name is this
        ' entity's record name.
        MyBase.New(sFolder, DataContactXml.FILE_NAME)
    End Sub

End Class

''' <summary>
''' 連絡文書のレコード
''' </summary>
Public Class DataContactXmlRenrakuEntity
    Inherits DataXmlEntity

    ''' <summary>
    ''' This is the only attribute item, so it is the key that Update matches on and that Clean
    ''' filters by.
    ''' </summary>
    Public Attr_No As New DataXmlItem("番号", CommonGlobalObject.XmlItemType.ATTRIBUTE)
    Public CTitle As New DataXmlItem("件名")
    Public CReceDate As New DataXmlItem("受信日時")
    Public CFileName As New DataXmlItem("ファイル名")
    Public CFilePath As New DataXmlItem("ファイルパス")
    Public CAttachFileFlg As New DataXmlItem("添付ファイル有無")
    Public MidokuFlg As New DataXmlItem("未読フラグ")
    ''' <summary>
    ''' The value "1" puts the record in the trash. SearchList with bDeleted False skips it, and
    ''' Clean can remove it.
    ''' </summary>
    Public DeleteFlag As New DataXmlItem(DataXmlFile.DELETE_FLAG)
    Public DeleteDate As New DataXmlItem("削除日時")

    Public Sub New()
        ' The element name of each contact record inside the file.
        MyBase.New("連絡文書")
    End Sub

End Class

''' <summary>
''' 連絡文書（印刷物）XML（DataContactP.xml）
''' </summary>
Public Class DataContactPXml
    Inherits DataXmlRootFile

    ''' <summary>
    ''' A separate file from DataContact.xml, which DataContactPXmlRenraku also uses.
    ''' </summary>
    Friend Const FILE_NAME As String = "DataContactP.xml"

    ''' <param name="sFolder">メールボックスのフォルダ名（利用者IDまたは事業所番号）</param>
    Public Sub New(ByVal sFolder As String)
        MyBase.New(sFolder, FILE_NAME)
    End Sub

End Class

''' <summary>
''' 連絡文書XML・連絡文書（印刷物）XMLのルート（利用者ID）
''' </summary>
Public Class DataContactPXmlEntity
    Inherits DataXmlRootEntity
End Class

''' <summary>
''' 連絡文書（印刷物：審査状況一覧の送付）
''' </summary>
Public Class DataContactPXmlRenraku
    Inherits DataXmlStore(Of DataContactPXmlRenrakuEntity)

    Public Sub New(ByVal sFolder As String)
        ' Reads and writes only this store's record elements inside DataContactP.xml.
        MyBase.New(sFolder, DataContactPXml.FILE_NAME)
    End Sub

End Class

''' <summary>
''' 連絡文書（印刷物）のレコード
''' </summary>
Public Class DataContactPXmlRenrakuEntity
    Inherits DataXmlEntity

    ''' <summary>
    ''' This is the only attribute item, so it is the key for Update and Clean.
    ''' </summary>
    Public Attr_No As New DataXmlItem("番号", CommonGlobalObject.XmlItemType.ATTRIBUTE)
    Public PTitle As New DataXmlItem("件名")
    Public PReceDate As New DataXmlItem("受信日時")
    Public PFileName As New DataXmlItem("ファイル名")
    Public PFilePath As New DataXmlItem("ファイルパス")
    Public PAttachFileFlg As New DataXmlItem("添付ファイル有無")
    Public MidokuFlg As New DataXmlItem("未読フラグ")
    Public DeleteFlag As New DataXmlItem(DataXmlFile.DELETE_FLAG)
    Public DeleteDate As New DataXmlItem("削除日時")

    Public Sub New()
        ' The element name of printed-matter records.
        MyBase.New("印刷物")
    End Sub

End Class
