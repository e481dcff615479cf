Option Strict Off
Option Explicit On 

Imports System.IO
Imports KDS_DL_COMMON
Imports DALVERO
Imports KDS_DL_QA
Imports KDS_BL_NOTIFICATION
Imports KDS_DL_RESULTINFO
Imports KDS_BL_UPDATEFILEDOWNLOAD
Imports KDS_BL_MANUALDOWNLOAD


Partial Public Class FDA01001
    Inherits System.Windows.Forms.Form

    'ボタン総数(一覧のボタンは入れない)

#Region "全体クリックイベント"
    ''' <summary>
    ''' [保存]クリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSave.Click

        ' The branch depends on the user kind that CommonManager.UserKindGet returns for the
        ' office text in the combo box. IJIGYOSYOUSER and DAIRININUSER save through
        ' Lsub_Attach_Save_i. Every other kind falls through to Lsub_Attach_Save.
        Dim Ls_Jgsy As String = cmbJigyosyo.Text     '事業所
        Dim cDKM As New CommonManager

        '事業所選択状態で保存が行われた場合、事業所選択ありとする
        If CommonManager.UserKind.IJIGYOSYOUSER = cDKM.UserKindGet(Ls_Jgsy) OrElse
            CommonManager.UserKind.DAIRININUSER = cDKM.UserKindGet(Ls_Jgsy) Then
            ' When no detail is shown yet, the flag is set and lsvInfo_Click is called directly.
            ' This runs the list's own click logic before the save, the same way mnuPrint_Click,
            ' mnuTrash_Click and the toolbar handler do.
            If Not bDetailDisp Then
                bDetailDisp = True
                lsvInfo.Focus()
                '一覧ボタンを押した振りをする
                lsvInfo_Click(Me, New System.EventArgs)
            End If

            ' The list is switched off and back on, so it is enabled when the save routine reads
            ' its selection.
            lsvInfo.Enabled = False
            lsvInfo.Enabled = True
            ' False is passed, so the double-click shortcuts in Lsub_Attach_Save_i (opening the
            ' arrival page or the transmit info form) are skipped and the folder selection dialog
            ' opens.
            Lsub_Attach_Save_i(False)
            Exit Sub

        End If

        Lsub_Attach_Save()


    End Sub

    ''' <summary>
    ''' [印刷]クリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPrint.Click

        ' Printing has three outcomes by user kind. ISDNJIGYOSYOUSER prints through
        ' Lsub_Print_Process. DAIRININUSER and IJIGYOSYOUSER print through Lsub_Print_Process_i.
        ' Any other kind does nothing.
        Dim cDKM As New CommonManager
        Dim Ls_Jgsy As String = cmbJigyosyo.Text     '事業所

        If CommonManager.UserKind.ISDNJIGYOSYOUSER = cDKM.UserKindGet(Ls_Jgsy) Then
            Lsub_Print_Process()
        ElseIf CommonManager.UserKind.DAIRININUSER = cDKM.UserKindGet(Ls_Jgsy) Or _
               CommonManager.UserKind.IJIGYOSYOUSER = cDKM.UserKindGet(Ls_Jgsy) Then

            If Not bDetailDisp Then
                bDetailDisp = True
                lsvInfo.Focus()
                '一覧ボタンを押した振りをする
                lsvInfo_Click(Me, New System.EventArgs)
            End If

            lsvInfo.Enabled = False
            lsvInfo.Enabled = True

            ' Printing for these kinds goes ahead only when CheckTempFile returns ".xcp". For any
            ' other result the click ends without printing and without a message.
            If CheckTempFile() = ".xcp" Then
                Lsub_Print_Process_i()
            End If

        End If

    End Sub

    ''' <summary>
    ''' [ゴミ箱に移動]クリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuTrash_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTrash.Click

        '事業所選択状態で削除が行われた場合、事業所選択ありとする
        If Not bDetailDisp Then
            ' Same detail-display step as in mnuSave_Click. The selected row's detail logic runs
            ' before the row is moved to the trash.
            bDetailDisp = True
            lsvInfo.Focus()
            '一覧ボタンを押した振りをする
            lsvInfo_Click(Me, New System.EventArgs)
        End If

        lsvInfo.Enabled = False
        lsvInfo.Enabled = True

        ' After the move, the list is rebuilt and the toolbar reset, so the moved row disappears
        ' and the buttons match the new selection.
        Lsub_Trash_File()                                'ゴミ箱へ移動
        Lsub_Set_lsvInfo()

        Lsub_Set_ToolBar()                               'ツールバー設定

    End Sub

#End Region

