' Fills the form's lsvInfo list view with either contact documents or trash entries for the office
' chosen in cmbJigyosyo, and shows result details for a selected row. Both list routines rebuild
' the columns and scan a folder given by Lfnc_Get_Dir_SendData with Dir. They grow
' Ls_Tbl_OrignalPath, and for contacts Ls_Tbl_EmlPath, one slot per added row, so a row index
' doubles as an array index. The detail routine finds a .dkn file named after a row's text in the
' After (or Delete) folder. It then shows either an XML page in web_Guide or an error code with
' its message in txt_Guide.
Option Explicit On

Imports KDS_DL_COMMON.CommonManager
Imports KDS_DL_USERINFO.InfoManager
Imports KDS_DL_SUPPORT.SupportManager
Imports KDS_DL_DENSOKANRIXML.clsDenso3
Imports KDS_DL_RESULTINFO.ResultInfoManager
Imports System.Windows.Forms
Imports KDS_DL_COMMON

Partial Public Class FDA01001
    Inherits System.Windows.Forms.Form

    '主な項目名
    '   Contact_Subject(件名)                   Trash_Kind（ゴミの種類）
    '   Contact_From(送信者)                    Trash_Date（捨てた日）
    '   Contact_Attach(添付の有無)
    '   Contact_Date(受信日)
    '
    '表示していないファイルの表示場所＆ファイル位置渡し

    Private Sub Lsub_Set_lsvInfo_Renraku()
        Dim objCmn As New CommonManager
        Dim sDir_Path As String
        Dim sFilename As String
        ' Short caps the row count at 32767; one counter runs through both folder scans so rows
        ' and array slots stay aligned.
        Dim index As Short
        Dim objDknXml As clsDenso3

        lsvInfo.Items.Clear()
        lsvInfo.Columns.Clear()

        '区分
        lsvInfo.Columns.Add("区分")
        lsvInfo.Columns(0).Width = 100
        '件名
        lsvInfo.Columns.Add("　件　名")
        lsvInfo.Columns(1).Width = lsvInfo.Width / 4
        '送信者
        lsvInfo.Columns.Add("送信者")
        lsvInfo.Columns(2).Width = lsvInfo.Width / 4
        '添付
        lsvInfo.Columns.Add("添付")
        lsvInfo.Columns(3).Width = 100
        '受信日
        lsvInfo.Columns.Add("受信日")
        lsvInfo.Columns(4).Width = 260

        ' The folder path is joined straight to each file name below, so it has to end with a
        ' separator.
        sDir_Path = Lfnc_Get_Dir_SendData((cmbJigyosyo.Text), "Contact")
        sFilename = Dir(sDir_Path, FileAttribute.Archive)


        index = -1
        ' Resetting to one slot means that with no files the arrays still hold a single empty
        ' entry while the list has no rows.
        ReDim Ls_Tbl_OrignalPath(0)
        ReDim Ls_Tbl_EmlPath(0)

        objDknXml = New clsDenso3
        Do While sFilename <> ""
            '2020/12/15パフォーマンス最適化 ADD START
            objDknXml.DknFile = sDir_Path & sFilename
            ' Files whose exist reads false are skipped without using up an index, so rows stay
            ' contiguous.
            If objDknXml.exist Then
                '2020/12/15パフォーマンス最適化 ADD END

                index = index + 1
                ' Both arrays grow together, keeping slot index equal to the row just added.
                ReDim Preserve Ls_Tbl_OrignalPath(index)
                ReDim Preserve Ls_Tbl_EmlPath(index)

                Ls_Tbl_OrignalPath(index) = objDknXml.DknFile

                lsvInfo.Items.Add("連絡文書")
                lsvInfo.Items(index).SubItems.Add(objDknXml.Contact_Subject)
                ' Three blank sub-items are added first so that Item(2) to Item(4) exist before
                ' their text is set.
                lsvInfo.Items(index).SubItems.Add("")
                lsvInfo.Items(index).SubItems.Add("")
                lsvInfo.Items(index).SubItems.Add("")
                lsvInfo.Items(index).SubItems.Item(2).Text = objDknXml.Contact_From
                If objDknXml.Contact_Attach = True Then
                    lsvInfo.Items(index).SubItems.Item(3).Text = "有り"
                Else
                    lsvInfo.Items(index).SubItems.Item(3).Text = ""
                End If
                ' Date column is formatted by CommonManager.FormatDate from the raw Contact_Date.
                lsvInfo.Items(index).SubItems.Item(4).Text = objCmn.FormatDate(objDknXml.Contact_Date)
                Ls_Tbl_EmlPath(index) = objDknXml.Contact_Eml
                '2020/12/15パフォーマンス最適化 ADD START
            End If
            '2020/12/15パフォーマンス最適化 ADD END
            sFilename = Dir()
        Loop
        objDknXml = Nothing


        ' The second folder appends after the first: with 3 Contact files and 2 Contactp files,
        ' rows 0-2 are "連絡文書" and rows 3-4 are "印刷".
        sDir_Path = Lfnc_Get_Dir_SendData((cmbJigyosyo.Text), "Contactp")
        sFilename = Dir(sDir_Path, FileAttribute.Archive)

        objDknXml = New clsDenso3
        Do While sFilename <> ""
            '2020/12/15パフォーマンス最適化 ADD START
            objDknXml.DknFile = sDir_Path & sFilename
            If objDknXml.exist Then
                '2020/12/15パフォーマンス最適化 ADD END
                index = index + 1
                ReDim Preserve Ls_Tbl_OrignalPath(index)
                ReDim Preserve Ls_Tbl_EmlPath(index)

                Ls_Tbl_OrignalPath(index) = objDknXml.DknFile

                lsvInfo.Items.Add("印刷")
                lsvInfo.Items(index).SubItems.Add(objDknXml.Contact_Subject)
                lsvInfo.Items(index).SubItems.Add("")
                lsvInfo.Items(index).SubItems.Add("")
                lsvInfo.Items(index).SubItems.Add("")
                lsvInfo.Items(index).SubItems.Item(2).Text = objDknXml.Contact_From
                If objDknXml.Contact_Attach = True Then
                    lsvInfo.Items(index).SubItems.Item(3).Text = "有り"
                Else
                    lsvInfo.Items(index).SubItems.Item(3).Text = ""
                End If
                lsvInfo.Items(index).SubItems.Item(4).Text = objCmn.FormatDate(objDknXml.Contact_Date)
                Ls_Tbl_EmlPath(index) = objDknXml.Contact_Eml
                '2020/12/15パフォーマンス最適化 ADD START
            End If
            '2020/12/15パフォーマンス最適化 ADD END
            sFilename = Dir()
        Loop
        objDknXml = Nothing

        Lsub_Display_Guide("GDC02001.htm")

        ' HideSelection is toggled around the selection so the chosen row is set without the
        ' highlight being hidden afterwards; index still holds the last row added, or -1 if none.
        lsvInfo.HideSelection = True
        '初期表示設定　先頭行or選択行
        If index >= 0 Then
            lsvInfo.Items(index).Selected = True
            lsvInfo.Items(index).EnsureVisible()
        End If
        lsvInfo.HideSelection = False

    End Sub

    ''' <summary>
    ''' Lists trash entries in two columns, kind and date, and leaves iPos pointing at the last row.
    ''' </summary>
    Private Sub Lsub_Set_lsvInfo_Trash()
        Dim objCmn As New CommonManager
        Dim sDir_Path As String
        Dim sFilename As String
        Dim index As Short
        Dim objDknXml As clsDenso3

        lsvInfo.Items.Clear()
        lsvInfo.Columns.Clear()

        'ゴミ
        lsvInfo.Columns.Add("　ゴミの種類")
        lsvInfo.Columns(0).Width = 166
        lsvInfo.Columns.Add("捨てた日")
        lsvInfo.Columns(1).Width = 260

        sDir_Path = Lfnc_Get_Dir_SendData((cmbJigyosyo.Text), "Trash")
        sFilename = Dir(sDir_Path, FileAttribute.Archive)

        index = -1
        ' Only the original-path array is reset here; Ls_Tbl_EmlPath keeps whatever the previous
        ' listing left in it.
        ReDim Ls_Tbl_OrignalPath(0)

        objDknXml = New clsDenso3
        Do While sFilename <> ""
            '2020/12/15パフォーマンス最適化 ADD START
            objDknXml.DknFile = sDir_Path & sFilename
            ' Entries whose Trash_ORIGINAL_PATH contains "before", "Download" or "exchange" are
            ' not listed; InStr here compares case-sensitively, so "download" would still be
            ' shown.
            If objDknXml.exist Then
                '2020/12/15パフォーマンス最適化 ADD END
                If InStr(1, objDknXml.Trash_ORIGINAL_PATH, "before") = 0 AndAlso _
                 InStr(1, objDknXml.Trash_ORIGINAL_PATH, "Download") = 0 AndAlso _
                 InStr(1, objDknXml.Trash_ORIGINAL_PATH, "exchange") = 0 Then
                    ' Index advances only for listed entries, so skipped files leave no gap in
                    ' rows or array slots.
                    index = index + 1

                    ReDim Preserve Ls_Tbl_OrignalPath(index)

                    Ls_Tbl_OrignalPath(index) = objDknXml.DknFile

                    lsvInfo.Items.Add(objDknXml.Trash_Kind)
                    lsvInfo.Items(index).SubItems.Add("")
                    lsvInfo.Items(index).SubItems(1).Text = objCmn.FormatDate(objDknXml.Trash_Date)
                End If
                '2020/12/15パフォーマンス最適化 ADD START
            End If
            '2020/12/15パフォーマンス最適化 ADD END
            sFilename = Dir()
        Loop
        objDknXml = Nothing

        Lsub_Display_Guide("GDZ00001.htm")

        lsvInfo.HideSelection = True
        '初期表示設定　選択行
        If index >= 0 Then
            lsvInfo.Items(index).Selected = True
            lsvInfo.Items(index).EnsureVisible()
        End If

        ' iPos gets the last row index, or 0 when the list is empty, so it is never negative.
        If lsvInfo.Items.Count = 0 Then
            iPos = 0
        Else
            iPos = lsvInfo.Items.Count - 1
        End If

        lsvInfo.HideSelection = False

    End Sub
    '結果画面表示
    Private Sub Lsub_Set_Result_Detail()
        Dim objDknXml As clsDenso3
        Dim li_Row As Short
        Dim sDir_Path As String

        ' Text mode with a default message is set first, so every path that sets no text still
        ' shows "表示項目はありません｡".
        txt_Guide.Visible = True
        web_Guide.Visible = False

        txt_Guide.Text = "表示項目はありません｡"

        '前にある連絡文書を捜す
        li_Row = lsvInfo.SelectedItems(0).Index
        ' Requires a selected row, since SelectedItems(0) is read without a check. Blank-text rows
        ' belong to the nearest non-blank row above: with row 1 "X" and rows 2-3 blank, selecting
        ' row 3 steps 3, 2, 1 and opens "X.dkn". Row 0 always stops the loop.
        Do While li_Row > 0 And lsvInfo.Items(li_Row).Text = ""
            li_Row = li_Row - 1
        Loop

        sDir_Path = Lfnc_Get_Dir_SendData((cmbJigyosyo.Text), "After")

        objDknXml = New clsDenso3
        objDknXml.DknFile = sDir_Path & lsvInfo.Items(li_Row).Text & ".dkn"

        ' Rows whose status column reads "待ち" or "取消完了" keep the default message.
        If lsvInfo.SelectedItems(0).SubItems(2).Text <> "待ち" And lsvInfo.SelectedItems(0).SubItems(2).Text <> "取消完了" Then
            Dim ObjCmn As New CommonManager
            '前文書の結果確認（操作結果確認）
            If objDknXml.Accept_Result = True And objDknXml.Accept_Success = True Or objDknXml.Regist_Date <> "0" Then
                '計算結果を確認
                If objDknXml.Regist_Result = True And objDknXml.Regist_Success = True Then

                    ' The file name from column 1 is assigned before Regist_Ex2_ErrCode is read,
                    ' so the error code is looked up for this row's file.
                    objDknXml.Regist_Ex2_FileName = lsvInfo.SelectedItems(0).SubItems(1).Text
                    If objDknXml.Regist_Ex2_ErrCode = "" Then
                        If objDknXml.Regist_Xml = True Then
                            txt_Guide.Visible = False
                            web_Guide.Visible = True
                            ' Navigation is skipped while the browser is still busy, leaving the
                            ' page it was loading.
                            If web_Guide.IsBusy = False Then
                                web_Guide.Navigate(Lfnc_Get_Ex3_Xml(objDknXml.Regist_FilePath, lsvInfo.SelectedItems(0).SubItems(2).Text))
                            End If
                        ElseIf objDknXml.Regist_CsvErr = True And lsvInfo.SelectedItems(0).SubItems(4).Text = "　 △" Then
                            txt_Guide.Text = Lfnc_Get_Ex3_ErrCode(objDknXml.Regist_FilePath, lsvInfo.SelectedItems(0).SubItems(1).Text)
                        End If
                    Else
                        ' Error lines have the form "code >> message", with the message read from
                        ' the ERRCODE section of errcode.dat beside the executable, or empty if
                        ' not found.
                        txt_Guide.Text = objDknXml.Regist_Ex2_ErrCode & " >> " & ObjCmn.ProfileGet("ERRCODE", objDknXml.Regist_Ex2_ErrCode, "", Application.StartupPath & "\errcode.dat")
                    End If
                Else
                    txt_Guide.Text = objDknXml.Regist_X_Ex1_IFArea & " >> " & ObjCmn.ProfileGet("ERRCODE", objDknXml.Regist_X_Ex1_IFArea, "", Application.StartupPath & "\errcode.dat")
                End If
            Else
                txt_Guide.Text = objDknXml.Accept_X_Ex1_IFArea & " >> " & ObjCmn.ProfileGet("ERRCODE", objDknXml.Accept_X_Ex1_IFArea, "", Application.StartupPath & "\errcode.dat")
            End If
            objDknXml = Nothing
            ' When the row says "取消失敗", this replaces the text set above. The file is read from
            ' the Delete folder under the text of the document row, as above.
            If lsvInfo.SelectedItems(0).SubItems(2).Text = "取消失敗" Then
                sDir_Path = Lfnc_Get_Dir_SendData((cmbJigyosyo.Text), "Delete")

                objDknXml = New clsDenso3
                objDknXml.DknFile = sDir_Path & lsvInfo.Items(li_Row).Text & ".dkn"
                txt_Guide.Text = objDknXml.DeleteRegist_X_Ex1_IFArea & " >> " & ObjCmn.ProfileGet("ERRCODE", objDknXml.DeleteRegist_X_Ex1_IFArea, "", Application.StartupPath & "\errcode.dat")

                objDknXml = Nothing
            End If
        End If
        ' Focus goes back to the list so keyboard navigation continues after the guide changes.
        lsvInfo.Focus()
    End Sub

End Class
