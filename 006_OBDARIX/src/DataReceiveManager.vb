' Receives results from the claims transmission API library for a list of users and files them
' into per-user mailbox folders and XML stores. DataRecieve drives each run under a named mutex
' and handles the users in order. For each user it fetches signature-send statuses
' (Lsub_Get_Smss_Detail), then the notice-document list (Lsub_Get_Ttbs_Detail), then the notice
' files (Lsub_Download_Ttbs). After the loop it fetches announcements (Lsub_Get_Osrs_Detail) for
' the first user only. The notice numbers and months found by the list step are kept in class
' fields that the download step reads, so the two must run in that order for the same user.
' API_Err_Flg records that an API error dialog was already shown, so callers skip their own
' generic error message.
Imports KDS_DL_RESULTINFO
Imports KDS_DL_COMMON
Imports DALVERO
Imports KDS_DL_COMMONLOG
Imports KDS_DL_DENSOKANRIXML
Imports System.IO
Imports KDS_DL_USERINFO
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' Instances keep per-run state in fields: the notice fields are rebuilt for each user by
''' Lsub_Get_Ttbs_Detail and read by Lsub_Download_Ttbs, and the API flags are reset at the start of
''' each run or user.
''' </summary>
Public Class DataReceiveManager

    ''' <summary>
    ''' Performs the zip extraction used for inspection results, cancel results and notice
    ''' documents; each result is stored in NotiResultEntity.
    ''' </summary>
    Dim Archive As New ArchiveDao
    ''' <summary>
    ''' Reads and writes the Kaigo_D.ini and errcode_api.dat profile values, tells user kinds apart
    ''' from the user ID, and supplies the system date text stamped on records.
    ''' </summary>
    Dim ComMan As New CommonManager
    ''' <summary>
    ''' Writes exception logs, API call logs that carry an array of call arguments, and debug logs
    ''' of API results.
    ''' </summary>
    Dim ComLogMan As New CommonLogManager
    ''' <summary>
    ''' Generates provisional transmission numbers, clears the temp folder and moves decoded files
    ''' out of it.
    ''' </summary>
    Dim ComFnc As New CommonInternetFunc
    ''' <summary>
    ''' Holds the result of the most recent Archive.Unzip call. Each unzip overwrites it, and the
    ''' caller checks Result straight after, showing ErrorCode and ErrorMessage when it is False.
    ''' </summary>
    Dim NotiResultEntity As New DataSourceResultInfoEntity

    '復号・変換処理とAPI処理の排他制御
    Private o_LockObj As New Object

    ''' <summary>
    ''' Notice numbers returned by the latest list call. Lsub_Get_Ttbs_Detail replaces it, and
    ''' DataRecieve tests it for emptiness and takes its maximum. Lsub_Download_Ttbs sends it to the
    ''' API and uses it to pick which unpacked archives belong to this run.
    ''' </summary>
    Private lst_TtbsNo As New List(Of String)
    ''' <summary>
    ''' Maps each notice number in lst_TtbsNo to its processing month. The download step uses the
    ''' month as the key of the status record and as the name of the folder whose files it counts.
    ''' </summary>
    Private TtbsSyoriYm As New Dictionary(Of String, String)

    ''' <summary>
    ''' Set to True whenever an API FatalError dialog or the not-installed message has been shown.
    ''' Callers check it so the user does not also get the generic ED3005 dialog for the same
    ''' failure. DataRecieve resets it for each user.
    ''' </summary>
    Private API_Err_Flg As Boolean = False

    ''' <summary>
    ''' Password of the first user in the list. When it is empty, silent mode is never switched on,
    ''' warnings end the status loop at once, and API errors are filtered through errcode_api.dat.
    ''' </summary>
    Private API_Password As String
    ''' <summary>
    ''' Starts False for each run and becomes True once the user answers Yes to an API warning.
    ''' After that, the repeated status call switches silent mode on with continue set to True.
    ''' </summary>
    Private API_ContinueFlg As Boolean
    ''' <summary>
    ''' Taken from the SILENTMODELOG key; when True, every silent-mode switch is written to the
    ''' debug log with the password masked.
    ''' </summary>
    Private SilentModeLog As Boolean

    ''' <summary>
    ''' データ受信
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DataRecieve(ByVal l_UserInfo As List(Of UserInfoEntity), ByVal MessageDispFlg As Boolean) As Boolean

        '2重起動OK---------------------------------------------------------------
        Dim m_oMutex As Mutex = New Mutex(False, "KokuhoChuokaiKaigoDensoSoft")
        ' The named mutex is polled with a zero timeout once per second until this process owns
        ' it, so two runs using this mutex name never overlap. The outer Finally releases it on
        ' every return path, including the early Return False branches inside the user loop.
        Dim blnIsMyMutex As Boolean = False

        While blnIsMyMutex = False
            If (m_oMutex.WaitOne(0, False) = True) Then
                blnIsMyMutex = True
            Else
                Threading.Thread.Sleep(1000)
            End If
        End While

        Try

            TtbsSyoriYm.Clear()

            Dim Jigyosyo As String = String.Empty
            Dim sIniPath As String = String.Empty
            Dim Result As CommonGlobalObject.Result = CommonGlobalObject.Result.Error

            ' Every user in the list shares the first user's password. l_UserInfo needs at least
            ' one entry: an empty list makes this index throw, and the outer Catch reports that as
            ' ED9990.
            API_Password = l_UserInfo(0).Password
            API_ContinueFlg = False

            ' Kaigo_D.ini sits next to the executable. Its LAST section holds SILENTMODELOG, and
            ' the run writes its JIGYOSHO and JIGYOSHO_BAN values.
            sIniPath = Path.Combine(Application.StartupPath, "Kaigo_D.ini")

            ' The stored value is upper-cased before the comparison, so "on" or "On" also turn
            ' logging on; a missing key yields the empty default and leaves it off.
            If String.Equals("ON", ComMan.ProfileGet("LAST", "SILENTMODELOG", "", sIniPath).ToUpper) Then
                SilentModeLog = True
            Else
                SilentModeLog = False

            End If

            ' JIGYOSHO always records the first user's ID, whichever user is being processed
            ' later.
            ComMan.ProfileSet("LAST", "JIGYOSHO", l_UserInfo(0).UserID, sIniPath)

            For Each UserInfo As UserInfoEntity In l_UserInfo
                ' Each user is processed while holding the auto-receive mutex. The inner Finally
                ' releases and closes it even when a Return False leaves the loop early, and only
                ' then does the outer Finally release the run mutex.
                Dim autoRcvMutex As Mutex = WaitForAutoReceiveMutex()

                Try
                    ' Cleared for each user, so a dialog shown for an earlier user does not hide
                    ' the generic message for this one.
                    API_Err_Flg = False

                    ' The mailbox folder name depends on the user kind. A user ID of neither kind
                    ' keeps Jigyosyo at the previous user's value, or empty for the first user.
                    If CommonManager.UserKind.IJIGYOSYOUSER = ComMan.UserKindGet(UserInfo.UserID) Then

                        Jigyosyo = UserInfo.UserID
                        ' An internet office user's mailbox folder is its user ID. An agent's
                        ' is the office number, which is also recorded as JIGYOSHO_BAN.
                        ComMan.ProfileSet("LAST", "JIGYOSHO_BAN", "", sIniPath)

                    ElseIf CommonManager.UserKind.DAIRININUSER = ComMan.UserKindGet(UserInfo.UserID) Then

                        Jigyosyo = UserInfo.JigyosyoNo
                        ComMan.ProfileSet("LAST", "JIGYOSHO_BAN", UserInfo.JigyosyoNo, sIniPath)

                    End If

                    ' Statuses are handled first. Success goes on to the notice steps. Error shows
                    ' ED3005 unless an API dialog was already shown. Cancel comes from an API
                    ' warning that was declined or cannot be continued, and it ends the run
                    ' without a message.
                    Result = Lsub_Get_Smss_Detail(Jigyosyo, UserInfo)

                    If Result = CommonGlobalObject.Result.Success Then

                        ' Fills lst_TtbsNo and TtbsSyoriYm for this user. A False result stops the
                        ' whole run, so any remaining users are not processed.
                        If Lsub_Get_Ttbs_Detail(Jigyosyo, UserInfo) = False Then
                            If API_Err_Flg = False Then
                                MDZ99999.GFnc_MessageFromDLL("ED3005", "データの受信中にエラーが発生しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。", Windows.Forms.MessageBoxDefaultButton.Button1)
                            End If
                            Return False
                        End If

                        ' The download is called only when the list returned at least one new
                        ' notice number.
                        If Not lst_TtbsNo Is Nothing AndAlso lst_TtbsNo.Count > 0 Then

                            If Lsub_Download_Ttbs(Jigyosyo, UserInfo) = False Then
                                If API_Err_Flg = False Then
                                    MDZ99999.GFnc_MessageFromDLL("ED3005", "データの受信中にエラーが発生しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。", Windows.Forms.MessageBoxDefaultButton.Button1)
                                End If
                                Return False
                            End If
                            Dim xmlTbns As DataResultXmlTutiBunsyo = New DataResultXmlTutiBunsyo(Jigyosyo)
                            Dim entTbnsInfo As DataResultXmlTutiBunsyoEntity = New DataResultXmlTutiBunsyoEntity
                            ' The largest number by string comparison becomes the stored
                            ' new-notice number, and the next list call starts one above it.
                            ' Numbers keep their zero padding, so equal-length values sort as
                            ' numbers do, e.g. "0099" before "0100".
                            entTbnsInfo.NewNoticeNo.Value = lst_TtbsNo.Max
                            xmlTbns.Update(entTbnsInfo)

                        End If

                    ElseIf Result = CommonGlobalObject.Result.Error Then
                        If API_Err_Flg = False Then
                            MDZ99999.GFnc_MessageFromDLL("ED3005", "データの受信中にエラーが発生しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。", Windows.Forms.MessageBoxDefaultButton.Button1)
                        End If
                        Return False
                    ElseIf Result = CommonGlobalObject.Result.Cancel Then
                        Return False
                    End If

                Catch ex As Exception
                    ' Rethrown unchanged, so the outer Catch logs it and shows ED9990 after the
                    ' inner Finally has released the auto-receive mutex.
                    Throw

                Finally
                    '同期処理終了
                    autoRcvMutex.ReleaseMutex()
                    autoRcvMutex.Close()
                End Try
            Next

            'お知らせ一覧取得
            ComMan.ProfileSet("LAST", "JIGYOSHO_BAN", "", sIniPath)
            ' JIGYOSHO_BAN is cleared first. Announcements are then fetched once, for the first
            ' user's ID, not for each user.
            If Lsub_Get_Osrs_Detail(l_UserInfo(0).UserID) = False Then
                If API_Err_Flg = False Then
                    MDZ99999.GFnc_MessageFromDLL("ED3005", "データの受信中にエラーが発生しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。", Windows.Forms.MessageBoxDefaultButton.Button1)
                End If
                Return False
            End If

            '終了時のメッセージのON/OFF
            If MessageDispFlg Then
                ' With MessageDispFlg False the run ends without a completion dialog, although
                ' error dialogs can still appear.
                MDZ99999.GFnc_MessageFromDLL("ID3001", "データの受信処理が完了しました。", Windows.Forms.MessageBoxDefaultButton.Button1)
            End If

            Return True

        Catch exFileNotFound As FileNotFoundException

            ' A FileNotFoundException anywhere in the run is reported with ED0003 as the API not
            ' being installed.
            ComLogMan.OutputLog(1, exFileNotFound, "")

            MDZ99999.GFnc_MessageFromDLL("ED0003", "伝送請求APIがインストールされていません。" & vbCrLf & vbCrLf & "介護伝送ソフトのインストールCDより、" & vbCrLf & "伝送請求APIをインストールしてください。", Windows.Forms.MessageBoxDefaultButton.Button1)

            Return False

        Catch ex As Exception

            ComLogMan.OutputLog(1, ex, "")

            MDZ99999.GFnc_MessageFromDLL("ED9990", "受信処理でエラーが発生しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。" & vbCrLf & vbCrLf & ex.ToString, Windows.Forms.MessageBoxDefaultButton.Button1)

            Return False

        Finally
            '二重起動OK起動終了 ---------------------------------------------------------------------------
            m_oMutex.ReleaseMutex()
            ' ReleaseMutex here relies on the While loop above having gained ownership, which
            ' always happens before the Try is entered.
            m_oMutex.Close()
        End Try


    End Function

    ''' <summary>
    ''' Fetches signature-send statuses for the user's office and prefecture and matches each
    ''' returned claim against the send-data and cancel-data XML stores under sUserFolder. It
    ''' returns Success when there is nothing to process or every item was handled, and Cancel when
    ''' the API ended on a warning. It returns Error on exceptions, fatal results or failed result
    ''' downloads. For each claim it also updates the monthly status record, fetches the inspection
    ''' result once per send record, and fetches the cancel result once per cancel record.
    ''' </summary>
    Public Function Lsub_Get_Smss_Detail(ByVal sUserFolder As String,
                                          UserInfo As UserInfoEntity) As CommonGlobalObject.Result

        ComLogMan.OutputDebugLog("【署名送信ｽﾃｰﾀｽ取得処理開始】")

        Dim str_Msg As String()

        Dim xmlSendData As DataSendXmlSendData
        Dim xmlCancelData As DataSendXmlCancelData

        Dim entSendData As DataSendXmlSendDataEntity = Nothing
        Dim entCancelData As DataSendXmlCancelDataEntity = Nothing
        Dim entIfInfo As InterfaceXmlEntity = New InterfaceXmlEntity

        Dim isEdit As Boolean = False
        Dim IsCancelDataexist As Boolean = False

        Dim sTtouNo As String = String.Empty
        Dim sSyoriTaisyoYm As String = String.Empty
        Dim sStatusCd As String = String.Empty

        Dim sUserId As String = UserInfo.UserID

        '伝達管理データ
        Try
            Dim ShomeiLogic As New KokuhoChuokai.DensoSeikyuAPILibrary.LogicClass.ShomeiLogic
            Dim ShomeiStatusRt As New KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.ShomeiStatusResult

            ' The status call repeats while the user agrees to continue after a warning. The loop
            ' condition, which shows the warning dialog, is reached only when the body ends
            ' without Exit Do. That happens only for the three listed warning IDs, and only with a
            ' password set. A Yes answer sets API_ContinueFlg, so the next pass switches silent
            ' mode on with continue True; No leaves the result at Warning.
            Do
                Lsub_Set_SilentMode(API_ContinueFlg)

                Try
                    ShomeiStatusRt = ShomeiLogic.GetShomeiStatus(UserInfo.JigyosyoNo, UserInfo.TodofukenNo,
                                                      Nothing, Nothing, UserInfo.UserID, True)
                Catch ex As TypeInitializationException
                    ComLogMan.OutputLog(1, ex, "")
                    MDZ99999.GFnc_MessageFromDLL("ED0003", "伝送請求APIがインストールされていません。" & vbCrLf & vbCrLf & "介護伝送ソフトのインストールCDより、" & vbCrLf & "伝送請求APIをインストールしてください。", Windows.Forms.MessageBoxDefaultButton.Button1)
                    API_Err_Flg = True

                    Return CommonGlobalObject.Result.Error
                Catch ex As Exception
                    ComLogMan.OutputAPILog("署名送信ｽﾃｰﾀｽ取得", ex)

                    Return CommonGlobalObject.Result.Error
                End Try

                ' A text copy of the call's arguments, used only in the API log entries.
                str_Msg = {UserInfo.JigyosyoNo, UserInfo.TodofukenNo, "Nothing", "Nothing", UserInfo.UserID, "True"}

                If ShomeiStatusRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.FatalError Then
                    ComLogMan.OutputAPILog(ShomeiStatusRt.message, ShomeiStatusRt.messageId, str_Msg, "")

                    Lsub_Show_API_Message(ShomeiStatusRt.messageId, ShomeiStatusRt.message)
                    API_Err_Flg = True

                    Return CommonGlobalObject.Result.Error

                ElseIf ShomeiStatusRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Warning Then

                    ' Without a password the warning is never retried, so the method returns
                    ' Cancel below.
                    If String.IsNullOrEmpty(API_Password) Then
                        Exit Do
                    End If

                    Select Case ShomeiStatusRt.messageId
                        Case "S1MNM4C74W", "S1MNM5C29W", "S1MNM5C30W"
                            '警告処理はメッセージ表示後は処理継続
                            ComLogMan.OutputAPILog(ShomeiStatusRt.message, ShomeiStatusRt.messageId, str_Msg, "")
                        Case Else
                            ' Any other warning ID also leaves the loop without a dialog and ends
                            ' in Cancel.
                            Exit Do
                    End Select


                Else
                    Exit Do
                End If
            Loop While Lfnc_Show_API_Warning(ShomeiStatusRt.messageId, ShomeiStatusRt.message)

            ' The result is still Warning here either because the user declined to continue or
            ' because the warning was not one that can be retried.
            If ShomeiStatusRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Warning Then
                Return CommonGlobalObject.Result.Cancel
            End If

            If ShomeiStatusRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Success Then

                ComLogMan.OutputDebugLog("署名送信ステータス取得API", str_Msg, ShomeiStatusRt)

                ' A missing or empty claim list means there is nothing to match up.
                If ShomeiStatusRt.seikyuInfoList Is Nothing OrElse ShomeiStatusRt.seikyuInfoList.Count = 0 Then
                    Return CommonGlobalObject.Result.Success
                End If

                For Each SkInfo As KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.SeikyuInfo In ShomeiStatusRt.seikyuInfoList

                    ' The monthly status record is updated before any lookup, so even claims that
                    ' are skipped below still raise the month's status level.
                    Lsub_Upd_SsshStatusInfo(SkInfo.shoriTaishoNengetsu, SkInfo.kihonStatusCode, sUserFolder)

                    Dim dicCondition As New Dictionary(Of String, String)
                    Dim dicAttrCondition As New Dictionary(Of String, String)

                    ' Send records are matched on 到達番号, taken from the API's totatsuNo.
                    dicCondition.Add("到達番号", SkInfo.totatsuNo)

                    '送信データ
                    xmlSendData = New DataSendXmlSendData(sUserFolder)
                    entSendData = xmlSendData.SearchSingle(Nothing, dicCondition)

                    Dim xmlStatusMap As StatusMapXml

                    ' For codes 5C01 to 5C05 a missing record gets a second lookup through
                    ' SearchList with its flag set to True, and the first match is used.
                    If entSendData Is Nothing Then
                        If String.Equals("5C01", SkInfo.kihonStatusCode) OrElse
                           String.Equals("5C02", SkInfo.kihonStatusCode) OrElse
                           String.Equals("5C03", SkInfo.kihonStatusCode) OrElse
                           String.Equals("5C04", SkInfo.kihonStatusCode) OrElse
                           String.Equals("5C05", SkInfo.kihonStatusCode) Then

                            Dim lstSendData As List(Of DataSendXmlSendDataEntity) = xmlSendData.SearchList(Nothing, dicCondition, True, "")
                            If Not lstSendData Is Nothing AndAlso lstSendData.Count > 0 Then
                                entSendData = lstSendData(0)
                            End If
                        End If
                    End If

                    ' When no record exists, a new one is built only for codes 5C01 to 5C05. For
                    ' any other code entSendData stays Nothing, and this claim gets no send or
                    ' cancel processing.
                    If entSendData Is Nothing Then
                        isEdit = False

                        If String.Equals("5C01", SkInfo.kihonStatusCode) OrElse
                           String.Equals("5C02", SkInfo.kihonStatusCode) OrElse
                           String.Equals("5C03", SkInfo.kihonStatusCode) OrElse
                           String.Equals("5C04", SkInfo.kihonStatusCode) OrElse
                           String.Equals("5C05", SkInfo.kihonStatusCode) Then

                            entSendData = New DataSendXmlSendDataEntity
                            ' A fresh provisional number from GFNC_GET_DENSONUMBER becomes the
                            ' record's 仮到達番号 and later names its RegistAttach folder. File name
                            ' and path are set to "－" because no local send file exists.
                            entSendData.KaritoutatuNo.Value = ComFnc.GFNC_GET_DENSONUMBER()
                            entSendData.ToutatuNo.Value = SkInfo.totatsuNo
                            entSendData.SousinFileName.Value = "－"
                            entSendData.SousinFilePath.Value = "－"
                            entSendData.CreateDate.Value = ComMan.SystemDateEdit()
                            entSendData.SendDate.Value = ComMan.SystemDateEdit()
                            entSendData.ToutatuDate.Value = ComMan.SystemDateEdit()
                            entSendData.MidokuFlg.Value = "1"
                        End If
                    Else
                        isEdit = True

                        ' A record marked as deleted is restored, since the API still reports it.
                        If String.Equals(entSendData.DeleteFlag.Value, "1") Then
                            entSendData.DeleteFlag.Value = ""
                            entSendData.DeleteDate.Value = ""
                        End If
                    End If

                    If Not entSendData Is Nothing Then

                        'ステータス
                        xmlStatusMap = New StatusMapXml
                        Dim sOldStatus As String = entSendData.Status.Value
                        ' The record is marked unread only when the status text changes.
                        entSendData.Status.Value = xmlStatusMap.SubGetStatusName(SkInfo.kihonStatusCode, CommonGlobalObject.StatusKind.KIHONSTATUS)
                        If Not String.Equals(sOldStatus, entSendData.Status.Value) Then
                            entSendData.MidokuFlg.Value = "1"
                        End If

                        '到達
                        If String.Equals("5C10", SkInfo.kihonStatusCode) Then
                            ' Code 5C10 marks the arrival as failed and copies the API's form
                            ' error ID and message. Every other code marks it as arrived and
                            ' clears both.
                            entSendData.Toutatu.Value = "×"
                            entSendData.ToutatuMsgId.Value = SkInfo.formErrorMessageId
                            entSendData.ToutatuMsg.Value = SkInfo.formErrorMessage
                        Else
                            entSendData.Toutatu.Value = "○"
                            entSendData.ToutatuMsgId.Value = String.Empty
                            entSendData.ToutatuMsg.Value = String.Empty
                        End If

                        '取消
                        If Not String.Equals("↓", entSendData.Cancel.Value) Then
                            ' A cancel column already showing "↓" is kept; "↓" is set further down
                            ' once a cancel has a send date. Otherwise codes 5C06 to 5C12 set the
                            ' column to "－".
                            If String.Equals("5C06", SkInfo.kihonStatusCode) OrElse
                               String.Equals("5C07", SkInfo.kihonStatusCode) OrElse
                               String.Equals("5C08", SkInfo.kihonStatusCode) OrElse
                               String.Equals("5C09", SkInfo.kihonStatusCode) OrElse
                               String.Equals("5C10", SkInfo.kihonStatusCode) OrElse
                               String.Equals("5C11", SkInfo.kihonStatusCode) OrElse
                               String.Equals("5C12", SkInfo.kihonStatusCode) Then
                                entSendData.Cancel.Value = "－"
                            End If
                        End If

                        '点検結果
                        If Not String.Equals("5C01", SkInfo.kihonStatusCode) AndAlso
                           Not String.Equals("5C10", SkInfo.kihonStatusCode) AndAlso
                           Not String.Equals("5C02", SkInfo.kihonStatusCode) AndAlso
                           Not String.Equals("5C03", SkInfo.kihonStatusCode) AndAlso
                           String.IsNullOrEmpty(entSendData.TenkenDate.Value) Then

                            ' The inspection result is fetched only while TenkenDate is empty and
                            ' the code is not 5C01, 5C02, 5C03 or 5C10. A failed download ends the
                            ' whole status pass with Error, leaving later claims unprocessed.
                            If Not Lsub_Get_SmssTkRt_Detail(entSendData.KaritoutatuNo.Value, SkInfo.totatsuNo, sUserFolder, UserInfo.UserID) Then
                                Return CommonGlobalObject.Result.Error
                            End If

                            ' Lsub_Get_SmssTkRt_Detail saves into this same folder, named after
                            ' the provisional number. The code looks inside it for a zip named
                            ' after the record's 到達番号.
                            Dim sTenkenPath As String = Path.Combine(CommonGlobalObject.PATH_MAILBOX, sUserFolder, "Attachment", "RegistAttach", entSendData.KaritoutatuNo.Value)
                            Dim sTenkenZipPath As String = String.Empty

                            If Directory.Exists(sTenkenPath) Then
                                sTenkenZipPath = Path.Combine(sTenkenPath, entSendData.ToutatuNo.Value & ".zip")

                                If File.Exists(sTenkenZipPath) Then

                                    '解凍
                                    NotiResultEntity = Archive.Unzip(sTenkenZipPath, sTenkenPath)
                                    ' After an unzip failure the dialog is shown, and Continue For
                                    ' moves on to the next claim without saving this record or its
                                    ' cancel data.
                                    If NotiResultEntity.Result = False Then
                                        MDZ99999.GFnc_MessageFromDLL(NotiResultEntity.ErrorCode, NotiResultEntity.ErrorMessage, Windows.Forms.MessageBoxDefaultButton.Button1)
                                        Continue For
                                    End If

                                    ' Turns TransmitInfo.txt, if present, into TransmitInfo.xml
                                    ' before interface.xml is read.
                                    Lfnc_Xml_Update(sTenkenPath)

                                    ' The accept mark depends on both the status code and
                                    ' interface.xml's KindCode. 5C11 with kind 22, or 5C12 with
                                    ' kind 23, gives "×"; kind 24 gives "△"; codes 5C05 to 5C09
                                    ' give "○" only with kind 25. Any other combination leaves the
                                    ' mark as it was.
                                    entIfInfo = New InterfaceXml().SubGetIfInfo(Path.Combine(sTenkenPath, "interface.xml"))

                                    '受付
                                    If (String.Equals("5C11", SkInfo.kihonStatusCode) AndAlso String.Equals("22", entIfInfo.KindCode.Value)) OrElse
                                       (String.Equals("5C12", SkInfo.kihonStatusCode) AndAlso String.Equals("23", entIfInfo.KindCode.Value)) Then
                                        entSendData.Accept.Value = "×"
                                    ElseIf String.Equals("24", entIfInfo.KindCode.Value) Then
                                        entSendData.Accept.Value = "△"
                                    ElseIf String.Equals("5C05", SkInfo.kihonStatusCode) OrElse
                                           String.Equals("5C06", SkInfo.kihonStatusCode) OrElse
                                           String.Equals("5C07", SkInfo.kihonStatusCode) OrElse
                                           String.Equals("5C08", SkInfo.kihonStatusCode) OrElse
                                           String.Equals("5C09", SkInfo.kihonStatusCode) Then
                                        If String.Equals("25", entIfInfo.KindCode.Value) Then
                                            entSendData.Accept.Value = "○"
                                        End If
                                    End If

                                    ' These inspection fields come from interface.xml. A non-empty
                                    ' TenkenDate stops the fetch block above from running again
                                    ' for this record on later receives.
                                    entSendData.TenkenDate.Value = entIfInfo.SyoriDate.Value
                                    entSendData.TenkenResult.Value = entIfInfo.TenkenRelt.Value
                                    entSendData.ErrCode.Value = entIfInfo.ErrorCd.Value
                                    entSendData.GaibuChkResult.Value = entIfInfo.GaibuErrorCd.Value
                                    entSendData.YosikiChkResult.Value = entIfInfo.YosikiError.Value

                                    ' Attachment names are stored comma-joined, e.g. a.csv and
                                    ' b.pdf become "a.csv,b.pdf"; with no attachments the old
                                    ' value is kept.
                                    If Not entIfInfo.AttachFileList Is Nothing AndAlso entIfInfo.AttachFileList.Count > 0 Then
                                        entSendData.TenkenReltFileName.Value = String.Join(",", entIfInfo.AttachFileList.ToArray)
                                    End If

                                    entSendData.TenkenReltFilePath.Value = sTenkenPath
                                End If
                            End If
                        End If

                        ' isEdit picks Update or Create, so a record built above is created once
                        ' and updated from then on.
                        If isEdit Then
                            xmlSendData.Update(entSendData)
                        Else
                            xmlSendData.Create(entSendData)
                        End If

                        '取消データ
                        IsCancelDataexist = True
                        ' IsCancelDataexist was just set to True. It becomes False only when a
                        ' fresh cancel record is built, which turns the save below into a Create.
                        xmlCancelData = New DataSendXmlCancelData(sUserFolder)
                        entCancelData = Nothing
                        dicAttrCondition = New Dictionary(Of String, String)
                        dicCondition = New Dictionary(Of String, String)

                        ' Sub-status 0 or 9 only looks up an existing cancel record. The lookup
                        ' uses the send record's cancel number, or, for a newly built send record,
                        ' the target 到達番号. No new cancel record is made on this path.
                        If String.Equals("0", SkInfo.subStatusCode) OrElse String.Equals("9", SkInfo.subStatusCode) Then

                            If Not String.IsNullOrEmpty(entSendData.CancelSendSeiriNo.Value) Then
                                dicAttrCondition.Add("仮到達番号", entSendData.CancelSendSeiriNo.Value)
                                entCancelData = xmlCancelData.SearchSingle(dicAttrCondition, Nothing)
                            ElseIf Not isEdit Then
                                dicCondition.Add("取消対象の到達番号", entSendData.ToutatuNo.Value)
                                entCancelData = xmlCancelData.SearchSingle(Nothing, dicCondition)
                            End If

                            ' For sub-status 0 or 9, a cancel record found without a send date is
                            ' ignored, so none of its fields are touched.
                            If Not entCancelData Is Nothing AndAlso String.IsNullOrEmpty(entCancelData.CSendDate.Value) Then
                                entCancelData = Nothing
                            End If

                        Else

                            ' For other sub-statuses both lookups also fall back to SearchList
                            ' with its flag set. When nothing is found, a new cancel record is
                            ' built with a fresh provisional number and today's creation and send
                            ' dates.
                            If Not String.IsNullOrEmpty(entSendData.CancelSendSeiriNo.Value) Then
                                dicAttrCondition.Add("仮到達番号", entSendData.CancelSendSeiriNo.Value)
                                entCancelData = xmlCancelData.SearchSingle(dicAttrCondition, Nothing)

                                If entCancelData Is Nothing Then
                                    Dim lstCancelData As List(Of DataSendXmlCancelDataEntity) = xmlCancelData.SearchList(dicAttrCondition, Nothing, True, "")
                                    If Not lstCancelData Is Nothing AndAlso lstCancelData.Count > 0 Then
                                        entCancelData = lstCancelData(0)
                                    End If
                                End If
                            ElseIf Not isEdit Then
                                dicCondition.Add("取消対象の到達番号", entSendData.ToutatuNo.Value)
                                entCancelData = xmlCancelData.SearchSingle(Nothing, dicCondition)

                                If entCancelData Is Nothing Then
                                    Dim lstCancelData As List(Of DataSendXmlCancelDataEntity) = xmlCancelData.SearchList(Nothing, dicCondition, True, "")
                                    If Not lstCancelData Is Nothing AndAlso lstCancelData.Count > 0 Then
                                        entCancelData = lstCancelData(0)
                                    End If
                                End If
                            End If

                            If entCancelData Is Nothing Then
                                IsCancelDataexist = False

                                entCancelData = New DataSendXmlCancelDataEntity
                                entCancelData.KaritoutatuNo.Value = ComFnc.GFNC_GET_DENSONUMBER()
                                entCancelData.CancelObjToutatuNo.Value = SkInfo.totatsuNo
                                entCancelData.CCreateDate.Value = ComMan.SystemDateEdit()
                                entCancelData.CSendDate.Value = ComMan.SystemDateEdit()
                            Else
                                ' An existing cancel record keeps any send date it has, and its
                                ' message fields are cleared for the new status.
                                If String.IsNullOrEmpty(entCancelData.CSendDate.Value) Then
                                    entCancelData.CSendDate.Value = ComMan.SystemDateEdit()
                                End If
                                entCancelData.CMsgId.Value = String.Empty
                                entCancelData.CMsg.Value = String.Empty
                            End If

                        End If

                        If Not entCancelData Is Nothing Then

                            ' The cancel arrival column is always set to "－", whatever the
                            ' sub-status.
                            entCancelData.CToutatu.Value = "－"

                            Dim sOldCStatus As String = entCancelData.CStatus.Value
                            ' Unread is set only when the text changes.
                            entCancelData.CStatus.Value = xmlStatusMap.SubGetStatusName(SkInfo.subStatusCode, CommonGlobalObject.StatusKind.SUBSTATUS)
                            If Not String.Equals(sOldCStatus, entCancelData.CStatus.Value) Then
                                entCancelData.CMidokuFlg.Value = "1"
                            End If

                            ' Sub-status 1 or 2 clears the accept mark, 9 sets "○" and 0 sets "×";
                            ' any other value leaves it unchanged.
                            If Not entIfInfo Is Nothing Then
                                If String.Equals("1", SkInfo.subStatusCode) OrElse String.Equals("2", SkInfo.subStatusCode) Then
                                    entCancelData.CAccept.Value = ""
                                ElseIf String.Equals("9", SkInfo.subStatusCode) Then
                                    entCancelData.CAccept.Value = "○"
                                ElseIf String.Equals("0", SkInfo.subStatusCode) Then
                                    entCancelData.CAccept.Value = "×"
                                End If
                            End If

                            ' Any earlier deletion of the cancel record is undone.
                            entCancelData.CDeleteFlag.Value = ""
                            entCancelData.CDeleteDate.Value = ""

                            If String.Equals("9", SkInfo.subStatusCode) OrElse String.Equals("0", SkInfo.subStatusCode) Then

                                ' The cancel result is fetched only once. The accept date is
                                ' stamped with now, so later runs skip this block. The date is
                                ' then replaced by interface.xml's processing date when that file
                                ' is read.
                                If Not String.IsNullOrEmpty(entCancelData.CSendDate.Value) AndAlso String.IsNullOrEmpty(entCancelData.CancelAcceptDate.Value) Then

                                    entCancelData.CancelAcceptDate.Value = ComMan.SystemDateEdit()

                                    ' The API is queried with the original send's 到達番号, while the
                                    ' files are saved under the cancel record's own provisional
                                    ' number.
                                    If Not Lsub_Get_SmsstkRelt_Detail(entSendData.ToutatuNo.Value, entCancelData.KaritoutatuNo.Value, sUserFolder, UserInfo.UserID) Then
                                        Return CommonGlobalObject.Result.Error
                                    End If

                                    Dim sCancelPath As String = Path.Combine(CommonGlobalObject.PATH_MAILBOX, sUserFolder, "Attachment", "RegistAttach", entCancelData.KaritoutatuNo.Value)

                                    If Directory.Exists(sCancelPath) Then
                                        Dim sCancelFiles() As String = Directory.GetFiles(sCancelPath)

                                        If sCancelFiles.Length > 0 Then
                                            ' Only the first path returned by Directory.GetFiles
                                            ' is looked at. A .zip is extracted in place first,
                                            ' and interface.xml is then read from the same folder.
                                            Dim sCancelFile As String = sCancelFiles(0)

                                            If String.Equals(Path.GetExtension(sCancelFile).ToLower, ".zip") Then
                                                '解凍
                                                NotiResultEntity = Archive.Unzip(sCancelFile, sCancelPath)
                                                If NotiResultEntity.Result = False Then
                                                    MDZ99999.GFnc_MessageFromDLL(NotiResultEntity.ErrorCode, NotiResultEntity.ErrorMessage, Windows.Forms.MessageBoxDefaultButton.Button1)
                                                    ' As with the inspection unzip, a failure here skips
                                                    ' to the next claim without saving this cancel
                                                    ' record.
                                                    Continue For
                                                End If
                                            End If

                                            entIfInfo = New InterfaceXml().SubGetIfInfo(Path.Combine(sCancelPath, "interface.xml"))
                                            If Not entIfInfo Is Nothing Then
                                                entCancelData.CancelAcceptDate.Value = entIfInfo.SyoriDate.Value
                                                entCancelData.CErrCode.Value = entIfInfo.ErrorCd.Value
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            ' IsCancelDataexist picks Create for a newly built record and Update
                            ' for one that was found.
                            If Not IsCancelDataexist Then
                                xmlCancelData.Create(entCancelData)
                            Else
                                xmlCancelData.Update(entCancelData)
                            End If

                            '送信データの取消整理番号更新
                            xmlSendData = New DataSendXmlSendData(sUserFolder)
                            ' The send record is read back from the store, so this update starts
                            ' from what was saved above. Its cancel number then points at this
                            ' cancel record.
                            dicCondition = New Dictionary(Of String, String)
                            dicCondition.Add("到達番号", SkInfo.totatsuNo)
                            entSendData = xmlSendData.SearchSingle(Nothing, dicCondition)
                            entSendData.CancelSendSeiriNo.Value = entCancelData.KaritoutatuNo.Value

                            ' "↓" is set once the cancel has a send date, and it keeps the cancel
                            ' column from being overwritten with "－" on later runs.
                            If Not String.IsNullOrEmpty(entCancelData.CSendDate.Value) Then
                                entSendData.Cancel.Value = "↓"
                            End If

                            xmlSendData.Update(entSendData)
                        End If
                    End If
                Next
            End If

            ComLogMan.OutputDebugLog("【署名送信ｽﾃｰﾀｽ取得処理完了】")

            Return CommonGlobalObject.Result.Success
        Catch exFileNotFound As FileNotFoundException
            ComLogMan.OutputLog(1, exFileNotFound, "")
            MDZ99999.GFnc_MessageFromDLL("ED0003", "伝送請求APIがインストールされていません。" & vbCrLf & vbCrLf & "介護伝送ソフトのインストールCDより、" & vbCrLf & "伝送請求APIをインストールしてください。", Windows.Forms.MessageBoxDefaultButton.Button1)

            Return CommonGlobalObject.Result.Error
        Catch ex As Exception
            ComLogMan.OutputLog(1, ex, "")
            MDZ99999.GFnc_MessageFromDLL("ED9990", "署名送信ｽﾃｰﾀｽ取得処理でエラーが発生しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。" & vbCrLf & vbCrLf & ex.ToString, Windows.Forms.MessageBoxDefaultButton.Button1)

            Return CommonGlobalObject.Result.Error
        End Try

    End Function

    ''' <summary>
    ''' Downloads the inspection result for one 到達番号 into RegistAttach, under the send record's
    ''' provisional number. It returns True when the API returns no file or when the file was saved.
    ''' It returns False on exceptions, FatalError or Warning results, temp-folder failures and
    ''' failed moves. A .kcps file is decoded into PATH_TEMP and moved out of it; any other file is
    ''' written as received.
    ''' </summary>
    Public Function Lsub_Get_SmssTkRt_Detail(ByVal sKariToutatuNo As String,
                                              ByVal sToutatuNo As String,
                                              ByVal sUserFolder As String,
                                              ByVal sUserId As String) As Boolean

        Dim str_Msg(3) As String

        ComLogMan.OutputDebugLog("【署名送信点検結果取得処理開始】")

        '署名送信点検結果取得API
        Dim ShomeiLogic As New KokuhoChuokai.DensoSeikyuAPILibrary.LogicClass.ShomeiLogic
        Dim ShomeiRt As New KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.ShomeiTenkenResult

        ' Silent mode is switched on with continue set to True here, unlike the status call, which
        ' passes API_ContinueFlg.
        Lsub_Set_SilentMode(True)

        Try

            ShomeiRt = ShomeiLogic.GetShomeiSoshinTenkenKekka(sToutatuNo, sUserId, True)

        Catch ex As Exception
            ComLogMan.OutputAPILog("署名送信点検結果取得", ex)
            Return False
        End Try

        str_Msg = {sToutatuNo, sUserId, "True"}

        If ShomeiRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.FatalError Then

            ComLogMan.OutputAPILog(ShomeiRt.message, ShomeiRt.messageId, str_Msg, "")

            Lsub_Show_API_Message(ShomeiRt.messageId, ShomeiRt.message)
            API_Err_Flg = True

            Return False

        ElseIf ShomeiRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Warning Then

            ' A Warning ends the download with False and no dialog. The caller then returns Error,
            ' so DataRecieve shows ED3005.
            Return False

        ElseIf ShomeiRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Success Then

            ComLogMan.OutputDebugLog("署名送信点検結果取得API", str_Msg, ShomeiRt)
            ' No file in the result still counts as success. The caller then finds no zip and
            ' leaves the inspection fields empty.
            If ShomeiRt.tenkenKekka Is Nothing Then
                Return True
            End If

            Dim sSaveFolderPath As String = Path.Combine(CommonGlobalObject.PATH_MAILBOX, sUserFolder, "Attachment", "RegistAttach",
                                                           sKariToutatuNo) & IO.Path.DirectorySeparatorChar

            ' The folder is created up front, so both the decode-and-move path and the direct
            ' write have somewhere to put the file.
            If Directory.Exists(sSaveFolderPath) = False Then

                Directory.CreateDirectory(sSaveFolderPath)

            End If

            ' The path is chosen by the extension of the returned file name, compared without
            ' regard to case, so ".KCPS" is also decoded.
            If String.Equals(".kcps", IO.Path.GetExtension(ShomeiRt.tenkenKekkaFileName), System.StringComparison.InvariantCultureIgnoreCase) Then '.kcps

                ' PATH_TEMP is shared by every decode in this class. It is emptied before
                ' decoding, so when GSUB_MOVE_FILE moves its contents, they come only from this
                ' decode.
                Dim DecodeLogic As New KokuhoChuokai.DensoSeikyuAPILibrary.LogicClass.DecodeLogic
                Dim DecodeRt As New KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.FukugoResult

                '一時フォルダを空にする
                If Not ComFnc.GSUB_FOLDER_CLEAR(CommonGlobalObject.PATH_TEMP) Then
                    MDZ99999.GFnc_MessageFromDLL("ED3001", String.Format("受付点検受信後、ファイルの移動に失敗しました。" & vbCrLf & "ファイル名 = {0}" & vbCrLf & vbCrLf & "再度受信してください。", CommonGlobalObject.PATH_TEMP), Windows.Forms.MessageBoxDefaultButton.Button1)
                    Return False
                End If

                Lsub_Set_SilentMode(True)

                Try

                    '復号処理API 戻り値：復号処理結果レスポンス
                    DecodeRt = DecodeLogic.CallDecodeTool(ShomeiRt.tenkenKekka, CommonGlobalObject.PATH_TEMP)

                Catch ex As Exception
                    ComLogMan.OutputAPILog("復号処理", ex)

                    Return False
                End Try

                ' The decode result is handled like a download result: FatalError shows the API
                ' dialog and sets API_Err_Flg, and Warning returns False without a dialog.
                If DecodeRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.FatalError Then

                    str_Msg = {sSaveFolderPath}

                    ComLogMan.OutputAPILog(DecodeRt.message, DecodeRt.messageId, str_Msg, "")

                    Lsub_Show_API_Message(DecodeRt.messageId, DecodeRt.message)
                    API_Err_Flg = True

                    Return False

                ElseIf DecodeRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Warning Then

                    Return False

                ElseIf DecodeRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Success Then

                    ' GSUB_MOVE_FILE fills MovedTempFile with the name of a file, which the dialog
                    ' shows when the move fails.
                    Dim MovedTempFile As String = String.Empty

                    '解凍
                    If Not ComFnc.GSUB_MOVE_FILE(CommonGlobalObject.PATH_TEMP, sSaveFolderPath, MovedTempFile) Then
                        MDZ99999.GFnc_MessageFromDLL("ED3001", String.Format("受付点検受信後、ファイルの移動に失敗しました。" & vbCrLf & "ファイル名 = {0}" & vbCrLf & vbCrLf & "再度受信してください。", MovedTempFile), Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If

                End If

            Else 'kcps以外
                If Not String.IsNullOrEmpty(ShomeiRt.tenkenKekkaFileName) Then
                    ' o_LockObj serialises this write with the other file writes in this class.
                    ' Lfnc_Combine_SavePath throws IOException for a file name that resolves
                    ' outside the save folder, and the status method's Catch reports that as
                    ' ED9990.
                    SyncLock o_LockObj
                        Using fstTk As New FileStream(Lfnc_Combine_SavePath(sSaveFolderPath, ShomeiRt.tenkenKekkaFileName), FileMode.Create, IO.FileAccess.Write)
                            ' The buffer is sized from the stream length, e.g. a 2048-byte result
                            ' gives indexes 0 to 2047. It is filled by one Read call and then
                            ' written out.
                            Dim bytTkRt(CInt(ShomeiRt.tenkenKekka.Length) - 1) As Byte
                            ShomeiRt.tenkenKekka.Read(bytTkRt, 0, ShomeiRt.tenkenKekka.Length)
                            fstTk.Write(bytTkRt, 0, bytTkRt.Length)
                        End Using
                    End SyncLock

                End If

            End If
        End If

        ComLogMan.OutputDebugLog("【署名送信点検結果取得処理完了】")

        Return True

    End Function


    ''' <summary>
    ''' Downloads the cancel results for one send 到達番号 into RegistAttach, under the cancel record's
    ''' provisional number. It follows the same decode-or-write rules as the inspection download.
    ''' The API can return several result files; each is handled in turn, and any failure returns
    ''' False at once, leaving files already saved in place.
    ''' </summary>
    Public Function Lsub_Get_SmsstkRelt_Detail(ByVal sToutatuNo As String,
                                               ByVal sCancelKariToutatuNo As String,
                                               ByVal sUserFolder As String,
                                               ByVal sUserId As String) As Boolean

        Dim str_Msg(4) As String

        ComLogMan.OutputDebugLog("【署名送信取消結果取得処理開始】")

        '署名送信取消結果取得API
        Dim ShomeiLogic As New KokuhoChuokai.DensoSeikyuAPILibrary.LogicClass.ShomeiLogic
        Dim ShomeiRt As New KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.ShomeiTorikeshiKekkaResult

        Lsub_Set_SilentMode(True)

        Try

            ShomeiRt = ShomeiLogic.GetShomeiSoshinTorikeshiKekka(sToutatuNo, Nothing, sUserId, True)

        Catch ex As Exception
            ComLogMan.OutputAPILog("署名送信取消結果取得", ex)
            Return False
        End Try

        str_Msg = {sToutatuNo, "Nothing", sUserId, "True"}

        If ShomeiRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.FatalError Then

            ComLogMan.OutputAPILog(ShomeiRt.message, ShomeiRt.messageId, str_Msg, "")

            Lsub_Show_API_Message(ShomeiRt.messageId, ShomeiRt.message)
            API_Err_Flg = True

            Return False

        ElseIf ShomeiRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Warning Then

            Return False

        ElseIf ShomeiRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Success Then

            ComLogMan.OutputDebugLog("署名送信取消結果取得API", str_Msg, ShomeiRt)

            '保存先フォルダが存在しなかった場合作成する
            Dim sSaveFolderPath As String = Path.Combine(CommonGlobalObject.PATH_MAILBOX, sUserFolder, "Attachment", "RegistAttach", sCancelKariToutatuNo) & IO.Path.DirectorySeparatorChar

            ' The folder is created before the empty-list check, so a result with no files still
            ' leaves an empty folder for the caller to look in.
            If Directory.Exists(sSaveFolderPath) = False Then
                Directory.CreateDirectory(sSaveFolderPath)
            End If

            If ShomeiRt.torikeshiKekkaInfoList Is Nothing OrElse ShomeiRt.torikeshiKekkaInfoList.Count = 0 Then
                Return True
            End If

            'レスポンスListの件数回す
            For Each Tkis As KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.TorikeshiKekkaInfo In ShomeiRt.torikeshiKekkaInfoList

                '拡張子が.kcps以外の場合は、指定の界面にバイナリで出力
                If String.Equals(".kcps", IO.Path.GetExtension(Tkis.torikeshiKekkaFileName), System.StringComparison.InvariantCultureIgnoreCase) Then '.kcps

                    ' Each item is judged by its own file name. Every .kcps item empties PATH_TEMP
                    ' before decoding, so each move carries only that item's output.
                    Dim DecodeLogic As New KokuhoChuokai.DensoSeikyuAPILibrary.LogicClass.DecodeLogic
                    Dim DecodeRt As New KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.FukugoResult

                    '一時フォルダを空にする
                    If Not ComFnc.GSUB_FOLDER_CLEAR(CommonGlobalObject.PATH_TEMP) Then
                        MDZ99999.GFnc_MessageFromDLL("ED3001", String.Format("受付点検受信後、ファイルの移動に失敗しました。" & vbCrLf & "ファイル名 = {0}" & vbCrLf & vbCrLf & "再度受信してください。", CommonGlobalObject.PATH_TEMP), Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If

                    Lsub_Set_SilentMode(True)

                    Try

                        '復号処理API 戻り値：復号処理結果レスポンス。
                        DecodeRt = DecodeLogic.CallDecodeTool(Tkis.torikeshiKekka, CommonGlobalObject.PATH_TEMP)

                    Catch ex As Exception
                        ComLogMan.OutputAPILog("復号処理", ex)

                        Return False
                    End Try

                    If DecodeRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.FatalError Then

                        str_Msg = {sSaveFolderPath}

                        ComLogMan.OutputAPILog(DecodeRt.message, DecodeRt.messageId, str_Msg, "")

                        Lsub_Show_API_Message(DecodeRt.messageId, DecodeRt.message)
                        API_Err_Flg = True

                        Return False

                    ElseIf DecodeRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Warning Then

                        Return False

                    ElseIf DecodeRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Success Then

                        Dim MovedTempFile As String = String.Empty

                        '解凍
                        If Not ComFnc.GSUB_MOVE_FILE(CommonGlobalObject.PATH_TEMP, sSaveFolderPath, MovedTempFile) Then
                            MDZ99999.GFnc_MessageFromDLL("ED3001", String.Format("受付点検受信後、ファイルの移動に失敗しました。" & vbCrLf & "ファイル名 = {0}" & vbCrLf & vbCrLf & "再度受信してください。", MovedTempFile), Windows.Forms.MessageBoxDefaultButton.Button1)
                            Return False
                        End If
                    End If

                Else 'kcps以外
                    If Not String.IsNullOrEmpty(Tkis.torikeshiKekkaFileName) Then
                        ' Same lock and same folder check as the direct write in the inspection
                        ' download.
                        SyncLock o_LockObj
                            Using fstTk As New FileStream(Lfnc_Combine_SavePath(sSaveFolderPath, Tkis.torikeshiKekkaFileName), FileMode.Create, IO.FileAccess.Write)
                                Dim bytTkRt(CInt(Tkis.torikeshiKekka.Length) - 1) As Byte
                                Tkis.torikeshiKekka.Read(bytTkRt, 0, Tkis.torikeshiKekka.Length)
                                fstTk.Write(bytTkRt, 0, bytTkRt.Length)
                            End Using
                        End SyncLock
                    End If
                End If
            Next
        End If

        ComLogMan.OutputDebugLog("【署名送信取消結果取得処理完了】")

        Return True

    End Function


    ''' <summary>
    ''' Asks the API for notice documents newer than the number stored in the user's notice XML, and
    ''' records the returned numbers and months in lst_TtbsNo and TtbsSyoriYm. Both fields are
    ''' replaced at the start, so after a failure they are empty or only partly filled. It returns
    ''' False on an exception or on a FatalError or Warning result.
    ''' </summary>
    Public Function Lsub_Get_Ttbs_Detail(ByVal sUserFolder As String,
                                           UserInfo As UserInfoEntity) As Boolean

        ComLogMan.OutputDebugLog("【通知文書一覧取得処理開始】")

        Dim str_Msg As String()

        lst_TtbsNo = New List(Of String)
        TtbsSyoriYm = New Dictionary(Of String, String)

        ''''''''''''''''''''''''''''''''''''''''''''''
        '   新着通知番号取得
        ''''''''''''''''''''''''''''''''''''''''''''''
        Dim entDriInfo As DataResultXmlTutiBunsyoEntity = New DataResultXmlTutiBunsyo(sUserFolder).SearchSingle(Nothing, Nothing)
        '通知文書一覧取得処理APIの入力項目、通知番号(FROM）にセット
        '抽出開始番号 = Driから取得した「新着通知番号」＋1
        Dim NewNoticeNo As String = String.Empty
        Dim NewNoticeNoLength As Integer = 0

        ' SearchSingle with no conditions reads the stored notice entry, whose NewNoticeNo
        ' DataRecieve writes after each successful download. With no entry or an empty number,
        ' Nothing is passed as the start number.
        If entDriInfo Is Nothing OrElse String.IsNullOrEmpty(entDriInfo.NewNoticeNo.Value) Then
            NewNoticeNo = Nothing
        Else
            NewNoticeNo = entDriInfo.NewNoticeNo.Value

            NewNoticeNoLength = NewNoticeNo.Length

            ' A numeric value is raised by one and zero-padded back to its old length, e.g.
            ' "000123" becomes "000124". When the sum needs an extra digit, as "999" becoming
            ' "1000", the padding has no effect. A value that is not numeric is passed unchanged.
            If IsNumeric(NewNoticeNo) Then
                NewNoticeNo = (Decimal.Parse(NewNoticeNo) + 1).ToString.PadLeft(NewNoticeNoLength, CChar("0"))
            End If
        End If

        Dim TsuchiBunshoLogic As New KokuhoChuokai.DensoSeikyuAPILibrary.LogicClass.TsuchiBunshoLogic
        Dim TsuchiBunshoRt As New KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.TsuchiBunshoListResult

        Lsub_Set_SilentMode(True)

        Try

            TsuchiBunshoRt = TsuchiBunshoLogic.GetTsuchiBunshoIchiran(UserInfo.JigyosyoNo, UserInfo.TodofukenNo,
                                                      NewNoticeNo, Nothing, UserInfo.UserID, True)

        Catch ex As Exception
            ComLogMan.OutputAPILog("通知文書一覧取得", ex)

            Return False
        End Try

        ' IIf writes "Nothing" into the log when there is no start number; the array mirrors the
        ' call's arguments.
        str_Msg = {UserInfo.JigyosyoNo, UserInfo.TodofukenNo, IIf(NewNoticeNo Is Nothing, "Nothing", NewNoticeNo), "Nothing", UserInfo.UserID, "True"}

        If TsuchiBunshoRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.FatalError Then

            ComLogMan.OutputAPILog(TsuchiBunshoRt.message, TsuchiBunshoRt.messageId, str_Msg, "")

            Lsub_Show_API_Message(TsuchiBunshoRt.messageId, TsuchiBunshoRt.message)
            API_Err_Flg = True

            Return False

        ElseIf TsuchiBunshoRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Warning Then

            Return False

        ElseIf TsuchiBunshoRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Success Then
            ComLogMan.OutputDebugLog("通知文書一覧取得API", str_Msg, TsuchiBunshoRt)

            If TsuchiBunshoRt.tsuchiBunshoInfoList Is Nothing OrElse TsuchiBunshoRt.tsuchiBunshoInfoList.Count = 0 Then

                Return True
            End If

            ' A notice number returned twice would make Dictionary.Add throw ArgumentException.
            ' That exception is not caught here and reaches DataRecieve's generic handler.
            For Each Tbnsi As KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.TsuchiBunshoInfo In TsuchiBunshoRt.tsuchiBunshoInfoList

                lst_TtbsNo.Add(Tbnsi.tsuchiBunshoNo)
                TtbsSyoriYm.Add(Tbnsi.tsuchiBunshoNo, Tbnsi.shoriTaishoNengetsu)

            Next

        End If

        ComLogMan.OutputDebugLog("【通知文書一覧取得処理完了】")

        Return True

    End Function

    ''' <summary>
    ''' Downloads the files for every number in lst_TtbsNo and unpacks them into the mailbox's
    ''' ResultAttach folder. Each archive there whose name is one of those numbers is then extracted
    ''' into the office's DataRcv folder, its month's status record is updated, and its
    ''' review-payment notice record is created or updated. Lsub_Get_Ttbs_Detail must run first for
    ''' the same user, since the numbers and months come from its fields. It returns False on API
    ''' failures, folder-creation errors or unzip errors.
    ''' </summary>
    Public Function Lsub_Download_Ttbs(ByVal sUserFolder As String,
                                         UserInfo As UserInfoEntity) As Boolean

        ComLogMan.OutputDebugLog("【通知文書ダウンロード処理開始】")

        Dim str_Msg(5) As String
        Dim sFileId As String = String.Empty
        Dim sFileName As String = String.Empty

        Dim xmlTtbn As New DataResultXmlSinsaShiharaiEntity
        Dim xmlTtbnFile As New DataResultXmlAttachFileEntity
        Dim iFileCnt As Integer = 0

        ' sSsMailPath holds one archive per notice, sTtbnSaveFolder receives their extracted
        ' contents, and sTtbnTempSaveFolder is scratch space for counting files that is deleted at
        ' the end. The last two are keyed by the office number, not by sUserFolder.
        Dim sSsMailPath As String = Path.Combine(CommonGlobalObject.PATH_MAILBOX, sUserFolder, "Attachment", "ResultAttach") & System.IO.Path.DirectorySeparatorChar
        Dim sTtbnSaveFolder As String = Path.Combine(CommonGlobalObject.PATH_DATARCV, UserInfo.JigyosyoNo) & System.IO.Path.DirectorySeparatorChar
        Dim sTtbnTempSaveFolder As String = Path.Combine(CommonGlobalObject.PATH_TEMP, UserInfo.JigyosyoNo) & IO.Path.DirectorySeparatorChar

        '通知文書ファイルダウンロードAPI 
        Dim TsuchiBunshoLogic As New KokuhoChuokai.DensoSeikyuAPILibrary.LogicClass.TsuchiBunshoLogic
        Dim TsuchiBunshoRt As New KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.TsuchiBunshoFileResult

        Lsub_Set_SilentMode(True)

        Try

            ' One call asks for every new number at once and returns a single file.
            TsuchiBunshoRt = TsuchiBunshoLogic.GetTsuchiBunshoFile(UserInfo.JigyosyoNo, UserInfo.TodofukenNo,
                                                        lst_TtbsNo, UserInfo.UserID, True)

        Catch ex As Exception
            ComLogMan.OutputAPILog("通知文書ファイルダウンロード", ex)

            Return False
        End Try

        str_Msg = {UserInfo.JigyosyoNo, UserInfo.TodofukenNo, String.Join(",", lst_TtbsNo.ToArray), UserInfo.UserID, "True"}

        If TsuchiBunshoRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.FatalError Then
            ComLogMan.OutputAPILog(TsuchiBunshoRt.message, TsuchiBunshoRt.messageId, str_Msg, "")

            Lsub_Show_API_Message(TsuchiBunshoRt.messageId, TsuchiBunshoRt.message)
            API_Err_Flg = True

            Return False

        ElseIf TsuchiBunshoRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Warning Then

            Return False

        ElseIf TsuchiBunshoRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Success Then
            ComLogMan.OutputDebugLog("通知文書ファイルダウンロードAPI", str_Msg, TsuchiBunshoRt)

            '返却が無い場合は終了
            If TsuchiBunshoRt.tsuchiBunshoFile Is Nothing Then
                ' No file in a Success result ends the step successfully with no records written.
                Return True
            End If

            ' A .kcps file is decoded in PATH_TEMP and moved straight into ResultAttach. Any other
            ' file is written to PATH_TEMP and then unzipped into ResultAttach.
            If String.Equals(".kcps", IO.Path.GetExtension(TsuchiBunshoRt.tsuchiBunshoFileName), System.StringComparison.InvariantCultureIgnoreCase) Then '.kcps

                Dim DecodeLogic As New KokuhoChuokai.DensoSeikyuAPILibrary.LogicClass.DecodeLogic
                Dim DecodeRt As New KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.FukugoResult

                '一時フォルダを空にする
                If Not ComFnc.GSUB_FOLDER_CLEAR(CommonGlobalObject.PATH_TEMP) Then
                    MDZ99999.GFnc_MessageFromDLL("ED3002", String.Format("交換情報受信後、ファイルの移動に失敗しました。" & vbCrLf & "ファイル名 = {0}" & vbCrLf & vbCrLf & "再度受信してください。", CommonGlobalObject.PATH_TEMP), Windows.Forms.MessageBoxDefaultButton.Button1)
                    Return False
                End If

                '復号処理API
                Lsub_Set_SilentMode(True)
                Try

                    '戻り値：復号処理結果レスポンス。
                    DecodeRt = DecodeLogic.CallDecodeTool(TsuchiBunshoRt.tsuchiBunshoFile, CommonGlobalObject.PATH_TEMP)

                Catch ex As Exception
                    ComLogMan.OutputAPILog("復号処理", ex)
                    Return False
                End Try

                str_Msg = {sSsMailPath}

                If DecodeRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.FatalError Then

                    ComLogMan.OutputAPILog(DecodeRt.message, DecodeRt.messageId, str_Msg, "")

                    Lsub_Show_API_Message(DecodeRt.messageId, DecodeRt.message)
                    API_Err_Flg = True

                    Return False

                ElseIf DecodeRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Warning Then

                    Return False

                ElseIf DecodeRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Success Then
                    ComLogMan.OutputDebugLog("復号API", str_Msg, DecodeRt)

                    Dim MovedTempFile As String = String.Empty

                    '解凍
                    If Not ComFnc.GSUB_MOVE_FILE(CommonGlobalObject.PATH_TEMP, sSsMailPath, MovedTempFile) Then
                        MDZ99999.GFnc_MessageFromDLL("ED3002", String.Format("交換情報受信後、ファイルの移動に失敗しました。" & vbCrLf & "ファイル名 = {0}" & vbCrLf & vbCrLf & "再度受信してください。", MovedTempFile), Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If

                Else

                    ' Any decode result other than FatalError, Warning and Success also returns
                    ' False here.
                    Return False

                End If

            Else 'kcps以外
                ' Lfnc_Combine_SavePath throws IOException for a name that resolves outside
                ' PATH_TEMP. Nothing here catches it, so DataRecieve's generic handler reports it.
                Dim sOpenFilePath As String = Lfnc_Combine_SavePath(CommonGlobalObject.PATH_TEMP, TsuchiBunshoRt.tsuchiBunshoFileName)

                SyncLock o_LockObj
                    Using fstTbns As New FileStream(sOpenFilePath, FileMode.Create, IO.FileAccess.Write)
                        Dim bytRt(CInt(TsuchiBunshoRt.tsuchiBunshoFile.Length) - 1) As Byte
                        TsuchiBunshoRt.tsuchiBunshoFile.Read(bytRt, 0, TsuchiBunshoRt.tsuchiBunshoFile.Length)
                        fstTbns.Write(bytRt, 0, bytRt.Length)
                    End Using
                End SyncLock

                '解凍
                NotiResultEntity = Archive.Unzip(sOpenFilePath, sSsMailPath)
                If NotiResultEntity.Result = False Then
                    MDZ99999.GFnc_MessageFromDLL(NotiResultEntity.ErrorCode, NotiResultEntity.ErrorMessage, Windows.Forms.MessageBoxDefaultButton.Button1)
                    Return False
                End If

                ' A failure to delete the written archive is only logged, because the extraction
                ' has already succeeded.
                Try
                    IO.File.Delete(sOpenFilePath)
                Catch ex As Exception
                    ComLogMan.OutputLog(1, ex, "")
                End Try
            End If

            '事業所フォルダが無ければ作成
            Try
                ' The office folder is created if missing; a failure is logged, shown as ED9911
                ' and ends the step with False.
                If Directory.Exists(sTtbnSaveFolder) = False Then
                    Directory.CreateDirectory(sTtbnSaveFolder)
                End If

            Catch ex As Exception
                ComLogMan.OutputLog(1, ex, "")
                MDZ99999.GFnc_MessageFromDLL("ED9911", "フォルダの作成に失敗しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。", Windows.Forms.MessageBoxDefaultButton.Button1)
                Return False
            End Try

            ' ResultAttach can also hold archives from earlier runs. Only files whose name without
            ' extension is one of this run's numbers are processed, e.g. "0000123.zip" for the
            ' number "0000123".
            For Each sSsMailFile As String In Directory.GetFiles(sSsMailPath)

                sFileId = Path.GetFileNameWithoutExtension(sSsMailFile)

                If lst_TtbsNo.Contains(sFileId) = True Then

                    ' The archive is extracted into the office folder before the status update.
                    ' Given an empty status code, Lsub_Upd_SsshStatusInfo checks the month folders
                    ' under DataRcv.
                    sFileName = Path.GetFileName(sSsMailFile)

                    '解凍

                    NotiResultEntity = Archive.Unzip(Path.Combine(sSsMailPath, sFileName), sTtbnSaveFolder)
                    If NotiResultEntity.Result = False Then
                        MDZ99999.GFnc_MessageFromDLL(NotiResultEntity.ErrorCode, NotiResultEntity.ErrorMessage, Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If

                    ' The empty status code selects the notice-based path, which judges the result
                    ' columns from the month folders that have been extracted.
                    Lsub_Upd_SsshStatusInfo(TtbsSyoriYm(sFileId), "", sUserFolder)

                    '----------------------------------------------------------
                    '審査支払通知管理データの作成
                    '----------------------------------------------------------
                    '[Attr_No]       通知番号
                    '[Attr_YearMon]  審査年月

                    '審査支払通知管理データ
                    xmlTtbn = New DataResultXmlSinsaShiharaiEntity
                    xmlTtbn.Attr_No.Value = sFileId
                    xmlTtbn.Attr_YearMon.Value = TtbsSyoriYm(sFileId)

                    'データ移動終了日時
                    Dim infEntIfInfo As InterfaceXmlEntity = New InterfaceXml().SubGetIfInfo(Path.Combine(sTtbnSaveFolder, "interface.xml"))
                    ' interface.xml is read from the office folder right after this archive was
                    ' extracted, so the receive date comes from whatever file that extraction left
                    ' there.
                    If Not infEntIfInfo Is Nothing Then

                        xmlTtbn.ReceDate.Value = infEntIfInfo.SyoriDate.Value
                    End If

                    'ファイル名
                    xmlTtbn.FileName.Value = sFileName
                    xmlTtbn.FilePath.Value = sSsMailPath

                    ''受信件数
                    iFileCnt = 0
                    ' The same archive is extracted again into a scratch folder for this number,
                    ' so its files can be counted apart from other notices already in the office
                    ' folder.
                    NotiResultEntity = Archive.Unzip(Path.Combine(sSsMailPath, sFileName), Path.Combine(sTtbnTempSaveFolder, sFileId))
                    If NotiResultEntity.Result = False Then
                        MDZ99999.GFnc_MessageFromDLL(NotiResultEntity.ErrorCode, NotiResultEntity.ErrorMessage, Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                    ' Each folder under the notice's month folder counts as one data kind. For
                    ' example, folders holding 3 files and 2 files add two attachment entries,
                    ' with counts "3" and "2", and a receive count of 5. With no month folder the
                    ' count stays 0.
                    If Directory.Exists(Path.Combine(sTtbnTempSaveFolder, sFileId, TtbsSyoriYm(sFileId))) Then

                        For Each sFolder As String In Directory.GetDirectories(Path.Combine(sTtbnTempSaveFolder, sFileId, TtbsSyoriYm(sFileId)))

                            '添付ファイル管理
                            xmlTtbnFile = New DataResultXmlAttachFileEntity

                            xmlTtbnFile.DataKind.Value = IO.Path.GetFileName(sFolder)
                            xmlTtbnFile.AttachFileCount.Value = Directory.GetFiles(sFolder).Length.ToString
                            iFileCnt = iFileCnt + Directory.GetFiles(sFolder).Length

                            xmlTtbn.AttachFileList.Add(xmlTtbnFile)
                        Next
                    End If

                    '受信件数
                    xmlTtbn.ReceCount.Value = iFileCnt

                    '未読フラグ
                    xmlTtbn.MidokuFlg.Value = "1"

                    Dim xmlSsms As New DataResultXmlSinsaShiharai(sUserFolder)
                    Dim Condition As New Dictionary(Of String, String)

                    ' Notice records are keyed by number and month. An existing record is updated
                    ' and a missing one is created, so receiving a notice again does not duplicate
                    ' it.
                    Condition.Add(xmlTtbn.Attr_No.Key, xmlTtbn.Attr_No.Value)
                    Condition.Add(xmlTtbn.Attr_YearMon.Key, xmlTtbn.Attr_YearMon.Value)

                    If xmlSsms.SearchSingle(Condition, Nothing) Is Nothing Then
                        xmlSsms.Create(xmlTtbn)
                    Else
                        xmlSsms.Update(xmlTtbn)
                    End If

                End If

            Next

            ' The scratch folder is removed. A failure is only logged, and the step still returns
            ' True.
            Try
                If Directory.Exists(sTtbnTempSaveFolder) Then
                    Directory.Delete(sTtbnTempSaveFolder, True)
                End If
            Catch ex As Exception
                ComLogMan.OutputLog(1, ex, "")
            End Try

        End If
        ComLogMan.OutputDebugLog("【通知文書ダウンロード処理完了】")

        Return True

    End Function

    ''' <summary>
    ''' Fetches announcements for a user ID and stores each unread one as a contact record in the
    ''' target mailbox, together with its body text and attachments. It then marks the stored ones
    ''' as read through the API. For an agent, announcements addressed to an office missing from the
    ''' agent's registered list are skipped, collected and reported in one warning, and they stay
    ''' unread. It returns False on API failures or a failed attachment download, in which case
    ''' nothing is marked read.
    ''' </summary>
    Public Function Lsub_Get_Osrs_Detail(ByVal sUserId As String) As Boolean

        ComLogMan.OutputDebugLog("【お知らせ一覧取得処理開始】")

        Dim str_Msg As String()

        Dim lstOsrsNo As New List(Of String)
        Dim blnCrtFlg As Boolean
        Dim blnCrtFlgP As Boolean

        Dim OsrsSaveSaki As String = String.Empty
        Dim OsrsPSaveSaki As String = String.Empty

        Dim lstOsrsFileName As New List(Of String)
        Dim OrsrFilePath As String = String.Empty

        '抽出対象エンティティ
        Dim lstTekiOsrsInfo As New List(Of KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.OshiraseInfo)
        Dim sJigyosyoAtenaBan As String = String.Empty
        Dim lstJigyosyoBan As New List(Of String)
        Dim lstYusenJigyosyoBan As New List(Of String)

        '一時フォルダの添付フラグ
        Dim TempExistFlg As String = String.Empty


        'お知らせ情報一覧取得処理API

        Dim OshiraseLogic As New KokuhoChuokai.DensoSeikyuAPILibrary.LogicClass.OshiraseLogic
        Dim OsrsiRt As New KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.OshiraseInfoResult

        Lsub_Set_SilentMode(True)

        Try
            OsrsiRt = OshiraseLogic.GetOshiraseJohoIchiran(Nothing, Nothing, sUserId, True)

        Catch ex As Exception
            ComLogMan.OutputAPILog("お知らせ一覧取得", ex)
            Return False
        End Try

        str_Msg = {"Nothing", "Nothing", sUserId, "True"}

        If OsrsiRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.FatalError Then

            ComLogMan.OutputAPILog(OsrsiRt.message, OsrsiRt.messageId, str_Msg, "")

            Lsub_Show_API_Message(OsrsiRt.messageId, OsrsiRt.message)
            API_Err_Flg = True

            Return False

        ElseIf OsrsiRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Warning Then

            Return False

        ElseIf OsrsiRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Success Then
            ComLogMan.OutputDebugLog("お知らせ情報一覧取得API", str_Msg, OsrsiRt)

            If OsrsiRt.oshiraseInfoList Is Nothing OrElse OsrsiRt.oshiraseInfoList.Count = 0 Then
                '取得件数0件の場合処理終了
                Return True
            End If

            '返却されたオブジェクトのうち未読-False-のもののみを読み込み
            lstTekiOsrsInfo = New List(Of KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.OshiraseInfo)

            ' Only announcements not yet flagged as read are kept. If none remain, the method
            ' returns True before any mutex is taken or anything is marked read.
            For Each oshirase As KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.OshiraseInfo In OsrsiRt.oshiraseInfoList
                If oshirase.kidokuFlag = False Then
                    lstTekiOsrsInfo.Add(oshirase)
                End If
            Next

            If lstTekiOsrsInfo.Count = 0 Then
                Return True
            End If

            '事業所登録情報
            If CommonManager.UserKind.DAIRININUSER = ComMan.UserKindGet(sUserId) Then
                ' Only an agent has a list of registered offices. Announcements for
                ' other offices are gathered for the warning below.
                lstYusenJigyosyoBan = New AgentJigyosyoXml().SubGetAgentJigyosyoNo(sUserId)
            End If

            'お知らせ文書単位ループ
            For Each OsrsiInfo As KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.OshiraseInfo In lstTekiOsrsInfo

                ' Each announcement is stored while holding the auto-receive mutex. Continue For
                ' and Return False inside the Try still pass through Finally, which releases and
                ' closes it.
                Dim MailBoxWaitMutex As Mutex = WaitForAutoReceiveMutex()
                Try
                    ' The user kind is checked again for each announcement. Only an agent's
                    ' announcements that name an office are compared with the registered list.
                    If CommonManager.UserKind.DAIRININUSER = ComMan.UserKindGet(sUserId) AndAlso
                        (Not String.IsNullOrEmpty(OsrsiInfo.soshinSakiJigyoshoNo)) Then

                        '事業所番号指定のものはそれ以外の事業所が含まれないか
                        If lstYusenJigyosyoBan.Contains(OsrsiInfo.soshinSakiJigyoshoNo) = False Then
                            ' Each unregistered office number is listed once, e.g. three
                            ' announcements for the same office add one entry.
                            If Not lstJigyosyoBan.Contains(OsrsiInfo.soshinSakiJigyoshoNo) Then
                                lstJigyosyoBan.Add(OsrsiInfo.soshinSakiJigyoshoNo)
                            End If

                            Continue For
                        Else
                            sJigyosyoAtenaBan = OsrsiInfo.soshinSakiJigyoshoNo
                        End If
                    Else
                        ' Announcements with no target office, or for a user who is no agent, go
                        ' to the user's own mailbox.
                        sJigyosyoAtenaBan = sUserId

                    End If

                    ' The number is added before attachments are downloaded. If a download fails,
                    ' the method returns before the read update, so none of the collected numbers
                    ' are marked read.
                    lstOsrsNo.Add(OsrsiInfo.oshiraseNo)

                    ' The title 審査状況一覧の送付 selects the ContactpAttach and ContactpBody folders and
                    ' the contact P store. Every other title uses ContactAttach, ContactBody and
                    ' the ordinary contact store.
                    If Not String.Equals(OsrsiInfo.title, "審査状況一覧の送付") Then
                        OsrsSaveSaki = Path.Combine(CommonGlobalObject.PATH_MAILBOX, sJigyosyoAtenaBan, "Attachment", "ContactAttach", OsrsiInfo.oshiraseNo)
                        OsrsPSaveSaki = Path.Combine(CommonGlobalObject.PATH_MAILBOX, sJigyosyoAtenaBan, "ContactBody")
                    Else
                        OsrsSaveSaki = Path.Combine(CommonGlobalObject.PATH_MAILBOX, sJigyosyoAtenaBan, "Attachment", "ContactpAttach", OsrsiInfo.oshiraseNo)
                        OsrsPSaveSaki = Path.Combine(CommonGlobalObject.PATH_MAILBOX, sJigyosyoAtenaBan, "ContactpBody")
                    End If

                    lstOsrsFileName = New List(Of String)

                    ' Attachments go into a folder named after the announcement number, and a
                    ' failed download returns False at once.
                    If Not OsrsiInfo.tempFileInfoList Is Nothing AndAlso OsrsiInfo.tempFileInfoList.Count > 0 Then

                        'お知らせ添付ファイルの数回す
                        For Each TmpFl As KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.TempFileInfo In OsrsiInfo.tempFileInfoList

                            If Lsub_Download_Osrs(OsrsiInfo.oshiraseNo, TmpFl.fileNo, TmpFl.fileName,
                                                   OsrsSaveSaki, sUserId) = False Then

                                Return False

                            End If

                            lstOsrsFileName.Add(TmpFl.fileName)

                        Next
                        ' TempExistFlg is "1" when the announcement listed attachments and empty
                        ' otherwise. It is stored in the record's attachment flag.
                        TempExistFlg = "1"
                    Else
                        TempExistFlg = String.Empty
                    End If

                    'お知らせファイル名
                    Dim updYmdhms As String = OsrsiInfo.updateTimeForDisplay.ToString("yyyyMMddHHmmss")

                    ' The display update time, formatted as a 14-digit yyyyMMddHHmmss string, is
                    ' both the receive date and the prefix of the body text file name.
                    If Not String.Equals(OsrsiInfo.title, "審査状況一覧の送付") Then

                        'XMLデータ

                        'Dictionary
                        Dim dicCondition As New Dictionary(Of String, String)
                        dicCondition.Add("番号", OsrsiInfo.oshiraseNo)

                        'データの登録(連絡文書)
                        Dim xmlRenraku As New DataContactXmlRenraku(sJigyosyoAtenaBan)
                        Dim entRenraku As DataContactXmlRenrakuEntity
                        Dim lstRenraku As List(Of DataContactXmlRenrakuEntity)

                        ' A record is looked up first by SearchSingle, then by SearchList with its
                        ' flag set. Only when both miss is a new record created, carrying the
                        ' announcement number.
                        entRenraku = xmlRenraku.SearchSingle(dicCondition, Nothing)
                        If Not entRenraku Is Nothing Then
                            blnCrtFlg = True
                        Else
                            lstRenraku = xmlRenraku.SearchList(dicCondition, Nothing, True)
                            If Not lstRenraku Is Nothing AndAlso lstRenraku.Count > 0 Then
                                entRenraku = lstRenraku(0)
                                blnCrtFlg = True
                            Else
                                blnCrtFlg = False

                                entRenraku = New DataContactXmlRenrakuEntity
                                entRenraku.Attr_No.Value = OsrsiInfo.oshiraseNo
                            End If
                        End If

                        entRenraku.CTitle.Value = OsrsiInfo.title

                        '受信日時
                        entRenraku.CReceDate.Value = updYmdhms

                        '添付ファイル名
                        If Not lstOsrsFileName Is Nothing AndAlso lstOsrsFileName.Count > 0 Then
                            entRenraku.CFileName.Value = String.Join(",", lstOsrsFileName.ToArray)
                        Else
                            entRenraku.CFileName.Value = ""
                        End If

                        '添付ファイルパス
                        entRenraku.CFilePath.Value = OsrsSaveSaki

                        '添付ファイル有無フラグ
                        entRenraku.CAttachFileFlg.Value = TempExistFlg

                        ' Any earlier deletion is undone, and the record is marked unread again on
                        ' every receive.
                        entRenraku.DeleteFlag.Value = String.Empty
                        entRenraku.DeleteDate.Value = String.Empty

                        '未読フラグ
                        entRenraku.MidokuFlg.Value = "1"

                        If blnCrtFlg = True Then
                            xmlRenraku.Update(entRenraku)
                        Else
                            xmlRenraku.Create(entRenraku)
                        End If

                        'ファイル作成
                        SyncLock o_LockObj
                            ' The body text is written to ContactBody as
                            ' "<timestamp>_<number>.txt" in Shift-JIS, replacing any file of that
                            ' name. The folder is not created here, so it must already exist.
                            Using sRWtr As New StreamWriter(Path.Combine(OsrsPSaveSaki, String.Format("{0}_{1}{2}", updYmdhms, OsrsiInfo.oshiraseNo, ".txt")), False, System.Text.Encoding.GetEncoding("Shift-jis"))
                                sRWtr.WriteLine(OsrsiInfo.oshiraseNaiyo)
                            End Using
                        End SyncLock

                    Else

                        'Dictionary
                        Dim dicCondition As New Dictionary(Of String, String)

                        dicCondition.Add("番号", OsrsiInfo.oshiraseNo)

                        'データの登録(連絡文書P)
                        Dim xmlRenrakuP As New DataContactPXmlRenraku(sJigyosyoAtenaBan)
                        Dim entRenrakuP As DataContactPXmlRenrakuEntity
                        Dim lstRenrakup As List(Of DataContactPXmlRenrakuEntity)

                        ' The contact P store uses the same two-step lookup before a new record is
                        ' built.
                        entRenrakuP = xmlRenrakuP.SearchSingle(dicCondition, Nothing)
                        If Not entRenrakuP Is Nothing Then
                            blnCrtFlgP = True
                        Else
                            lstRenrakup = xmlRenrakuP.SearchList(dicCondition, Nothing, True)
                            If Not lstRenrakup Is Nothing AndAlso lstRenrakup.Count > 0 Then
                                entRenrakuP = lstRenrakup(0)
                                blnCrtFlgP = True
                            Else
                                blnCrtFlgP = False

                                entRenrakuP = New DataContactPXmlRenrakuEntity
                                entRenrakuP.Attr_No.Value = OsrsiInfo.oshiraseNo

                            End If
                        End If
                        entRenrakuP.PTitle.Value = OsrsiInfo.title

                        '受信日時
                        entRenrakuP.PReceDate.Value = updYmdhms

                        '添付ファイル名
                        If Not lstOsrsFileName Is Nothing AndAlso lstOsrsFileName.Count > 0 Then
                            entRenrakuP.PFileName.Value = String.Join(",", lstOsrsFileName.ToArray)
                        Else
                            entRenrakuP.PFileName.Value = ""
                        End If

                        '添付ファイルパス
                        entRenrakuP.PFilePath.Value = OsrsSaveSaki

                        '添付ファイル有無フラグ
                        entRenrakuP.PAttachFileFlg.Value = TempExistFlg

                        entRenrakuP.DeleteFlag.Value = String.Empty
                        entRenrakuP.DeleteDate.Value = String.Empty

                        '未読フラグ
                        entRenrakuP.MidokuFlg.Value = "1"

                        If blnCrtFlgP = True Then
                            xmlRenrakuP.Update(entRenrakuP)
                        Else
                            xmlRenrakuP.Create(entRenrakuP)
                        End If

                        'ファイル作成
                        SyncLock o_LockObj
                            ' Same file naming and encoding as the ordinary body, but written
                            ' under ContactpBody.
                            Using sRWtr As New StreamWriter(Path.Combine(OsrsPSaveSaki, String.Format("{0}_{1}{2}", updYmdhms, OsrsiInfo.oshiraseNo, ".txt")), False, System.Text.Encoding.GetEncoding("Shift-jis"))
                                sRWtr.WriteLine(OsrsiInfo.oshiraseNaiyo)
                            End Using
                        End SyncLock

                    End If

                Catch ex As Exception
                    ' Rethrown after Finally releases the mutex, so the exception reaches
                    ' DataRecieve's handler.
                    Throw

                Finally
                    '同時処理終了
                    MailBoxWaitMutex.ReleaseMutex()
                    MailBoxWaitMutex.Close()

                End Try

            Next

            ' All skipped office numbers are shown in one warning, comma-joined; the announcements
            ' are still marked read below only for those that were stored.
            If Not lstJigyosyoBan Is Nothing AndAlso lstJigyosyoBan.Count > 0 Then
                MDZ99999.GFnc_MessageFromDLL("WD3001",
                                             String.Format("代理請求する事業所として登録されていない事業所の" & vbCrLf & "連絡文書があります。" & vbCrLf & vbCrLf & "代理請求する事業所を全て登録後、再度受信してください。" & vbCrLf & vbCrLf & "未登録事業所番号：{0}", String.Join(",", lstJigyosyoBan.ToArray)),
                                             Windows.Forms.MessageBoxDefaultButton.Button1)
            End If

            'お知らせ既読情報更新処理API

            If Not lstOsrsNo Is Nothing AndAlso lstOsrsNo.Count > 0 Then

                ' Only announcements that were actually stored are marked read, so those skipped
                ' for unregistered offices are offered again on the next receive.
                Dim OshiraseKidokuRt As New KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.OshiraseKidokuResult

                Lsub_Set_SilentMode(True)

                Try

                    OshiraseKidokuRt = OshiraseLogic.UpdateOshiraseKidokuJoho(lstOsrsNo, sUserId, True)

                Catch ex As Exception
                    ComLogMan.OutputAPILog("お知らせ既読情報更新", ex)
                    Return False
                End Try

                str_Msg = {String.Join(",", lstOsrsNo.ToArray) _
                           , sUserId, "True"}

                If OshiraseKidokuRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.FatalError Then
                    ComLogMan.OutputAPILog(OshiraseKidokuRt.message, OshiraseKidokuRt.messageId, str_Msg, "")

                    Lsub_Show_API_Message(OshiraseKidokuRt.messageId, OshiraseKidokuRt.message)
                    API_Err_Flg = True

                    Return False
                ElseIf OshiraseKidokuRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Warning Then

                    Return False

                ElseIf OshiraseKidokuRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Success Then

                    ComLogMan.OutputDebugLog("お知らせ既読情報更新API", str_Msg, OshiraseKidokuRt)

                    ' A successful read update returns here, before the closing debug log.
                    Return True

                End If

            End If

        End If

        ComLogMan.OutputDebugLog("【お知らせ一覧取得処理終了】")

        Return True
    End Function

    ''' <summary>
    ''' Downloads one announcement attachment into sSavePath. It decodes the file through PATH_TEMP
    ''' when the attachment name ends in .kcps and writes it directly otherwise. It returns True
    ''' when the API returns no file or when the file was stored, and False on exceptions or failed
    ''' results.
    ''' </summary>
    Public Function Lsub_Download_Osrs(ByVal sOsrsNo As String,
                                        ByVal nAttaFileNo As Integer,
                                        ByVal sAttaFileName As String,
                                        ByVal sSavePath As String,
                                        ByVal sUserId As String) As Boolean

        ComLogMan.OutputDebugLog("【お知らせ添付ファイルダウンロード処理開始】")

        Dim str_Msg(3) As String

        'お知らせ添付ファイルダウンロード処理API

        Dim OshiraseLogic As New KokuhoChuokai.DensoSeikyuAPILibrary.LogicClass.OshiraseLogic
        Dim OshiraseFlRt As New KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.OshiraseTempFileResult

        Lsub_Set_SilentMode(True)
        Try
            OshiraseFlRt = OshiraseLogic.GetOshiraseTempFile(sOsrsNo, nAttaFileNo, sUserId, True)

        Catch ex As Exception
            ComLogMan.OutputAPILog("お知らせ添付ファイルダウンロード", ex)
            Return False
        End Try

        str_Msg = {sOsrsNo, nAttaFileNo.ToString, sUserId, "True"}

        ' The save folder is created before the API result is checked, so it exists even when the
        ' download failed.
        If Not System.IO.Directory.Exists(sSavePath) Then
            System.IO.Directory.CreateDirectory(sSavePath)
        End If

        If OshiraseFlRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.FatalError Then

            ComLogMan.OutputAPILog(OshiraseFlRt.message, OshiraseFlRt.messageId, str_Msg, "")

            Lsub_Show_API_Message(OshiraseFlRt.messageId, OshiraseFlRt.message)
            API_Err_Flg = True

            Return False

        ElseIf OshiraseFlRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Warning Then

            Return False

        ElseIf OshiraseFlRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Success Then
            ComLogMan.OutputDebugLog("お知らせ添付ファイルダウンロードAPI", str_Msg, OshiraseFlRt)

            If OshiraseFlRt.tempFile Is Nothing Then
                Return True
            End If

            ' The choice uses the attachment name from the announcement list, not a name returned
            ' by the download.
            If String.Equals(Path.GetExtension(sAttaFileName), ".kcps", System.StringComparison.InvariantCultureIgnoreCase) Then '.kcps

                Dim DecodeLogic As New KokuhoChuokai.DensoSeikyuAPILibrary.LogicClass.DecodeLogic
                Dim DecodeRt As New KokuhoChuokai.DensoSeikyuAPILibrary.ResultClass.FukugoResult

                '一時フォルダを空にする
                If Not ComFnc.GSUB_FOLDER_CLEAR(CommonGlobalObject.PATH_TEMP) Then
                    MDZ99999.GFnc_MessageFromDLL("ED3003", String.Format("連絡文書受信後、ファイルの移動に失敗しました。" & vbCrLf & "ファイル名 = {0}" & vbCrLf & vbCrLf & "再度受信してください。", CommonGlobalObject.PATH_TEMP), Windows.Forms.MessageBoxDefaultButton.Button1)
                    Return False
                End If

                Lsub_Set_SilentMode(True)

                Try
                    '復号処理API 戻り値：復号処理結果レスポンス。
                    DecodeRt = DecodeLogic.CallDecodeTool(OshiraseFlRt.tempFile, CommonGlobalObject.PATH_TEMP)

                Catch ex As Exception
                    ComLogMan.OutputAPILog("復号処理", ex)

                    Return False
                End Try

                str_Msg = {sSavePath}

                If DecodeRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.FatalError Then

                    ComLogMan.OutputAPILog(DecodeRt.message, DecodeRt.messageId, str_Msg, "")

                    Lsub_Show_API_Message(DecodeRt.messageId, DecodeRt.message)
                    API_Err_Flg = True

                    Return False

                ElseIf DecodeRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Warning Then

                    Return False

                ElseIf DecodeRt.result = KokuhoChuokai.DensoSeikyuAPILibrary.Enum.Result.Success Then

                    ComLogMan.OutputDebugLog("復号API", str_Msg, DecodeRt)

                    Dim MovedTempFile As String = String.Empty

                    If Not ComFnc.GSUB_MOVE_FILE(CommonGlobalObject.PATH_TEMP, sSavePath, MovedTempFile) Then
                        MDZ99999.GFnc_MessageFromDLL("ED3003", String.Format("連絡文書受信後、ファイルの移動に失敗しました。" & vbCrLf & "ファイル名 = {0}" & vbCrLf & vbCrLf & "再度受信してください。", MovedTempFile), Windows.Forms.MessageBoxDefaultButton.Button1)
                        Return False
                    End If

                End If

            Else 'kcps以外
                ' An empty attachment name means nothing is written, yet the method still returns
                ' True.
                If Not String.IsNullOrEmpty(sAttaFileName) Then
                    SyncLock o_LockObj
                        Using fstTbns As New FileStream(Lfnc_Combine_SavePath(sSavePath, sAttaFileName), FileMode.Create, IO.FileAccess.Write)
                            Dim bytRt(CInt(OshiraseFlRt.tempFile.Length) - 1) As Byte
                            OshiraseFlRt.tempFile.Read(bytRt, 0, OshiraseFlRt.tempFile.Length)
                            fstTbns.Write(bytRt, 0, bytRt.Length)
                        End Using
                    End SyncLock
                End If
            End If
        End If
        ComLogMan.OutputDebugLog("【お知らせ添付ファイルダウンロード処理完了】")

        Return True
    End Function


    ''' <summary>
    ''' Creates or updates the status-management record for one processing month in the user's
    ''' result XML. A non-empty status code sets a status level and fills the claim-result and
    ''' payment-notice columns, but only while they are empty or still 未処理. An empty code instead
    ''' works out both columns from the notice folders already received for that month. It returns
    ''' False only for an unknown non-empty code, and then saves nothing.
    ''' </summary>
    Public Function Lsub_Upd_SsshStatusInfo(ByVal sSyoriTaisyoYm As String,
                                             ByVal sKihonStatusCd As String,
                                             ByVal sUserId As String) As Boolean

        Dim blnCrtFlg As Boolean
        Dim entDstk As DataResultXmlStatusKanriEntity

        Dim lstStatus As List(Of String) = New List(Of String)

        Dim sStatusLevel As String = String.Empty

        Dim xmlDstk As New DataResultXmlStatusKanri(sUserId)
        Dim dicCond As New Dictionary(Of String, String)

        ' The month folder is PATH_DATARCV, then the last ten characters of sUserId, then the
        ' month, so sUserId must be at least ten characters long; a twelve-character ID
        ' contributes its final ten.
        Dim AttachDir As String = Path.Combine(CommonGlobalObject.PATH_DATARCV, sUserId.Substring(sUserId.Length - 10), sSyoriTaisyoYm)

        dicCond.Add("審査年月", sSyoriTaisyoYm)

        entDstk = xmlDstk.SearchSingle(dicCond, Nothing)
        If Not entDstk Is Nothing Then
            blnCrtFlg = True

        Else
            blnCrtFlg = False

            entDstk = New DataResultXmlStatusKanriEntity
            entDstk.Attr_YearMon.Value = sSyoriTaisyoYm

        End If

        ' Codes 5C01 to 5C06, 5C10, 5C11 and 5C12 give level 1 with both columns 未処理. 5C07 gives
        ' level 2 with the first column 完了（該当無）. 5C08 and 5C09 give levels 3 and 4 with both
        ' columns 完了（該当無）.
        If sKihonStatusCd <> "" Then
            If (String.Equals(sKihonStatusCd, "5C01")) OrElse
                          (String.Equals(sKihonStatusCd, "5C10")) OrElse
                          (String.Equals(sKihonStatusCd, "5C02")) OrElse
                          (String.Equals(sKihonStatusCd, "5C03")) OrElse
                          (String.Equals(sKihonStatusCd, "5C11")) OrElse
                          (String.Equals(sKihonStatusCd, "5C12")) OrElse
                          (String.Equals(sKihonStatusCd, "5C04")) OrElse
                          (String.Equals(sKihonStatusCd, "5C05")) OrElse
                          (String.Equals(sKihonStatusCd, "5C06")) Then

                sStatusLevel = "1"
                lstStatus.Add("未処理")
                lstStatus.Add("未処理")


            ElseIf (String.Equals(sKihonStatusCd, "5C07")) Then

                sStatusLevel = "2"
                lstStatus.Add("完了（該当無）")
                lstStatus.Add("未処理")

            ElseIf (String.Equals(sKihonStatusCd, "5C08")) Then

                sStatusLevel = "3"
                lstStatus.Add("完了（該当無）")
                lstStatus.Add("完了（該当無）")

            ElseIf (String.Equals(sKihonStatusCd, "5C09")) Then

                sStatusLevel = "4"
                lstStatus.Add("完了（該当無）")
                lstStatus.Add("完了（該当無）")

            Else

                ' An unknown code returns at once, and the record is neither created nor updated.
                Return False

            End If

            'ステータスレベルL + 請求結果L + (請求書類作成L) + エラー内容L +  過誤状況La
            '請求結果、ステータスレベル更新
            '前回までのステータスレベルより要素が大きい場合、そのレベルで更新
            Try
                ' The stored level only rises: with "3" stored, a new "2" leaves it at "3", while
                ' a new "4" replaces it. A stored value that does not parse as an integer is
                ' logged and overwritten.
                If (String.IsNullOrEmpty(entDstk.StatusLevel.Value)) OrElse (Integer.Parse(sStatusLevel) > Integer.Parse(entDstk.StatusLevel.Value)) Then
                    entDstk.StatusLevel.Value = sStatusLevel
                End If

            Catch exNum As Exception
                ComLogMan.OutputLog(1, exNum, "")
                entDstk.StatusLevel.Value = sStatusLevel

            End Try

            ' A column that has moved past 未処理 is kept, e.g. 完了（受信済） is not reset by a later
            ' level-1 status.
            If String.IsNullOrEmpty(entDstk.SsResult.Value) OrElse (String.Equals("未処理", entDstk.SsResult.Value)) Then

                entDstk.SsResult.Value = lstStatus(0)

            End If

            If String.IsNullOrEmpty(entDstk.PayNotice.Value) OrElse (String.Equals("未処理", entDstk.PayNotice.Value)) Then

                entDstk.PayNotice.Value = lstStatus(1)

            End If

        Else
            'ステータスが空白の場合、請求結果空白で未読の通知文書の存在で請求結果を判定する
            If blnCrtFlg Then
                ' For an existing record the stored level decides which notice folders count, and
                ' a column already at 完了（受信済） is never lowered.
                lstStatus = Lsub_Get_NoticeStatus(entDstk.StatusLevel.Value, AttachDir)

                If String.Equals(entDstk.SsResult.Value, "完了（受信済）") = False Then
                    entDstk.SsResult.Value = lstStatus(0)
                End If


                If String.Equals(entDstk.PayNotice.Value, "完了（受信済）") = False Then
                    entDstk.PayNotice.Value = lstStatus(1)
                End If

            Else
                ' A new record has no level, so Lsub_Get_NoticeStatus returns 未処理 for both
                ' columns.
                lstStatus = Lsub_Get_NoticeStatus("", AttachDir)

                entDstk.SsResult.Value = lstStatus(0)

                entDstk.PayNotice.Value = lstStatus(1)

            End If

        End If

        If blnCrtFlg Then
            xmlDstk.Update(entDstk)

        Else
            xmlDstk.Create(entDstk)

        End If

        Return True
    End Function


    ''' <summary>
    ''' Works out the claim-result and document columns for a month from its stored status level and
    ''' the folder names under sAttaFilePath, and returns them in that order as a two-item list. An
    ''' empty level or level "1" gives 未処理 twice. Any other level sets the first column to 完了（該当無）,
    ''' or to 完了（受信済） when one of the first listed folders exists.
    ''' </summary>
    Private Function Lsub_Get_NoticeStatus(ByVal sStatusLevel As String, _
                                           ByVal sAttaFilePath As String) As List(Of String)
        'ステータスレベルL + 請求結果L + (請求書類作成L) + エラー内容L +  過誤状況La
        Dim notiResult As String = "未処理"
        Dim syoruiResult As String = "未処理"
        Dim sDirName As String = String.Empty
        Dim notiDirList() As String = Nothing

        If String.IsNullOrEmpty(sStatusLevel) OrElse
           String.Equals("1", sStatusLevel) Then

            notiResult = "未処理"
            syoruiResult = "未処理"

        Else
            '請求結果
            '通知文書が存在するか（完了or未完了）
            notiResult = "完了（該当無）"
            ' A missing month folder leaves the folder list Nothing, so the first column stays
            ' 完了（該当無）.
            If Directory.Exists(sAttaFilePath) Then
                notiDirList = Directory.GetDirectories(sAttaFilePath)
            End If

            If Not notiDirList Is Nothing AndAlso notiDirList.Count > 0 Then
                For Each sDirPath As String In notiDirList
                    ' The last segment of each path is the folder name, and it must equal one of
                    ' the listed codes exactly.
                    Dim sDirPathSplt() As String = sDirPath.Split(IO.Path.DirectorySeparatorChar)
                    sDirName = sDirPathSplt(sDirPathSplt.Length - 1)
                    If String.Equals(sDirName, "721") OrElse
                    String.Equals(sDirName, "731") OrElse
                    String.Equals(sDirName, "741") OrElse
                    String.Equals(sDirName, "722") OrElse
                    String.Equals(sDirName, "742") OrElse
                    String.Equals(sDirName, "723") OrElse
                    String.Equals(sDirName, "732") OrElse
                    String.Equals(sDirName, "743") Then
                        notiResult = "完了（受信済）"
                        Exit For
                    End If
                Next
            End If
            '処理件数がステータスレベル2の場合
            If String.Equals("2", sStatusLevel) Then
                '請求書類作成
                '内容点検結果が存在するか（未処理or処理中）
                syoruiResult = "未処理"
            ElseIf String.Equals("3", sStatusLevel) OrElse String.Equals("4", sStatusLevel) Then
                '請求書類作成　点検結果が存在するか（完了or未完了）
                syoruiResult = "完了（該当無）"
                ' For levels 3 and 4 a second set of folder names decides the second column; level
                ' 2, or any other level, leaves it at 未処理. For example, level "3" with folders 731
                ' and 752 gives 完了（受信済） twice, while only 731 gives 完了（受信済） and 完了（該当無）.
                If Not notiDirList Is Nothing AndAlso notiDirList.Count > 0 Then
                    For Each sDirPath As String In notiDirList
                        Dim sDirPathSplt() As String = sDirPath.Split(IO.Path.DirectorySeparatorChar)
                        sDirName = sDirPathSplt(sDirPathSplt.Length - 1)
                        If String.Equals(sDirName, "751") OrElse
                        String.Equals(sDirName, "752") OrElse
                        String.Equals(sDirName, "761") OrElse
                        String.Equals(sDirName, "762") OrElse
                        String.Equals(sDirName, "754") OrElse
                        String.Equals(sDirName, "763") OrElse
                        String.Equals(sDirName, "755") OrElse
                        String.Equals(sDirName, "764") OrElse
                        String.Equals(sDirName, "765") Then
                            syoruiResult = "完了（受信済）"
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        Return New List(Of String) From {notiResult, syoruiResult}
    End Function

    ''' <summary>
    ''' 連絡文書P XMLの更新
    ''' </summary>
    ''' <param name="s_XmlPath">連絡文書P解凍フォルダパス（Xmlパス）</param>
    ''' <returns>0:正常</returns>
    ''' <remarks></remarks>
    Private Function Lfnc_Xml_Update(ByRef s_XmlPath As String) As Integer
        ' Rewrites TransmitInfo.txt in the given folder as TransmitInfo.xml, adding a stylesheet
        ' instruction, and deletes the text file. It returns 0 when there is no text file or the
        ' rewrite worked, and 1 after logging and showing ED3004 on any error. Both paths are
        ' built by appending a backslash and the file name.
        Dim xmlPath As String = s_XmlPath + "\TransmitInfo.xml"

        Try
            Dim sMsg As String = ""
            Dim infoFilePath As String = s_XmlPath + "\TransmitInfo.txt"

            If IO.File.Exists(infoFilePath) = False Then
                Return 0
            End If

            Dim ii As Int16 = 0

            ' The file comes in Shift_JIS, and Mono's FileOpen reads only UTF-8.
            For Each sFileStr As String In IO.File.ReadAllLines(infoFilePath, System.Text.Encoding.GetEncoding("shift_jis"))
                ' The counter places the stylesheet line after the first line only: lines A, B, C
                ' become A, the stylesheet line, B, C. A one-line file gets no stylesheet line.
                If ii = 1 Then
                    sMsg = sMsg & "<?xml-stylesheet type=""text/xsl"" href=""..\..\..\..\..\Application\Denso.xsl""?>" & vbCrLf
                    ii = ii + 1
                End If

                sMsg = sMsg & sFileStr & vbCrLf

                ii = ii + 1
            Next

            ' Written in Shift_JIS like the source, replacing any existing TransmitInfo.xml, and
            ' the text file is deleted only after the write succeeds.
            System.IO.File.WriteAllText(xmlPath, sMsg, System.Text.Encoding.GetEncoding("shift_jis"))
            Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(infoFilePath)

            Return 0
        Catch ex As Exception
            ComLogMan.OutputLog(1, ex, "")

            MDZ99999.GFnc_Message("ED3004", String.Format("受付点検情報を受信しましたが、エラー情報の保存に失敗しました。" & vbCrLf & "ファイル名 = {0}" & vbCrLf & vbCrLf & "再度受信してください。", xmlPath), Windows.Forms.MessageBoxDefaultButton.Button1)
            Return 1
        End Try
    End Function

    Private Function Lfnc_Combine_SavePath(ByVal sBaseFolder As String,
                                           ByVal sFileName As String) As String
        ' The base folder becomes a full path ending in exactly one separator, so the prefix test
        ' cannot match a sibling folder: with base C:\Temp, a file resolving to C:\Temp2\a.zip
        ' fails the check against C:\Temp\.
        Dim sBaseFull As String = Path.GetFullPath(sBaseFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim sFullPath As String = Path.GetFullPath(Path.Combine(sBaseFull, sFileName))

        ' A name that climbs out of the base is rejected: "a.zip" gives C:\Temp\a.zip, while
        ' "..\a.zip" resolves to C:\a.zip and raises IOException. The comparison ignores case.
        If Not sFullPath.StartsWith(sBaseFull, StringComparison.OrdinalIgnoreCase) Then
            Throw New IOException(String.Format("保存先フォルダ外のファイル名です。ファイル名 = {0}", sFileName))
        End If

        Return sFullPath
    End Function

    ''' <summary>
    ''' Switches on the API library's silent mode with the stored password before an API call,
    ''' passing bContinue as the continue flag. With no password nothing is switched. The optional
    ''' log line shows asterisks in place of the password.
    ''' </summary>
    Private Sub Lsub_Set_SilentMode(ByVal bContinue As Boolean)

        If Not String.IsNullOrEmpty(API_Password) Then
            Dim silentMode As New KokuhoChuokai.DensoSeikyuAPILibrary.SilentModeManager
            silentMode.EnableSilentMode(API_Password, bContinue, Nothing, Nothing)
            If SilentModeLog Then
                ComLogMan.OutputDebugLog(String.Format("〔サイレントモード切替処理API〕　{0},{1},Nothing,Nothing", "********", bContinue))
            End If
        End If

    End Sub


    ''' <summary>
    ''' Shows an API error dialog, in one of two ways. With a password set, it adds password
    ''' guidance for three known error IDs and shows the box over an invisible, topmost, centred
    ''' form so the box appears in front. Without a password, it shows the message only when the
    ''' ERRCODE section of errcode_api.dat does not set this message ID to "1".
    ''' </summary>
    Private Sub Lsub_Show_API_Message(ByVal sMsgId As String,
                                      ByVal sMsg As String)


        If Not String.IsNullOrEmpty(API_Password) Then
            '------------------------------------------------------------------------
            'エラーメッセージ出力
            '-------------------------------------------------------------------------
            'APIから返却されたエラーIDにより、表示するメッセージを設定
            If String.Equals(sMsgId, "S1MNM0030E") Then
                sMsg &= vbCrLf & vbCrLf &
                        "[ツール]→[ユーザ設定]→[設定変更]で、電子請求受付システムにログインする際に使用しているパスワードと同じパスワードを設定してください。"
            ElseIf String.Equals(sMsgId, "S1MNM4C72E") OrElse
                           String.Equals(sMsgId, "S1MNM5C28E") Then
                sMsg &= vbCrLf & vbCrLf &
                        "電子請求受付システムでのパスワード変更後は、伝送通信ソフトの[ツール]→[ユーザ設定]→[設定変更]のパスワードも変更してください。"
            End If

            ' The final text is "コード：" with the ID, a blank line, then the message.
            sMsg = String.Format("コード：{0}{1}{2}{3}", sMsgId, vbCrLf, vbCrLf, sMsg)

            Dim NullForm As New System.Windows.Forms.Form With {.Opacity = 0, .ControlBox = False, .StartPosition = FormStartPosition.CenterScreen}

            NullForm.Show()
            NullForm.TopMost = True
            MessageBox.Show(sMsg, _
                            "エラー", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
            ' The helper form is disposed as soon as the modal box closes.
            NullForm.Dispose()
        Else
            ' errcode_api.dat is read as an INI file from the folder of the calling assembly; a
            ' missing key yields the empty default, so the message is shown.
            Dim errCodeAPI As String = Path.Combine(Path.GetDirectoryName(System.Reflection.Assembly.GetCallingAssembly().Location), "errcode_api.dat")
            If Not String.Equals(ComMan.ProfileGet("ERRCODE", sMsgId, "", errCodeAPI), "1") Then

                '-------------------------------------------------------------------------
                'エラーメッセージ出力
                '-------------------------------------------------------------------------
                sMsg = String.Format("コード：{0}{1}{2}{3}", sMsgId, vbCrLf, vbCrLf, sMsg)

                MessageBox.Show(sMsg, _
                                "エラー", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Asks the user whether to continue after an API warning. Yes returns True and also sets
    ''' API_ContinueFlg, so Lsub_Get_Smss_Detail repeats its status call in continue mode; No
    ''' returns False and leaves the flag as it was. Two warning IDs get extra password guidance
    ''' appended.
    ''' </summary>
    Private Function Lfnc_Show_API_Warning(ByVal sMsgId As String,
                                            ByVal sMsg As String) As Boolean
        Dim iRet As Integer = 0

        If String.Equals(sMsgId, "S1MNM4C74W") OrElse String.Equals(sMsgId, "S1MNM5C29W") Then
            sMsg &= vbCrLf & vbCrLf &
                    "電子請求受付システムでパスワードを変更した場合は、伝送通信ソフトの[ツール]→[ユーザ設定]→[設定変更]のパスワードも変更してください。"
        End If

        sMsg = String.Format("コード：{0}{1}{2}{3}", sMsgId, vbCrLf, vbCrLf, sMsg)

        Dim NullForm As New System.Windows.Forms.Form With {.Opacity = 0, .ControlBox = False, .StartPosition = FormStartPosition.CenterScreen}
        NullForm.Show()
        NullForm.TopMost = True
        iRet = MessageBox.Show(sMsg,
                  "警告",
                 MessageBoxButtons.YesNo,
                  MessageBoxIcon.Warning)

        NullForm.Dispose()

        If iRet = vbYes Then

            API_ContinueFlg = True
            Return True
        Else

            Return False

        End If

    End Function

    ''' <summary>
    ''' Blocks until this thread owns the named auto-receive mutex, then returns it. The caller owns
    ''' the mutex and must call ReleaseMutex and Close, as DataRecieve and Lsub_Get_Osrs_Detail do
    ''' in their Finally blocks. Because the mutex is named, any process that opens the same name
    ''' waits while it is held.
    ''' </summary>
    Public Function WaitForAutoReceiveMutex() As Mutex

        Dim autoRcvMutex As Mutex = New Mutex(False, "TorneLixKaigoDensoSoftAutoReceive")
        Dim getMutex As Boolean = False

        While getMutex = False
            ' Waits in one-second slices with no upper limit, so the call returns only once
            ' ownership is gained.
            If (autoRcvMutex.WaitOne(1000, False) = True) Then
                getMutex = True
            End If
        End While

        Return autoRcvMutex

    End Function
End Class
