' Shows the files attached to the current item in a list so the user can open one, save it under a
' new name, or save it unpacked into a chosen folder. Load fills the list from Gary_AttachFile;
' for entries whose folder contains "ContactpAttach", it unzips the archive and lists that
' folder's files instead. The click, key and mouse handlers keep one row selected and enable
' buttons by its extension. The save buttons pass their result only through shared variables
' (Gs_*, Gb_LZH_F) and then close the form.
Option Explicit On

Imports KDS_DL_COMMON

Imports System.IO

Partial Public Class FDA01002

#Region "フォーム パラメタクラス"
#End Region

#Region "変数"

    ''' <summary>
    ''' Index of the last selected row, saved by the button-state routines so MouseUp can restore
    ''' it.
    ''' </summary>
    Dim iSel As Integer

#End Region

#Region "定数"

    Dim pr_szDefaultPath As String
    Const BIF_RETURNONLYFSDIRS = 1                    'ディレクトリのみ返すフラグ
    ''' <summary>
    ''' Folder-browse info block; here it is only filled in inside ShowSelectFolderDialog.
    ''' </summary>
    Private Structure srtBrowseInfo
        Public hWnd As Integer       'ダイアログの親のハンドル
        Public pidlRoot As Integer   'ルート位置を示すID
        Public szDisplayName As String 'フォルダ名の返される場所
        Public szTitle As String ' ツリービュー上部に表示されるテキスト
        Public lnFlags As Integer    '返されるアイテムの種類を示すフラグ
        Public lnPFunc As Integer    '値を受け取るコールバック関数アドレス
        Public lParam As Integer ' コールバック関数に渡される値
        Public lnImage As Integer    'イメージリストのインデックスが返される
    End Structure

#End Region

#Region "フォームロード"

    ''' <summary>
    ''' フォームロード
    ''' </summary>
    Private Sub FDA01002_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '-----------------------------------------------------------------------
        'Const
        '-----------------------------------------------------------------------
        Dim lp_Cm As New CommonManager   '共通クラス

        ' Short counter used both as the array index in the loop and as the list-item index after
        ' it; CShort below overflows past 32,767 items.
        Dim wk_Long As Short           '汎用カウンタ

        ' Set by FilePathNameGet on each pass; after the loop it still holds the last entry's
        ' folder, which decides whether the unzipped folder is listed and whether 開く starts
        ' disabled.
        Dim lpFilePath As String = ""  '名称編集用
        Dim lpFileName As String = ""  '名称編集用

        '-----------------------------------------------------------------------
        '初期化
        '-----------------------------------------------------------------------

        lsvSaveFile.Clear()        'ビュー表示クリア
        lsvSaveFile.Columns.Clear()

        '列幅設定
        lsvSaveFile.Columns.Add("ファイル名称")
        ' The column takes 80% of the list width, e.g. a 500-pixel list gives a 400-pixel column.
        ' The loop then visits indexes 0 through UBound−1, so the entry at the upper bound itself
        ' is not listed.
        lsvSaveFile.Columns(0).Width = CInt(lsvSaveFile.Width * 80 / 100)

        'ファイル名称取得
        '
        For wk_Long = 0 To UBound(Gary_AttachFile) - 1

            'ファイルパスから名称とフォルダ名を取得する
            lp_Cm.FilePathNameGet(Gary_AttachFile(wk_Long), lpFilePath, lpFileName)

            ' zip解凍して一覧表示
            If lpFilePath.IndexOf("ContactpAttach") <> -1 Then

                ' フォルダ名にContactpAttachを含んでいる場合

                ' 印刷物は.zip解凍後、表示。
                If String.Compare(Path.GetExtension(lpFileName), ".zip", True) = 0 Then
                    '解凍前ファイルに対してZIPファイルチェック

                    Dim res_list As New List(Of String)
                    ' ZipCheck fills this with a value compared to ".pdf" below; only that case is
                    ' extracted, and other valid archives are passed over silently.
                    Dim a_filename As String = ""

                    If ZipCheck(Gary_AttachFile(wk_Long), res_list, a_filename) = True Then
                        'フォーマット正常
                        If String.Compare(a_filename, ".pdf", True) = 0 Then

                            ' Extracts into the archive's own folder, so the extracted files are
                            ' picked up by Directory.GetFiles after the loop.
                            Dim result As Boolean = ZipUnzip(Gary_AttachFile(wk_Long), lpFilePath)

                            If result = False Then

                                ' Failure only shows a message; the loop goes on with the next
                                ' file.
                                GFnc_Message("ED9915", "ファイルの解凍に失敗しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)

                            End If

                        End If
                    Else
                        '異常
                        GFnc_Message("ED9915", "ファイルの解凍に失敗しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)

                    End If

                End If

            Else
                ' 印刷物以外は従来の処理

                lsvSaveFile.Items.Add(lpFileName)
                lsvSaveFile.Items(wk_Long).SubItems.Add("")
                ' The full path kept in Tag is what both save buttons hand on as the source path.
                lsvSaveFile.Items(wk_Long).Tag = Gary_AttachFile(wk_Long)

            End If

        Next

        ' zip解凍後の添付ファイル一覧を取得
        If lpFilePath.IndexOf("ContactpAttach") <> -1 Then
            ' Lists every top-level file in that folder, not only the extracted ones.
            For Each res_filepath As String In Directory.GetFiles(lpFilePath)
                ' The current count is the index the next Add will get, so SubItems and Tag land
                ' on the new item.
                wk_Long = CShort(lsvSaveFile.Items.Count)
                lsvSaveFile.Items.Add(Path.GetFileName(res_filepath))
                lsvSaveFile.Items(wk_Long).SubItems.Add("")
                lsvSaveFile.Items(wk_Long).Tag = res_filepath

                wk_Long += 1
            Next
        End If


        ' 開く starts enabled; it is turned off below for unzipped attachments, and in print mode
        ' Lsub_Set_cmdPdf can turn it back on.
        cmdOpen.Enabled = True

        If lpFilePath.IndexOf("ContactpAttach") <> -1 Then
            '印刷物の場合、ファイル開くボタンは非活性
            cmdOpen.Enabled = False

        End If

        ' カーソル設定
        lsvSaveFile.Items(0).Selected = True

        ' 「解凍後保存」ボタン制御
        Call Lsub_Set_cmdLzh()

        ' Lsub_Set_cmdLzh above reads SelectedItems(0), which relies on item 0 having been
        ' selected; an empty list makes Items(0) throw.
        If FDA01001.lsvInfo.Items.Count > 0 Then
            ' Only when FDA01001's selected row reads "印刷" does the 開く state follow the pdf
            ' extension.
            If FDA01001.lsvInfo.SelectedItems.Item(0).Text = "印刷" Then
                ' 結果印刷の場合のみ
                ' pdfであればファイルを開く処理を行う
                ' 「開く」ボタン制御
                Call Lsub_Set_cmdPdf()
            End If
        End If

    End Sub

#End Region

#Region "「解凍後保存」ボタン制御"
    ''' <summary>
    ''' Besides setting cmdLzh, records the selected index in iSel. The check uses the name's last
    ''' three characters, lower-cased: "DATA.ZIP" gives "zip", so the button is enabled.
    ''' </summary>
    Private Sub Lsub_Set_cmdLzh()

        iSel = lsvSaveFile.SelectedItems(0).Index

        ' 選択ファイル名が'lzh or zip'であれば活性、それ以外なら非活性
        If Microsoft.VisualBasic.Right(lsvSaveFile.SelectedItems(0).Text, 3).ToLower = "lzh" OrElse
           Microsoft.VisualBasic.Right(lsvSaveFile.SelectedItems(0).Text, 3).ToLower = "zip" Then
            cmdLzh.Enabled = True
        Else
            cmdLzh.Enabled = False
        End If

    End Sub
#End Region

#Region "「開く」ボタン制御"
    ''' <summary>
    ''' Same pattern as Lsub_Set_cmdLzh but for cmdOpen: "result.PDF" gives "pdf" and enables it.
    ''' </summary>
    Private Sub Lsub_Set_cmdPdf()

        iSel = lsvSaveFile.SelectedItems(0).Index

        ' 選択ファイル名が'pdf'であればファイルを開く
        If Microsoft.VisualBasic.Right(lsvSaveFile.SelectedItems(0).Text, 3).ToLower = "pdf" Then
            cmdOpen.Enabled = True
        Else
            cmdOpen.Enabled = False
        End If

    End Sub

#End Region

#Region "ファイルビュークリック"
    Private Sub lsvSaveFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvSaveFile.Click

        ' 「解凍後保存」ボタン制御
        Call Lsub_Set_cmdLzh()

        If FDA01001.lsvInfo.Items.Count > 0 Then
            If FDA01001.lsvInfo.SelectedItems.Item(0).Text = "印刷" Then
                ' 結果印刷の場合のみ
                ' 「開く」ボタン制御
                Call Lsub_Set_cmdPdf()
            End If
        End If

    End Sub
#End Region

#Region "ファイルビューダブルクリック"
    ''' <summary>
    ''' Opens the selected file whether or not cmdOpen is enabled.
    ''' </summary>
    Private Sub lsvSaveFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lsvSaveFile.DoubleClick

        'ファイルオープン
        If Not (Lfnc_FileOpen()) Then
            'エラー
            '40020:ファイルオープン失敗
            Lsub_Err()
        End If

    End Sub
#End Region

#Region "ファイルビューキーアップ"
    ''' <summary>
    ''' Keeps the button states in step when the selection moves by keyboard.
    ''' </summary>
    Private Sub lsvSaveFile_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lsvSaveFile.KeyUp

        ' 「解凍後保存」ボタン制御
        Call Lsub_Set_cmdLzh()

        If FDA01001.lsvInfo.Items.Count > 0 Then
            If FDA01001.lsvInfo.SelectedItems.Item(0).Text = "印刷" Then
                ' 結果印刷の場合のみ
                ' 「開く」ボタン制御
                Call Lsub_Set_cmdPdf()
            End If
        End If

    End Sub
#End Region

#Region "ファイルビューマウスアップ"
    ''' <summary>
    ''' A click on empty space clears the selection; putting iSel back keeps SelectedItems(0) valid
    ''' for the other handlers.
    ''' </summary>
    Private Sub lsvSaveFile_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lsvSaveFile.MouseUp

        ' 選択が外れた場合は直前の選択行を再選択
        If lsvSaveFile.SelectedItems.Count = 0 AndAlso lsvSaveFile.Items.Count > 0 Then
            lsvSaveFile.Items(iSel).Selected = True
            lsvSaveFile.Items(iSel).Focused = True
        End If

    End Sub
#End Region

#Region "「開く」ボタンクリック"
    Private Sub cmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen.Click
        'ファイルオープン
        If Not (Lfnc_FileOpen()) Then
            'エラー
            '40020:ファイルオープン失敗
            Lsub_Err()
        End If
    End Sub
#End Region

#Region "ファイルオープン"
    ''' <summary>
    ''' ファイルオープン
    ''' </summary>
    ''' <returns >True:成功, False:失敗</returns>
    Private Function Lfnc_FileOpen() As Boolean

        '-----------------------------------------------------------------------
        'Const
        '-----------------------------------------------------------------------
        Dim lp_Cm As New CommonManager   '共通クラス

        ' Taken from Gary_AttachFile(0), so the folder passed on is the first attachment's, not
        ' the selected item's Tag.
        Dim lpFilePath As String = ""  '名称編集用
        Dim lpFileName As String = ""  '名称編集用

        '-----------------------------------------------------------------------
        '処理
        '-----------------------------------------------------------------------

        '*** ファイルオープン開始 ***

        On Error GoTo ErrorHandler

        'ファイル名称取得
        lp_Cm.FilePathNameGet(Gary_AttachFile(0), lpFilePath, lpFileName)

        ' ファイルオープン
        ' 作成先パスを渡す
        Dim vFDA01002Manager As New Kaigo_D.FDA01002Manager
        With vFDA01002Manager
            ' Passes the selected item's displayed name together with that folder.
            .Gsub_ShellExecute(lsvSaveFile.SelectedItems(0).Text, lpFilePath)
        End With

        Lfnc_FileOpen = True
        Exit Function


' Any error, including no selected row, lands here and the function returns False, its default
' value, so the caller shows ED9902.
ErrorHandler:

        Dim ErrorCode As Integer = Err.Number
        '40020:ファイルオープン失敗
        Exit Function

    End Function
#End Region

#Region "「保存」ボタンクリック"
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        Dim objLcDir As New SaveFileDialog


        '-----------------------------------------------------------------------
        '*** フォルダチェック開始 ***
        '-----------------------------------------------------------------------

        On Error GoTo ErrorHandler


        '保存フォルダー取得
        With objLcDir
            'デフォルトのパスを設定
            .InitialDirectory = Application.StartupPath & "\..\Document"
            .Filter = "すべてのファイル (*.*)|*.*"
            .FilterIndex = 2
            '元ファイル名
            .FileName = lsvSaveFile.SelectedItems(0).Text
            'Public変数に設定する
            Gs_Save_File_OLD = .FileName
            ' Keeps the full source path from Tag; the suggested name above is stored as the old
            ' name.
            Gs_File_Path_OLD = CStr(lsvSaveFile.SelectedItems(0).Tag)

            ' Anything but Cancel counts as confirmed; on Cancel the form stays open.
            If .ShowDialog() <> DialogResult.Cancel Then
                ' FileName now holds the full path the user chose.
                Gs_Save_File_NEW = .FileName         '新ファイル名
                Close()
            End If
        End With


' Also reached at the normal end of the routine, since no Exit Sub precedes it; it only reads
' Err.Number.
ErrorHandler:

        Dim ErrorCode As Integer = Err.Number

        '-----------------------------------------------------------------------


    End Sub
#End Region

#Region "「解凍後保存」ボタンクリック"
    Private Sub cmdLzh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLzh.Click

        '-----------------------------------------------------------------------
        '*** フォルダチェック開始 ***
        '-----------------------------------------------------------------------

        'フォルダー取得
        Gs_Save_Path_LZH = ShowSelectFolderDialog(Me.Handle.ToInt32, "保存するフォルダーを選択してください。", "デスクトップ")        'Public変数に設定する

        ' An empty string means the folder dialog was cancelled; the form then stays open and no
        ' variables are set.
        If Gs_Save_Path_LZH <> "" Then
            Gs_Save_File_LZH = lsvSaveFile.SelectedItems.Item(0).Text   'Public変数に設定する
            Gs_File_Path_OLD = CStr(lsvSaveFile.SelectedItems(0).Tag)
            ' Flag marking that the unpack-and-save path was chosen rather than the plain save.
            Gb_LZH_F = True             'LZHファイル保存
            Close()
        End If

    End Sub
#End Region

#Region "ファイル保存先 パス選択"
    ''' <summary>
    ''' ファイル保存先 パス選択
    ''' </summary>
    Public Function ShowSelectFolderDialog( _
                        ByVal hWnd As Integer, _
                        ByVal szPrompt As String, _
                        ByVal szDefaultPath As String) As String

        Dim szBrowseInfo As srtBrowseInfo
        Dim SelectFolder As New FolderBrowserDialog
        ' Left empty unless the user presses OK, which cmdLzh_Click tests.
        ShowSelectFolderDialog = ""

        pr_szDefaultPath = szDefaultPath

        With szBrowseInfo
            .hWnd = hWnd      '親ウィンドウのハンドルを取得
            .pidlRoot = 0       'ルートをデスクトップに取得
            .szTitle = szPrompt   'ビュー上部のテキストを設定
            .lnFlags = BIF_RETURNONLYFSDIRS ' ディレクトリのみ返す
        End With

        With SelectFolder
            ' The user can only pick an existing folder.
            .ShowNewFolderButton = False

            ' The dialog starts at the desktop, the default the caller names (デスクトップ).
            .SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            .Description = szPrompt
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                ShowSelectFolderDialog = SelectFolder.SelectedPath
            End If
        End With

    End Function

#End Region

#Region "「キャンセル」ボタンクリック"
    ''' <summary>
    ''' Closes without setting any of the shared save variables.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub
#End Region

#Region "エラー発生時の処理"
    Private Sub Lsub_Err()

        ' Shown by both open paths when Lfnc_FileOpen returns False.
        GFnc_Message("ED9902", "ファイルのオープンに失敗しました。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)

    End Sub

#End Region

End Class
