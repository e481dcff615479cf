Imports System.IO

Partial Public Class FDA02003

#Region "ＯＫボタン押下（追加・変更・削除の確定）"
    ''' <summary>
    ''' 入力を確定する。追加：メールボックスと伝送管理XMLを作る。追加・変更：config\[ユーザID]、自動受信間隔、
    ''' 代理人の事業所を保存する。削除：config\[ユーザID]とメールボックスを削除する。
    ''' </summary>
    Private Sub Lsub_Commit_Press_i()
        ' bAgent decides whether LstJigyosyoNo gets mailbox folders and is saved as the agent's
        ' office list.
        Dim sys As New KDS_DL_COMMON.CommonManager
        Dim pr_LogWriteClass As New KDS_DL_COMMONLOG.CommonLogManager
        Dim sUserId As String = txtUserId_i.Text
        Dim bAgent As Boolean = sys.UserKindGet(sUserId) = KDS_DL_COMMON.CommonManager.UserKind.DAIRININUSER

        ' A failed check returns before any file or folder is touched.
        If Not Lfnc_Item_Check_i(CShort(PDZ10000.Gi_Edit_Parm + 1)) Then Exit Sub

        ' LS_Kill_File is the per-user profile path: it is deleted on removal and is the target of
        ' every per-user ProfileSet below.
        LS_Kill_File = Path.Combine(CommonGlobalObject.PATH_CONFIG, sUserId)
        Try
            ' Value 2 means delete; every other value goes on to add or change.
            If PDZ10000.Gi_Edit_Parm = 2 Then
                '削除
                If File.Exists(LS_Kill_File) Then Kill(LS_Kill_File)
                If bAgent Then
                    ' Saving an empty list clears the agent's office entries.
                    Call New KDS_DL_DENSOKANRIXML.AgentJigyosyoXml().SubSetAgentJigyosyoNo(sUserId, New List(Of String))
                End If
                Call Lsub_Del_UsrDir()
                Me.Close()
                Exit Sub
            End If

            '追加・変更：メールボックス（代理人は自分と事業所ごと。事業所宛でないお知らせは代理人のメールボックスに届く）
            Dim folders As New List(Of String) From {sUserId}
            ' Only missing folders are created. If one fails, that folder is removed and the
            ' method returns before the profile is written.
            If bAgent Then folders.AddRange(LstJigyosyoNo)
            For Each sFolder As String In folders
                If Not Directory.Exists(Path.Combine(CommonGlobalObject.PATH_MAILBOX, sFolder)) Then
                    If Not Lsub_Set_UsrDir_i(sFolder) OrElse Not Lsub_CreateDataXml(sFolder) Then
                        Lsub_Del_UsrDir_i(sFolder)
                        MDZ99999.GFnc_Message("ED1001", "ユーザの登録に失敗しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                End If
            Next

            '接続情報
            Directory.CreateDirectory(CommonGlobalObject.PATH_CONFIG)
            ' With silent mode off, the password is stored empty and both receive flags become
            ' "False" through AndAlso. CStr writes "True" or "False", which FDA01001 reads back.
            sys.ProfileSet(sUserId, "PASS", If(chkSilentMode.Checked, sys.XorEncode(txtPassWord_i.Text, "67256321"), ""), LS_Kill_File)
            sys.ProfileSet(sUserId, "STARTUPRCV", CStr(chkSilentMode.Checked AndAlso chkStartupRcv.Checked), LS_Kill_File)
            sys.ProfileSet(sUserId, "AUTORCV", CStr(chkSilentMode.Checked AndAlso chkAutoRcv.Checked), LS_Kill_File)
            ' The interval goes to the shared ini under CONFIG, so it applies to every user, not
            ' only this one.
            sys.ProfileSet("CONFIG", "AUTORCVINTERVAL", CStr(numAutoRcvInterval.Value), System.Windows.Forms.Application.StartupPath & "\..\Application\kaigo_d_s.ini")

            If bAgent Then
                Call New KDS_DL_DENSOKANRIXML.AgentJigyosyoXml().SubSetAgentJigyosyoNo(sUserId, LstJigyosyoNo)
            End If

            Me.Close()

        Catch ex As Exception
            ' After an error the form stays open.
            pr_LogWriteClass.OutputLog(1, ex, "")
            MDZ99999.GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。" & vbCrLf & vbCrLf & ex.ToString, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
#End Region

End Class
