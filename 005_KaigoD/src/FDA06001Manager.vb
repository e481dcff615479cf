' Opens the operating-manual page mapped to a key, with the same steps as FDA02003Manager. It
' reads the key's file name and page from kaigo100_d_mk.xml under ..\Manual and passes them to
' ManualDao.ManualOpen. An unmatched key shows ED6011, a DAO failure shows the DAO's error code
' and text, and any exception shows ED9991.
Imports System.Windows.Forms
Imports KDS_DL_MANUAL
Imports KDS_DL_RESULTINFO
Imports System.Xml

'**********************************************************************
''' <summary>
''' Kaigo_D.FDA06001Manager（操作マニュアル）
''' </summary>
''' <remarks>
''' 操作マニュアル(Manager)
''' </remarks>
'**********************************************************************
Public Class FDA06001Manager


    '********************************************************************************
    'マニュアルを開く
    '********************************************************************************
    Public Sub Gsub_ManualOpen(ByVal strManualKey As String)

        Try

            'マニュアル定義ファイルのパス
            Dim st_ManualPath As String = Application.StartupPath + "\..\Manual\kaigo100_d_mk.xml"

            Dim xmlDoc As XmlDocument = New XmlDocument
            xmlDoc.Load(st_ManualPath)

            ' Both queries select children of マニュアル elements whose キー attribute equals the key;
            ' only item 0 of each list is read.
            Dim manualFileName As XmlNodeList = xmlDoc.SelectNodes("//マニュアル[@キー='" + strManualKey + "']/ファイル名")       'ファイル名
            Dim manualPage As XmlNodeList = xmlDoc.SelectNodes("//マニュアル[@キー='" + strManualKey + "']/ページ番号")           'ページ番号

            If manualFileName.Count <> 0 Then
                'DAO定義
                Dim daoManual As New ManualDao

                '結果を受取る
                Dim ensResult As New DataSourceResultInfoEntity

                ' The file name found is combined with the startup-relative Manual folder, so the
                ' PDF sits next to the definition file.
                Dim strManualFileName As String = Application.StartupPath + "\..\Manual\" + manualFileName(0).InnerXml
                Dim intManualPage As Integer

                ' A blank page number defaults to 1. Otherwise CInt converts the text, and text
                ' that is not a number throws and ends in the Catch.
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
