Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports System.Xml
Imports KDS_DL_COMMONLOG

''' <summary>
''' マニュアル更新（マニュアルPDFのダウンロード）
''' </summary>
''' <remarks>
''' ダウンロード元は定数ファイル（..\..\Common\KDS_Constant.ini）[CONST] の StorageURL と Pub_containerName
''' （StorageURL/Pub_containerName/ファイル名）。サーバのマニュアル構成ファイルの
''' マニュアル/ファイル名 に書かれたPDFを ..\Manual にダウンロードし、最後に構成ファイルを置き換える
''' （マニュアルを開く処理は ..\Manual\kaigo100_d_mk.xml のキーからPDFとページを引く）。
''' </remarks>
Public Class ManualDownloadManager

    ''' <summary>マニュアル構成ファイル名</summary>
    Private Const MANUALKOUSEI_FILENAME As String = "kaigo100_d_mk.xml"

    ''' <summary>
    ''' マニュアル構成ファイルとマニュアルPDFを ..\Manual にダウンロードする
    ''' </summary>
    ''' <param name="blKind">業務種別</param>
    ''' <param name="dlKind">ダウンロード種別（介護伝送ソフトのファイルを使う）</param>
    ''' <returns>1:ダウンロードした、-1:エラー（ログ出力済）</returns>
    Public Function ManualDownload(ByVal blKind As Enums.BlKind,
                                   ByVal dlKind As KDS_DL_MANUAL.Enums.DlKind) As Integer

        ' cmCommon supplies the ini lookups and also the software type that chooses the error
        ' route.
        Dim cmCommon As New CommonManager
        Dim cmLog As New CommonLogManager

        Try
            ''ダウンロード元URL
            Dim sConstIni As String = Path.Combine(Path.GetFullPath(Path.Combine(Application.StartupPath, "..\..\")), "Common", "KDS_Constant.ini")
            ' A trailing slash is trimmed from StorageURL before one is added, so StorageURL "A/"
            ' or "A" with container "B" both give the base "A/B/". Every download URL is this base
            ' plus a file name.
            Dim sUrl As String = cmCommon.ProfileGet("CONST", "StorageURL", "", sConstIni).TrimEnd("/"c) & "/" &
                                 cmCommon.ProfileGet("CONST", "Pub_containerName", "", sConstIni) & "/"

            Dim sManualPath As String = Path.Combine(CommonGlobalObject.PATH_KAIGO_D, "Manual")
            ' CreateDirectory does nothing when the folder already exists.
            Directory.CreateDirectory(sManualPath)

            Using wc As New WebClient
                ''マニュアル構成ファイル取得
                Dim bKousei As Byte() = wc.DownloadData(sUrl & MANUALKOUSEI_FILENAME)
                Dim xmlDoc As New XmlDocument
                xmlDoc.Load(New MemoryStream(bKousei))

                ''マニュアルPDF取得（複数のキーが同じPDFを指す場合は1回だけ）
                Dim lstFileName As New List(Of String)
                For Each node As XmlNode In xmlDoc.SelectNodes("//マニュアル/ファイル名")
                    ' The list filters repeated names, so a PDF named by several entries is
                    ' fetched once and saved under the same name it has on the server.
                    If Not lstFileName.Contains(node.InnerXml) Then
                        lstFileName.Add(node.InnerXml)
                        wc.DownloadFile(sUrl & node.InnerXml, Path.Combine(sManualPath, node.InnerXml))
                    End If
                Next

                ''マニュアル構成ファイルを置き換え
                File.WriteAllBytes(Path.Combine(sManualPath, MANUALKOUSEI_FILENAME), bKousei)
            End Using

            Return 1

        Catch ex As Exception
            ' No error escapes this method: it is logged for types 1 and 2, or shown otherwise,
            ' and -1 is returned.
            Select Case cmCommon.SoftSbtGet()
                Case 1 : cmLog.OutputLog(1, ex, "") '介護伝送ソフト利用者の場合、エラーログ出力(スタンドアローン)
                Case 2 : cmLog.OutputLog(2, ex, "") 'ASP利用者の場合、エラーログ出力(ASP)
                Case Else : MDZ99999.GFnc_MessageFromDLL("EC9991",
                                    "アプリケーションでエラーが発生しました。" & vbCrLf &
                                    "伝送通信ソフトを終了し、再度実施してください。" & vbCrLf & vbCrLf &
                                    ex.ToString(), MessageBoxDefaultButton.Button1) '上記以外の場合、メッセージ表示
            End Select
            Return -1
        End Try

    End Function

End Class
