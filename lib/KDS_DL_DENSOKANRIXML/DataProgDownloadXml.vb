''' <summary>
''' プログラムダウンロードXML（DATA_PROG_DOWNLOAD.xml）のプログラム
''' </summary>
Public Class DataProgDownloadXmlProg
    Inherits DataXmlFile

    Private Const RECORD_NAME As String = "プログラム"
    ''' <summary>
    ''' The attribute that Clean uses as its key for program records.
    ''' </summary>
    Private Const KEY_NAME As String = "ファイル名"

    ''' <param name="sFolder">メールボックスのフォルダ名（利用者IDまたは事業所番号）</param>
    Public Sub New(ByVal sFolder As String)
        MyBase.New(sFolder, CommonGlobalObject.DATA_PROG_DOWNLOAD_XML_FILE)
    End Sub

    ''' <summary>
    ''' ゴミ箱から削除する
    ''' </summary>
    ''' <param name="sFileName">ファイル名（空ならゴミ箱の全件）</param>
    Public Sub Clean(ByVal sFileName As String)
        ' An empty file name leaves the key unfiltered, so every program record in the trash is
        ' removed.
        CleanRecords(RECORD_NAME, {KEY_NAME}, {sFileName})
    End Sub

End Class
