' Both public functions locate KDS_Constant.ini in a Common folder two levels above the
' application's startup folder, read a URL from its CONST section, and report their outcome
' through a result entity whose Result stays False until the last step succeeds. NotificationOpen
' opens the URL in the browser that MDZ88888.GFnc_Browser reports, while HPUpdateDateGet fetches
' the page and returns its Last-Modified time. The two share no state and need no call order,
' since each builds its own CommonManager and CommonLogManager. Any exception becomes an error
' code plus a message, and is then either logged or shown in a dialog, depending on SoftSbtGet.
Imports KDS_DL_RESULTINFO
Imports KDS_DL_COMMON
Imports KDS_DL_COMMONLOG
Imports System.Net
Imports System.Windows.Forms

Public Class NotificationDao

    ''' <summary>
    ''' お知らせ表示処理
    ''' </summary>
    ''' <returns>処理結果格納フィールド</returns>
    ''' <remarks></remarks>
    Public Function NotificationOpen() As DataSourceResultInfoEntity

        '返却用エンティティ生成
        Dim ret As New DataSourceResultInfoEntity

        '正常終了判断フラグをFalseにする
        ret.Result = False

        ' Receives the URL stored under KaigoHelpURL_IDX; the empty default is used when the key
        ' is missing.
        Dim iniInfo As String = ""
        Dim strFilePath As String = ""

        ' Created up front but started only when a specific browser path, not the default-browser
        ' marker, comes back.
        Dim ps As New System.Diagnostics.Process()

        Dim cmMg As New CommonManager
        Dim cmLogMg As New CommonLogManager

        ' Declared outside the Try so the Catch can name the browser; if the failure happens
        ' before assignment it stays empty, which leads the Catch to the generic message.
        Dim BrowzerPath As String = ""

        Try

            '●ファイルパス取得
            '定数ファイル保存場所を示す文字列を連結
            strFilePath = IO.Path.GetFullPath(IO.Path.Combine(Application.StartupPath, "..\..\"))
            ' For example, a startup path of C:\App\bin\Release normalises to C:\App\, so the file
            ' is C:\App\Common\KDS_Constant.ini.
            strFilePath = IO.Path.Combine(strFilePath, "Common")
            strFilePath = IO.Path.Combine(strFilePath, "KDS_Constant.ini")
            'ファイル存在チェック
            If cmMg.FileExistCheck(strFilePath) Then
            Else
                '存在しない場合、エラーを返却
                ret.ErrorCode = "EC9901"
                ' Returns before the URL is read or any browser is touched.
                ret.ErrorMessage = "ファイルが存在しません。" + vbCrLf + _
                                   "伝送通信ソフトを終了し、再度実施してください。"

                '処理終了
                Return ret
            End If

            '■URL取得
            iniInfo = cmMg.ProfileGet("CONST", _
                                      "KaigoHelpURL_IDX", _
                                      "", _
                                      strFilePath)

            '▲ブラウザ情報取得関数呼出
            BrowzerPath = MDZ88888.GFnc_Browser("NOTIFICATION")

            'ブラウザ情報取得関数が0005エラーの場合
            If BrowzerPath.Equals("0005") = True Then
                ' The browser lookup signals failure through the strings "0005" and "0006" rather
                ' than by throwing; each is mapped to its own EC code here.
                ret.ErrorCode = "EC0005"
                ret.ErrorMessage = "KDS_Browser.iniファイルが見つかりません。" + vbCrLf + _
                                   "介護伝送ソフトヘルプデスクにご連絡ください。"

                '処理終了
                Return ret
            End If

            'ブラウザ情報取得関数が0006エラーの場合
            If BrowzerPath.Equals("0006") = True Then
                ret.ErrorCode = "EC0006"
                ret.ErrorMessage = "KDS_BrowserConfig.iniファイルが見つかりません。" + vbCrLf + _
                                   "介護伝送ソフトヘルプデスクにご連絡ください。"

                '処理終了
                Return ret
            End If

            ' Any other value is treated as "executable,display name"; for example,
            ' "C:\b\x.exe,Name" starts C:\b\x.exe with the URL as its argument.
            If BrowzerPath.Equals("既定ブラウザ") = True Then
                'ブラウザを起動
                ShellOpen.Start(iniInfo)
            Else
                'ブラウザを起動
                ps.StartInfo.FileName = (Split(BrowzerPath, ","))(0)
                ' The URL is passed unquoted, so the receiving program gets it exactly as written
                ' in the ini file.
                ps.StartInfo.Arguments = iniInfo
                ps.StartInfo.Verb = "open"
                ps.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                'プロセスの起動
                ps.Start()
            End If

            '正常終了
            '完了通知
            ret.Result = True

            '処理終了
            Return ret

        Catch ex As Exception

            ' Every exception in the Try, including ini read and process start failures, is
            ' reported as EC0004.
            ret.ErrorCode = "EC0004"

            If BrowzerPath.Equals("既定ブラウザ") = True Then
                'メッセージの作成
                ret.ErrorMessage = BrowzerPath & "が起動できません。" + vbCrLf + _
                                   "介護伝送ソフトヘルプデスクにご連絡ください。"
            Else
                ' Without a comma, Split yields a single element, and indexing element 1 would
                ' throw inside the Catch, so a generic name is used instead.
                If BrowzerPath.Contains(",") = False Then
                    'メッセージの作成
                    ret.ErrorMessage = "ブラウザ" & "が起動できません。" + vbCrLf + _
                                   "介護伝送ソフトヘルプデスクにご連絡ください。"
                Else
                    'メッセージの作成
                    ret.ErrorMessage = (Split(BrowzerPath, ","))(1) & "が起動できません。" + vbCrLf + _
                                   "介護伝送ソフトヘルプデスクにご連絡ください。"
                End If
            End If

            'エラーログの出力
            Select Case cmMg.SoftSbtGet
                ' Values 1 and 2 are passed through to OutputLog; any other value logs nothing and
                ' shows a dialog with the full exception text instead.
                Case 1
                    cmLogMg.OutputLog(1, ex, "")
                Case 2
                    cmLogMg.OutputLog(2, ex, "")
                Case Else
                    'エラーメッセージを表示
                    MDZ99999.GFnc_MessageFromDLL("EC9991", _
                                                 "アプリケーションでエラーが発生しました。" + vbCrLf + _
                                                 "伝送通信ソフトを終了し、再度実施してください。" + vbCrLf + vbCrLf + _
                                                 ex.ToString, _
                                                 MessageBoxDefaultButton.Button1)
            End Select


            '処理終了
            Return ret
        End Try
    End Function

    ''' <summary>
    ''' HP更新日時を取得する処理
    ''' </summary>
    ''' <returns>HP更新日時を格納したエンティティ</returns>
    ''' <remarks></remarks>
    Public Function HPUpdateDateGet() As HPUpdateEntity

        '返却用エンティティ生成
        Dim ret As New HPUpdateEntity

        '正常終了判断フラグをFalseにする
        ret.Result = False

        Dim strFilePath As String = ""

        Dim cmMg As New CommonManager
        Dim cmLogMg As New CommonLogManager

        Try

            'ファイルパス取得
            '定数ファイル保存場所を示す文字列を連結
            strFilePath = IO.Path.GetFullPath(IO.Path.Combine(Application.StartupPath, "..\..\"))
            ' The path is built the same way as in NotificationOpen, so both functions read the
            ' same ini file.
            strFilePath = IO.Path.Combine(strFilePath, "Common")
            strFilePath = IO.Path.Combine(strFilePath, "KDS_Constant.ini")
            'ファイル存在チェック
            If cmMg.FileExistCheck(strFilePath) Then
            Else
                '存在しない場合、エラーを返却
                ret.ErrorCode = "EC9901"
                ret.ErrorMessage = "ファイルが存在しません。" + vbCrLf + _
                                   "伝送通信ソフトを終了し、再度実施してください。"

                '処理終了
                Return ret
            End If

            ' The URL comes from the KaigoHelpURL_TOP key; an empty or malformed value makes
            ' WebRequest.Create throw, which ends in EC0002.
            Dim req As WebRequest
            req = WebRequest.Create(cmMg.ProfileGet("CONST", _
                                                    "KaigoHelpURL_TOP", _
                                                    "", _
                                                    strFilePath))

            'インターネットから応答を受信する
            Dim hpPage As HttpWebResponse = DirectCast(req.GetResponse(), HttpWebResponse)

            'HP更新日時取得
            ret.HPUpdateTime = hpPage.LastModified

            '閉じる
            req.Abort()

            '正常終了
            '完了通知
            ret.Result = True

            '処理終了
            Return ret

        Catch ex As Exception

            ' A missing ini file was already reported as EC9901; every later failure, whether a
            ' network error, an HTTP error status or a non-HTTP URL that fails the DirectCast,
            ' lands here.
            ret.ErrorCode = "EC0002"
            ret.ErrorMessage = "介護伝送ソフトホームページの更新チェックでインターネット" + vbCrLf + _
                               "通信中にエラーが発生しました。" + vbCrLf + vbCrLf + _
                               "インターネットの接続状況をご確認いただいた後、" + vbCrLf + _
                               "[ヘルプ]メニューの[介護伝送ソフトホームページ]をクリック" + vbCrLf + _
                               "して、ホームページの更新内容をご確認ください。"

            'エラーログの出力
            Select Case cmMg.SoftSbtGet
                ' This has the same log-or-dialog split as NotificationOpen, so HPUpdateTime keeps
                ' its default value on every error path.
                Case 1
                    cmLogMg.OutputLog(1, ex, "")
                Case 2
                    cmLogMg.OutputLog(2, ex, "")
                Case Else
                    'エラーメッセージを表示
                    MDZ99999.GFnc_MessageFromDLL("EC9991", _
                                                 "アプリケーションでエラーが発生しました。" + vbCrLf + _
                                                 "伝送通信ソフトを終了し、再度実施してください。" + vbCrLf + vbCrLf + _
                                                 ex.ToString, _
                                                 MessageBoxDefaultButton.Button1)
            End Select

            '処理終了
            Return ret
        End Try
    End Function

End Class
