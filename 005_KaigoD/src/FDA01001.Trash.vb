' Moves transmitted records into and out of the trash, empties the trash, opens the manual PDF for
' the selected tree node, starts automatic receive from a timer and shows guide pages. The kind of
' user chosen in cmbJigyosyo picks the storage path: ISDN office users keep data as dkn files on
' disk, which are moved back or deleted together with their eml files and folders, while other
' kinds update database tables through the data-access classes. Every routine that writes those
' tables first takes the mutex from WaitForAutoReceiveMutex and releases and closes it in Finally,
' so none of them overlaps automatic receive. The selected list view row supplies the record,
' through its Tag, and its Index points into Ls_Tbl_OrignalPath.
Imports KDS_DL_COMMON
Imports KDS_DL_DENSOKANRIXML
Imports KDS_DL_RESULTINFO
Imports System.Xml
Imports KDS_DL_MANUAL

''' <summary>
''' FDA01001 : 伝送通信
''' </summary>
Partial Public Class FDA01001
    Inherits System.Windows.Forms.Form

#Region " ｺﾝﾄﾛｰﾙ処理 "
#End Region

#Region " Lsub_Trash_Delete_Resert_i "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     ゴミ箱へ移動された/ゴミ箱から戻すの処理（DBに対する処理）</summary>
    ''' <remarks>
    '''     引数：(In)        Entityオブジェクト            Entity
    '''           (In)        Boolean                       削除、削除解除区分
    ''' </remarks>
    ''' <history>
    ''' <para>履歴１　2014/04/18</para>
    '''   <newpara> 「取消中」「取消依頼」のステータスの際に
    '''             ゴミ箱移動の警告を5004で出すように修正
    '''  </newpara>
    ''' </history>
    Public Sub Lsub_Trash_Delete_Resert_i(ByVal entity As Object, ByVal isDelete As Boolean)
        ' Restoring leaves both strings empty, so the Update calls below write empty strings into
        ' the delete flag and delete date fields.
        Dim strDeleteFlag As String = String.Empty
        Dim strDeleteDate As String = String.Empty
        Dim strNowDate As String = String.Empty
        Dim prms As New Dictionary(Of String, String)

        '***  この処理を実行中は自動受信と排他する  ***'
        If isDelete = True Then
            strDeleteFlag = "1"
            ' Deletion stamps the current local time as a 14-character yyyyMMddHHmmss string, the
            ' same value for every table written in this call.
            strDeleteDate = DateTime.Now.ToString("yyyyMMddHHmmss")
        End If

        '自動受信と排他
        Dim mutex As System.Threading.Mutex = WaitForAutoReceiveMutex()
        ' The mutex is held for the whole Try block. Every Exit Sub inside it still runs Finally,
        ' so a cancelled confirmation or a refused restore also releases the mutex.
        Try
            ' The runtime type of the entity picks the table. An object of any other type writes
            ' nothing, but the mutex is still taken and released.
            If (TypeOf entity Is DataSendXmlSendDataEntity) Then
                Dim SendData As DataSendXmlSendData = New DataSendXmlSendData(CommonGlobalObject.Gs_UserID)
                Dim inEntity As DataSendXmlSendDataEntity = New DataSendXmlSendDataEntity()
                ' A fresh entity is built with only the provisional arrival number as key, plus
                ' the two delete fields set below. The listed entity itself is not passed to
                ' Update.
                inEntity.KaritoutatuNo.Value = CType(entity, DataSendXmlSendDataEntity).KaritoutatuNo.Value
                ' ゴミ箱へ移動の場合
                If isDelete = True AndAlso InStr(1, sstInfo.SelectedNode.Text, "送信結果", CompareMethod.Binary) <> 0 Then
                    ' Reads the fifth sub-item of the first selected row, so at least one row must
                    ' be selected. Any of these five values asks for confirmation before the move;
                    ' any other value moves without asking.
                    If lsvInfo.SelectedItems.Item(0).SubItems(4).Text = "到達完了" OrElse
                        lsvInfo.SelectedItems.Item(0).SubItems(4).Text = "連合会到達" OrElse
                        lsvInfo.SelectedItems.Item(0).SubItems(4).Text = "受付完了" OrElse
                        lsvInfo.SelectedItems.Item(0).SubItems(4).Text = "様式エラー有" OrElse
                        lsvInfo.SelectedItems.Item(0).SubItems(4).Text = "受付中" Then
                        ' Cancel stops the move and nothing is written.
                        If MDZ99999.GFnc_Message("QD5003", "ゴミ箱へ移動しようとしているデータは" & vbCrLf &
                                                 "まだ審査処理の対象として確定していないため、" & vbCrLf &
                                                 "ゴミ箱へ移動した場合は[送信結果]フォルダに再表示される" & vbCrLf &
                                                 "可能性があります。" & vbCrLf &
                                                 "なお、送信済みのデータを取り消す場合はゴミ箱へ移動せず" & vbCrLf &
                                                 "送信データ取消をしてください。" & vbCrLf & vbCrLf &
                                                 "ゴミ箱へ移動してもよろしいですか？", MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                            ' Cancel leaves the row unchanged. Finally still releases the mutex.
                            Exit Sub
                        End If
                    End If
                End If

                inEntity.DeleteFlag.Value = strDeleteFlag
                inEntity.DeleteDate.Value = strDeleteDate
                SendData.Update(inEntity)
            ElseIf (TypeOf entity Is DataSendXmlCancelDataEntity) Then
                ' ゴミ箱へ移動の場合
                If isDelete = True AndAlso InStr(1, sstInfo.SelectedNode.Text, "送信結果", CompareMethod.Binary) <> 0 Then
                    ' Cancel records use their own two values and message QD5004. The check runs
                    ' only when moving to the trash from a node whose text contains 送信結果.
                    If lsvInfo.SelectedItems.Item(0).SubItems(4).Text = "取消依頼" OrElse
                        lsvInfo.SelectedItems.Item(0).SubItems(4).Text = "取消中" Then
                        If MDZ99999.GFnc_Message("QD5004", "ゴミ箱へ移動しようとしているデータは取消処理中のため、" & vbCrLf &
                                                 "ゴミ箱へ移動した場合は[送信結果]フォルダに再表示される" & vbCrLf &
                                                 "可能性があります。" & vbCrLf & vbCrLf &
                                                 "ゴミ箱へ移動してもよろしいですか？", MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then
                            Exit Sub
                        End If
                    End If
                End If
                Dim CancelData As DataSendXmlCancelData = New DataSendXmlCancelData(CommonGlobalObject.Gs_UserID)
                Dim inEntity As DataSendXmlCancelDataEntity = New DataSendXmlCancelDataEntity()
                ' inEntity is set to the passed object itself, so the CDeleteFlag and CDeleteDate
                ' values set below also appear on the caller's object.
                inEntity = CType(entity, DataSendXmlCancelDataEntity)

                '取消元の伝送データを検索
                Dim sendData As DataSendXmlSendData = New DataSendXmlSendData(CommonGlobalObject.Gs_UserID)
                Dim inSendDataEntity As DataSendXmlSendDataEntity = New DataSendXmlSendDataEntity()
                ' The cancel record's target arrival number is the key for both searches of the
                ' original send record below.
                prms.Add("到達番号", inEntity.CancelObjToutatuNo.Value)
                inSendDataEntity = sendData.SearchSingle(Nothing, prms)
                '取消元の伝送データが存在しない場合、ゴミ箱にはいっていなければ処理抜け
                If isDelete = False AndAlso InStr(1, sstInfo.SelectedNode.Text, "ゴミ箱", CompareMethod.Binary) <> 0 Then
                    If inSendDataEntity Is Nothing Then
                        MDZ99999.GFnc_Message("WD5001", "取消元の伝送データが存在しないため、" & vbCrLf &
                                              "このデータを元に戻す事はできません。" & vbCrLf &
                                              "取消元のデータを先にゴミ箱から戻してください。", MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                End If

                inEntity.CDeleteFlag.Value = strDeleteFlag
                inEntity.CDeleteDate.Value = strDeleteDate
                ' The cancel record is written before the original send record is searched again
                ' and updated.
                CancelData.Update(inEntity)

                sendData = New DataSendXmlSendData(CommonGlobalObject.Gs_UserID)
                ' A new data-access instance reads the original again after the cancel update,
                ' using the same prms key.
                inSendDataEntity = sendData.SearchSingle(Nothing, prms)
                '取消元の伝送データが存在する場合
                If Not inSendDataEntity Is Nothing AndAlso String.Equals(inSendDataEntity.Cancel.Value, "－") = False Then
                    If isDelete = True Then
                        inSendDataEntity.Cancel.Value = "ごみ箱"
                    ElseIf String.IsNullOrEmpty(inEntity.CSendDate.Value) Then
                        inSendDataEntity.Cancel.Value = "送信待ち"
                    Else
                        inSendDataEntity.Cancel.Value = "↓"
                    End If
                    sendData.Update(inSendDataEntity)
                End If

            ElseIf (TypeOf entity Is DataResultXmlSinsaShiharaiEntity) Then
                Dim SinsaShiharai As DataResultXmlSinsaShiharai
                SinsaShiharai = New DataResultXmlSinsaShiharai(CommonGlobalObject.Gs_UserID)
                Dim inEntity As DataResultXmlSinsaShiharaiEntity = New DataResultXmlSinsaShiharaiEntity()

                ' Review and payment rows are keyed by the pair of number and year-month, so both
                ' values are copied into the new entity.
                inEntity.Attr_No.Value = CType(entity, DataResultXmlSinsaShiharaiEntity).Attr_No.Value
                inEntity.Attr_YearMon.Value = CType(entity, DataResultXmlSinsaShiharaiEntity).Attr_YearMon.Value
                inEntity.DeleteFlag.Value = strDeleteFlag
                inEntity.DeleteDate.Value = strDeleteDate

                SinsaShiharai.Update(inEntity)
            ElseIf (TypeOf entity Is DataContactPXmlRenrakuEntity) Then
                Dim ZP32 As DataContactPXmlRenraku
                ZP32 = New DataContactPXmlRenraku(CommonGlobalObject.Gs_UserID)
                Dim inEntity As DataContactPXmlRenrakuEntity = New DataContactPXmlRenrakuEntity()
                ' Print contact rows are keyed by Attr_No alone.
                inEntity.Attr_No.Value = CType(entity, DataContactPXmlRenrakuEntity).Attr_No.Value
                inEntity.DeleteFlag.Value = strDeleteFlag
                inEntity.DeleteDate.Value = strDeleteDate

                ZP32.Update(inEntity)
            ElseIf (TypeOf entity Is DataContactXmlRenrakuEntity) Then
                Dim ZM63 As DataContactXmlRenraku
                ZM63 = New DataContactXmlRenraku(CommonGlobalObject.Gs_UserID)
                Dim inEntity As DataContactXmlRenrakuEntity = New DataContactXmlRenrakuEntity()
                ' Contact document rows are keyed by Attr_No alone.
                inEntity.Attr_No.Value = CType(entity, DataContactXmlRenrakuEntity).Attr_No.Value
                inEntity.DeleteFlag.Value = strDeleteFlag
                inEntity.DeleteDate.Value = strDeleteDate
                ZM63.Update(inEntity)
            End If

        Catch ex As Exception
            ' Rethrows to the caller with the stack kept. Finally runs first and releases the
            ' mutex.
            Throw

        Finally
            ' ReleaseMutex must run on the thread that took the mutex. Close then disposes of the
            ' handle, so each call takes a new mutex.
            mutex.ReleaseMutex()
            mutex.Close()
        End Try
    End Sub
#End Region

#Region " Lsub_Return_To_Origin "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     ゴミ箱から移動（元に戻す）を実行</summary>
    Private Sub Lsub_Return_To_Origin()
        ' Restores the first selected row either through the database or by moving its dkn file
        ' back to its original folder.
        Dim typCmnMg As New KDS_DL_COMMON.CommonManager
        Dim dknPrg As clsDenso3

        Dim strTo_Path As String = ""
        Dim strFrom_Path As String
        Dim strFileName As String = ""

        strFrom_Path = ""

        ' These two user kinds restore through the database with isDelete False and stop. Every
        ' other kind, ISDN office users included, takes the file route below.
        If (KDS_DL_COMMON.CommonManager.UserKind.IJIGYOSYOUSER = typCmnMg.UserKindGet(cmbJigyosyo.Text) OrElse
           KDS_DL_COMMON.CommonManager.UserKind.DAIRININUSER = typCmnMg.UserKindGet(cmbJigyosyo.Text)) Then
            Lsub_Trash_Delete_Resert_i(lsvInfo.SelectedItems(0).Tag, False)
            Exit Sub
        End If

        ' A row with no recorded dkn path does nothing.
        If Ls_Tbl_OrignalPath(lsvInfo.SelectedItems(0).Index) = "" Then
        Else
            dknPrg = New clsDenso3
            ' Each clsDenso3 is bound to a dkn file through DknFile before its other properties
            ' are read or written.
            dknPrg.DknFile = Ls_Tbl_OrignalPath(lsvInfo.SelectedItems(0).Index)

            ' A cancel-type dkn can come back only while the dkn it cancels exists. In that case
            ' the trash marker on that dkn is cleared, and the cancel dkn is then moved like any
            ' other.
            If dknPrg.Create_Type = "Delete" Then
                If Dir(dknPrg.Create_Original, FileAttribute.Normal) <> "" Then
                    Dim dknPrgWrk As clsDenso3
                    dknPrgWrk = New clsDenso3
                    dknPrgWrk.DknFile = dknPrg.Create_Original
                    dknPrgWrk.Create_Delete_Trash = ""
                Else
                    '取消元の伝送データが存在しないため、このデータを元に戻す事はできません。取消元のデータを先にゴミ箱から戻してください。
                    MDZ99999.GFnc_Message("WD5001", "取消元の伝送データが存在しないため、" & vbCrLf &
                                          "このデータを元に戻す事はできません。" & vbCrLf &
                                          "取消元のデータを先にゴミ箱から戻してください。", MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
            End If
            '移動後パスへ
            typCmnMg.FilePathNameGet(dknPrg.DknFile, strFrom_Path, strFileName)
            typCmnMg.FilePathNameGet(dknPrg.Trash_ORIGINAL_PATH, strTo_Path, strFileName)

            ' FileMove gets both folders with a trailing backslash. Its result is not checked, and
            ' the row in the list is not refreshed here.
            If typCmnMg.FileMove(strFrom_Path & "\", strTo_Path & "\", strFileName) Then
            End If

            dknPrg = Nothing
        End If
    End Sub

#End Region

#Region " Lsub_Trash_Clean_ByKey "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     ゴミ箱削除処理</summary>
    ''' <param name="delObjKind">
    '''     削除オブジェクト種類</param>
    ''' <remarks>
    '''     引数：(In)       削除オブジェクト種類（TreeViewキー）</param>
    '''     戻値：なし</param>
    ''' </remarks>
    Public Sub Lsub_Trash_Clean_ByKey(ByVal delObjKind As String)
        '***  この処理を実行中は自動受信と排他する  ***'

        '自動受信と排他
        Dim mutex As System.Threading.Mutex = WaitForAutoReceiveMutex()
        Try
            ' The key is the text of the tree node and matches one of five table names. Any other
            ' key deletes nothing but still takes and releases the mutex.
            Select Case delObjKind
                Case "送信結果"
                    Dim SendData As DataSendXmlSendData = New DataSendXmlSendData(CommonGlobalObject.Gs_UserID)
                    ' Tag is converted implicitly to the entity type for the table. A Tag of
                    ' another type throws InvalidCastException, and Finally still releases the
                    ' mutex.
                    Dim Entity As DataSendXmlSendDataEntity = lsvInfo.SelectedItems(0).Tag
                    SendData.Clean(Entity.KaritoutatuNo.Value)
                Case "送信結果（取消）"
                    Dim CancelData As DataSendXmlCancelData = New DataSendXmlCancelData(CommonGlobalObject.Gs_UserID)
                    Dim Entity As DataSendXmlCancelDataEntity = lsvInfo.SelectedItems(0).Tag
                    CancelData.Clean(Entity.KaritoutatuNo.Value)
                Case "審査・支払"
                    Dim SinsaShiharai As DataResultXmlSinsaShiharai = New DataResultXmlSinsaShiharai(CommonGlobalObject.Gs_UserID)
                    Dim Entity As DataResultXmlSinsaShiharaiEntity = lsvInfo.SelectedItems(0).Tag
                    ' Review and payment rows need both parts of their key to be cleaned.
                    SinsaShiharai.Clean(Entity.Attr_No.Value, Entity.Attr_YearMon.Value)
                Case "連絡文書"
                    Dim ZM63 As DataContactXmlRenraku = New DataContactXmlRenraku(CommonGlobalObject.Gs_UserID)
                    Dim Entity As DataContactXmlRenrakuEntity = lsvInfo.SelectedItems(0).Tag
                    ZM63.Clean(Entity.Attr_No.Value)
                Case "印刷"
                    Dim ZP32 As DataContactPXmlRenraku = New DataContactPXmlRenraku(CommonGlobalObject.Gs_UserID)
                    Dim Entity As DataContactPXmlRenrakuEntity = lsvInfo.SelectedItems(0).Tag
                    ZP32.Clean(Entity.Attr_No.Value)
            End Select

        Catch ex As Exception
            Throw

        Finally
            mutex.ReleaseMutex()
            mutex.Close()
        End Try

    End Sub
#End Region

#Region " Lsub_Delete_DKNFILE "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     ＤＫＮファイル削除処理</summary>
    ''' <param name="s_DknFile">
    '''     削除ＤＫＮファイル</param>
    ''' <remarks>
    '''     引数：(In)       DKNファイル
    '''     戻値：なし</param>
    ''' <history>
    ''' <para>登録通知がなくなりうまく消せなくなったのでＤＫＮから直接パスを取得するよう対応</para>
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Private Sub Lsub_Delete_DKNFILE(ByRef s_DknFile As String)
        Dim cmnMg As New KDS_DL_COMMON.CommonManager
        Dim wkPath As String = ""
        Dim wkFile As String = ""

        Dim dknPrgWrk As clsDenso3
        Dim dknPrg As clsDenso3

        Dim Control_Kind As String
        '介護情報様式を含めた伝送データ削除処理
        Dknfile_DataDelete(s_DknFile)

        dknPrg = New clsDenso3
        dknPrg.DknFile = s_DknFile

        '送信種類毎の削除処理
        If dknPrg.Program_ExeName <> "" Then
            ' プログラムファイルのみ削除
            If System.IO.File.Exists(Application.StartupPath & "\..\Download\" & dknPrg.Program_ExeName) Then
                Kill(Application.StartupPath & "\..\Download\" & dknPrg.Program_ExeName)
            End If
        Else
            ' A cancel-type dkn does not delete the dkn it cancels. It only clears that dkn's
            ' three trash and deletion markers, so the original stays on disk.
            If dknPrg.Create_Type = "Delete" Then
                If dknPrg.Create_Original <> "" And Dir(dknPrg.Create_Original, FileAttribute.Normal) <> "" Then
                    '取消元の中身を削除
                    dknPrgWrk = New clsDenso3
                    dknPrgWrk.DknFile = dknPrg.Create_Original
                    dknPrgWrk.Create_Delete_Trash = "" 'ゴミ箱かどうかの判定項目削除
                    dknPrgWrk.Create_Delete_Process = "" 'ゴミ箱処理から呼ばれた場合でもなくなった
                    dknPrgWrk.Create_DataDeleteNo = "" 'ゴミ箱に移動したか否か
                    dknPrgWrk = Nothing
                End If
            Else
                If dknPrg.Create_DataDeleteNo <> "" Then
                    'XML作成によって削除されたファイル(M0,MB,MF,感染症,移管)
                    '介護情報様式についてはDataDelete()処理の中で実施

                    dknPrgWrk = New clsDenso3
                    ' Create_DataDeleteNo names a companion dkn in the Delete send-data folder.
                    ' For example, a value of 123 gives <Delete folder>123.dkn, and that dkn's
                    ' DeleteRegist eml is removed before the dkn itself.
                    dknPrgWrk.DknFile = Lfnc_Get_Dir_SendData(cmbJigyosyo.Text, "Delete") &
                                        dknPrg.Create_DataDeleteNo & ".dkn"

                    If dknPrgWrk.DeleteRegist_Eml <> "" And Dir(dknPrgWrk.DeleteRegist_Eml, FileAttribute.Normal) <> "" Then
                        Kill(dknPrgWrk.DeleteRegist_Eml)
                    End If

                    If (Lfnc_Get_Dir_SendData(cmbJigyosyo.Text, "Delete") & _
                        dknPrg.Create_DataDeleteNo & ".dkn") <> "" And Dir(Lfnc_Get_Dir_SendData(cmbJigyosyo.Text, "Delete") & _
                        dknPrg.Create_DataDeleteNo & ".dkn", FileAttribute.Normal) <> "" Then
                        Kill(Lfnc_Get_Dir_SendData(cmbJigyosyo.Text, "Delete") & _
                             dknPrg.Create_DataDeleteNo & ".dkn")
                    End If
                    dknPrgWrk = Nothing
                End If
                ' A loan attachment folder is removed only when an attachment archive is recorded
                ' and the folder exists.
                If dknPrg.Create_AttachLzh <> "" And cmnMg.FolderExistCheck(dknPrg.Create_FilePath) Then
                    'XPF作成によりrecvbuf以外にも作成された添付ファイル(融資)
                    cmnMg.FolderDelete(dknPrg.Create_FilePath)
                End If
            End If

            ' Each eml below is deleted only when its path is set and Dir finds the file, so
            ' missing files are skipped without error.
            If dknPrg.TestAccept_Eml <> "" And Dir(dknPrg.TestAccept_Eml, FileAttribute.Normal) <> "" Then
                Kill(dknPrg.TestAccept_Eml)
            End If

            If dknPrg.TestRegist_Eml <> "" Then
                ' Or on two Booleans evaluates both. The result folder goes when either the CSV
                ' error flag or the XML flag is set and the folder exists.
                If (dknPrg.TestRegist_CsvErr Or dknPrg.TestRegist_Xml) And _
                   cmnMg.FolderExistCheck(dknPrg.TestRegist_FilePath) Then
                    cmnMg.FolderDelete(dknPrg.TestRegist_FilePath)
                End If
                If Dir(dknPrg.TestRegist_Eml, FileAttribute.Normal) <> "" Then
                    Kill(dknPrg.TestRegist_Eml)
                End If
            End If

            If dknPrg.Accept_Eml <> "" And Dir(dknPrg.Accept_Eml, FileAttribute.Normal) <> "" Then
                Kill(dknPrg.Accept_Eml)
            End If

            ' When Regist_reTRY is set, the registration folder and its eml are both kept, while
            ' the other items in this block are still deleted.
            If dknPrg.Regist_Eml <> "" Then

                '' 2018/03 ADD Start 【共通課題 No34】
                If dknPrg.Regist_reTRY Then
                    '再送の場合、ファイルフォルダは消さない 2018/03 ADD End 【共通課題 No34】
                Else

                    If (dknPrg.Regist_CsvErr Or dknPrg.Regist_Xml) And cmnMg.FolderExistCheck(dknPrg.Regist_FilePath) Then
                        cmnMg.FolderDelete(dknPrg.Regist_FilePath)
                    End If
                    If Dir(dknPrg.Regist_Eml, FileAttribute.Normal) <> "" Then
                        Kill(dknPrg.Regist_Eml)
                    End If

                End If '' 2018/03 ADD 【共通課題 No34】

            End If

            If dknPrg.DeleteRegist_Eml <> "" And Dir(dknPrg.DeleteRegist_Eml, FileAttribute.Normal) <> "" Then
                Kill(dknPrg.DeleteRegist_Eml)
            End If

            ' Contact data removes its body file, its attachment folder and then its eml.
            If dknPrg.Contact_Eml <> "" Then
                If dknPrg.Contact_Body <> "" And Dir(dknPrg.Contact_Body, FileAttribute.Normal) <> "" Then
                    Kill(dknPrg.Contact_Body)
                End If
                If cmnMg.FolderExistCheck(dknPrg.Contact_FilePath) Then
                    cmnMg.FolderDelete(dknPrg.Contact_FilePath)
                End If
                If Dir(dknPrg.Contact_Eml, FileAttribute.Normal) <> "" Then
                    Kill(dknPrg.Contact_Eml)
                End If
            End If

            If dknPrg.ExchangeInfo_Eml <> "" And Dir(dknPrg.ExchangeInfo_Eml, FileAttribute.Normal) <> "" Then
                Kill(dknPrg.ExchangeInfo_Eml)
            End If

            ' After the result file is deleted, its folder is removed only if nothing else is left
            ' in it.
            If dknPrg.Result_Eml <> "" Then
                If cmnMg.FileExistCheck(dknPrg.Result_FilePath) Then
                    Kill(dknPrg.Result_FilePath)
                End If
                cmnMg.FilePathNameGet(dknPrg.Result_FilePath, wkPath, wkFile)
                If cmnMg.FolderEmptyCheck(wkPath & "\") Then
                    cmnMg.FolderDelete(wkPath)
                End If
                If Dir(dknPrg.Result_Eml, FileAttribute.Normal) <> "" Then
                    Kill(dknPrg.Result_Eml)
                End If
            End If
        End If
        ' Every file property has been read by this point, so the dkn they come from can now be
        ' deleted.
        dknPrg = Nothing

        'ＤＫＮファイルを削除
        If Dir(s_DknFile, FileAttribute.Normal) <> "" Then
            Kill(s_DknFile)
        End If

    End Sub
#End Region

#Region " Lsub_Trash_Clean "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     ゴミ箱削除処理（見た目へのインターフェース）</summary>
    Private Sub Lsub_Trash_Clean()
        Dim typCmnMg As New KDS_DL_COMMON.CommonManager

        ' ISDN office users clear the trash by deleting every listed dkn file. Every other kind
        ' clears it through the database.
        If KDS_DL_COMMON.CommonManager.UserKind.ISDNJIGYOSYOUSER = typCmnMg.UserKindGet(cmbJigyosyo.Text) Then
            ' Every entry in the path table, index 0 through UBound, goes through the full dkn
            ' deletion. The counter is Short, so the table must stay within its range.
            For cnt As Short = 0 To UBound(Ls_Tbl_OrignalPath) Step 1
                Lsub_Delete_DKNFILE(Ls_Tbl_OrignalPath(cnt))
            Next cnt
        Else
            ' Every other user kind empties the trash through the database tables.
            Lsub_Trash_Clean_i()
        End If
    End Sub
#End Region

#Region " Lsub_Trash_Clean_i "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     ゴミ箱削除処理（データベース更新）</summary>
    ''' <remarks>
    '''     引数：なし</param>
    ''' </remarks>
    Public Sub Lsub_Trash_Clean_i()
        '自動受信と排他
        Dim mutex As System.Threading.Mutex = WaitForAutoReceiveMutex()
        ' The tables are cleaned in a fixed order under one hold of the mutex: send, cancel,
        ' review and payment, the two contact tables, then programs. An exception stops the
        ' remaining cleans and is rethrown after the mutex is released.
        Try
            ''送信データ（ZX30～）から全て削除
            Dim SendData As DataSendXmlSendData = New DataSendXmlSendData(CommonGlobalObject.Gs_UserID)
            SendData.Clean("")

            ''取消データ（ZX30～）から全て削除
            Dim CancelData As DataSendXmlCancelData = New DataSendXmlCancelData(CommonGlobalObject.Gs_UserID)
            CancelData.Clean("")

            ''審査支払データから全て削除
            Dim SinsaShiharai As DataResultXmlSinsaShiharai = New DataResultXmlSinsaShiharai(CommonGlobalObject.Gs_UserID)
            SinsaShiharai.Clean("", "")

            ''連絡テータから全件削除
            Dim ZP32 As New DataContactPXmlRenraku(CommonGlobalObject.Gs_UserID)
            ZP32.Clean("")

            ''連絡テータから全件削除
            Dim ZM63 As New DataContactXmlRenraku(CommonGlobalObject.Gs_UserID)
            ZM63.Clean("")

            ''プログラムデータベースから全て削除
            Dim ZX16 As New DataProgDownloadXmlProg(CommonGlobalObject.Gs_UserID)
            ZX16.Clean("")

        Catch ex As Exception
            Throw

        Finally
            mutex.ReleaseMutex()
            mutex.Close()
        End Try
    End Sub
#End Region

#Region " Lsub_HelpOpen "
    ''' ヘルプ起動

    Private Sub Lsub_HelpOpen()
        ' The selected node's Tag holds the manual key. A node with an empty Tag opens nothing,
        ' and any exception falls back to the MN01 manual.
        Try

            '選択されたノードに設定されているマニュアルキーよりhtmlを開く
            If Not String.IsNullOrEmpty(Me.sstInfo.SelectedNode.Tag) Then
                Lsub_ManualOpen(Me.sstInfo.SelectedNode.Tag)
            End If

        Catch ex As Exception
            ' エラーは握りつぶし、デフォルトとしてメニュー1ページを開きます
            Lsub_ManualOpen("MN01")

        End Try
    End Sub

    '' マニュアルPDF表示処理
    Private Sub Lsub_ManualOpen(ByVal strManualKey As String)
        Try
            '' configファイルからマニュアルファイルを読み込む
            Dim confXmlPath As String = Application.StartupPath + "\..\Manual\kaigo100_d_mk.xml"
            Dim confXmlDoc As XmlDocument = New XmlDocument()
            ' The manual list is read from the Manual folder beside the application on every call.
            ' A missing or malformed file ends up in the ED9991 message below.
            confXmlDoc.Load(confXmlPath)

            ''パラメータに該当するマニュアルを検索する
            Dim strSearch As String = _
                "//マニュアル[@キー='" + strManualKey + "']/ファイル名"
            ' The key is placed literally inside single quotes in the XPath. Only the first
            ' matching ファイル名 and ページ番号 are used.
            Dim nodes As System.Xml.XmlNodeList = confXmlDoc.SelectNodes(strSearch)
            Dim strSearchNum As String = _
                "//マニュアル[@キー='" + strManualKey + "']/ページ番号"
            Dim nodesNum As System.Xml.XmlNodeList = confXmlDoc.SelectNodes(strSearchNum)
            If nodes.Count <> 0 Then
                'マニュアルPDFファイルが取得できれば該当ページを開く
                Dim manDao As New ManualDao
                Dim manPath As String
                Dim manPageNum As Integer
                Dim manReusltEntity As New DataSourceResultInfoEntity
                manPath = Application.StartupPath + "\..\Manual\" + nodes(0).InnerXml
                ' A page number node must exist whenever a file name was found, and an empty one
                ' means page 1.
                If String.IsNullOrEmpty(nodesNum(0).InnerXml) Then
                    manPageNum = 1
                Else
                    ' The text is converted implicitly to Integer, so <ページ番号>12</ページ番号> opens page
                    ' 12, and a value that is not a number throws into the ED9991 message.
                    manPageNum = nodesNum(0).InnerXml
                End If
                manReusltEntity = manDao.ManualOpen(manPath, manPageNum)

                'エラー発生時メッセージを表示する
                If manReusltEntity.Result = False Then
                    ' ManualOpen reports failure through its result entity rather than by
                    ' throwing, so its own code and message are shown.
                    MDZ99999.GFnc_Message(manReusltEntity.ErrorCode, manReusltEntity.ErrorMessage, MessageBoxDefaultButton.Button1)
                End If
            Else
                'マニュアルPDFファイルが取得できなければ警告メッセージを表示して終了
                MDZ99999.GFnc_Message("ED6011", "マニュアルPDFファイルが見つかりません。" & vbCrLf & vbCrLf &
                                      "[ツール]メニューの[マニュアル更新]を実行してください。", MessageBoxDefaultButton.Button1)
            End If
        Catch ex As Exception
            ' エラーメッセージを表示する
            MDZ99999.GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" & vbCrLf &
                                  "伝送通信ソフトを終了し、再度実施してください。" & vbCrLf & vbCrLf & ex.ToString, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

#End Region

#Region " TimerAutoRcv_Tick "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 自動受信開始間隔変更タイマーイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' <history>
    ''' <para>2011/04/25    不具合No0037</para>
    '''   <newpara>スタートアップ起動時とタイマー起動時の競合を防ぐ</newpara>
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Private Sub TimerAutoRcv_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAutoRcv.Tick
        ' Receive starts only when neither startup receive nor a timer-started receive is flagged.
        ' The timer is turned off first so it cannot fire again, and the tool menu and status text
        ' are set before GSub_AutoRecieve runs. Any exception is ignored.
        Try
            'スタートアップの自動受信を行っておらず、タイマー起動による遅れ受信を実行していない場合
            If PDZ10000.Gb_StartupRcvFlg = False AndAlso PDZ10000.Gb_AutoRcvFlg = False Then
                Me.TimerAutoRcv.Enabled = False
                Lsub_ToolMenu_Disable()
                sbStatusBar_Panel1.Text = strAutoRecieving

                '自動受信処理
                GSub_AutoRecieve()
            End If
        Catch

        End Try
    End Sub

#End Region

#Region " Lsub_Display_Guide "
    ''' ガイドシート表示処理（テキスト版からwebbrowserコントロールに変更）

    Private Sub Lsub_Display_Guide(ByRef s_Guide As Object)
        'ガイドシート切り替え対応
        txt_Guide.Visible = False
        ' The text box and the tab control are hidden so that only the browser shows the guide.
        web_Guide.Visible = True
        TabControl1.Visible = False

        Dim Ls_Jgsy As String = cmbJigyosyo.Text
        Dim typCmnMg As New KDS_DL_COMMON.CommonManager
        Dim strPath As String

        ' ISDN office users read guides from the html folder and all others from html_i. The guide
        ' name is a file name under that folder.
        If KDS_DL_COMMON.CommonManager.UserKind.ISDNJIGYOSYOUSER = typCmnMg.UserKindGet(Ls_Jgsy) Then
            ' Path.Combine returns the guide name unchanged when it is already a rooted path.
            ' Otherwise it is joined under the guide folder.
            strPath = System.IO.Path.Combine(CommonGlobalObject.PATH_GUIDE, "html", CStr(s_Guide))
        Else
            strPath = System.IO.Path.Combine(CommonGlobalObject.PATH_GUIDE, "html_i", CStr(s_Guide))
        End If

        ' The browser loads the page on its own. A missing file is not checked here.
        web_Guide.Navigate(strPath)

    End Sub
#End Region


End Class
