' Opens the page of a PDF operating manual that matches a key. The key is looked up in
' kaigo100_d_mk.xml, in the Manual folder one level above the startup folder. That file maps each
' マニュアル element's キー attribute to a file name and a page number, which go to ManualDao.ManualOpen.
' An unknown key gives ED6011, a failed open shows the DAO's own error, and exceptions give
' ED9991.
Imports System.Windows.Forms
Imports KDS_DL_MANUAL
Imports KDS_DL_RESULTINFO
Imports System.Xml

'**********************************************************************
''' <summary>
''' Kaigo_D.FDA02003Manager（操作マニュアル）
''' </summary>
''' <remarks>
''' 操作マニュアル(Manager)
''' </remarks>
'**********************************************************************
Public Class FDA02003Manager


    '********************************************************************************
    'マニュアルを開く
    '********************************************************************************
    Public Sub Gsub_ManualOpen(ByVal strManualKey As String)

        Try

            'マニュアル定義ファイルのパス
            Dim st_ManualPath As String = Application.StartupPath + "\..\Manual\kaigo100_d_mk.xml"

            Dim xmlDoc As XmlDocument = New XmlDocument
            xmlDoc.Load(st_ManualPath)

            ' The key is placed in the XPath between single quotes. When several elements match,
            ' only the first file name and page are used.
            Dim manualFileName As XmlNodeList = xmlDoc.SelectNodes("//マニュアル[@キー='" + strManualKey + "']/ファイル名")       'ファイル名
            Dim manualPage As XmlNodeList = xmlDoc.SelectNodes("//マニュアル[@キー='" + strManualKey + "']/ページ番号")           'ページ番号

            If manualFileName.Count <> 0 Then
                'DAO定義
                Dim daoManual As New ManualDao

                '結果を受取る
                Dim ensResult As New DataSourceResultInfoEntity

                ' The PDF name is resolved in the same Manual folder as the definition file.
                Dim strManualFileName As String = Application.StartupPath + "\..\Manual\" + manualFileName(0).InnerXml
                Dim intManualPage As Integer

                ' An empty page number means page 1. Otherwise the text is converted with CInt,
                ' and a non-numeric value throws into the Catch.
                If String.IsNullOrEmpty(manualPage(0).InnerXml) Then
                    intManualPage = 1
                Else
                    intManualPage = CInt(manualPage.Item(0).InnerXml)
                End If

                'マニュアルを開く処理を行う
                ensResult = daoManual.ManualOpen(strManualFileName, intManualPage)

                'エラーの場合はダイアログを表示する
                If ensResult.Result = False Then
                    Call GFnc_Message(ensResult.ErrorCode, ensResult.ErrorMessage, MessageBoxDefaultButton.Button1)
                End If
            Else
                Call GFnc_Message("ED6011", "マニュアルPDFファイルが見つかりません。" & ControlChars.CrLf &
                                  ControlChars.CrLf &
                                  "[ツール]メニューの[マニュアル更新]を実行してください。", MessageBoxDefaultButton.Button1)
            End If

        Catch ex As Exception
            Call GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" & ControlChars.CrLf &
                              "伝送通信ソフトを終了し、再度実施してください。" & ControlChars.CrLf & ControlChars.CrLf &
                              ex.ToString, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

End Class
