' Builds the plain-text guide shown for one selected transmission record: each result document
' whose count field is set and not "00000" becomes a line with its label and count. The record's
' management data is reached through a clsDenso3 instance, which is given the file path stored for
' the selected lsvInfo row. The first letter of the cmbJigyosyo text decides which group of
' Result_ fields is checked, and the checks run in a fixed order that becomes the order of the
' lines. The form state read or written here is cmbJigyosyo, lsvInfo, Ls_Tbl_OrignalPath,
' txt_Guide and web_Guide. DknFile must be set before any Result_ field is read.
Option Strict Off
Option Explicit On

Imports KDS_DL_QA
Imports DALVERO
Imports KDS_DL_COMMON
Imports KDS_DL_USERINFO
Imports KDS_DL_SUPPORT
Imports KDS_DL_DENSOKANRIXML
Imports KDS_BL_UPDATEFILEDOWNLOAD
Imports KDS_DL_MANUAL
Imports KDS_DL_RESULTINFO
Imports KDS_BL_MANUALDOWNLOAD

Partial Public Class FDA01001
        Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs a selected row in lsvInfo: SelectedItems(0) throws when nothing is selected, and only
    ''' the first selected row is used. That row's Index selects the path from Ls_Tbl_OrignalPath,
    ''' so the array must stay in the same order as the list rows. Whatever is found, the guide ends
    ''' up as visible plain text in txt_Guide.
    ''' </summary>
    Private Sub Lsub_Set_Sinsa_Detail()

        ' Starts empty so the check at the end can tell whether any document qualified. Each
        ' qualifying document adds exactly one line: label, the FormatLine result, 件, then a CRLF.
        Dim Ls_Msg As String = ""
        ' A new instance is made on each call and released at the end, so counts from an earlier
        ' selection cannot leak into this one.
        Dim cnvDensoKanriXML As clsDenso3 '電送管理情報XMLクラス

        '案内表示欄
        txt_Guide.Text = "表示項目はありません｡"
        ' The placeholder is written before anything is read, so a record with no qualifying
        ' documents shows it instead of the previous record's list.
        txt_Guide.Visible = True
        ' Nothing in this method shows web_Guide again, so the guide always appears as plain text
        ' after this call.
        web_Guide.Visible = False

        '電送管理情報取得=======================================================================
        '電送管理XMLパス
        Lfnc_Get_Dir_SendData(cmbJigyosyo.Text, "ResultAttach")

        '電送管理情報XMLクラスのインスタンス生成
        cnvDensoKanriXML = New clsDenso3

        '電送管理ファイル名
        cnvDensoKanriXML.DknFile = Ls_Tbl_OrignalPath(lsvInfo.SelectedItems(0).Index)

        '電送管理XMLの読込
        '============================================================================
        If Mid(cmbJigyosyo.Text, 1, 1) = "J" Then

            '介護保険審査決定増減表
            If cnvDensoKanriXML.Result_721 <> "" And cnvDensoKanriXML.Result_721 <> "00000" Then
                ' This is the first check in the J block and it assigns rather than appends.
                ' Ls_Msg is still empty here, so the result is the same. A check placed above it
                ' would have its text discarded unless this line is changed to append.
                Ls_Msg = "介護保険審査決定増減表　　　　　　　　　　　　　　　　　　　　　　"
                ' Worked case: if Result_721 is "00012", it passes both tests and adds the label,
                ' FormatLine("00012"), 件 and a CRLF. Only "" and the exact string "00000" are
                ' skipped. Any other text, such as "0", goes on to FormatLine.
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_721) & "件" & vbCrLf
            End If
            '介護保険審査増減単位数通知書
            If cnvDensoKanriXML.Result_731 <> "" And cnvDensoKanriXML.Result_731 <> "00000" Then
                ' From here on every qualifying document is appended. The lines therefore follow
                ' the order of these checks, whatever order the counts have in the file.
                Ls_Msg = Ls_Msg & "介護保険審査増減単位数通知書　　　　　　　　　　　　　　　　　　　"
                ' Each check reads its Result_ field once in the test and again here. Edit both
                ' places together when changing which field a line uses.
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_731) & "件" & vbCrLf
            End If
            '請求明細書返戻一覧表
            If cnvDensoKanriXML.Result_741 <> "" And cnvDensoKanriXML.Result_741 <> "00000" Then
                ' The same field and label also appear in the H block. Only one block runs per
                ' call, so the line is never shown twice.
                Ls_Msg = Ls_Msg & "請求明細書・給付管理票返戻（保留）一覧表　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_741) & "件" & vbCrLf
            End If
            '介護給付費等支払決定額通知書
            If cnvDensoKanriXML.Result_751 <> "" And cnvDensoKanriXML.Result_751 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護給付費等支払決定額通知書　　　　　　　　　　　　　　　　　　　"
                ' Results 751 and 752 are separate fields, so a notice and its breakdown can each
                ' appear or be absent on their own.
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_751) & "件" & vbCrLf
            End If
            '介護給付費等支払決定額内訳書
            If cnvDensoKanriXML.Result_752 <> "" And cnvDensoKanriXML.Result_752 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護給付費等支払決定額内訳書　　　　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_752) & "件" & vbCrLf
            End If
            '介護給付費過誤決定通知書
            If cnvDensoKanriXML.Result_761 <> "" And cnvDensoKanriXML.Result_761 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護給付費過誤決定通知書　　　　　　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_761) & "件" & vbCrLf
            End If
            '介護給付費再審査決定通知書
            If cnvDensoKanriXML.Result_762 <> "" And cnvDensoKanriXML.Result_762 <> "00000" Then
                ' Re-examination notices (762) are listed after correction notices (761), matching
                ' the order of their checks, not their field numbers.
                Ls_Msg = Ls_Msg & "介護給付費再審査決定通知書　　　　　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_762) & "件" & vbCrLf
            End If
            'サービス提供終了確認情報登録対象者一覧表
            If cnvDensoKanriXML.Result_832 <> "" And cnvDensoKanriXML.Result_832 <> "00000" Then
                ' Results 832 and 833 close the general care-insurance group. The
                ' comprehensive-program documents follow in the same J block, under the same empty
                ' and "00000" rule.
                Ls_Msg = Ls_Msg & "サービス提供終了確認情報登録対象者一覧表　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_832) & "件" & vbCrLf
            End If
            'サービス提供終了確認者台帳情報
            If cnvDensoKanriXML.Result_833 <> "" And cnvDensoKanriXML.Result_833 <> "00000" Then
                Ls_Msg = Ls_Msg & "サービス提供終了確認者台帳情報　　　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_833) & "件" & vbCrLf
            End If

            '事業のみ
            '介護予防・日常生活支援総合事業（経過措置）審査決定増減表
            If cnvDensoKanriXML.Result_722 <> "" And cnvDensoKanriXML.Result_722 <> "00000" Then
                ' The next four checks cover the transitional-measure variants (722, 742, 754,
                ' 763). Each has its own Result_ field, separate from the non-transitional group
                ' below, so both groups can appear together.
                Ls_Msg = Ls_Msg & "介護予防・日常生活支援総合事業（経過措置）審査決定増減表　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_722) & "件" & vbCrLf
            End If
            '介護予防・日常生活支援総合事業（経過措置）請求明細書返戻一覧表
            If cnvDensoKanriXML.Result_742 <> "" And cnvDensoKanriXML.Result_742 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護予防・日常生活支援総合事業（経過措置）請求明細書返戻一覧表　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_742) & "件" & vbCrLf
            End If
            '介護予防・日常生活支援総合事業費（経過措置）支払決定額内訳書
            If cnvDensoKanriXML.Result_754 <> "" And cnvDensoKanriXML.Result_754 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護予防・日常生活支援総合事業費（経過措置）支払決定額内訳書　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_754) & "件" & vbCrLf
            End If
            '介護予防・日常生活支援総合事業費（経過措置）過誤決定通知書
            If cnvDensoKanriXML.Result_763 <> "" And cnvDensoKanriXML.Result_763 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護予防・日常生活支援総合事業費（経過措置）過誤決定通知書　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_763) & "件" & vbCrLf
            End If

            '介護予防・日常生活支援総合事業　審査決定増減表
            If cnvDensoKanriXML.Result_723 <> "" And cnvDensoKanriXML.Result_723 <> "00000" Then
                ' The non-transitional comprehensive-program documents use fields 723, 732, 743,
                ' 755, 764 and 765. They are checked in that order, which is the order of their
                ' lines.
                Ls_Msg = Ls_Msg & "介護予防・日常生活支援総合事業審査決定増減表　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_723) & "件" & vbCrLf
            End If
            '介護予防・日常生活支援総合事業　審査増減単位数通知書
            If cnvDensoKanriXML.Result_732 <> "" And cnvDensoKanriXML.Result_732 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護予防・日常生活支援総合事業審査増減単位数通知書　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_732) & "件" & vbCrLf
            End If
            '介護予防・日常生活支援総合事業　請求明細書返戻一覧表
            If cnvDensoKanriXML.Result_743 <> "" And cnvDensoKanriXML.Result_743 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護予防・日常生活支援総合事業請求明細書返戻（保留）一覧表　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_743) & "件" & vbCrLf
            End If
            '介護予防・日常生活支援総合事業費　支払決定額内訳書
            If cnvDensoKanriXML.Result_755 <> "" And cnvDensoKanriXML.Result_755 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護予防・日常生活支援総合事業費支払決定額内訳書　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_755) & "件" & vbCrLf
            End If
            '介護予防・日常生活支援総合事業費　過誤決定通知書
            If cnvDensoKanriXML.Result_764 <> "" And cnvDensoKanriXML.Result_764 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護予防・日常生活支援総合事業費過誤決定通知書　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_764) & "件" & vbCrLf
            End If
            '介護予防・日常生活支援総合事業　再審査決定通知書
            If cnvDensoKanriXML.Result_765 <> "" And cnvDensoKanriXML.Result_765 <> "00000" Then
                ' This is the last comprehensive-program check. The commissioning-fee statements
                ' follow, and the J block ends after them with no other processing.
                Ls_Msg = Ls_Msg & "介護予防・日常生活支援総合事業費再審査決定通知書　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_765) & "件" & vbCrLf
            End If

            '介護予防支援費原案作成委託料明細書
            If cnvDensoKanriXML.Result_841 <> "" And cnvDensoKanriXML.Result_841 <> "00000" Then
                ' The four fee-statement checks (841 to 844) are the final lines a J record can
                ' produce.
                Ls_Msg = Ls_Msg & "介護予防支援費原案作成委託料明細書　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_841) & "件" & vbCrLf
            End If
            '介護予防ケアマネジメント費原案作成委託料明細書
            If cnvDensoKanriXML.Result_842 <> "" And cnvDensoKanriXML.Result_842 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護予防ケアマネジメント費原案作成委託料明細書　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_842) & "件" & vbCrLf
            End If
            '原案作成委託料支払内容明細書
            If cnvDensoKanriXML.Result_843 <> "" And cnvDensoKanriXML.Result_843 <> "00000" Then
                Ls_Msg = Ls_Msg & "原案作成委託料支払内容明細書　　　　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_843) & "件" & vbCrLf
            End If
            '原案作成委託料未支払一覧表
            If cnvDensoKanriXML.Result_844 <> "" And cnvDensoKanriXML.Result_844 <> "00000" Then
                Ls_Msg = Ls_Msg & "原案作成委託料未支払一覧表　　　　　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_844) & "件" & vbCrLf
            End If

        End If

        ' Insurer block. The first letter of cmbJigyosyo.Text can equal only one of J, H, F and K,
        ' so at most one block runs. For an empty combo text, Mid returns an empty string, no
        ' block runs, and the placeholder stays.
        If Mid(cmbJigyosyo.Text, 1, 1) = "H" Then
            '保険者の場合
            '受給者情報更新結果
            If cnvDensoKanriXML.Result_533 <> "" And cnvDensoKanriXML.Result_533 <> "00000" Then
                ' This first H check assigns for the same reason as the J block's first check.
                ' Keep it first, or change it to append if another check is placed above it.
                Ls_Msg = "受給者情報更新結果　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_533) & "件" & vbCrLf
            End If
            '保険者情報更新結果
            If cnvDensoKanriXML.Result_543 <> "" And cnvDensoKanriXML.Result_543 <> "00000" Then
                ' The trailing full-width spaces are part of each label string and set where the
                ' count begins on the line. Keep them when editing a label, or the lines will no
                ' longer line up with each other.
                Ls_Msg = Ls_Msg & "保険者情報更新結果　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_543) & "件" & vbCrLf
            End If
            '市町村固有情報更新結果
            If cnvDensoKanriXML.Result_553 <> "" And cnvDensoKanriXML.Result_553 <> "00000" Then
                Ls_Msg = Ls_Msg & "市町村固有情報更新結果　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_553) & "件" & vbCrLf
            End If
            '受給者台帳
            If cnvDensoKanriXML.Result_534 <> "" And cnvDensoKanriXML.Result_534 <> "00000" Then
                Ls_Msg = Ls_Msg & "受給者台帳　　　　　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_534) & "件" & vbCrLf
            End If
            '保険者台帳
            If cnvDensoKanriXML.Result_544 <> "" And cnvDensoKanriXML.Result_544 <> "00000" Then
                Ls_Msg = Ls_Msg & "保険者台帳　　　　　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_544) & "件" & vbCrLf
            End If
            '市町村固有情報
            If cnvDensoKanriXML.Result_554 <> "" And cnvDensoKanriXML.Result_554 <> "00000" Then
                Ls_Msg = Ls_Msg & "市町村固有情報　　　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_554) & "件" & vbCrLf
            End If

            '受給者情報突合結果
            If cnvDensoKanriXML.Result_537 <> "" And cnvDensoKanriXML.Result_537 <> "00000" Then
                ' The match result (537) comes after the six update-result and ledger lines,
                ' following the order of the checks.
                Ls_Msg = Ls_Msg & "受給者情報突合結果　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_537) & "件" & vbCrLf
            End If
            '請求明細書返戻一覧表
            If cnvDensoKanriXML.Result_741 <> "" And cnvDensoKanriXML.Result_741 <> "00000" Then
                ' This field and label are shared with the J block, so insurer records show the
                ' returns list under the same wording.
                Ls_Msg = Ls_Msg & "請求明細書・給付管理票返戻（保留）一覧表　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_741) & "件" & vbCrLf
            End If
            '介護給付費過誤決定通知書（保険者分）
            If cnvDensoKanriXML.Result_171 <> "" And cnvDensoKanriXML.Result_171 <> "00000" Then
                ' Results 171 and 172 are the insurer-side correction and re-examination notices.
                ' They are held in fields separate from the J block's 761 and 762.
                Ls_Msg = Ls_Msg & "介護給付費過誤決定通知書 (保険者分）　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_171) & "件" & vbCrLf
            End If
            '介護給付費再審査決定通知書 (保険者分）
            If cnvDensoKanriXML.Result_172 <> "" And cnvDensoKanriXML.Result_172 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護給付費再審査決定通知書 (保険者分）　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_172) & "件" & vbCrLf
            End If
            '給付管理票情報
            If cnvDensoKanriXML.Result_112 <> "" And cnvDensoKanriXML.Result_112 <> "00000" Then
                ' Results 112 and 121 are also checked in the F block, where they appear after 111
                ' rather than before it.
                Ls_Msg = Ls_Msg & "給付管理票情報　　　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_112) & "件" & vbCrLf
            End If
            '介護給付費資格照合表情報
            If cnvDensoKanriXML.Result_121 <> "" And cnvDensoKanriXML.Result_121 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護給付費資格照合表情報　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_121) & "件" & vbCrLf
            End If
            '介護給付費等請求額通知書情報
            If cnvDensoKanriXML.Result_151 <> "" And cnvDensoKanriXML.Result_151 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護給付費等請求額通知書　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_151) & "件" & vbCrLf
            End If
            '介護給付費等審査決定請求明細表
            If cnvDensoKanriXML.Result_161 <> "" And cnvDensoKanriXML.Result_161 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護給付費等審査決定請求明細表　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_161) & "件" & vbCrLf
            End If
            '要介護認定期限到来者一覧表
            If cnvDensoKanriXML.Result_311 <> "" And cnvDensoKanriXML.Result_311 <> "00000" Then
                Ls_Msg = Ls_Msg & "要介護認定期限到来者一覧表　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_311) & "件" & vbCrLf
            End If
            '償還連絡票
            If cnvDensoKanriXML.Result_211 <> "" And cnvDensoKanriXML.Result_211 <> "00000" Then
                Ls_Msg = Ls_Msg & "償還連絡票　　　　　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_211) & "件" & vbCrLf
            End If
            '償還払い支給決定者一覧表
            If cnvDensoKanriXML.Result_221 <> "" And cnvDensoKanriXML.Result_221 <> "00000" Then
                ' Results 221 and 222 are read separately, so a record can list approved
                ' reimbursement recipients, rejected ones, or both.
                Ls_Msg = Ls_Msg & "償還払支給決定者一覧表　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_221) & "件" & vbCrLf
            End If
            '償還払い不支給決定者一覧表
            If cnvDensoKanriXML.Result_222 <> "" And cnvDensoKanriXML.Result_222 <> "00000" Then
                Ls_Msg = Ls_Msg & "償還払不支給決定者一覧表　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_222) & "件" & vbCrLf
            End If
            '振込依頼書（償還）
            If cnvDensoKanriXML.Result_231 <> "" And cnvDensoKanriXML.Result_231 <> "00000" Then
                Ls_Msg = Ls_Msg & "振込依頼書 (償還）　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_231) & "件" & vbCrLf
            End If
            '介護給付費通知一覧表
            If cnvDensoKanriXML.Result_321 <> "" And cnvDensoKanriXML.Result_321 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護給付費通知一覧表　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_321) & "件" & vbCrLf
            End If
            '高額介護サービス費給付対象者一覧表
            If cnvDensoKanriXML.Result_331 <> "" And cnvDensoKanriXML.Result_331 <> "00000" Then
                Ls_Msg = Ls_Msg & "高額介護サービス費給付対象者一覧表　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_331) & "件" & vbCrLf
            End If
            '高額介護サービス費支給決定者一覧表
            If cnvDensoKanriXML.Result_351 <> "" And cnvDensoKanriXML.Result_351 <> "00000" Then
                Ls_Msg = Ls_Msg & "高額介護サービス費支給（不支給）決定者一覧表　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_351) & "件" & vbCrLf
            End If
            '振込依頼書（高額）
            If cnvDensoKanriXML.Result_361 <> "" And cnvDensoKanriXML.Result_361 <> "00000" Then
                Ls_Msg = Ls_Msg & "振込依頼書 (高額）　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_361) & "件" & vbCrLf
            End If
            '振込者情報ファイルまたは振込不能者等情報ファイル登録一覧表
            If cnvDensoKanriXML.Result_393 <> "" And cnvDensoKanriXML.Result_393 <> "00000" Then
                Ls_Msg = Ls_Msg & "振込者一覧表　　　　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_393) & "件" & vbCrLf
            End If
            '振込不能者一覧表
            If cnvDensoKanriXML.Result_394 <> "" And cnvDensoKanriXML.Result_394 <> "00000" Then
                Ls_Msg = Ls_Msg & "振込不能者一覧表　　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_394) & "件" & vbCrLf
            End If
            '主治医意見書料支払一覧表
            If cnvDensoKanriXML.Result_3A1 <> "" And cnvDensoKanriXML.Result_3A1 <> "00000" Then
                Ls_Msg = Ls_Msg & "主治医意見書料支払一覧表　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_3A1) & "件" & vbCrLf
            End If
            '共同処理用保険者情報更新結果情報
            If cnvDensoKanriXML.Result_5A3 <> "" And cnvDensoKanriXML.Result_5A3 <> "00000" Then
                ' Field names mixing letters and digits (5A3, 5A4, 5C3, 5C4) follow the same
                ' string rule as the numeric ones.
                Ls_Msg = Ls_Msg & "共同処理用保険者情報更新結果　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_5A3) & "件" & vbCrLf
            End If
            '共同処理用保険者情報
            If cnvDensoKanriXML.Result_5A4 <> "" And cnvDensoKanriXML.Result_5A4 <> "00000" Then
                Ls_Msg = Ls_Msg & "共同処理用保険者情報　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_5A4) & "件" & vbCrLf
            End If
            '共同処理用受給者情報更新結果情報
            If cnvDensoKanriXML.Result_5C3 <> "" And cnvDensoKanriXML.Result_5C3 <> "00000" Then
                Ls_Msg = Ls_Msg & "共同処理用受給者情報更新結果　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_5C3) & "件" & vbCrLf
            End If
            '共同処理用受給者情報
            If cnvDensoKanriXML.Result_5C4 <> "" And cnvDensoKanriXML.Result_5C4 <> "00000" Then
                Ls_Msg = Ls_Msg & "共同処理用受給者情報　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_5C4) & "件" & vbCrLf
            End If
            '被保険者証作成一覧表
            If cnvDensoKanriXML.Result_421 <> "" And cnvDensoKanriXML.Result_421 <> "00000" Then
                Ls_Msg = Ls_Msg & "被保険者証作成一覧表　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_421) & "件" & vbCrLf
            End If
            '被保険者証作成情報エラーリスト
            If cnvDensoKanriXML.Result_431 <> "" And cnvDensoKanriXML.Result_431 <> "00000" Then
                Ls_Msg = Ls_Msg & "被保険者証作成情報エラーリスト　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_431) & "件" & vbCrLf
            End If
            '保険料納付通知書等作成一覧表 (普通徴収者）
            If cnvDensoKanriXML.Result_451 <> "" And cnvDensoKanriXML.Result_451 <> "00000" Then
                ' Results 451 and 452 are two separate lists, one per collection method, and each
                ' has its own count line.
                Ls_Msg = Ls_Msg & "保険料納付通知書等作成一覧表 (普通徴収者）　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_451) & "件" & vbCrLf
            End If
            '保険料納付通知書等作成一覧表 (特別徴収者）
            If cnvDensoKanriXML.Result_452 <> "" And cnvDensoKanriXML.Result_452 <> "00000" Then
                Ls_Msg = Ls_Msg & "保険料納付通知書等作成一覧表 (特別徴収者）　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_452) & "件" & vbCrLf
            End If
            '第１号被保険者保険料徴収情報エラーリスト
            If cnvDensoKanriXML.Result_432 <> "" And cnvDensoKanriXML.Result_432 <> "00000" Then
                Ls_Msg = Ls_Msg & "第１号被保険者保険料徴収情報エラーリスト　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_432) & "件" & vbCrLf
            End If
            '保険者保有給付実績更新結果
            If cnvDensoKanriXML.Result_114 <> "" And cnvDensoKanriXML.Result_114 <> "00000" Then
                ' The insurer list ends with 114 and then 111, so the benefit-record count is last
                ' for H records but first for F records.
                Ls_Msg = Ls_Msg & "保険者保有給付実績更新結果　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_114) & "件" & vbCrLf
            End If
            '給付実績情報
            If cnvDensoKanriXML.Result_111 <> "" And cnvDensoKanriXML.Result_111 <> "00000" Then
                Ls_Msg = Ls_Msg & "給付実績情報　　　　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_111) & "件" & vbCrLf
            End If
        End If

        ' Public-expense block. It reuses fields 111, 112 and 121 from the insurer list, then adds
        ' the 6xx notices for the public-expense payer.
        If Mid(cmbJigyosyo.Text, 1, 1) = "F" Then
            '給付実績情報
            If cnvDensoKanriXML.Result_111 <> "" And cnvDensoKanriXML.Result_111 <> "00000" Then
                ' This first F check assigns, and Ls_Msg is still empty at this point, so no text
                ' is lost.
                Ls_Msg = "給付実績情報　　　　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_111) & "件" & vbCrLf
            End If
            '給付管理票情報
            If cnvDensoKanriXML.Result_112 <> "" And cnvDensoKanriXML.Result_112 <> "00000" Then
                Ls_Msg = Ls_Msg & "給付管理票情報　　　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_112) & "件" & vbCrLf
            End If
            '介護給付費資格照合表情報
            If cnvDensoKanriXML.Result_121 <> "" And cnvDensoKanriXML.Result_121 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護給付費資格照合表情報　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_121) & "件" & vbCrLf
            End If
            '介護給付費等請求額通知書情報（公費負担者分）
            If cnvDensoKanriXML.Result_631 <> "" And cnvDensoKanriXML.Result_631 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護給付費等請求額通知書情報（公費負担者分）　　　"
                ' Results 631 and 641 are a billing notice and a per-recipient list. Each appears
                ' only when its own count field qualifies.
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_631) & "件" & vbCrLf
            End If
            '介護給付費公費受給者別一覧表情報
            If cnvDensoKanriXML.Result_641 <> "" And cnvDensoKanriXML.Result_641 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護給付費公費受給者別一覧表情報　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_641) & "件" & vbCrLf
            End If
            '介護給付費過誤決定通知書情報（公費負担者分）
            If cnvDensoKanriXML.Result_651 <> "" And cnvDensoKanriXML.Result_651 <> "00000" Then
                Ls_Msg = Ls_Msg & "介護給付費過誤決定通知書情報（公費負担者分）　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_651) & "件" & vbCrLf
            End If
            '介護給付費再審査決定通知書情報（公費負担者分）
            If cnvDensoKanriXML.Result_652 <> "" And cnvDensoKanriXML.Result_652 <> "00000" Then
                ' Result 652 is the last F check. An F record can therefore produce at most seven
                ' lines.
                Ls_Msg = Ls_Msg & "介護給付費再審査決定通知書情報（公費負担者分）　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_652) & "件" & vbCrLf
            End If
        End If

        ' Service-office block with only two documents. Any first letter other than J, H, F or K
        ' matches no block, and the placeholder stays.
        If Mid(cmbJigyosyo.Text, 1, 1) = "K" Then
            '介護サービス事業所台帳情報の場合
            '事業所情報更新結果情報
            If cnvDensoKanriXML.Result_523 <> "" And cnvDensoKanriXML.Result_523 <> "00000" Then
                ' This first K check assigns, so with no qualifying documents the whole message
                ' stays empty.
                Ls_Msg = "事業所情報更新結果情報　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_523) & "件" & vbCrLf
            End If
            '事業所台帳情報
            If cnvDensoKanriXML.Result_524 <> "" And cnvDensoKanriXML.Result_524 <> "00000" Then
                ' Result 524 is the last field read. After this, Ls_Msg holds every line this
                ' method will show.
                Ls_Msg = Ls_Msg & "事業所台帳情報　　　　　　　　　　　　　　　　　　"
                Ls_Msg = Ls_Msg & FormatLine(cnvDensoKanriXML.Result_524) & "件" & vbCrLf
            End If
        End If

        ' Only the reference is released. Everything needed from the record is already copied into
        ' Ls_Msg.
        cnvDensoKanriXML = Nothing
        ' This replaces the placeholder set at the top only when a line was added.
        If Ls_Msg <> "" Then txt_Guide.Text = Ls_Msg

    End Sub

End Class
