' Fills the FDA01001 form's list view lsvInfo and its text pane txt_Guide. Three views are
' covered: sent-data results, received review results, and detail text for the selected row. The
' two list builders walk a data directory with Dir, wrap each file in a clsDenso3, and add one or
' more rows per file. Each row's source path goes into Ls_Tbl_OrignalPath (and, for results,
' Ls_Tbl_EmlPath) at the row's own index. Each detail routine reads the entity in the Tag of the
' first selected row, shows txt_Guide, hides web_Guide and TabControl1, and writes a placeholder
' before filling the text.
Imports KDS_DL_SUPPORT.com.Cmn_Function
Imports KDS_DL_COMMONLOG.com.LogFileManager
Imports OBDARIX.com.Receive_Function
Imports System.IO
Imports System.Text
Partial Public Class FDA01001
    Inherits System.Windows.Forms.Form

    '================================================================================
    ' 機能      : 審査情報を表示する
    '               
    ' 返り値    : 無し
    '               
    ' 機能説明  : 
    '               
    ' 備考      : 
    '--------------------------------------------------------------------------------
    ' 作成      : 
    ' 　日付    : 2012/07/04
    ' 　備考    : 
    '================================================================================
    Private Sub Lsub_Set_Sinsa_Detail_i()

        ' Lists the review-result documents that came with the selected row: one line per matched
        ' data kind, with its attachment count and the 件 suffix. The placeholder set below is
        ' always replaced at the end, so when no kind matches, the pane ends up empty rather than
        ' showing the placeholder.
        Dim ls_attachCount As String
        Dim sb_filedetail As System.Text.StringBuilder
        Dim objSinsa As KDS_DL_DENSOKANRIXML.DataResultXmlSinsaShiharaiEntity

        txt_Guide.Text = "表示項目はありません｡"

        '------------------------------------------------------------------------------
        ' プロパティ設定
        '------------------------------------------------------------------------------
        txt_Guide.Visible = True
        web_Guide.Visible = False

        TabControl1.Visible = False

        ' SelectedItems(0) throws when no row is selected, and CType throws InvalidCastException
        ' if the Tag holds a different entity type.
        objSinsa = CType(lsvInfo.SelectedItems(0).Tag, KDS_DL_DENSOKANRIXML.DataResultXmlSinsaShiharaiEntity)

        ls_attachCount = "0"
        sb_filedetail = New System.Text.StringBuilder()

        ' denbunkb and denbun are parallel arrays of 23 entries each. The code at index i is shown
        ' with the title at the same index, so a new kind must be added to both at the same
        ' position. Each title carries trailing full-width spaces, and that padding ends up in the
        ' text before the count.
        Dim denbunkb As String() = New String() {"721", "731", "741", "751", "752", "761", "762", "832", "833",
                                                 "722", "742", "754", "763",
                                                 "723", "732", "743", "755", "764", "765",
                                                 "841", "842", "843", "844"}
        Dim denbun As String() = New String() {"介護保険審査決定増減表　　　　　　　　　　　　　　　　　　　　　　",
                                               "介護保険審査増減単位数通知書　　　　　　　　　　　　　　　　　　　",
                                               "請求明細書・給付管理票返戻（保留）一覧表　　　　　　　　　　　　　",
                                               "介護給付費等支払決定額通知書　　　　　　　　　　　　　　　　　　　",
                                               "介護給付費等支払決定額内訳書　　　　　　　　　　　　　　　　　　　",
                                               "介護給付費過誤決定通知書　　　　　　　　　　　　　　　　　　　　　",
                                               "介護給付費再審査決定通知書　　　　　　　　　　　　　　　　　　　　",
                                               "サービス提供終了確認情報登録対象者一覧表　　　　　　　　　　　　　",
                                               "サービス提供終了確認者台帳情報　　　　　　　　　　　　　　　　　　",
                                               "介護予防・日常生活支援総合事業（経過措置）審査決定増減表　　　　　",
                                               "介護予防・日常生活支援総合事業（経過措置）請求明細書返戻一覧表　　",
                                               "介護予防・日常生活支援総合事業費（経過措置）支払決定額内訳書　　　",
                                               "介護予防・日常生活支援総合事業費（経過措置）過誤決定通知書　　　　",
                                               "介護予防・日常生活支援総合事業審査決定増減表　　　　　　　　　　　",
                                               "介護予防・日常生活支援総合事業審査増減単位数通知書　　　　　　　　",
                                               "介護予防・日常生活支援総合事業請求明細書返戻（保留）一覧表　　　　",
                                               "介護予防・日常生活支援総合事業費支払決定額内訳書　　　　　　　　　",
                                               "介護予防・日常生活支援総合事業費過誤決定通知書　　　　　　　　　　",
                                               "介護予防・日常生活支援総合事業費再審査決定通知書　　　　　　　　　",
                                               "介護予防支援費原案作成委託料明細書　　　　　　　　　　　　　　　　",
                                               "介護予防ケアマネジメント費原案作成委託料明細書　　　　　　　　　　",
                                               "原案作成委託料支払内容明細書　　　　　　　　　　　　　　　　　　　",
                                               "原案作成委託料未支払一覧表　　　　　　　　　　　　　　　　　　　　"}


        ' Keys the attachments by DataKind.Value so the loop below can look up each code directly.
        ' Dictionary.Add throws ArgumentException when two attachments share a DataKind value.
        Dim Attachfilelist As Dictionary(Of String, KDS_DL_DENSOKANRIXML.DataResultXmlAttachFileEntity) = New Dictionary(Of String, KDS_DL_DENSOKANRIXML.DataResultXmlAttachFileEntity)()

        For Each AttachFile As KDS_DL_DENSOKANRIXML.DataResultXmlAttachFileEntity In objSinsa.AttachFileList

            Attachfilelist.Add(AttachFile.DataKind.Value, AttachFile)

        Next

        ' Output order follows denbunkb, not AttachFileList. Say attachments exist for "731" with
        ' an empty count and "721" with count "5": the 721 title line with 5 comes first, then the
        ' 731 line with 0. Kinds missing from the array are never shown.
        For i As Integer = 0 To denbunkb.Length - 1
            If Attachfilelist.ContainsKey(denbunkb(i)) Then
                sb_filedetail.Append(denbun(i))
                ' A null or empty count prints as 0 rather than leaving a gap before 件.
                If String.IsNullOrEmpty(Attachfilelist(denbunkb(i)).AttachFileCount.Value) Then
                    ls_attachCount = "0"
                Else
                    ls_attachCount = Attachfilelist(denbunkb(i)).AttachFileCount.Value
                End If

                sb_filedetail.Append(FormatLine(ls_attachCount))
                sb_filedetail.AppendLine("件")
            End If

        Next
        txt_Guide.Text = sb_filedetail.ToString

    End Sub

    '================================================================================
    ' 機能      : お知らせ情報を表示する
    '               
    ' 返り値    : 無し
    '               
    ' 機能説明  : 
    '               
    ' 備考      : 
    '--------------------------------------------------------------------------------
    ' 作成      : 
    ' 　日付    : 
    '================================================================================
    Private Sub Lsub_Set_Renraku_Detail_i()

        ' Shows the body text of the selected contact notice. The text is read from a file stored
        ' under the user's ContactBody directory, which is keyed by Gs_UserID rather than the
        ' office combo box.
        Dim ls_DirPath_main As String = System.String.Empty
        Dim XmlOrg As KDS_DL_DENSOKANRIXML.DataContactXmlRenrakuEntity = CType(lsvInfo.SelectedItems(0).Tag, KDS_DL_DENSOKANRIXML.DataContactXmlRenrakuEntity)
        Dim strFName As String = String.Empty
        Dim strFPath As String = String.Empty
        Dim ArrData As String = String.Empty
        Dim FileData As String = String.Empty
        Dim ls_dir As String

        '------------------------------------------------------------------------------
        ' プロパティ設定
        '------------------------------------------------------------------------------
        txt_Guide.Visible = True
        web_Guide.Visible = False

        TabControl1.Visible = False

        txt_Guide.Text = "表示項目はありません｡"

        ' 格納パス取得
        ls_dir = Lfnc_Get_Dir_SendData(KDS_DL_COMMON.CommonGlobalObject.Gs_UserID, "ContactBody")

        ' ファイル名作成
        strFName = String.Format("{0}_{1}{2}", XmlOrg.CReceDate.Value, XmlOrg.Attr_No.Value, ".txt")

        ' The name is CReceDate, an underscore, Attr_No, then .txt. With CReceDate "R" and Attr_No
        ' "3", the file looked up is R_3.txt inside ls_dir. Path.Combine adds a separator if
        ' ls_dir lacks one.
        strFPath = System.IO.Path.Combine(ls_dir, strFName)

        'ファイルの存在確認
        If File.Exists(strFPath) = False Then
            ' A missing file is not treated as an error: the method returns and the placeholder
            ' text stays in the pane.
            Exit Sub
        End If

        ' ファイルOPEN: the receive writes the body in Shift_JIS, and Mono's FileOpen reads only UTF-8.
        For Each FileData In File.ReadAllLines(strFPath, CommonManager.IniEncoding)

            ' Lines are rejoined with CRLF for the text box. Because the test checks whether
            ' ArrData is still empty, leading blank lines vanish: lines "", "", "x", "", "y" give
            ' x, CRLF, CRLF, y. A file that exists but is empty clears the pane instead of keeping
            ' the placeholder.
            If ArrData = "" Then
                ArrData = FileData
            Else
                ArrData = ArrData & vbCrLf & FileData
            End If

        Next


        ' テキストへの書き出し
        txt_Guide.Text = ArrData

    End Sub
    '================================================================================
    ' 機能      : 印刷メッセージ情報を表示する
    '               
    ' 返り値    : 無し
    '               
    ' 機能説明  : 
    '               
    ' 備考      : 
    '--------------------------------------------------------------------------------
    ' 作成      : 
    ' 　日付    : 
    '================================================================================
    Private Sub Lsub_Set_Print_Detail_i()

        ' Follows the contact-notice flow above, but for print messages. It casts the Tag to
        ' DataContactPXmlRenrakuEntity, looks in the ContactpBody directory, and builds the file
        ' name from PReceDate instead of CReceDate.
        Dim ls_DirPath_main As String = System.String.Empty
        Dim XmlOrg As KDS_DL_DENSOKANRIXML.DataContactPXmlRenrakuEntity = CType(lsvInfo.SelectedItems(0).Tag, KDS_DL_DENSOKANRIXML.DataContactPXmlRenrakuEntity)
        Dim strFName As String = String.Empty
        Dim strFPath As String = String.Empty
        Dim ArrData As String = String.Empty
        Dim FileData As String = String.Empty
        Dim ls_dir As String

        '------------------------------------------------------------------------------
        ' プロパティ設定
        '------------------------------------------------------------------------------
        txt_Guide.Visible = True
        web_Guide.Visible = False
        TabControl1.Visible = False

        txt_Guide.Text = "表示項目はありません｡"

        '格納パス取得
        ls_dir = Lfnc_Get_Dir_SendData(KDS_DL_COMMON.CommonGlobalObject.Gs_UserID, "ContactpBody")

        ' ファイル名作成
        strFName = String.Format("{0}_{1}{2}", XmlOrg.PReceDate.Value, XmlOrg.Attr_No.Value, ".txt")

        ' With PReceDate "P" and Attr_No "7", this resolves to P_7.txt under ls_dir.
        strFPath = System.IO.Path.Combine(ls_dir, strFName)

        'ファイルの存在確認
        If File.Exists(strFPath) = False Then
            Exit Sub
        End If

        ' ファイルOPEN: the receive writes the body in Shift_JIS, and Mono's FileOpen reads only UTF-8.
        For Each FileData In File.ReadAllLines(strFPath, CommonManager.IniEncoding)

            ' The same joining rule applies: leading blank lines are dropped, and an existing
            ' empty file clears the placeholder.
            If ArrData = "" Then
                ArrData = FileData
            Else
                ArrData = ArrData & vbCrLf & FileData
            End If

        Next


        ' テキストへの書き出し
        txt_Guide.Text = ArrData

    End Sub

    '================================================================================
    ' 機能      : ユーザー情報取得時のlsvInfoを表示する
    '               
    ' 返り値    : 無し
    '               
    ' 機能説明  : 
    '               
    ' 備考      : 
    '--------------------------------------------------------------------------------
    ' 作成      : 
    ' 　日付    : 2012/07/04
    ' 　備考    : 
    '================================================================================
    Private Sub Lsub_Set_lsvInfo_UsrId()

        ' Clears the list completely, rows and columns, then loads a guide page chosen from a
        ' setting in Kaigo_D.ini. The ini file is taken from the application's startup folder, not
        ' the current directory.
        Dim objCmn As KDS_DL_COMMON.CommonManager
        Dim strVendor As String

        ' 画面クリア
        lsvInfo.Items.Clear()
        lsvInfo.Columns.Clear()

        objCmn = New KDS_DL_COMMON.CommonManager

        '起動パス取得し、設定ファイルパスを設定
        Dim iniFilePath As String = System.IO.Path.Combine(Application.StartupPath, "Kaigo_D.ini")

        ' VENDOR is compared after ToUpper, so "true", "True" and "TRUE" all select the vendor
        ' page. Any other value, including an empty one, selects one of the ordinary pages.
        strVendor = objCmn.ProfileGet("OPTION", "VENDOR", "", iniFilePath)

        'メンテナンスベンダーフラグがTRUEのときはベンダー向けのお知らせを表示
        If String.Equals(strVendor.ToUpper, "TRUE") Then
            ' お知らせ情報
            Call Lsub_Display_Guide("GDA00000V.htm")
        Else

            ' お知らせ情報
            If Today > DateTime.Parse("2027/4/30") Then
                ' Today is compared with a fixed cutoff parsed at run time, and DateTime.Parse
                ' reads that string using the current culture. The test is strictly greater and
                ' Today has no time part, so GDA00002.htm first appears on the day after the
                ' cutoff.
                Call Lsub_Display_Guide("GDA00002.htm")
            Else
                Call Lsub_Display_Guide("GDA00000.htm")
            End If


        End If

    End Sub

    '================================================================================
    ' 機能      : 
    '               
    ' 返り値    : 無し
    '               
    ' 機能説明  : 
    '               
    ' 備考      : 
    '--------------------------------------------------------------------------------
    ' 作成      : 
    ' 　日付    : 
    ' 　備考    : 
    '================================================================================
    Private Sub Lsub_Set_lsvInfo_Result()

        ' Builds the sent-data result list for the office chosen in cmbJigyosyo. Each file in the
        ' After directory gets one or more rows with marks for arrival, acceptance and
        ' cancellation. A file whose cancellation was sent also gets a row for the cancellation
        ' telegram.
        Dim cls As KDS_DL_COMMON.CommonManager
        Dim clsDUManual As clsDenso3
        Dim clsDUManual_Del As clsDenso3
        Dim ls_DirPath_After As String
        Dim ls_DirPath_Delete As String
        Dim ls_Friename As String
        Dim ls_Key As String
        Dim li_Stts As Short
        Dim i As Short

        cls = New KDS_DL_COMMON.CommonManager

        ' 画面クリア
        lsvInfo.Items.Clear()
        lsvInfo.Columns.Clear()

        ' タイトル設定
        lsvInfo.Columns.Add("伝送整理番号")
        ' Ten columns are created, and later code writes SubItems(1) to (9). Each row therefore
        ' needs nine extra subitems after its main text, or those writes throw.
        lsvInfo.Columns(0).Width = 175
        lsvInfo.Columns.Add("送信ファイル名")
        lsvInfo.Columns(1).Width = 150
        lsvInfo.Columns.Add("　状態")
        lsvInfo.Columns(2).Width = 85
        lsvInfo.Columns.Add("　到達")
        lsvInfo.Columns(3).Width = 75
        lsvInfo.Columns.Add("　受付")
        lsvInfo.Columns(4).Width = 75
        lsvInfo.Columns.Add("　取消")
        lsvInfo.Columns(5).Width = 75
        lsvInfo.Columns.Add("作成日時")
        lsvInfo.Columns(6).Width = 260
        lsvInfo.Columns.Add("送信日時")
        lsvInfo.Columns(7).Width = 260
        lsvInfo.Columns.Add("到達日時")
        lsvInfo.Columns(8).Width = 260
        lsvInfo.Columns.Add("点検日時")
        lsvInfo.Columns(9).Width = 260

        'ディレクトリ名取得
        ls_DirPath_After = Lfnc_Get_Dir_SendData(cmbJigyosyo.Text, "After")

        ' Dir results are appended to these paths by plain concatenation. Lfnc_Get_Dir_SendData
        ' must therefore return a path ending in a separator, or DknFile will not name the
        ' intended file.
        ls_DirPath_Delete = Lfnc_Get_Dir_SendData(cmbJigyosyo.Text, "Delete")

        'データ設定
        ls_Friename = Dir(ls_DirPath_After, FileAttribute.Archive)
        ' li_Stts starts at -1 so the first row added gets index 0. Afterwards it holds the last
        ' row's index, or -1 when nothing was listed. As a Short, it overflows past 32767 rows.
        li_Stts = -1

        ' Both tables restart with one empty slot, and they stay that way if no file produces a
        ' row.
        ReDim Ls_Tbl_OrignalPath(0)
        ReDim Ls_Tbl_EmlPath(0)
        clsDUManual = New clsDenso3

        ' Dir keeps its enumeration state between calls, so any other Dir call made during the
        ' loop would disturb the walk. The next name is fetched only at the bottom of the loop.
        Do Until ls_Friename = ""
            clsDUManual.DknFile = ls_DirPath_After & ls_Friename
            ls_Key = LFNC_CHK_KNRFILE(ls_Friename)
            ' Files whose exist is False add no row and no table entry.
            If clsDUManual.exist = True Then
                li_Stts = li_Stts + 1

                ' Each row added in this method first grows both tables to li_Stts, so
                ' Ls_Tbl_OrignalPath(n) and Ls_Tbl_EmlPath(n) describe list row n. Continuation
                ' rows repeat the same file's paths.
                ReDim Preserve Ls_Tbl_OrignalPath(li_Stts)
                ReDim Preserve Ls_Tbl_EmlPath(li_Stts)

                Ls_Tbl_OrignalPath(li_Stts) = clsDUManual.DknFile
                Ls_Tbl_EmlPath(li_Stts) = clsDUManual.Regist_Eml

                ' Only a file's first row shows the transmission number; its continuation rows
                ' start with empty main text.
                lsvInfo.Items.Add(clsDUManual.DensoNo)

                lsvInfo.Items(li_Stts).SubItems.Add("")
                lsvInfo.Items(li_Stts).SubItems.Add("")
                lsvInfo.Items(li_Stts).SubItems.Add("")
                lsvInfo.Items(li_Stts).SubItems.Add("")
                lsvInfo.Items(li_Stts).SubItems.Add("")
                lsvInfo.Items(li_Stts).SubItems.Add("")
                lsvInfo.Items(li_Stts).SubItems.Add("")
                lsvInfo.Items(li_Stts).SubItems.Add("")
                lsvInfo.Items(li_Stts).SubItems.Add("")

                ' If registration completed successfully, the rows follow the registered
                ' attachments; otherwise they follow the created ones. The Max value is an
                ' inclusive upper bound, so Regist_MaxFile of 2 gives rows for i = 0, 1 and 2.
                If (clsDUManual.Regist_Result = True) And (clsDUManual.Regist_Success = True) Then

                    For i = 0 To clsDUManual.Regist_MaxFile
                        If i <> 0 Then
                            li_Stts = li_Stts + 1
                            ReDim Preserve Ls_Tbl_OrignalPath(li_Stts)
                            ReDim Preserve Ls_Tbl_EmlPath(li_Stts)

                            Ls_Tbl_OrignalPath(li_Stts) = clsDUManual.DknFile
                            Ls_Tbl_EmlPath(li_Stts) = clsDUManual.Regist_Eml

                            lsvInfo.Items.Add("")
                            lsvInfo.Items(li_Stts).SubItems.Add("")
                            lsvInfo.Items(li_Stts).SubItems.Add("")
                            lsvInfo.Items(li_Stts).SubItems.Add("")
                            lsvInfo.Items(li_Stts).SubItems.Add("")
                            lsvInfo.Items(li_Stts).SubItems.Add("")
                            lsvInfo.Items(li_Stts).SubItems.Add("")
                            lsvInfo.Items(li_Stts).SubItems.Add("")
                            lsvInfo.Items(li_Stts).SubItems.Add("")
                            lsvInfo.Items(li_Stts).SubItems.Add("")

                            lsvInfo.Items(li_Stts).SubItems(1).Text = ""
                        End If

                        ' The attachment number is set to i before this row's attachment name and
                        ' code are read.
                        clsDUManual.Regist_AttachNo = i
                        ' Column 2 (status) and column 4 (acceptance) follow from the attachment
                        ' code. A code not starting with "Success" marks an error. A name found
                        ' inside Regist_X_Ex3_IFArea, by case-sensitive binary search, marks 下枠参照.
                        ' Anything else is 正常終了 with ○.
                        lsvInfo.Items(li_Stts).SubItems(1).Text = clsDUManual.Regist_AttachFile
                        ' ------------------------------------------------------------------
                        If clsDUManual.Regist_Success = True Then
                            ' ------------------------------------------------------------------
                            If Mid(clsDUManual.Regist_AttachFile_Code, 1, 7) <> "Success" Then
                                ' (参照)エラー
                                lsvInfo.Items(li_Stts).SubItems(2).Text = "エラー"
                                lsvInfo.Items(li_Stts).SubItems(4).Text = "　 ×"
                            ElseIf InStr(1, clsDUManual.Regist_X_Ex3_IFArea, clsDUManual.Regist_AttachFile, CompareMethod.Binary) <> 0 Then
                                ' (参照)下枠参照
                                lsvInfo.Items(li_Stts).SubItems(2).Text = "下枠参照"
                                lsvInfo.Items(li_Stts).SubItems(4).Text = "　 ×"
                                lsvInfo.Items(li_Stts).SubItems(4).Text = "　 △"
                            Else
                                ' (参照)正常終了
                                lsvInfo.Items(li_Stts).SubItems(2).Text = "正常終了"
                                lsvInfo.Items(li_Stts).SubItems(4).Text = "　 ○"
                            End If
                            ' ------------------------------------------------------------------
                        Else
                            ' 送信エラー
                            lsvInfo.Items(li_Stts).SubItems(2).Text = "エラー"
                            lsvInfo.Items(li_Stts).SubItems(4).Text = "　 ×"
                        End If
                        ' ------------------------------------------------------------------
                        lsvInfo.Items(li_Stts).SubItems(3).Text = "　 ○"

                        ' ------------------------------------------------------------------

                        lsvInfo.Items(li_Stts).SubItems(6).Text = cls.FormatDate(clsDUManual.Create_Date)
                        ' All four date columns are written on every attachment row, so
                        ' continuation rows repeat the file's dates.
                        lsvInfo.Items(li_Stts).SubItems(7).Text = cls.FormatDate(clsDUManual.Send_Date)
                        lsvInfo.Items(li_Stts).SubItems(8).Text = cls.FormatDate(clsDUManual.Accept_Date)
                        lsvInfo.Items(li_Stts).SubItems(9).Text = cls.FormatDate(clsDUManual.Regist_Date)

                        ' The cancellation column is filled only on a file's first row. A Create
                        ' process shows 送信待ち when Create_Delete_Trash is empty and ごみ箱 otherwise.
                        ' Send shows an arrow, and any other value leaves the column blank.
                        If i = 0 Then
                            '20130514　取消画像は表示しない
                            Select Case clsDUManual.Create_Delete_Process
                                Case "Create"
                                    If clsDUManual.Create_Delete_Trash = "" Then
                                        lsvInfo.Items(li_Stts).SubItems(5).Text = "送信待ち"
                                    Else
                                        lsvInfo.Items(li_Stts).SubItems(5).Text = "ごみ箱"
                                    End If
                                Case "Send"
                                    lsvInfo.Items(li_Stts).SubItems(5).Text = "　 ↓"
                            End Select

                        End If
                    Next

                Else

                    ' For files without a successful registration, rows follow Create_MaxFile.
                    ' Their status comes from the acceptance result, and a failed registration
                    ' overrides it below.
                    For i = 0 To clsDUManual.Create_MaxFile
                        If i <> 0 Then
                            li_Stts = li_Stts + 1
                            ReDim Preserve Ls_Tbl_OrignalPath(li_Stts)
                            ReDim Preserve Ls_Tbl_EmlPath(li_Stts)

                            Ls_Tbl_OrignalPath(li_Stts) = clsDUManual.DknFile
                            Ls_Tbl_EmlPath(li_Stts) = clsDUManual.Regist_Eml

                            lsvInfo.Items.Add("")
                            lsvInfo.Items(li_Stts).SubItems.Add("")
                            lsvInfo.Items(li_Stts).SubItems.Add("")
                            lsvInfo.Items(li_Stts).SubItems.Add("")
                            lsvInfo.Items(li_Stts).SubItems.Add("")
                            lsvInfo.Items(li_Stts).SubItems.Add("")
                            lsvInfo.Items(li_Stts).SubItems.Add("")
                            lsvInfo.Items(li_Stts).SubItems.Add("")
                            lsvInfo.Items(li_Stts).SubItems.Add("")
                            lsvInfo.Items(li_Stts).SubItems.Add("")

                            lsvInfo.Items(li_Stts).SubItems(1).Text = ""

                        Else
                            '20130514　取消画像は表示しない
                            Select Case clsDUManual.Create_Delete_Process
                                Case "Create"
                                    If clsDUManual.Create_Delete_Trash = "" Then
                                        lsvInfo.Items(li_Stts).SubItems(5).Text = "送信待ち"
                                    Else
                                        lsvInfo.Items(li_Stts).SubItems(5).Text = "ごみ箱"
                                    End If
                                Case "Send"
                                    lsvInfo.Items(li_Stts).SubItems(5).Text = "　 ↓"
                            End Select
                        End If

                        ' In this branch, column 5 is set before Create_AttachNo is assigned, and
                        ' the attachment name is read after it.
                        clsDUManual.Create_AttachNo = i

                        lsvInfo.Items(li_Stts).SubItems(1).Text = clsDUManual.Create_AttachFile
                        ' ------------------------------------------------------------------
                        If clsDUManual.Accept_Result = True Then
                            If clsDUManual.Accept_Success = True Then
                                ' 正常終了
                                lsvInfo.Items(li_Stts).SubItems(3).Text = "　 ○"
                                lsvInfo.Items(li_Stts).SubItems(2).Text = "待ち"
                                lsvInfo.Items(li_Stts).SubItems(8).Text = cls.FormatDate(clsDUManual.Accept_Date)
                            Else
                                ' エラー
                                lsvInfo.Items(li_Stts).SubItems(3).Text = "　 ×"
                                lsvInfo.Items(li_Stts).SubItems(2).Text = "エラー"
                                lsvInfo.Items(li_Stts).SubItems(8).Text = cls.FormatDate(clsDUManual.Accept_Date)
                            End If
                        Else
                            ' 待ち
                            lsvInfo.Items(li_Stts).SubItems(2).Text = "待ち"

                        End If
                        ' ------------------------------------------------------------------
                        If clsDUManual.Regist_Result = True And clsDUManual.Regist_Success = False Then
                            ' A registration that returned but failed takes priority over the
                            ' acceptance outcome above. It sets エラー and ×, and fills the
                            ' inspection date.
                            lsvInfo.Items(li_Stts).SubItems(2).Text = "エラー"
                            lsvInfo.Items(li_Stts).SubItems(4).Text = "　 ×"
                            lsvInfo.Items(li_Stts).SubItems(9).Text = cls.FormatDate(clsDUManual.Regist_Date)
                        End If

                        ' ------------------------------------------------------------------
                        lsvInfo.Items(li_Stts).SubItems(6).Text = cls.FormatDate(clsDUManual.Create_Date)
                        lsvInfo.Items(li_Stts).SubItems(7).Text = cls.FormatDate(clsDUManual.Send_Date)
                    Next

                End If

                ' A file whose cancellation was sent, and is not in the trash, gets one more row
                ' describing the cancellation telegram. That telegram is read from the Delete
                ' directory under Create_DataDeleteNo plus .dkn; with Create_DataDeleteNo "D1",
                ' this is the Delete path followed by D1.dkn.
                If clsDUManual.Create_Delete_Process = "Send" And clsDUManual.Create_Delete_Trash = "" Then

                    clsDUManual_Del = New clsDenso3
                    li_Stts = li_Stts + 1
                    ReDim Preserve Ls_Tbl_OrignalPath(li_Stts)
                    ReDim Preserve Ls_Tbl_EmlPath(li_Stts)
                    Ls_Tbl_OrignalPath(li_Stts) = clsDUManual.DknFile
                    Ls_Tbl_EmlPath(li_Stts) = clsDUManual.Regist_Eml

                    clsDUManual_Del.DknFile = ls_DirPath_Delete _
                    & clsDUManual.Create_DataDeleteNo & ".dkn"
                    ReDim Preserve Ls_Tbl_OrignalPath(li_Stts)

                    ' This row's original-path entry points at the cancellation file, while its
                    ' eml entry keeps the parent file's value.
                    Ls_Tbl_OrignalPath(li_Stts) = clsDUManual_Del.DknFile

                    lsvInfo.Items.Add(clsDUManual_Del.DensoNo)
                    lsvInfo.Items(li_Stts).SubItems.Add("")
                    lsvInfo.Items(li_Stts).SubItems.Add("")
                    lsvInfo.Items(li_Stts).SubItems.Add("")
                    lsvInfo.Items(li_Stts).SubItems.Add("")
                    lsvInfo.Items(li_Stts).SubItems.Add("")
                    lsvInfo.Items(li_Stts).SubItems.Add("")
                    lsvInfo.Items(li_Stts).SubItems.Add("")
                    lsvInfo.Items(li_Stts).SubItems.Add("")
                    lsvInfo.Items(li_Stts).SubItems.Add("")

                    lsvInfo.Items(li_Stts).SubItems(1).Text = "上記電文取消"

                    lsvInfo.Items(li_Stts).SubItems(6).Text = cls.FormatDate(clsDUManual_Del.Create_Date)
                    lsvInfo.Items(li_Stts).SubItems(7).Text = cls.FormatDate(clsDUManual_Del.Send_Date)

                    ' Without a DeleteRegist result, the cancellation row shows 待ち and no
                    ' acceptance mark. Its arrival column shows － in every case.
                    If clsDUManual_Del.DeleteRegist_Result = True Then

                        If clsDUManual_Del.DeleteRegist_Success = True Then
                            lsvInfo.Items(li_Stts).SubItems(2).Text = "取消完了"
                            lsvInfo.Items(li_Stts).SubItems(3).Text = "　 －"
                            lsvInfo.Items(li_Stts).SubItems(4).Text = "　 ○"
                        Else
                            lsvInfo.Items(li_Stts).SubItems(2).Text = "取消失敗"
                            lsvInfo.Items(li_Stts).SubItems(3).Text = "　 －"
                            lsvInfo.Items(li_Stts).SubItems(4).Text = "　 ×"
                        End If
                        lsvInfo.Items(li_Stts).SubItems(9).Text = cls.FormatDate(clsDUManual_Del.DeleteRegist_Date)
                    Else
                        lsvInfo.Items(li_Stts).SubItems(2).Text = "待ち"
                        lsvInfo.Items(li_Stts).SubItems(3).Text = "　 －"
                    End If

                    clsDUManual_Del = Nothing

                End If
            End If

            ' Advances the directory walk; an empty string ends the loop.
            ls_Friename = Dir()
        Loop

        clsDUManual = Nothing


        ' The guide page is loaded only after the list has been filled.
        Call Lsub_Display_Guide("GDB02001.htm")


        '------------------------------------------------------------------------------
        ' プロパティ設定
        '------------------------------------------------------------------------------
        lsvInfo.HideSelection = True

        ' Selects the last row added and scrolls it into view; with li_Stts at -1, nothing is
        ' selected. HideSelection ends as False, so the highlight stays visible when the list
        ' loses focus.
        If li_Stts >= 0 Then
            lsvInfo.Items(li_Stts).Selected = True
            ' 選択したアイテムが見えるようにスクロール
            lsvInfo.Items(li_Stts).EnsureVisible()
        End If

        '選択中はハイライト表示してスクロール
        lsvInfo.HideSelection = False


    End Sub

    '================================================================================
    ' 機能      : 
    '               
    ' 返り値    : 無し
    '               
    ' 機能説明  : 
    '               
    ' 備考      : 
    '--------------------------------------------------------------------------------
    ' 作成      : 
    ' 　日付    : 
    ' 　備考    : 
    '================================================================================
    Private Sub Lsub_Set_lsvInfo_Sinsa()

        ' Builds the review-result list for the selected office from files in the Result
        ' directory. Each file gives one row with billing month, received count and received date.
        ' The file's path is kept at the same index in Ls_Tbl_OrignalPath.
        Dim cls As KDS_DL_COMMON.CommonManager
        Dim clsDUManual As clsDenso3
        Dim ls_DirPath As String
        Dim ls_Friename As String
        Dim li_Stts As Short


        cls = New KDS_DL_COMMON.CommonManager

        ' 画面クリア
        lsvInfo.Items.Clear()
        lsvInfo.Columns.Clear()

        ' タイトル設定
        lsvInfo.Columns.Add("請求年月")
        ' Width / 4 is a floating division, rounded back to an Integer on assignment. An 802-pixel
        ' list gives 200.5, which banker's rounding turns into 200.
        lsvInfo.Columns(0).Width = lsvInfo.Width / 4
        lsvInfo.Columns.Add("受信件数")
        lsvInfo.Columns(1).Width = lsvInfo.Width / 4
        lsvInfo.Columns.Add("受信日")
        lsvInfo.Columns(2).Width = 260

        'ディレクトリ名取得
        ls_DirPath = Lfnc_Get_Dir_SendData(cmbJigyosyo.Text, "Result")

        'データ設定
        ls_Friename = Dir(ls_DirPath, FileAttribute.Archive)

        li_Stts = -1

        ' Only the path table is reset here; Ls_Tbl_EmlPath keeps whatever an earlier list left in
        ' it.
        ReDim Ls_Tbl_OrignalPath(0)

        clsDUManual = New clsDenso3
        Do Until ls_Friename = ""

            'ファイルパス設定
            clsDUManual.DknFile = ls_DirPath & ls_Friename

            ' As in the result list, files whose exist is False are skipped. The directory path
            ' must end with a separator because the file name is concatenated onto it.
            If clsDUManual.exist = True Then

                li_Stts = li_Stts + 1
                ReDim Preserve Ls_Tbl_OrignalPath(li_Stts)
                Ls_Tbl_OrignalPath(li_Stts) = clsDUManual.DknFile

                ' Column 0 shows the billing month through FormatYM. Column 1 gets Result_Number
                ' with the 件 suffix, so 12 becomes "12件".
                lsvInfo.Items.Add(cls.FormatYM(clsDUManual.Result_SeikyuDATE))

                lsvInfo.Items(li_Stts).SubItems.Add("")
                lsvInfo.Items(li_Stts).SubItems.Add("")
                lsvInfo.Items(li_Stts).SubItems.Add("")
                lsvInfo.Items(li_Stts).SubItems(1).Text = clsDUManual.Result_Number.ToString() + "件"

                lsvInfo.Items(li_Stts).SubItems(2).Text = cls.FormatDate(clsDUManual.Result_DATE)



            End If

            ' Fetches the next file name; Dir returns an empty string once the directory is
            ' exhausted.
            ls_Friename = Dir()
        Loop
        clsDUManual = Nothing


        Call Lsub_Display_Guide("GDC01001.htm")

        '------------------------------------------------------------------------------
        ' プロパティ設定
        '------------------------------------------------------------------------------
        lsvInfo.HideSelection = True

        ' After loading, the last row is selected and scrolled into view. An empty directory
        ' leaves nothing selected, and the highlight stays visible when the list loses focus.
        If li_Stts >= 0 Then
            lsvInfo.Items(li_Stts).Selected = True
            ' 選択したアイテムが見えるようにスクロール
            lsvInfo.Items(li_Stts).EnsureVisible()
        End If

        '選択中はハイライト表示してスクロール
        lsvInfo.HideSelection = False

    End Sub

End Class