#Region "他(メニュー・ツールバー)"
    ''' <summary>
    ''' [接続確認試験]クリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuConnectTest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuConnectTest.Click

        ' Every button and menu is turned off for the whole connection test, so no second transfer
        ' or menu action can start while it runs.
        Lsub_Btn_Disable()

        Dim cFNC As New FDA01001Manager
        Call cFNC.Gsub_ConnectTest(cmbJigyosyo.Text)

        ' The folder tree's read and unread display is refreshed before the controls are
        ' re-enabled and the list is rebuilt.
        Lsub_SetTreeViewDisp_Midoku_Kidoku()

        Lsub_Btn_Enable()
        Lsub_Set_lsvInfo()
        Lsub_Set_ToolBar()                               'ツールバー設定

    End Sub

    ''' <summary>
    ''' [終了]クリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuTerm_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTerm.Click

        Close()

    End Sub

    ''' <summary>
    ''' [データバックアップ]クリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuBackup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuBackup.Click

        ' blnStartFlg records whether the auto-receive timer was running. The timer is then
        ' stopped, so no automatic receive fires while the modal backup dialog is open. It is
        ' restarted afterwards only if it was running before.
        Dim blnStartFlg As Boolean = False
        If TimerAutoRcv.Enabled Then
            blnStartFlg = True
            TimerAutoRcv.Enabled = False
        End If

        ' One FDA06001 form serves both backup and restore. Its action field is set before
        ' ShowDialog to choose the mode.
        Dim frmBackUp As New FDA06001
        frmBackUp.action = frmBackUp.BackupAction
        frmBackUp.ShowDialog()
        frmBackUp.Dispose()

        If blnStartFlg Then
            TimerAutoRcv.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' [データリストア]クリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuRestore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRestore.Click

        ' Same timer save and restore pattern as mnuBackup_Click.
        Dim blnStartFlg As Boolean = False
        If TimerAutoRcv.Enabled Then
            blnStartFlg = True
            TimerAutoRcv.Enabled = False
        End If

        Dim frmBackUp As New FDA06001
        frmBackUp.action = frmBackUp.RestoreAction
        frmBackUp.ShowDialog()
        ' A result of Abort from the restore dialog ends the application at once, so the timer is
        ' not restarted in that case.
        frmBackUp.Dispose()
        'リストア後はプログラムを終了する
        If frmBackUp.DialogResult = DialogResult.Abort Then Application.Exit() : Exit Sub

        If blnStartFlg Then
            TimerAutoRcv.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' [プログラム更新]クリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuPgDownLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPgDownLoad.Click

        ' The timer flag is declared outside the Try, so the Finally block can still read it after
        ' an exception.
        Dim blnStartFlg As Boolean = False

        Dim updateFileManager As New UpdateFileDownloadManager

        Try

            If TimerAutoRcv.Enabled Then
                blnStartFlg = True
                TimerAutoRcv.Enabled = False
            End If

            ' The update is started only when UpdateFileDownload returns 1. Any other return value
            ' leaves the application running with nothing launched.
            If updateFileManager.UpdateFileDownload(KDS_BL_UPDATEFILEDOWNLOAD.Enums.BlKind.Knz,
                                                    KDS_DL_MANUAL.Enums.DlKind.Kds) = 1 Then

                Dim objCmn As New CommonManager
                ' The Download folder sits beside the startup folder's parent. For example, a
                ' StartupPath of C:\App\bin gives C:\App\bin\..\Download. The ini file
                ' skaigo100_d_v.ini in that folder supplies the installer file name under
                ' "Version"/"FILE".
                Dim downloadPath As String = Application.StartupPath + "\..\Download"

                Dim fileName As String =
                        objCmn.ProfileGet("Version", "FILE", "", System.IO.Path.Combine(downloadPath, "skaigo100_d_v.ini"))

                ' The ini value is joined to the download folder with a backslash. For example,
                ' the value setup.exe gives C:\App\bin\..\Download\setup.exe.
                Dim updatePath As String = downloadPath + "\" + fileName

                If IO.File.Exists(updatePath) Then
                    ' The downloaded program is launched with focus. After a 500 ms pause the
                    ' application exits, so the running program is closed while the update runs.
                    Shell(updatePath, AppWinStyle.NormalFocus)
                    Threading.Thread.Sleep(500)
                    Application.Exit()
                Else
                    GFnc_Message("ED6002",
                                 String.Format("ダウンロードした更新プログラムが見つかりません。" + vbCrLf + "ファイル名={0}" + vbCrLf + vbCrLf + "[ツール]メニューの[プログラム更新]を実行してください。",
                                               updatePath))
                End If

            End If

        Catch ex As Exception
            'DB系ExceptionはDB共通で処理
            GFnc_Message("ED9991",
                         ("アプリケーションでエラーが発生しました。" + vbCrLf + "伝送通信ソフトを終了し、再度実施してください。" _
                        + vbCrLf + vbCrLf + ex.ToString))
        Finally
            ' The auto-receive timer runs again after an error too.
            If blnStartFlg Then
                TimerAutoRcv.Enabled = True
            End If
        End Try

    End Sub

    ''' <summary>
    ''' [マニュアルダウンロード]クリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuManualDownLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuManualDownLoad.Click
        ' Same timer pause around the manual download as in mnuPgDownLoad_Click. Any exception is
        ' shown as message ED9991 with the exception text.
        Dim blnStartFlg As Boolean = False

        Dim manualDownloadManager As New ManualDownloadManager

        Try

            If TimerAutoRcv.Enabled Then
                blnStartFlg = True
                TimerAutoRcv.Enabled = False
            End If

            manualDownloadManager.ManualDownload(KDS_BL_MANUALDOWNLOAD.Enums.BlKind.Knz,
                                                    KDS_DL_MANUAL.Enums.DlKind.Kds)

        Catch ex As Exception
            'DB系ExceptionはDB共通で処理
            GFnc_Message("ED9991",
                         ("アプリケーションでエラーが発生しました。" + vbCrLf + "伝送通信ソフトを終了し、再度実施してください。" _
                        + vbCrLf + vbCrLf + ex.ToString))

        Finally
            ' The auto-receive timer runs again after an error too.
            If blnStartFlg Then
                TimerAutoRcv.Enabled = True
            End If
        End Try
    End Sub


    ''' <summary>
    ''' [マニュアル]クリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuManualOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuManualOpen0.Click,
                                                                                                        mnuManualOpen1.Click,
                                                                                                        mnuManualOpen2.Click,
                                                                                                        mnuManualOpen3.Click,
                                                                                                        mnuManualOpen4.Click,
                                                                                                        mnuManualOpen5.Click
        ' Six menu items share this handler. Each carries in its Tag the value that
        ' Lsub_ManualOpen receives. The sender is cast to ToolStripMenuItem, so only menu items
        ' can raise it.
        Try

            Dim mnuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

            Lsub_ManualOpen(mnuItem.Tag.ToString)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' [Questionnaire]クリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuQAOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuQAOpen.Click

        ' QAOpen is called with 1. A result whose Result is False is shown with the error code and
        ' message it carries.
        Dim dao As New QADao

        Dim result As New DataSourceResultInfoEntity

        Try
            '1はＤカイゴ
            result = dao.QAOpen(1)

            If result.Result = False Then
                GFnc_Message(result.ErrorCode, result.ErrorMessage)
            End If

        Catch ex As Exception

            'DB系ExceptionはDB共通で処理
            GFnc_Message("ED9991",
                         ("アプリケーションでエラーが発生しました。" + vbCrLf + "伝送通信ソフトを終了し、再度実施してください。" +
                          vbCrLf + vbCrLf + ex.ToString()))
        End Try

    End Sub

    ''' <summary>
    ''' [お知らせ]クリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuNotificationOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNotificationOpen.Click

        ' Exceptions from NotificationManager.NotificationOpen are shown as message ED9991 with
        ' the exception text.
        Dim man As New NotificationManager

        Try
            man.NotificationOpen()

        Catch ex As Exception

            'DB系ExceptionはDB共通で処理
            GFnc_Message("ED9991",
                         ("アプリケーションでエラーが発生しました。" + vbCrLf + "伝送通信ソフトを終了し、再度実施してください。" _
                         + vbCrLf + vbCrLf + ex.ToString()))
        End Try

    End Sub

    ''' <summary>
    ''' バージョン情報クリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVersion.Click
        ' The version form is shown modally and disposed once it closes.
        Dim frmVersion As New FDS90000
        frmVersion.ShowDialog()
        frmVersion.Dispose()

    End Sub

    ''' <summary>
    ''' サポート情報クリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mnuSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSupport.Click

        ' The support form is shown modally and disposed once it closes.
        Dim Support As New FDZ10000
        Support.ShowDialog()
        Support.Dispose()


    End Sub

    '''<summary>
    ''' ツールバーのボタンが押された時の処理
    '''</summary>
    '''<param name="sender">呼び出し元を特定する情報</param>
    '''<param name="EventArgs">イベント発生時の状態</param>
    '''<remarks></remarks>
    Private Sub tlbMenu_ButtonClick(ByVal sender As Object, ByVal EventArgs As System.EventArgs) _
              Handles btnRecieve.Click, _
              btnSave.Click, _
              btnPrint.Click, _
              btnTrash.Click, _
              btnHelpOpen.Click, _
              btnSend.Click, _
              btnSendCancel.Click

        ' One handler serves seven toolbar buttons and chooses the action by the button's Name, so
        ' renaming a button in the designer breaks its dispatch. The help button returns at once.
        Dim sndClick As ToolStripButton = CType(sender, ToolStripButton)
        Dim cDKM As New CommonManager

        If sndClick.Name = "btnHelpOpen" Then
            Lsub_HelpOpen()                             'ヘルプ起動
            Exit Sub
        ElseIf sndClick.Name = "btnSendCancel" OrElse
               sndClick.Name = "btnSave" OrElse
               sndClick.Name = "btnPrint" OrElse
               sndClick.Name = "btnTrash" Then
            ' The cancel-send, save, print and trash buttons act on the selected row. For these,
            ' the detail-display step and the list off/on toggle run first.
            If Not bDetailDisp Then
                bDetailDisp = True
                lsvInfo.Focus()
                '一覧ボタンを押した振りをする
                lsvInfo_Click(Me, New System.EventArgs)
            End If

            lsvInfo.Enabled = False
            lsvInfo.Enabled = True
        End If


        ' Save and print follow the same user-kind rules as mnuSave_Click and mnuPrint_Click.
        ' These two branches return without rebuilding the list or the toolbar.
        If sndClick.Name = "btnSave" Then
            '保存処理呼び出し

            Dim Ls_Jgsy As String = cmbJigyosyo.Text     '事業所

            If CommonManager.UserKind.IJIGYOSYOUSER = cDKM.UserKindGet(Ls_Jgsy) OrElse
                CommonManager.UserKind.DAIRININUSER = cDKM.UserKindGet(Ls_Jgsy) Then

                Lsub_Attach_Save_i(False)
                Exit Sub
            End If

            Lsub_Attach_Save()

        ElseIf sndClick.Name = "btnPrint" Then
            '印刷処理アクティベート

            Dim Ls_Jgsy As String = cmbJigyosyo.Text     '事業所

            If CommonManager.UserKind.ISDNJIGYOSYOUSER = cDKM.UserKindGet(Ls_Jgsy) Then
                Lsub_Print_Process()
            ElseIf CommonManager.UserKind.DAIRININUSER = cDKM.UserKindGet(Ls_Jgsy) Or
                   CommonManager.UserKind.IJIGYOSYOUSER = cDKM.UserKindGet(Ls_Jgsy) Then

                If CheckTempFile() = ".xcp" Then
                    Lsub_Print_Process_i()
                End If

            End If

        Else
            '共通変数に事業所をセット
            PDZ10000.Gs_Edit_User = cmbJigyosyo.Text

            Select Case sndClick.Name
                Case "btnSend"
                    ' Send and receive are wrapped in Lsub_Btn_Disable and Lsub_Btn_Enable, so the
                    ' whole window stays locked while FDA01001Manager runs the transfer. The read
                    ' and unread display is refreshed before unlocking.
                    Lsub_Btn_Disable()

                    Dim cFNC As New FDA01001Manager
                    Call cFNC.Gsub_Send(cmbJigyosyo.Text)          'データ送信

                    Lsub_SetTreeViewDisp_Midoku_Kidoku()

                    Lsub_Btn_Enable()

                Case "btnRecieve"
                    Lsub_Btn_Disable()

                    Dim cFNC As New FDA01001Manager
                    Call cFNC.Gsub_Recieve(cmbJigyosyo.Text)       'データ受信

                    Lsub_SetTreeViewDisp_Midoku_Kidoku()

                    Lsub_Btn_Enable()

                Case "btnSendCancel"
                    '送信データ取消ファイル作成
                    Lsub_Btn_Disable()
                    ' Sending a cancel needs the check in Lfnc_Make_TransmitDelete_i to pass. The
                    ' selected row's ninth column (SubItems(8)) is then passed to Gsub_SendCancel
                    ' as the key of the data to cancel.
                    If Lfnc_Make_TransmitDelete_i() = True Then

                        Dim cFNC As New FDA01001Manager
                        Call cFNC.Gsub_SendCancel(cmbJigyosyo.Text, lsvInfo.SelectedItems(0).SubItems(8).Text)       '送信データ取消

                        Lsub_SetTreeViewDisp_Midoku_Kidoku()
                    End If
                    Lsub_Btn_Enable()

                Case "btnTrash"
                    Lsub_Trash_File()                       'ゴミ箱へ移動
            End Select

            'lsvInfoの表示
            Lsub_Set_lsvInfo()

            Lsub_Set_ToolBar()                          'ツールバー設定
        End If

    End Sub
