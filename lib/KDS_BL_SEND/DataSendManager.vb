''' <summary>
''' データ送信（請求ファイルの送信、送信データ取消）。伝送請求APIで請求サーバへ送り、送信管理XML（DataSend.xml）に記録する。
''' 請求の状態、点検結果、取消結果はデータ受信（OBDARIX.DataReceiveManager）が取り込む。
''' </summary>
Public Class DataSendManager

    ''' <summary>
    ''' Each instance holds its own helpers. API_Password is instance state set at the start of each
    ''' public call and read by the silent-mode and message helpers, so those helpers depend on
    ''' being called after it is set.
    ''' </summary>
    Dim ComMan As New CommonManager
    Dim ComLogMan As New CommonLogManager
    Dim ComFnc As New CommonInternetFunc

    ''' <summary>
    ''' 送信する利用者のパスワード（空ならサイレントモードにしない）
    ''' </summary>
    Private API_Password As String

    ''' <summary>
    ''' データ送信
    ''' </summary>
    ''' <param name="UserInfo">送信する利用者（代理人は送信する事業所のもの）</param>
    ''' <param name="sFilePaths">送信ファイルのフルパス（複数はカンマ区切り、末尾のカンマは読み飛ばす）</param>
    ''' <param name="sApiVersion">伝送ソフトのバージョン（APIへ渡す）</param>
    ''' <param name="iFilterIndex">ファイルの種別（1:CSVファイル、2:テスト機能CSVファイル、3:接続確認テスト）</param>
    ''' <param name="bSendFromSubFolder">データ送信フォルダの事業所フォルダから選ばれたファイル（送信後はバックアップへ移動する）</param>
    ''' <returns>すべて送信できればTrue</returns>
    ''' <remarks>
    ''' ファイルごとに送信し、到達番号を受け取ったら送信データ（仮到達番号を採番、状態は送信完了、未読）を作り、
    ''' 送信ファイルをバックアップフォルダ（Backup\[利用者IDまたは事業所番号]\[仮到達番号]\）へ写す。
    ''' 送信できなかったファイルでメッセージを出して終わる（それまでに送信したものは記録済み）。
    ''' </remarks>
    Public Function DataSend(ByVal UserInfo As UserInfoEntity, ByVal sFilePaths As String, ByVal sApiVersion As String,
                             ByVal iFilterIndex As Integer, ByVal bSendFromSubFolder As Boolean) As Boolean

        '受信と排他（APIのサイレントモードと送信管理XMLを共用する）
        Dim m_oMutex As New Mutex(False, "KokuhoChuokaiKaigoDensoSoft")
        ' The named Mutex is shared across processes. WaitOne blocks with no timeout until the
        ' receiving side releases it, and Finally releases and closes it even after an early
        ' Return.
        m_oMutex.WaitOne()

        Try
            API_Password = UserInfo.Password
            ' Records and backups go under the mailbox folder name, which is the office number for
            ' an agent.
            Dim sUserFolder As String = Lfnc_Get_UserFolder(UserInfo)

            ' A trailing comma yields an empty entry, which is skipped; entries are not trimmed.
            For Each sFilePath As String In sFilePaths.Split(","c)
                If String.IsNullOrEmpty(sFilePath) Then
                    Continue For
                End If

                Dim sFileName As String = Path.GetFileName(sFilePath)

                ' A missing file stops the run here. Files earlier in the list stay sent and
                ' recorded.
                If Not File.Exists(sFilePath) Then
                    MDZ99999.GFnc_MessageFromDLL("ED2001", "指定したファイルは存在しません。" & vbCrLf & "ファイル名 = " & sFilePath & vbCrLf & vbCrLf &
                                                 "正しいCSVファイルを選択して、再度ファイル送信してください。", MessageBoxDefaultButton.Button1)
                    Return False
                End If

                '署名送信
                Dim sToutatuNo As String = Lfnc_Shomei_Soshin(UserInfo, sFilePath, sApiVersion, iFilterIndex)
                ' Nothing means the send helper has already reported the failure, so no second
                ' message is shown.
                If sToutatuNo Is Nothing Then
                    Return False
                End If

                '送信データ
                Dim entSendData As New DataSendXmlSendDataEntity
                ' The same provisional number is the record key and the last folder of
                ' SousinFilePath, which keeps record and backup paired.
                entSendData.KaritoutatuNo.Value = ComFnc.GFNC_GET_DENSONUMBER()
                entSendData.UserId.Value = sUserFolder
                entSendData.ToutatuNo.Value = sToutatuNo
                entSendData.SousinFileName.Value = sFileName
                entSendData.SousinFilePath.Value = Path.Combine(CommonGlobalObject.PATH_BACKUP, sUserFolder, entSendData.KaritoutatuNo.Value)
                ' Creation, send and arrival share one timestamp because the arrival number comes
                ' back from the same call.
                entSendData.CreateDate.Value = ComMan.SystemDateEdit()
                entSendData.SendDate.Value = entSendData.CreateDate.Value
                entSendData.ToutatuDate.Value = entSendData.CreateDate.Value
                entSendData.Status.Value = CommonGlobalObject.ELEMENT_VALUE_SOUSIN_KANRYOU
                entSendData.MidokuFlg.Value = "1"
                ' The record is written before the backup copy. If the copy fails, the record
                ' stays and the error goes to the general catch.
                Call New DataSendXmlSendData(sUserFolder).Create(entSendData)

                '送信ファイルのバックアップ（事業所フォルダから送信したファイルは移動する）
                Directory.CreateDirectory(entSendData.SousinFilePath.Value)
                ' Overwrite is True, so a same-named file in that folder is replaced. Deleting the
                ' original afterwards turns the copy into a move for files picked from an office
                ' subfolder.
                File.Copy(sFilePath, Path.Combine(entSendData.SousinFilePath.Value, sFileName), True)
                If bSendFromSubFolder Then
                    File.Delete(sFilePath)
                End If
            Next

            Return True

        Catch exFileNotFound As FileNotFoundException

            ' Any FileNotFoundException that reaches here is reported as the request API missing.
            ' A method that uses an absent library fails when it is first called, before its own
            ' Try runs, so this catch sees that case.
            ComLogMan.OutputLog(1, exFileNotFound, "")
            MDZ99999.GFnc_MessageFromDLL("ED0003", "伝送請求APIがインストールされていません。" & vbCrLf & vbCrLf & "介護伝送ソフトのインストールCDより、" & vbCrLf & "伝送請求APIをインストールしてください。", MessageBoxDefaultButton.Button1)
            Return False

        Catch ex As Exception

            ComLogMan.OutputLog(1, ex, "")
            MDZ99999.GFnc_MessageFromDLL("ED9990", "送信処理でエラーが発生しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。" & vbCrLf & vbCrLf & ex.ToString, MessageBoxDefaultButton.Button1)
            Return False

        Finally
            m_oMutex.ReleaseMutex()
            m_oMutex.Close()
        End Try

    End Function

    ''' <summary>
    ''' 送信データ取消
    ''' </summary>
    ''' <param name="UserInfo">送信した利用者（代理人は送信した事業所のもの）</param>
    ''' <param name="sToutatuNo">取消す送信データの到達番号</param>
    ''' <returns>取消依頼を送信できればTrue</returns>
    ''' <remarks>
    ''' 取消データ（送信待ち）を作り、送信データの取消を「送信待ち」にしてから取消依頼を送る。
    ''' 送れたら取消データに送信日時を入れ（取消依頼）、送信データの取消を「↓」にする。
    ''' 送れなかった時は取消データにメッセージを残し、次の取消でその取消データを使う。
    ''' </remarks>
    Public Function DataSendCancel(ByVal UserInfo As UserInfoEntity, ByVal sToutatuNo As String) As Boolean

        ' Takes the same cross-process lock as sending.
        Dim m_oMutex As New Mutex(False, "KokuhoChuokaiKaigoDensoSoft")
        m_oMutex.WaitOne()

        Try
            API_Password = UserInfo.Password
            Dim sUserFolder As String = Lfnc_Get_UserFolder(UserInfo)

            Dim xmlSendData As New DataSendXmlSendData(sUserFolder)
            Dim xmlCancelData As New DataSendXmlCancelData(sUserFolder)
            Dim dicCondition As New Dictionary(Of String, String)
            dicCondition.Add("到達番号", sToutatuNo)

            ' The send record is found by its arrival-number element. If none matches, a warning
            ' is shown and nothing is written.
            Dim entSendData As DataSendXmlSendDataEntity = xmlSendData.SearchSingle(Nothing, dicCondition)
            If entSendData Is Nothing Then
                MDZ99999.GFnc_MessageFromDLL("WD2103", "取消対象の送信データがありません。" & vbCrLf & "到達番号 = " & sToutatuNo, MessageBoxDefaultButton.Button1)
                Return False
            End If

            '送信できなかった取消データがあればそれを使う
            Dim entCancelData As DataSendXmlCancelDataEntity = Nothing
            ' A send record keeps the provisional number of its last cancel record. That record is
            ' reused only while its send date is empty, meaning its request never went out; once a
            ' request was sent, a new attempt gets a fresh record.
            If Not String.IsNullOrEmpty(entSendData.CancelSendSeiriNo.Value) Then
                Dim dicAttrCondition As New Dictionary(Of String, String)
                dicAttrCondition.Add("仮到達番号", entSendData.CancelSendSeiriNo.Value)
                entCancelData = xmlCancelData.SearchSingle(dicAttrCondition, Nothing)
                If Not entCancelData Is Nothing AndAlso Not String.IsNullOrEmpty(entCancelData.CSendDate.Value) Then
                    entCancelData = Nothing
                End If
            End If

            If entCancelData Is Nothing Then
                entCancelData = New DataSendXmlCancelDataEntity
                entCancelData.KaritoutatuNo.Value = ComFnc.GFNC_GET_DENSONUMBER()
                entCancelData.UserId.Value = sUserFolder
                entCancelData.CancelObjToutatuNo.Value = sToutatuNo
                entCancelData.CCreateDate.Value = ComMan.SystemDateEdit()
                entCancelData.CStatus.Value = CommonGlobalObject.ELEMENT_VALUE_SOUSIN_MACHI
                entCancelData.CMidokuFlg.Value = "1"
                ' A new cancel record is saved as waiting and unread before any API call.
                xmlCancelData.Create(entCancelData)
            End If

            ' The send record is linked and marked waiting before the request. If the call fails
            ' or the process stops, the next cancel finds and reuses this cancel record.
            entSendData.CancelSendSeiriNo.Value = entCancelData.KaritoutatuNo.Value
            entSendData.Cancel.Value = CommonGlobalObject.ELEMENT_VALUE_SOUSIN_MACHI
            xmlSendData.Update(entSendData)

            '署名送信取消
            Dim bSent As Boolean = Lfnc_Shomei_Torikeshi(UserInfo, sToutatuNo, entCancelData)

            If bSent Then
                ' On success the send date marks the request as sent, earlier failure messages are
                ' cleared and the send record's cancel value becomes the arrow.
                entCancelData.CSendDate.Value = ComMan.SystemDateEdit()
                entCancelData.CStatus.Value = CommonGlobalObject.ELEMENT_VALUE_TORIKESI_IRAI
                entCancelData.CMsgId.Value = String.Empty
                entCancelData.CMsg.Value = String.Empty
                entSendData.Cancel.Value = CommonGlobalObject.ELEMENT_VALUE_YAJIRUSI
                xmlSendData.Update(entSendData)
            End If
            ' The cancel record is saved in both cases, so a failure keeps the message ID and text
            ' set by the helper.
            xmlCancelData.Update(entCancelData)

            ' The result is the request outcome, and both records are already saved.
            Return bSent

        Catch exFileNotFound As FileNotFoundException

            ComLogMan.OutputLog(1, exFileNotFound, "")
            MDZ99999.GFnc_MessageFromDLL("ED0003", "伝送請求APIがインストールされていません。" & vbCrLf & vbCrLf & "介護伝送ソフトのインストールCDより、" & vbCrLf & "伝送請求APIをインストールしてください。", MessageBoxDefaultButton.Button1)
            Return False

        Catch ex As Exception

            ComLogMan.OutputLog(1, ex, "")
            MDZ99999.GFnc_MessageFromDLL("ED9990", "送信データ取消処理でエラーが発生しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。" & vbCrLf & vbCrLf & ex.ToString, MessageBoxDefaultButton.Button1)
            Return False

        Finally
            m_oMutex.ReleaseMutex()
            m_oMutex.Close()
        End Try

    End Function

    ''' <summary>
    ''' 請求ファイル1件を署名送信APIで送る
    ''' </summary>
    ''' <returns>到達番号（送れなかった時はメッセージを出してNothing）</returns>
    Private Function Lfnc_Shomei_Soshin(ByVal UserInfo As UserInfoEntity, ByVal sFilePath As String, ByVal sApiVersion As String,
                                        ByVal iFilterIndex As Integer) As String

        Dim ShomeiLogic As New KokuhoChuokai.DensoSeikyuAPILibrary.LogicClass.ShomeiLogic
        Dim SoshinRt As New KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.ShomeiSoshinResult
        ' str_Msg repeats the call arguments, with "True" for the final Boolean, only for the log
        ' entries.
        Dim str_Msg As String() = {UserInfo.JigyosyoNo, UserInfo.TodofukenNo, Path.GetFileName(sFilePath), iFilterIndex.ToString, sApiVersion, UserInfo.UserID, "True"}

        ' Silent mode is applied before every API call, not once per run.
        Lsub_Set_SilentMode()

        Try
            ' The stream is opened read-only and closed as soon as the call returns or throws.
            Using fstSend As New FileStream(sFilePath, FileMode.Open, FileAccess.Read)
                SoshinRt = ShomeiLogic.ShomeiSoshin(UserInfo.JigyosyoNo, UserInfo.TodofukenNo, Path.GetFileName(sFilePath), fstSend,
                                                    iFilterIndex.ToString, sApiVersion, UserInfo.UserID, True)
            End Using
        Catch ex As Exception
            ' A thrown exception is logged and shown here, then turned into Nothing, so the caller
            ' stops without a second message.
            ComLogMan.OutputAPILog("署名送信", ex)
            MDZ99999.GFnc_MessageFromDLL("ED2002", "データの送信中にエラーが発生しました。" & vbCrLf & "ファイル名 = " & sFilePath & vbCrLf & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
            Return Nothing
        End Try

        ' Only a Success result yields the arrival number. Any other result is logged, shown
        ' through the message filter and gives Nothing.
        If SoshinRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Success Then
            ComLogMan.OutputDebugLog("署名送信API", str_Msg, SoshinRt)
            Return SoshinRt.totatsuNo
        End If

        ComLogMan.OutputAPILog(SoshinRt.message, SoshinRt.messageId, str_Msg, "")
        Lsub_Show_API_Message(SoshinRt.messageId, SoshinRt.message)
        Return Nothing

    End Function

    ''' <summary>
    ''' 取消依頼を署名送信取消APIで送る
    ''' </summary>
    ''' <returns>送れたらTrue（送れなかった時はメッセージを出し、取消データにメッセージIDとメッセージを入れる）</returns>
    Private Function Lfnc_Shomei_Torikeshi(ByVal UserInfo As UserInfoEntity, ByVal sToutatuNo As String,
                                           ByVal entCancelData As DataSendXmlCancelDataEntity) As Boolean

        Dim ShomeiLogic As New KokuhoChuokai.DensoSeikyuAPILibrary.LogicClass.ShomeiLogic
        Dim TorikeshiRt As New KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.ShomeiSoshinTorikeshiResult
        Dim str_Msg As String() = {sToutatuNo, UserInfo.UserID, "True"}

        Lsub_Set_SilentMode()

        Try
            ' If this call throws, only the exception text is stored on the cancel record, and any
            ' earlier message ID stays.
            TorikeshiRt = ShomeiLogic.ShomeiSoshinTorikeshi(sToutatuNo, UserInfo.UserID, True)
        Catch ex As Exception
            ComLogMan.OutputAPILog("署名送信取消", ex)
            entCancelData.CMsg.Value = ex.Message
            MDZ99999.GFnc_MessageFromDLL("ED2101", "送信データ取消中にエラーが発生しました。" & vbCrLf & "到達番号 = " & sToutatuNo & vbCrLf & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
            Return False
        End Try

        If TorikeshiRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Success Then
            ComLogMan.OutputDebugLog("署名送信取消API", str_Msg, TorikeshiRt)
            Return True
        End If

        ComLogMan.OutputAPILog(TorikeshiRt.message, TorikeshiRt.messageId, str_Msg, "")
        ' A rejected request puts the API's message ID and text on the cancel record, which the
        ' caller then saves.
        entCancelData.CMsgId.Value = TorikeshiRt.messageId
        entCancelData.CMsg.Value = TorikeshiRt.message
        Lsub_Show_API_Message(TorikeshiRt.messageId, TorikeshiRt.message)
        Return False

    End Function

    ''' <summary>
    ''' メールボックスのフォルダ名（事業所利用者は利用者ID、代理人は事業所番号）
    ''' </summary>
    Private Function Lfnc_Get_UserFolder(ByVal UserInfo As UserInfoEntity) As String
        ' An agent maps to the office number. This matches the per-office mailbox folders made
        ' when an agent is registered and the per-office entries built when users are loaded.
        If CommonManager.UserKind.DAIRININUSER = ComMan.UserKindGet(UserInfo.UserID) Then
            Return UserInfo.JigyosyoNo
        End If
        Return UserInfo.UserID
    End Function

    ''' <summary>
    ''' パスワードが設定されている時だけサイレントモードにする（受信と同じ）
    ''' </summary>
    Private Sub Lsub_Set_SilentMode()
        If Not String.IsNullOrEmpty(API_Password) Then
            Call New KokuhoChuokai.DensoSeikyuAPILibrary.SilentModeManager().EnableSilentMode(API_Password, True, Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' APIのエラーを表示する。パスワードが無い（サイレントモードでない）時は、受信と同じく
    ''' errcode_api.dat の [ERRCODE] で 1 とされたメッセージIDを表示しない。
    ''' </summary>
    Private Sub Lsub_Show_API_Message(ByVal sMsgId As String, ByVal sMsg As String)
        If String.IsNullOrEmpty(API_Password) Then
            ' errcode_api.dat is looked up beside this assembly, not in the startup folder.
            Dim errCodeAPI As String = Path.Combine(Path.GetDirectoryName(GetType(DataSendManager).Assembly.Location), "errcode_api.dat")
            ' Only the exact value "1" hides a message. A missing file or key gives the empty
            ' default, so the message is shown.
            If String.Equals(ComMan.ProfileGet("ERRCODE", sMsgId, "", errCodeAPI), "1") Then
                Return
            End If
        End If
        ' {1} appears twice to leave a blank line: ID "X" and text "Y" show as コード：X, a blank
        ' line, then Y.
        MDZ99999.GFnc_MessageFromDLL("ED2003", String.Format("コード：{0}{1}{1}{2}", sMsgId, vbCrLf, sMsg), MessageBoxDefaultButton.Button1)
    End Sub

End Class
