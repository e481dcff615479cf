Imports KDS_DL_USERINFO
Imports KDS_DL_COMMON
Imports KDS_DL_DENSOKANRIXML

Partial Public Class FDA01001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds MDZ00000.Gl_UserInfo from the profile files in the config folder under the startup
    ''' path. Each office user file adds one entry, and each agent user file adds one entry per
    ''' office number. Dir yields bare names, so each profile path is rebuilt from the startup path
    ''' and the returned name.
    ''' </summary>
    Private Sub LSub_AllUserInfoGet()
        Dim clsComFnc As New KDS_DL_COMMON.CommonManager
        Dim udtUserInfoEntity As KDS_DL_USERINFO.UserInfoEntity
        Dim pstrValue As String
        Dim strFile As String
        Dim strFileName As String
        Dim strProfile As String
        Dim strEngyoNo As String

        ' Clearing first makes a repeated call replace the list instead of appending duplicate
        ' entries.
        MDZ00000.Gl_UserInfo.Clear()

        'User情報を一括取得

        ' ファイル走査
        strFile = Dir(Application.StartupPath & "\config\", FileAttribute.Archive)

        ' Dir returns an empty string once no file is left, which ends the loop; the parameterless
        ' Dir call at the bottom moves to the next name.
        Do While strFile <> ""
            ' These two names are shared data files, not user profiles, so both branches are left
            ' empty to skip them.
            If Equals(strFile, "DAIRININ_JIGYOSYO.xml") Then
            ElseIf Equals(strFile, "status_map.xml") Then
            Else
                'パラメータ作成
                strFileName = strFile

                ' ユーザ区分判定
                If clsComFnc.UserKindGet(strFileName) = CommonManager.UserKind.IJIGYOSYOUSER Then
                    udtUserInfoEntity = New UserInfoEntity
                    udtUserInfoEntity.UserID = strFileName
                    udtUserInfoEntity.JigyosyoNo = strFileName.Substring(strFileName.Length - 10)
                    udtUserInfoEntity.TodofukenNo = strFileName.Substring(2, 2)
                    strProfile = Application.StartupPath & "\config\" & strFileName
                    ' 「PASS」のキーが存在しない場合は空白を設定
                    pstrValue = clsComFnc.ProfileGet(strFileName, "PASS", "", strProfile)
                    If Not String.IsNullOrEmpty(pstrValue) Then
                        udtUserInfoEntity.Password = clsComFnc.XorBack(pstrValue, "67256321")
                    Else
                        udtUserInfoEntity.Password = ""
                    End If
                    ' 「StartupRcv」,「AutoRcv」のキーが存在しない場合はFalseを設定
                    pstrValue = clsComFnc.ProfileGet(strFileName, "STARTUPRCV", "", strProfile)
                    If Not String.IsNullOrEmpty(pstrValue) Then
                        ' Only TRUE in any letter case turns the flag on. FDA02003 writes CStr of
                        ' a Boolean, "True" or "False", which this accepts; any other value such
                        ' as "1" counts as False.
                        If String.Equals("TRUE", pstrValue.ToUpper) Then
                            udtUserInfoEntity.StartupRcv = True
                        Else
                            udtUserInfoEntity.StartupRcv = False
                        End If
                    Else
                        udtUserInfoEntity.StartupRcv = False
                    End If

                    pstrValue = clsComFnc.ProfileGet(strFileName, "AUTORCV", "", strProfile)
                    If Not String.IsNullOrEmpty(pstrValue) Then
                        If String.Equals("TRUE", pstrValue.ToUpper) Then
                            udtUserInfoEntity.AutoRcv = True
                        Else
                            udtUserInfoEntity.AutoRcv = False
                        End If
                    Else
                        udtUserInfoEntity.AutoRcv = False
                    End If
                    MDZ00000.Gl_UserInfo.Add(udtUserInfoEntity)
                ElseIf clsComFnc.UserKindGet(strFileName) = CommonManager.UserKind.DAIRININUSER Then
                    Dim AgentJigyosyoXml As New KDS_DL_DENSOKANRIXML.AgentJigyosyoXml
                    Dim agentJigyosyoNoList As New List(Of String)

                    '代理入力機関の事業所番号をすべて取得してListに格納
                    agentJigyosyoNoList = AgentJigyosyoXml.SubGetAgentJigyosyoNo(strFileName)
                    ' With the default string comparer, office numbers of equal length come out in
                    ' ascending numeric order.
                    agentJigyosyoNoList.Sort() '事業所番号で昇順にソート

                    '取得した事業所番号分をユーザー情報に設定
                    For Each strEngyoNo In agentJigyosyoNoList
                        ' Each office gets its own entity, with the agent's UserID and that
                        ' office's number, so sending can address the office's mailbox folder.
                        ' Password and flags are reread from the agent's single profile for every
                        ' office and so are identical.
                        Dim udtUserInfoEntity_agent As New UserInfoEntity
                        udtUserInfoEntity_agent.UserID = strFileName
                        udtUserInfoEntity_agent.JigyosyoNo = strEngyoNo
                        ' The prefecture number still comes from the agent's file name, not from
                        ' the office number.
                        udtUserInfoEntity_agent.TodofukenNo = strFileName.Substring(2, 2)
                        strProfile = Application.StartupPath & "\config\" & strFileName
                        pstrValue = clsComFnc.ProfileGet(strFileName, "PASS", "", strProfile)

                        If Not String.IsNullOrEmpty(pstrValue) Then
                            udtUserInfoEntity_agent.Password = clsComFnc.XorBack(pstrValue, "67256321")
                        Else
                            udtUserInfoEntity_agent.Password = ""
                        End If

                        pstrValue = clsComFnc.ProfileGet(strFileName, "STARTUPRCV", "", strProfile)
                        If Not String.IsNullOrEmpty(pstrValue) Then
                            If String.Equals("TRUE", pstrValue.ToUpper) Then
                                udtUserInfoEntity_agent.StartupRcv = True
                            Else
                                udtUserInfoEntity_agent.StartupRcv = False
                            End If
                        Else
                            udtUserInfoEntity_agent.StartupRcv = False
                        End If

                        pstrValue = clsComFnc.ProfileGet(strFileName, "AUTORCV", "", strProfile)
                        If Not String.IsNullOrEmpty(pstrValue) Then
                            If String.Equals("TRUE", pstrValue.ToUpper) Then
                                udtUserInfoEntity_agent.AutoRcv = True
                            Else
                                udtUserInfoEntity_agent.AutoRcv = False
                            End If
                        Else
                            udtUserInfoEntity_agent.AutoRcv = False
                        End If

                        'User情報を追加
                        MDZ00000.Gl_UserInfo.Add(udtUserInfoEntity_agent)
                    Next
                End If
            End If
            ' 次へ
            strFile = Dir()
        Loop
    End Sub

End Class
