' Part of a form that turns received transmission files into viewable output and coordinates the
' background receives. The radio-button handler refreshes the list for the selected tree node.
' Lfnc_Xml_Update turns TransmitInfo.txt into TransmitInfo.xml, and Lfnc_Get_Ex3_Xml returns that
' XML's path only when the stylesheet is present. Lfnc_Get_Ex3_ErrCode builds a fixed-width table
' from CsvErr.txt with Lfnc_ItemLen. The manual download and the startup receive share the
' PDZ10000 flags: each disables the tool menus and raises its flag before working on a background
' task, clears the flag in Finally, and re-enables the menus only if the other flag is down.
Partial Public Class FDA01001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles both period radio buttons. CheckedChanged fires on the button being cleared as well
    ''' as on the one being set, so a switch runs this twice. Any exception is swallowed, leaving
    ''' the list as it was.
    ''' </summary>
    Private Sub rdo_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoAllMonth.CheckedChanged, rdoThreeMonth.CheckedChanged

        Try
            If Not sstInfo.SelectedNode Is Nothing Then

                If InStr(1, sstInfo.SelectedNode.Text, "送信結果") <> 0 Then Lsub_Set_lsvInfo_Result_i()
                If InStr(1, sstInfo.SelectedNode.Text, "審査・支払") <> 0 Then Lsub_Set_lsvInfo_Sinsa_i()
                If InStr(1, sstInfo.SelectedNode.Text, "連絡文書") <> 0 Then Lsub_Set_lsvInfo_Renraku_i()
            End If

            ' Points iPos at the last row, or at 0 for an empty list, before the toolbar is
            ' refreshed. Three rows give iPos = 2.
            If lsvInfo.Items.Count = 0 Then
                iPos = 0
            Else
                iPos = lsvInfo.Items.Count - 1
            End If
            Lsub_Set_ToolBar()

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Builds StartupPath\..\MailBox\&lt;user&gt;\&lt;path&gt;\ with a trailing backslash, so
    ''' callers can append a file name directly.
    ''' </summary>
    Private Function Lfnc_Get_Dir_SendData(ByRef s_User As String, ByRef s_Path As Object) As String
        Lfnc_Get_Dir_SendData = Application.StartupPath & "\..\MailBox\" & s_User & "\" + s_Path + "\"
    End Function
    ''' <summary>
    ''' Returns the text before the first ".dkn", matched case-insensitively. For example, "A01.DKN"
    ''' gives "A01". Returns "" when there is no match.
    ''' </summary>
    Private Function LFNC_CHK_KNRFILE(ByRef s_KnrFile As Object) As String

        Dim intCnt As Object

        ''ファイルとしてあるかチェック（DKN)
        intCnt = InStr(1, s_KnrFile, ".dkn", CompareMethod.Text)
        If intCnt <> 0 Then
            LFNC_CHK_KNRFILE = Mid(s_KnrFile, 1, intCnt - 1)
        Else
            LFNC_CHK_KNRFILE = ""
        End If

    End Function
    ''' <summary>
    ''' Copies TransmitInfo.txt in s_XmlPath into TransmitInfo.xml with a stylesheet line added,
    ''' then deletes the text file. Returns 0 even when writing the XML fails, because that failure
    ''' only shows a message.
    ''' </summary>
    Private Function Lfnc_Xml_Update(ByRef s_XmlPath As String) As Integer

        Dim lngFreeFile As Integer
        Dim strFileName As String
        Dim strXmlFileName As String
        Dim strbuff As String


        Dim sysLine As Short
        Dim strEx3_OldErr As String

        On Error GoTo Function_Error

        strEx3_OldErr = ""

        ' Both the source and target names are fixed, so s_XmlPath must be the folder that holds
        ' them.
        strFileName = s_XmlPath & "\" & "TransmitInfo.txt"
        lngFreeFile = FreeFile()
        sysLine = 0

        FileOpen(lngFreeFile, strFileName, OpenMode.Input)

        '//////' 項目名行の読み込み ''/////
        Do Until EOF(lngFreeFile)

            ''1行目はxsl設定の為、INPUTしない
            If sysLine = 1 Then
                ' sysLine is 1 only after the first line has been read. The stylesheet line
                ' therefore becomes the second line of the output, and the counter is bumped so it
                ' is added once.
                strEx3_OldErr = strEx3_OldErr & "<?xml-stylesheet type=""text/xsl"" href=""..\..\..\..\..\Application\Denso.xsl""?>" & vbCrLf
                sysLine = sysLine + 1
            End If

            strbuff = LineInput(lngFreeFile)

            strEx3_OldErr = strEx3_OldErr & strbuff & vbCrLf

            ''行のカウントアップ
            sysLine = sysLine + 1
        Loop

        FileClose(lngFreeFile)
        ' Set to -1 so the error handler does not close this number again if Kill fails.
        lngFreeFile = -1

        strXmlFileName = s_XmlPath & "\" & "TransmitInfo.xml"
        ' The text file is deleted below whether or not this write succeeded.
        If Not Lfnc_Write_Txt(strXmlFileName, strEx3_OldErr) Then
            Call MDZ99999.GFnc_Message("ED3004", String.Format("受付点検情報を受信しましたが、エラー情報の保存に失敗しました。" & vbCrLf & _
                                                                "ファイル名 = {0}" & vbCrLf & vbCrLf & _
                                                                "再度受信してください。", strXmlFileName), Windows.Forms.MessageBoxDefaultButton.Button1)
        End If

        ''TransmitInfo.Txtの削除
        Kill(strFileName)

        Lfnc_Xml_Update = 0
        Exit Function

