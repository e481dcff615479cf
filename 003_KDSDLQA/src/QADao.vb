' Opens a FAQ help URL for the caller's software type and reports the outcome in a
' DataSourceResultInfoEntity whose Result stays False unless the launch succeeds. QAOpen locates
' the shared constants INI, reads the URL from it, asks GFnc_Browser which browser setting
' applies, then starts either ShellOpen or a Process. Each failure returns an error code and
' message instead of throwing.
Imports System.IO
Imports System.Windows.Forms
Imports KDS_DL_COMMON
Imports KDS_DL_COMMONLOG
Imports KDS_DL_RESULTINFO
Imports System.Diagnostics

''' <summary>
''' QA A処理クラス
''' </summary>
Public Class QADao

    ''' <summary>
    ''' KDS_Constant.iniのKaigoHelpURL_FAQD、KaigoHelpURL_FAQLを呼び出す処理
    ''' </summary>
    Public Function QAOpen(iSoftSbt As Integer) As DataSourceResultInfoEntity
        'データソース用記憶域を生成
        Dim objResult As New DataSourceResultInfoEntity() With {
            .Result = False
        }
        Dim path As String = Nothing
        Dim URL As String = ""
        'タスク用一時記憶域
        Dim prcNM_Open As New Process

        '共通クラス
        Dim commonDao As New CommonManager
        'ログ出力用
        Dim logDao As New CommonLogManager

        Dim BrowserINI As String = ""

        Try
            'KDS_Constant.ini取得
            path = System.IO.Path.GetFullPath(System.IO.Path.Combine(Application.StartupPath, "..\..\"))
            ' The folder two levels above the startup folder is the base, so an exe in X\App\bin
            ' resolves to X\Common\KDS_Constant.ini.
            path = System.IO.Path.Combine(path, "Common")
            path = System.IO.Path.Combine(path, "KDS_Constant.ini")

            'コンフィグファイル存在チェック
            If commonDao.FileExistCheck(path) = False Then
                objResult.ErrorCode = "EC9901"
                objResult.ErrorMessage = "ファイルが存在しません。" & vbCrLf &
                    "伝送通信ソフトを終了し、再度実施してください。"
                Return objResult
            End If

            ' Any iSoftSbt other than 1 or 2 leaves URL empty, and the launch below still runs
            ' with that empty address.
            If iSoftSbt = 1 Then
                'KaigoHelpURL_FAQD取得
                URL = commonDao.ProfileGet("CONST", "KaigoHelpURL_FAQD", "", path)
            ElseIf iSoftSbt = 2 Then
                'KaigoHelpURL_FAQL取得
                URL = commonDao.ProfileGet("CONST", "KaigoHelpURL_FAQL", "", path)
            End If

            ' The result is either a status code (0005, 0006), the 既定ブラウザ literal, or a
            ' comma-separated value whose first field is launched and whose second field is shown
            ' in error messages.
            BrowserINI = GFnc_Browser("QA")

            If BrowserINI.Equals("0005") Then
                objResult.ErrorCode = "EC0005"
                objResult.ErrorMessage = "KDS_Browser.iniファイルが見つかりません。" & vbCrLf &
                    "介護伝送ソフトヘルプデスクにご連絡ください。"
                Return objResult
            End If

            If BrowserINI.Equals("0006") Then
                objResult.ErrorCode = "EC0006"
                objResult.ErrorMessage = "KDS_BrowserConfig.iniファイルが見つかりません。" & vbCrLf &
                    "介護伝送ソフトヘルプデスクにご連絡ください。"
                Return objResult
            End If

            If BrowserINI.Equals("既定ブラウザ") Then
                ShellOpen.Start(URL)

            Else
                ' Only the first comma field is launched: "C:\b.exe,B" starts C:\b.exe with the
                ' URL as its sole argument.
                prcNM_Open.StartInfo.FileName = BrowserINI.Split(","c)(0)
                prcNM_Open.StartInfo.Arguments = URL

                prcNM_Open.StartInfo.Verb = "open"
                prcNM_Open.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                prcNM_Open.Start()
            End If

            objResult.Result = True
            Return objResult

        Catch ex As Exception

            ' If GFnc_Browser itself threw, BrowserINI is still empty, which leads to the generic
            ' ブラウザ message below.
            objResult.ErrorCode = "EC0004"

            If BrowserINI.Equals("既定ブラウザ") Then
                objResult.ErrorMessage = $"{BrowserINI}が起動できません。" & vbCrLf &
                    "介護伝送ソフトヘルプデスクにご連絡ください。"
            Else
                If BrowserINI.Contains(",") = False Then
                    objResult.ErrorMessage = "ブラウザ" & "が起動できません。" & vbCrLf &
                   "介護伝送ソフトヘルプデスクにご連絡ください。"
                Else
                    ' Index 1 exists here only because of the comma check above.
                    objResult.ErrorMessage = BrowserINI.Split(","c)(1) & "が起動できません。" & vbCrLf &
                           "介護伝送ソフトヘルプデスクにご連絡ください。"
                End If
            End If
            '介護＿伝送結合確認
            Dim tmpKaigoSoftSBT As Integer = commonDao.SoftSbtGet()

            ' Software types 1 and 2 pass the exception to the log manager. Any other type shows
            ' the full exception text through GFnc_MessageFromDLL instead.
            If tmpKaigoSoftSBT = 1 Then
                logDao.OutputLog(1, ex, "")

            ElseIf tmpKaigoSoftSBT = 2 Then
                logDao.OutputLog(2, ex, "")
            Else
                GFnc_MessageFromDLL("EC9991", "アプリケーションでエラーが発生しました。" & vbCrLf &
                   "伝送通信ソフトを終了し、再度実施してください。" & vbCrLf & vbCrLf &
                   ex.ToString, MessageBoxDefaultButton.Button1)
            End If

            ' Result is still False here, so callers detect the failure through ErrorCode and
            ' ErrorMessage.
            Return objResult

        End Try
    End Function

End Class
