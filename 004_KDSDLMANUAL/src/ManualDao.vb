''' <summary>
''' Opens a manual PDF in an Adobe reader at a chosen page and reports the outcome in a result
''' entity. ManualOpen first checks that the file exists. It then finds the reader executable
''' through the App Paths registry keys and starts it with page arguments. It returns Result True on
''' success, and an error code and message otherwise.
''' </summary>
Public Class ManualDao
    ''' <summary>
    ''' マニュアル(PDF)を開く
    ''' </summary>
    ''' <param name="sManualFileName">
    ''' マニュアルPDFファイル名(フルパス)</param>
    ''' <param name="iPageNo">
    ''' 開く開始ページ ※省略可
    ''' </param>
    Public Function ManualOpen(ByVal sManualFileName As String,
                               Optional ByVal iPageNo As Integer = 1) _
                       As KDS_DL_RESULTINFO.DataSourceResultInfoEntity

        ''結果情報エンティティ
        Dim objResultEntity As New KDS_DL_RESULTINFO.DataSourceResultInfoEntity
        ' Result stays False on every path except a successful process start, so callers can test
        ' it alone.
        objResultEntity.Result = False

        Dim objManualProcess As New Process
        Dim cmCommon As New KDS_DL_COMMON.CommonManager
        Dim cmLog As New KDS_DL_COMMONLOG.CommonLogManager

        Try
            ''マニュアルPDFファイル存在チェック
            If cmCommon.FileExistCheck(sManualFileName) = False Then
                ' A missing file returns before any registry lookup or process start, and nothing
                ' is logged.
                objResultEntity.ErrorCode = "EC6011"
                objResultEntity.ErrorMessage = "マニュアルPDFファイルが見つかりません。" & vbCrLf & vbCrLf &
                                               "[ツール]メニューの[マニュアル更新]を実行してください。"
                Return objResultEntity
            End If

            ''開始ページ補正
            If iPageNo < 1 Then iPageNo = 1

            ''Adobe Readerプログラム設定
            Dim sReaderPath As String = ""
            ' The AcroRd32.exe entry is tried first; the Acrobat.exe entry is read only when this
            ' key is absent.
            Dim rRegistryKey As Microsoft.Win32.RegistryKey =
                               Microsoft.Win32.Registry.LocalMachine.OpenSubKey(
                               "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\AcroRd32.exe", False)
            If rRegistryKey Is Nothing Then
                Dim rAcroBatRegistryKey As Microsoft.Win32.RegistryKey =
                               Microsoft.Win32.Registry.LocalMachine.OpenSubKey(
                               "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\Acrobat.exe", False)
                If rAcroBatRegistryKey Is Nothing Then
                    ' With neither key present, the bare name is left for Process.Start to
                    ' resolve; if that fails, the catch reports it as a missing reader.
                    objManualProcess.StartInfo.FileName = "AcroRd32.exe"
                Else
                    ''64ビット対応
                    sReaderPath = CType(rAcroBatRegistryKey.GetValue("Path"), String)
                    ' The registry Path value is joined directly to the file name, so it needs a
                    ' trailing separator to form a valid path.
                    objManualProcess.StartInfo.FileName = sReaderPath & "Acrobat.exe"
                    rAcroBatRegistryKey.Close()
                End If
            Else
                sReaderPath = CType(rRegistryKey.GetValue("Path"), String)
                objManualProcess.StartInfo.FileName = sReaderPath & "AcroRd32.exe"
                rRegistryKey.Close()
            End If
            ' For example, page 3 and C:\m.pdf give /A page=3 "C:\m.pdf"; the quotes keep a path
            ' with spaces as one argument.
            objManualProcess.StartInfo.Arguments = String.Format("/A page={0} ""{1}""", iPageNo, sManualFileName)
            objManualProcess.StartInfo.Verb = "open"
            objManualProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal

            ''マニュアル表示
            objManualProcess.Start()

            ''結果情報
            objResultEntity.Result = True
            Return objResultEntity

        Catch ex As Exception
            ' Every exception is reported with this not-installed code and message, whatever its
            ' actual cause.
            objResultEntity.ErrorCode = "WC6011"
            objResultEntity.ErrorMessage = "Acrobat Readerがインストールされていません。" & vbCrLf & vbCrLf &
            "介護伝送ソフトのインストールCDより、" & vbCrLf &
            "Acrobat Readerをインストールしてください。"
            ' Software type 1 or 2 chooses the log target; any other value shows a message box
            ' instead.
            Select Case cmCommon.SoftSbtGet()
                Case 1 : cmLog.OutputLog(1, ex, "") '介護伝送ソフト利用者の場合、エラーログ出力(スタンドアローン)
                Case 2 : cmLog.OutputLog(2, ex, "") 'ASP利用者の場合、エラーログ出力(ASP)
                Case Else : MDZ99999.GFnc_MessageFromDLL("EC9991",
                                    "アプリケーションでエラーが発生しました。" & vbCrLf &
                                    "伝送通信ソフトを終了し、再度実施してください。" & vbCrLf & vbCrLf &
                                    ex.ToString(), System.Windows.Forms.MessageBoxDefaultButton.Button1) '上記以外の場合、メッセージ表示
            End Select
            Return objResultEntity
        End Try

    End Function

End Class