Function_Error:
        ' Any error while reading or deleting lands here and returns 1; 0 means the XML was built.
        ' The text file is closed if the error left it open.
        If lngFreeFile > 0 Then FileClose(lngFreeFile)
        Lfnc_Xml_Update = 1
    End Function
    ''' <summary>
    ''' Writes s_Contents to a new or overwritten file and returns False on any error. PrintLine
    ''' adds a line break after the contents.
    ''' </summary>
    Private Function Lfnc_Write_Txt(ByRef s_FilePath As String, ByRef s_Contents As String) As Boolean

        Dim intFreeFile As Integer

        ''デバッグ時にTRYを外すこと
        On Error GoTo Function_Error

        intFreeFile = FreeFile()

        FileOpen(intFreeFile, s_FilePath, OpenMode.Output)

        PrintLine(intFreeFile, s_Contents)

        FileClose(intFreeFile)


        Lfnc_Write_Txt = True

        Exit Function

Function_Error:

        Lfnc_Write_Txt = False

    End Function
    ''' <summary>
    ''' Returns the XML path only when TransmitInfo.xml exists in the folder and Denso.xsl exists in
    ''' the startup folder. Otherwise it returns "".
    ''' </summary>
    Private Function Lfnc_Get_Ex3_Xml(ByRef s_ErrFilePath As String, ByRef s_ErrFile As Object) As String

        'ＸＭＬの存在チェック
        Dim cmnMg As New KDS_DL_COMMON.CommonManager
        Dim strEx3_XmlPath As String

        Const Gc_EX3_XML_NM As String = "TransmitInfo.xml"

        ''デバッグ時にTRYを外すこと
        On Error GoTo Function_Error

        strEx3_XmlPath = s_ErrFilePath & "\" & Gc_EX3_XML_NM

        If cmnMg.FileExistCheck(strEx3_XmlPath) Then
            If cmnMg.FileExistCheck(Application.StartupPath & "\Denso.xsl") Then
                Lfnc_Get_Ex3_Xml = strEx3_XmlPath
            Else
                Lfnc_Get_Ex3_Xml = ""
            End If
        Else
            Lfnc_Get_Ex3_Xml = ""

        End If

        Exit Function