#End Region

#Region "ナビゲータ文字クリック時イベント"

    ''' <summary>
    ''' ボタン・メニュー無効化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Lsub_Btn_Disable()
        ' The loop runs from 0 to intBtnSum inclusive, so intBtnSum is the last toolbar index, not
        ' a count. For example, intBtnSum = 6 disables items 0 through 6, seven buttons in all.
        Dim i As Short

        For i = 0 To intBtnSum                      'ツールバーのボタンをDisableに
            tlbMenu.Items(i).Enabled = False
        Next

        mnuSend.Enabled = False                     '送信
        mnuRecieve.Enabled = False                  '受信
        mnuSendCancel.Enabled = False               '送信取消
        mnuSave.Enabled = False                     '保存
        mnuPrint.Enabled = False                    '印刷
        mnuTrash.Enabled = False                    'ゴミ箱に移動
        mnuConnectTest.Enabled = False              '接続確認試験
        mnuTerm.Enabled = False                     '終了
        mnuUserSetting.Enabled = False              '利用者情報登録
        mnuBackup.Enabled = False                   'データバックアップ
        mnuRestore.Enabled = False                  'データリストア
        mnuPgDownLoad.Enabled = False               'プログラム更新
        mnuManualDownLoad.Enabled = False          'マニュアルダウンロード
        mnuManualOpen.Enabled = False               'マニュアル
        mnuQAOpen.Enabled = False            'Questionnaire
        mnuNotificationOpen.Enabled = False         'お知らせ
        mnuVersion.Enabled = False              'バージョン情報
        mnuSupport.Enabled = False              'サポート
        rdoThreeMonth.Enabled = False
        rdoAllMonth.Enabled = False
        sstInfo.Enabled = False                     'フォルダツリー
        cmbJigyosyo.Enabled = False
        lsvInfo.Enabled = False                     '連絡帳一覧

        ' DoEvents lets the window repaint the disabled controls before the caller starts long
        ' work on the UI thread.
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' ボタン・メニュー有効化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Lsub_Btn_Enable()
        ' Mirror of Lsub_Btn_Disable. It uses the same index range, 0 to intBtnSum, and every
        ' control listed there is re-enabled here.
        Dim i As Short

        For i = 0 To intBtnSum                      'ツールバーのボタンをEnableに
            tlbMenu.Items(i).Enabled = True
        Next

        mnuSend.Enabled = True                      '送信
        mnuRecieve.Enabled = True                       '受信
        mnuSendCancel.Enabled = True                        '送信取消
        mnuSave.Enabled = True                  '保存
        mnuPrint.Enabled = True                     '印刷
        mnuTrash.Enabled = True                     'ゴミ箱に移動
        mnuConnectTest.Enabled = True               '接続確認試験
        mnuTerm.Enabled = True                      '終了
        mnuUserSetting.Enabled = True               '利用者情報登録
        mnuBackup.Enabled = True                    'データバックアップ
        mnuRestore.Enabled = True                   'データリストア
        mnuPgDownLoad.Enabled = True                'プログラム更新
        mnuManualDownLoad.Enabled = True           'マニュアルダウンロード
        mnuManualOpen.Enabled = True                'マニュアル
        mnuQAOpen.Enabled = True             'Questionnaire
        mnuNotificationOpen.Enabled = True          'お知らせ閲覧
        mnuVersion.Enabled = True              'バージョン情報
        mnuSupport.Enabled = True              'サポート
        rdoThreeMonth.Enabled = True
        rdoAllMonth.Enabled = True
        sstInfo.Enabled = True                      'フォルダツリー
        cmbJigyosyo.Enabled = True
        lsvInfo.Enabled = True                      '連絡帳一覧

        ' DoEvents repaints the re-enabled controls right away.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' 送信データ取消ファイル作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Lfnc_Make_TransmitDelete_i() As Boolean

        ' Returns False in two cases. The first is when the selected row's eighth column
        ' (SubItems(7)) reads ごみ箱; a warning is shown and no question is asked. The second is when
        ' the user cancels the QD2101 confirmation. Any other answer returns True.
        Dim LB_RetBool As Boolean

        '再度ゴミ箱チェック(万が一ゴミ箱に存在する場合エラー)
        If lsvInfo.SelectedItems(0).SubItems(7).Text = "ごみ箱" Then
            GFnc_Message("WD2102",
                         ("ゴミ箱に取消データが存在します。" + vbCrLf + vbCrLf + "まずゴミ箱の取消データを完全に削除し、" + vbCrLf +
                          "送信データ取消してください。"))
            LB_RetBool = False
        '確認メッセージ
        ElseIf GFnc_Message("QD2101",
                        ("選択中のデータに対して、送信データ取消します。" + vbCrLf + vbCrLf + "よろしいですか？")) = vbCancel Then
            LB_RetBool = False
        Else
            LB_RetBool = True
        End If

        Return LB_RetBool

    End Function

    ''' <summary>
    ''' エラーテキスト選択時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mErrtext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mErrtextCont.Click, mErrtext.Click
        ' This context-menu entry follows the same save rules as mnuSave_Click but skips the
        ' detail-display step.
        Dim Ls_Jgsy As String = cmbJigyosyo.Text     '事業所
        Dim cDKM As New CommonManager

        lsvInfo.Enabled = False
        lsvInfo.Enabled = True
        '事業所選択状態で保存が行われた場合、事業所選択ありとする

        If CommonManager.UserKind.IJIGYOSYOUSER = cDKM.UserKindGet(Ls_Jgsy) OrElse
            CommonManager.UserKind.DAIRININUSER = cDKM.UserKindGet(Ls_Jgsy) Then
            Lsub_Attach_Save_i(False)
            Exit Sub
        End If

        Lsub_Attach_Save()
    End Sub

    ''' <summary>
    ''' 送信データ取消選択時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mMakeDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mMakeDeleteCont.Click, mMakeDelete.Click
        ' Cancelling a send is offered only to DAIRININUSER and IJIGYOSYOUSER. For other kinds
        ' only the toolbar is reset.
        Dim Ls_Jgsy As String = cmbJigyosyo.Text     '事業所
        Dim cDKM As New CommonManager

        lsvInfo.Enabled = False
        lsvInfo.Enabled = True

        If CommonManager.UserKind.DAIRININUSER = cDKM.UserKindGet(Ls_Jgsy) OrElse
            CommonManager.UserKind.IJIGYOSYOUSER = cDKM.UserKindGet(Ls_Jgsy) Then

            ' The controls stay locked from the confirmation through the cancel transmission. The
            ' send results list is rebuilt afterwards, even when the user declined.
            Lsub_Btn_Disable()
            '送信データ取消
            If Lfnc_Make_TransmitDelete_i() = True Then
                Dim cFNC As New FDA01001Manager
                Call cFNC.Gsub_SendCancel(cmbJigyosyo.Text, lsvInfo.SelectedItems(0).SubItems(8).Text)       '送信データ取消
                Lsub_SetTreeViewDisp_Midoku_Kidoku() '未読既読情報設定

            End If
            Lsub_Btn_Enable()

            '送信結果、一覧を再表示
            Lsub_Set_lsvInfo_Result_i()
        End If

        Lsub_Set_ToolBar()


    End Sub

    ''' <summary>
    ''' 添付ファイル保存時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mSaveDalete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mSaveDaleteCont.Click, mSaveDalete.Click
        ' Same user-kind split as mErrtext_Click: Lsub_Attach_Save_i(False) for IJIGYOSYOUSER and
        ' DAIRININUSER, and Lsub_Attach_Save otherwise.
        Dim Ls_Jgsy As String = cmbJigyosyo.Text     '事業所
        Dim cDKM As New CommonManager

        lsvInfo.Enabled = False
        lsvInfo.Enabled = True

        If CommonManager.UserKind.IJIGYOSYOUSER = cDKM.UserKindGet(Ls_Jgsy) OrElse
            CommonManager.UserKind.DAIRININUSER = cDKM.UserKindGet(Ls_Jgsy) Then

            Lsub_Attach_Save_i(False)
            Exit Sub
        End If

        Lsub_Attach_Save()

    End Sub

    ''' <summary>
    ''' 連絡帳印刷時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mPrint.Click, mPrintCont.Click
        ' Same three-way print rule as mnuPrint_Click, including the ".xcp" check, but without the
        ' detail-display step.
        Dim Ls_Jgsy As String = cmbJigyosyo.Text     '事業所
        Dim cDKM As New CommonManager

        lsvInfo.Enabled = False
        lsvInfo.Enabled = True

        '事業所選択状態で印刷が行われた場合、事業所選択ありとする

        If CommonManager.UserKind.ISDNJIGYOSYOUSER = cDKM.UserKindGet(Ls_Jgsy) Then
            Lsub_Print_Process()
        ElseIf CommonManager.UserKind.DAIRININUSER = cDKM.UserKindGet(Ls_Jgsy) Or CommonManager.UserKind.IJIGYOSYOUSER = cDKM.UserKindGet(Ls_Jgsy) Then
            If CheckTempFile() = ".xcp" Then
                Lsub_Print_Process_i()
            End If
        End If

    End Sub

    ''' <summary>
    ''' 振り分けクリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mReturnToOrigin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mReturnToOriginCont.Click, mReturnToOrigin.Click
        ' The item is returned to its origin first. The trash listing is then rebuilt with the _i
        ' loader for IJIGYOSYOUSER and DAIRININUSER, and with the plain loader for other kinds.
        Lsub_Return_To_Origin()
        Dim cDKM As New CommonManager
        Dim Ls_Jgsy As String = cmbJigyosyo.Text     '事業所

        If CommonManager.UserKind.IJIGYOSYOUSER = cDKM.UserKindGet(Ls_Jgsy) OrElse
            CommonManager.UserKind.DAIRININUSER = cDKM.UserKindGet(Ls_Jgsy) Then
            Lsub_Set_lsvInfo_Trash_i()
        Else
            Lsub_Set_lsvInfo_Trash()
        End If

    End Sub

    ''' <summary>
    ''' ゴミ箱から削除時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mDeleteFromTrash_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mDeleteFromTrashCont.Click, mDeleteFromTrash.Click
        ' Any answer other than Cancel deletes the item. ISDNJIGYOSYOUSER deletes by the original
        ' path held in Ls_Tbl_OrignalPath at the selected row's index. Other kinds delete by the
        ' key in the row's first column.
        Dim li_An As Integer

        li_An = GFnc_Message("QD5002",
                             "ゴミ箱から削除します。よろしいですか？")
        If li_An <> vbCancel Then
            Dim cDKM As New CommonManager
            If CommonManager.UserKind.ISDNJIGYOSYOUSER = cDKM.UserKindGet(cmbJigyosyo.Text) Then
                Lsub_Delete_DKNFILE(Ls_Tbl_OrignalPath(lsvInfo.SelectedItems(0).Index))
                Lsub_Set_lsvInfo_Trash()

            Else
                Lsub_Trash_Clean_ByKey(lsvInfo.SelectedItems(0).SubItems(0).Text)
                '連絡帳一覧更新
                Lsub_Set_lsvInfo_Trash_i()
            End If
            Lsub_Set_ToolBar()
        End If
    End Sub

    ''' <summary>
    ''' ゴミ箱を空にクリック時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mDeleteCont.Click, mDelete.Click
        ' Lsub_Trash_Clean runs for every user kind. Only the choice of list loader afterwards
        ' depends on the kind.
        Dim li_An As Integer

        'ゴミ箱内フォルダ削除
        li_An = GFnc_Message("QD5001",
                             "ゴミ箱を空にします。よろしいですか？")
        If li_An = vbCancel Then
            Exit Sub
        End If
        Lsub_Trash_Clean()
        Dim cDKM As New CommonManager
        '連絡帳一覧更新
        If CommonManager.UserKind.ISDNJIGYOSYOUSER = cDKM.UserKindGet(cmbJigyosyo.Text) Then
            Lsub_Set_lsvInfo_Trash()
        Else
            Lsub_Set_lsvInfo_Trash_i()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' <para>名称　：  Lsub_Attach_Save_i()</para>
    ''' <para>機能　：  添付ファイル保存</para>
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Lsub_Attach_Save_i(Optional bDoubleClickFlg As Boolean = False)

        ' LS_Path is the folder holding the selected item's attachments. It stays empty when none
        ' of the branches below sets it.
        Dim LS_Path As String = String.Empty '実コピー元のフォルダパス
        Dim LS_LzhName As String = String.Empty, LS_Path_LZH As String = String.Empty


        '転記連絡情報オブジェクト生成
        Dim DataSendXmlSendDataentity As New KDS_DL_DENSOKANRIXML.DataSendXmlSendDataEntity

        Dim DataContactXmlRenrakuEntity As KDS_DL_DENSOKANRIXML.DataContactXmlRenrakuEntity
        Dim DataContactPXmlRenrakuEntity As KDS_DL_DENSOKANRIXML.DataContactPXmlRenrakuEntity

        Dim dknMan As New CommonManager

        ' The source folder depends on the selected tree node. Under a 送信結果 node, a row not marked
        ' 上記データ取消 uses the send entity's TenkenReltFilePath. Under a 連絡文書 node with attachments
        ' (有り), the path comes from the contact entity type stored in the row's Tag. Any other
        ' node returns at once.
        If InStr(1, sstInfo.SelectedNode.Text, "送信結果") <> 0 Then

            If lsvInfo.SelectedItems(0).SubItems(3).Text <> "上記データ取消" Then

                '送信データの場合
                DataSendXmlSendDataentity = CType(Me.lsvInfo.SelectedItems(0).Tag, KDS_DL_DENSOKANRIXML.DataSendXmlSendDataEntity)

                LS_Path = DataSendXmlSendDataentity.TenkenReltFilePath.Value

            End If

        Else

            If InStr(1, sstInfo.SelectedNode.Text, "連絡文書") <> 0 Then

                If lsvInfo.SelectedItems(0).SubItems(2).Text = "有り" Then            '添付の有り無し

                    ' The row's Tag holds either a DataContactXmlRenrakuEntity or a
                    ' DataContactPXmlRenrakuEntity. The exact runtime type picks CFilePath or
                    ' PFilePath.
                    If (Me.lsvInfo.SelectedItems(0).Tag.GetType Is GetType(KDS_DL_DENSOKANRIXML.DataContactXmlRenrakuEntity)) Then

                        DataContactXmlRenrakuEntity = CType(Me.lsvInfo.SelectedItems(0).Tag, KDS_DL_DENSOKANRIXML.DataContactXmlRenrakuEntity)
                        LS_Path = DataContactXmlRenrakuEntity.CFilePath.Value

                    Else

                        DataContactPXmlRenrakuEntity = CType(Me.lsvInfo.SelectedItems(0).Tag, KDS_DL_DENSOKANRIXML.DataContactPXmlRenrakuEntity)
                        LS_Path = DataContactPXmlRenrakuEntity.PFilePath.Value

                    End If

                Else

                    Exit Sub

                End If

            Else

                Exit Sub

            End If

        End If

        ' The path goes through ConvertDrivePath before the existence check. When the folder is
        ' absent the method ends silently.
        LS_Path = dknMan.ConvertDrivePath(LS_Path)

        If Not System.IO.Directory.Exists(LS_Path) Then
            Exit Sub    '展開元が存在しない場合処理完了
        End If

        ' Gary_AttachFile starts with one empty slot. Each kept file fills the last slot and then
        ' grows the array by one, so a trailing Nothing always remains. For example, a.pdf,
        ' interface.xml and b.txt give {a.pdf, b.txt, Nothing}, with a Count of 3.
        ReDim Gary_AttachFile(0)
        Dim Allfiles() As String = System.IO.Directory.GetFiles(LS_Path)

        For Each fi As String In Allfiles

            If Not String.IsNullOrEmpty(fi) Then
                ' interface.xml is skipped in any letter case, because the file name is lowered
                ' before the compare.
                If Not String.Equals("interface.xml", System.IO.Path.GetFileName(fi).ToLower) Then

                    Gary_AttachFile(UBound(Gary_AttachFile)) = fi
                    ReDim Preserve Gary_AttachFile(UBound(Gary_AttachFile) + 1)

                End If
            End If

        Next

        '添付ファイルが無い場合は終了
        If Gary_AttachFile.Count = 1 AndAlso String.IsNullOrEmpty(Gary_AttachFile(0)) Then
            ' A Count of 1 with an empty first slot means the folder held no file other than
            ' interface.xml.
            Exit Sub
        End If

        '前回選択Save
        Gs_Save_File_OLD = ""

        ' The shared save variables are cleared before the dialog. If FDA01002 leaves them empty,
        ' nothing is copied or extracted below.
        Gs_Save_File_NEW = ""
        Gs_Save_File_LZH = ""
        Gb_LZH_F = False

        If InStr(1, sstInfo.SelectedNode.Text, "送信結果") <> 0 Then

            ' This branch runs only for a double-click on a send result. A Count of 2 means
            ' exactly one real file plus the trailing empty slot; if that file is 到達確認.html, it
            ' opens in the browser.
            If bDoubleClickFlg Then

                If (Gary_AttachFile.Count = 2 AndAlso System.IO.Path.GetFileName(Gary_AttachFile(0)).Equals("到達確認.html")) Then

                    Call Browser_Execute(LS_Path + "\" + "到達確認.html")
                    Exit Sub

                End If

                ' The first TransmitInfo.xml found opens FDA02004 on that file and ends the
                ' method. The Nothing check passes over the trailing empty slot.
                For Each item As String In Gary_AttachFile

                    If (item IsNot Nothing AndAlso System.IO.Path.GetFileName(item).Equals("TransmitInfo.xml")) Then

                        Dim frm As New FDA02004
                        frm.TransmitInfo_Path = (LS_Path + "\" + "TransmitInfo.xml")
                        frm.ShowDialog()
                        frm.Dispose()
                        Exit Sub

                    End If

                Next

            End If

        End If

        '転記連絡メニュからフォルダ選択画面へ遷移
        Dim frmFDA01002 As New FDA01002

        ' FDA01002 fills the shared variables read below. Gb_LZH_F chooses between copying one
        ' file to Gs_Save_File_NEW and extracting an archive into Gs_Save_Path_LZH.
        frmFDA01002.ShowDialog()
        frmFDA01002.Dispose()

        If Gb_LZH_F = False Then
            ' 添付ファイル選択

            If Gs_Save_File_NEW <> "" Then
                '選択されたファイル名で保存

                If dknMan.FileExistCheck(Gs_Save_File_NEW) Then
                    ' The existing file is deleted only when the user answers OK. Any other answer
                    ' ends the method before the copy, and the list focus step at the end is
                    ' skipped.
                    If GFnc_Message("QD4001", "同名のファイルが存在します。上書きしますか？") = vbOK Then

                        Kill(Gs_Save_File_NEW)   '既存ファイル削除

                    Else
                        '上書きしない場合処理中断
                        Exit Sub
                    End If
                End If

                ' FilePathNameGet fills LS_Path_LZH and LS_LzhName from the chosen target.
                dknMan.FilePathNameGet(Gs_Save_File_NEW, LS_Path_LZH,
                                       LS_LzhName)

                'Copy 処理
                If File.Exists(Gs_File_Path_OLD) Then
                    ' The copy runs only when the source file Gs_File_Path_OLD exists. A nonzero
                    ' return from FileCopy is reported as ED4001.
                    If dknMan.FileCopy(Gs_File_Path_OLD, Gs_Save_File_NEW) <> 0 Then
                        GFnc_Message("ED4001", "添付ファイル展開時、ファイルの移動に失敗しました。" + vbCrLf + vbCrLf +
                                                "伝送通信ソフトを終了し、再度実施してください。")
                    End If
                End If
            End If
        Else

            '事業所ZIPまたは利用者ZIPの場合（連絡帳の添付ファイルはZIP圧縮されていない前提）
            '以下の処理は"．zip"または”．lzh”の場合のみ

            If Not Gs_Save_File_LZH = "" Then
                ' 保存するフォルダが選択されたら

                If File.Exists(Gs_File_Path_OLD) Then

                    'Unlhaコマンドを使用してzip展開した場合、ファイル数やフォルダ数によってはエラーとなる
                    'そのため、zip展開にはZipFile.ExtractToDirectoryを使用する
                    '※この処理で解凍されるファイルはzipなので、もしlzhの拡張子を設定した場合、同じ処理が実行されてしまう

                    Gs_Save_Path_LZH = Gs_Save_Path_LZH & "\"

                    ' The extension compare ignores case, so ".ZIP" also takes the Unzip path.
                    ' Files that are neither .zip nor .lzh are not extracted and no message is
                    ' shown.
                    If String.Compare(System.IO.Path.GetExtension(Gs_File_Path_OLD), ".zip", True) = 0 Then

                        Dim archiveDao As New ArchiveDao
                        Dim resultInfo As DataSourceResultInfoEntity

                        ' A backslash was added to Gs_Save_Path_LZH just before this branch, so
                        ' both extractors receive a folder path ending in "\".
                        resultInfo = archiveDao.Unzip(Gs_File_Path_OLD, Gs_Save_Path_LZH)

                        If resultInfo.Result = False Then
                            GFnc_Message("ED9915", "ファイルの解凍に失敗しました。" + vbCrLf +
                                                "伝送通信ソフトを終了し、再度実施してください。")
                        End If

                        'lzh圧縮されたデータを解凍(添付ファイルはZIP圧縮されていない前提)
                        '以下の処理は"．lzh"の場合のみ実行
                    ElseIf String.Compare(System.IO.Path.GetExtension(Gs_File_Path_OLD), ".lzh", True) = 0 Then
                        'lzh解凍
                        'アーカイブファイル内の全てのファイルを保存先フォルダへ一括解凍する

                        If Not subUnlha(Handle.ToInt32(), Gs_File_Path_OLD, Gs_Save_Path_LZH) Then
                            ' The form's window handle is passed to subUnlha. A False return is
                            ' reported with the same ED9915 message as a failed unzip.
                            GFnc_Message("ED9915", "ファイルの解凍に失敗しました。" + vbCrLf +
                                            "伝送通信ソフトを終了し、再度実施してください。")
                        End If

                    End If
                End If

            End If

        End If

        ' The list is re-enabled and focused only on paths that reach the end. The early Exit Sub
        ' returns leave it in whatever state the caller set.
        lsvInfo.Enabled = True
        lsvInfo.Focus()

    End Sub


End Class