Function_Error:

    End Function
    ''' <summary>
    ''' Builds a text table from the CsvErr.txt lines that contain s_ErrFile. The file is opened
    ''' under the fixed file number 1.
    ''' </summary>
    Private Function Lfnc_Get_Ex3_ErrCode(ByRef s_ErrFilePath As String, ByRef s_ErrFile As Object) As String

        Dim strFileName As String
        Dim strbuff As String

        Dim splsubStr As Object

        Const Gc_EX3_ERRXML_NM As String = "CsvErr.txt"

        On Error GoTo Function_Error

        strFileName = s_ErrFilePath & "\" & Gc_EX3_ERRXML_NM

        FileOpen(1, strFileName, OpenMode.Input)

        ' Header widths match the padding below: 13 plus "| ", then three 5-wide columns, then the
        ' free-text message.
        Lfnc_Get_Ex3_ErrCode = "ファイル名   | 行数  | 項目  |コード| エラー内容   " & vbCrLf & "-------------+-------+-------+------+-------------------------------" & vbCrLf

        '//////' 項目名行の読み込み ''/////
        Do Until EOF(1)

            strbuff = LineInput(1)

            ' This is a plain substring test, so a line that contains the name anywhere in it is
            ' included.
            If InStr(1, strbuff, s_ErrFile) > 0 Then

                ' Quotes are stripped before splitting, and each matching line needs at least five
                ' comma fields. On an error, the handler closes the file and the rows built so far
                ' are returned.
                strbuff = Replace(strbuff, """", "", , , CompareMethod.Text)
                splsubStr = Split(strbuff, ",", , CompareMethod.Text)

                ' The second and third fields are right-aligned (b_Rev True), while the first and
                ' fourth are left-aligned. The fifth field is appended unpadded.
                Lfnc_Get_Ex3_ErrCode = Lfnc_Get_Ex3_ErrCode & Lfnc_ItemLen(splsubStr(0), 13, False) & _
                                                Lfnc_ItemLen(splsubStr(1), 5, True) & _
                                                Lfnc_ItemLen(splsubStr(2), 5, True) & _
                                                Lfnc_ItemLen(splsubStr(3), 5) + splsubStr(4) + vbCrLf
            End If
        Loop

        FileClose(1)

        Exit Function

Function_Error:
        ' The error jump passes the FileClose above, so the file is closed here.
        FileClose(1)

    End Function
    ''' <summary>
    ''' Pads v_Str to i_Len characters and adds "| ". For example, with i_Len 5, "AB" becomes "AB
    ''' | ", or "   AB | " when b_Rev is set. "ABCDEF" is never cut, giving "ABCDEF| ".
    ''' </summary>
    Private Function Lfnc_ItemLen(ByRef v_Str As Object, ByRef i_Len As Short, Optional ByRef b_Rev As Boolean = False) As String

        Dim sysStrLen As Short

        sysStrLen = Len(v_Str)

        If sysStrLen >= i_Len Then

            Lfnc_ItemLen = v_Str
        Else
            Lfnc_ItemLen = v_Str
            ''DBからの取得値の場合は後ろからスペース編集を行う
            If b_Rev Then
                While sysStrLen < i_Len
                    Lfnc_ItemLen = " " & Lfnc_ItemLen
                    sysStrLen = Len(Lfnc_ItemLen)
                End While

                Lfnc_ItemLen = Lfnc_ItemLen & " "

            Else
                While sysStrLen < i_Len
                    Lfnc_ItemLen = Lfnc_ItemLen & " "
                    sysStrLen = Len(Lfnc_ItemLen)
                End While

            End If
        End If

        'データの区切り
        Lfnc_ItemLen = Lfnc_ItemLen & "| "

    End Function
    ''' <summary>
    ''' Formats the number to seven digits, converts it back with CInt, and returns its plain text.
    ''' For example, 42 gives "0000042", then 42, then "42".
    ''' </summary>
    Private Function FormatLine(ByRef sOldLine As Integer) As String
        Try
            FormatLine = CInt(sOldLine.ToString("0000000"))
        Catch ex As Exception
            FormatLine = "0"
        End Try

    End Function
    ''' <summary>
    ''' Rewrites the date panel only when the day has changed, while the time panel is set on every
    ''' tick.
    ''' </summary>
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick

        If Now.ToString("yyyy/MM/dd") <> StatusBar.Items.Item(2).Text Then
            StatusBar.Items.Item(2).Text = Now.ToString("yyyy/MM/dd")
        End If

        StatusBar.Items.Item(3).Text = Now.ToString("HH:mm")

    End Sub
    ''' <summary>
    ''' Paired with Lsub_ToolMenu_Enable around each background receive, so the settings, backup,
    ''' restore and download menus cannot be used while it runs.
    ''' </summary>
    Private Sub Lsub_ToolMenu_Disable()
        '---------------------------------------------------------------------------
        ' 機能      : ツールメニューを使用禁止にする
        '
        ' 返り値    : 
        '
        ' 機能説明  : 各画面を使用不可にする
        '
        ' 備考      : 
        '---------------------------------------------------------------------------

        Try
            'ツールメニュー使用禁止
            mnuTool.Enabled = False
            'ユーザー情報登録
            mnuUserSetting.Enabled = False
            'バックアップ
            mnuBackup.Enabled = False
            '復元
            mnuRestore.Enabled = False
            'プログラムダウンロード
            mnuPgDownLoad.Enabled = False
            'マスタダウンロード
            mnuManualDownLoad.Enabled = False

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Undoes Lsub_ToolMenu_Disable for the same six menu items. The receive methods call it only
    ''' when no other flagged receive is still running.
    ''' </summary>
    Private Sub Lsub_ToolMenu_Enable()
        '---------------------------------------------------------------------------
        ' 機能      : ツールメニューを使用可にする
        '
        ' 返り値    : 
        '
        ' 機能説明  : 各画面を使用可にする
        '
        ' 備考      : 
        '---------------------------------------------------------------------------

        Try
            'ツールメニュー使用可
            mnuTool.Enabled = True
            'ユーザー情報登録
            mnuUserSetting.Enabled = True
            'バックアップ
            mnuBackup.Enabled = True
            '復元
            mnuRestore.Enabled = True
            'プログラムダウンロード
            mnuPgDownLoad.Enabled = True
            'マスタダウンロード
            mnuManualDownLoad.Enabled = True
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' The mutex is named, so it is shared system-wide with any process opening the same name. This
    ''' method blocks in one-second waits until ownership is granted. The caller owns the returned
    ''' mutex and must release it.
    ''' </summary>
    Public Function WaitForAutoReceiveMutex() As System.Threading.Mutex

        '3.23.0.0-20(追加) フル動作中でも起動中の場合は排他制御する
        'Mutexオブジェクトを作成
        Dim objMutex As New System.Threading.Mutex(False, "TorneLixKaigoDensoSoftAutoReceive")

        'Mutexの所有権を要求
        Dim hasHandle As Boolean = False
        Do While hasHandle = False
            ' Each timeout just loops again, so there is no overall time limit.
            If objMutex.WaitOne(1000, False) Then
                hasHandle = True
            End If
        Loop

        'Mutexオブジェクトを返す
        Return objMutex
    End Function

    Private Delegate Sub VoidDelegate()

    ''' <summary>
    ''' Runs the manual download on the thread pool. After the Await, the menus are restored only if
    ''' the startup receive is no longer running.
    ''' </summary>
    Private Async Function GSub_ManualDownload() As Task

        Me.Lsub_ToolMenu_Disable()
        ' 受信中の場合前面に表示
        sbStatusBar_Panel1.Text = strAutoRecieving
        ' Raised before the work starts, so that a receive ending first leaves the menus locked.
        PDZ10000.Gb_ManualRcvFlg = True

        ' The Await resumes on the form's UI thread, which is what allows the menu and status-bar
        ' updates after it.
        Await Task.Run(Function() As Integer
                           'データ配信
                           Dim man_dl As New KDS_BL_MANUALDOWNLOAD.ManualDownloadManager
                           Dim intResult As Integer = -1
                           Try
                               ' Exceptions are swallowed, so the result stays -1, and the value
                               ' is not used after the Await.
                               intResult = man_dl.ManualDownload(KDS_BL_MANUALDOWNLOAD.Enums.BlKind.Knz, 1)
                           Catch ex As Exception
                           Finally
                               ' Reset in Finally, as the startup receive does, so a failed download
                               ' cannot leave the manual flag raised and the menus locked.
                               PDZ10000.Gb_ManualRcvFlg = False
                           End Try
                           Return intResult
                       End Function)

        ' If the startup receive is still running, its own completion re-enables the menus
        ' instead.
        If PDZ10000.Gb_StartupRcvFlg = False Then
            Me.Lsub_ToolMenu_Enable()
            ' 受信が終了した時状態バー非表示
            sbStatusBar_Panel1.Text = ""
        End If

    End Function
    '•••––••••••––•••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••–•
    '|: 機能   ：スタートアップ受信処理
    '|  返り値 ：なし
    '•••––••••••––•••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••–•
    '➀起動中フラグ＝True
    '➁該当ユーザ処理
    '➂起動中フラグ＝False
    Private Async Function LFnc_StartupRecieve() As Task

        ' Steps follow the same pattern as GSub_ManualDownload, with the flags swapped.
        Me.Lsub_ToolMenu_Disable()
        ' 受信中の場合前面に表示
        sbStatusBar_Panel1.Text = strAutoRecieving
        ' Raised before the receive starts, so that the manual download ending first leaves the menus
        ' locked. An empty user list never raises Gb_StartupRcvFlg.
        If MDZ00000.Gl_UserInfo.Count > 0 Then PDZ10000.Gb_StartupRcvFlg = True

        ' Exit Function inside the lambda returns 0. With no users, the flag was never raised, so
        ' nothing needs resetting.
        Await Task.Run(Function() As Integer
                           'データ配信
                           If MDZ00000.Gl_UserInfo.Count = 0 Then
                               Exit Function
                           End If
                           Try
                               '対象者なしログ用
                               Dim workUserID As String = ""

                               Dim dbParam_UserInfo As New KDS_DL_USERINFO.UserInfoEntity

                               ' The loop variable replaces the instance created above. workUserID
                               ' skips a user only when the same ID appears on the next entry. For
                               ' example, A, A, B receives for A once with both A entries, then
                               ' for B.
                               For Each dbParam_UserInfo In MDZ00000.Gl_UserInfo
                                   '同じユーザID
                                   If workUserID <> dbParam_UserInfo.UserID Then
                                       'スタートアップ受信チェック
                                       If dbParam_UserInfo.StartupRcv = True AndAlso _
                                          Not String.IsNullOrEmpty(dbParam_UserInfo.Password) Then
                                           'データ受信処理
                                           Dim Auto_dl As New OBDARIX.DataReceiveManager

                                           ' FindAll passes every entry with this UserID,
                                           ' including non-adjacent ones, in a single call.
                                           Auto_dl.DataRecieve(MDZ00000.Gl_UserInfo.FindAll(Function(x) x.UserID = dbParam_UserInfo.UserID), False)
                                       End If
                                   End If
                                   workUserID = dbParam_UserInfo.UserID
                               Next

                           Catch ex As Exception
                           Finally
                               ' Cleared even on an exception, so the manual download can later
                               ' re-enable the menus.
                               PDZ10000.Gb_StartupRcvFlg = False
                           End Try
                       End Function)

        ' If the manual download is still running, it re-enables the menus when it finishes.
        If PDZ10000.Gb_ManualRcvFlg = False Then
            Me.Lsub_ToolMenu_Enable()
            ' 受信が終了した時状態バー非表示
            sbStatusBar_Panel1.Text = ""
        End If

        ' Runs on every completion to refresh the tree display and the toolbar for any newly
        ' received data.
        Me.Lsub_SetTreeViewDisp_Midoku_Kidoku()
        Me.Lsub_Set_ToolBar()
    End Function

    '•••––••••••––•••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••–•
    '|: 機能   ：起動時受信処理（自動）
    '|  返り値 ：なし
    '•••––••••••––•••••••••••••••••••••••••••••••••••••••••••••••••••••••••••••–•

    Private Async Function GSub_AutoRecieve() As Task

        ' Receives for every user with AutoRcv and a password. TimerAutoRcv is started only after
        ' this pass finishes. Unlike the other receives, this re-enables the menus without
        ' checking the manual or startup flag.
        ' Raised before the receive starts, so that closing is refused from the first tick on.
        If MDZ00000.Gl_UserInfo.Count > 0 Then PDZ10000.Gb_AutoRcvFlg = True
        ' The user selection is the same as in LFnc_StartupRecieve, but it uses the AutoRcv
        ' setting instead of StartupRcv.
        Await Task.Run(Function() As Integer
                           If MDZ00000.Gl_UserInfo.Count = 0 Then
                               Exit Function
                           End If
                           Try
                               '対象者なしログ用
                               Dim workUserID As String = ""

                               Dim dbParam_UserInfo As New KDS_DL_USERINFO.UserInfoEntity

                               ' Only adjacent duplicate user IDs are skipped. A non-adjacent
                               ' repeat triggers another receive for that user.
                               For Each dbParam_UserInfo In MDZ00000.Gl_UserInfo
                                   '同じユーザID
                                   If workUserID <> dbParam_UserInfo.UserID Then
                                       '自動受信許可チェック
                                       If dbParam_UserInfo.AutoRcv = True AndAlso _
                                          Not String.IsNullOrEmpty(dbParam_UserInfo.Password) Then
                                           'データ受信処理
                                           Dim Auto_dl As New OBDARIX.DataReceiveManager

                                           Auto_dl.DataRecieve(MDZ00000.Gl_UserInfo.FindAll(Function(x) x.UserID = dbParam_UserInfo.UserID), False)
                                       End If
                                   End If
                                   workUserID = dbParam_UserInfo.UserID
                               Next

                           Catch ex As Exception
                           Finally
                               ' Reset in Finally, so an exception inside DataRecieve still lowers
                               ' the flag.
                               PDZ10000.Gb_AutoRcvFlg = False
                           End Try
                       End Function)

        'タイマースタート
        TimerAutoRcv.Enabled = True

        '-----------------------------------------------------------------------------
        ' 自動ダウンロード後処理
        ' 
        '-----------------------------------------------------------------------------
        Me.Lsub_ToolMenu_Enable()
        ' 受信が終了した時状態バー非表示
        sbStatusBar_Panel1.Text = ""
        ' Focus moves to the tree before it is redrawn, so the refreshed read and unread state is
        ' shown on the active control.
        sstInfo.Focus()
        Me.Lsub_SetTreeViewDisp_Midoku_Kidoku()
        Me.Lsub_Set_ToolBar()
    End Function
    Private Sub tab_Web_Txt2_TextChanged(sender As System.Object, e As System.EventArgs) Handles tab_Web_Txt2.TextChanged

    End Sub
    ''' <summary>
    ''' DocumentCompleted can fire more than once per page. Detaching before attaching keeps a
    ''' single handler on the link, so one click calls link_kaigo_Click once.
    ''' </summary>
    Private Sub web_Guide_DocumentCompleted(sender As System.Object, e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles web_Guide.DocumentCompleted

        'hpのリンクURLクリック処理
        Dim ele As System.Windows.Forms.HtmlElement = _
            web_Guide.Document.GetElementById("link_kaigo")

        If ele IsNot Nothing Then
            ele.DetachEventHandler("onclick", AddressOf Me.link_kaigo_Click)
            ele.AttachEventHandler("onclick", AddressOf Me.link_kaigo_Click)

        End If

    End Sub

    ''' <summary>
    ''' Looks the element up again at click time and passes its inner HTML as a string to
    ''' MDZ88888.Browser_Execute.
    ''' </summary>
    Private Sub link_kaigo_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        MDZ88888.Browser_Execute(web_Guide.Document.GetElementById("link_kaigo").InnerHtml.ToString)

    End Sub

End Class
