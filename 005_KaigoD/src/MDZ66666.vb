' Lists a downloaded zip archive's entries to pick the attachment extension to use, and extracts
' an archive into its own folder and then deletes it. Both functions hand the archive work to
' ArchiveDao and return False instead of throwing.
Option Explicit On
Option Strict On

Imports DALVERO
Imports KDS_DL_RESULTINFO

Public Module MDZ66666

    ''' <summary>
    ''' Zipチェック処理。
    ''' </summary>
    ''' <param name="get_AttachFile">ダウンロードファイルパス</param>
    ''' <param name="set_ziplist">ファイルリスト</param>
    ''' <param name="set_zipExt">拡張子</param>
    ''' <returns>Boolean</returns>
    Public Function ZipCheck(ByVal get_AttachFile As String, _
                             ByVal set_ziplist As List(Of String), _
                             ByRef set_zipExt As String) As Boolean

        '---アーカイブDAO
        Dim AdDao As New ArchiveDao

        '---レスポンス用
        Dim resEntity As New DataSourceResultInfoEntity

        '----操作対象ファイルのファイル一覧を取得
        resEntity = AdDao.UnzipList(get_AttachFile, set_ziplist)

        ' If the listing fails, set_zipExt is returned unchanged, so callers should not read it.
        If (Not resEntity.Result) Then

            '----返却
            Return False
        End If

        '----戻り値初期化
        set_zipExt = ""

        '----Zipファイル内に添付ファイルが入っている場合

        For ZipIdx As Integer = 0 To set_ziplist.Count - 1

            Dim extnsn As String = IO.Path.GetExtension(set_ziplist.Item(ZipIdx))

            ' The match ignores case, and set_zipExt keeps the entry's own casing, e.g. ".PDF".
            If (String.Compare(extnsn, ".xcp", True) = 0) Then
                ' An .xcp match keeps scanning, so a later .pdf wins: {"a.xcp","b.pdf"} gives
                ' ".pdf", {"a.xcp"} gives ".xcp", and neither gives "".
                set_zipExt = extnsn
            ElseIf (String.Compare(extnsn, ".pdf", True) = 0) Then
                '----pdf
                set_zipExt = extnsn
                '---pdfがあればこれに切り替えてほしい
                Exit For
            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Zip解凍処理
    ''' </summary>
    Public Function ZipUnzip(ByVal s_AttachFile As String, ByVal s_AttachPath As String) As Boolean

        '---アーカイブDAO
        Dim AdDao As New ArchiveDao

        '---レスポンス用
        Dim resEntity As New DataSourceResultInfoEntity

        '----ディレクトリ取得
        Dim dirName As String = IO.Path.GetDirectoryName(s_AttachFile)

        '----zip解凍前にファイルがなければ終了
        If (Not IO.File.Exists(s_AttachFile)) Then
            ' A missing archive counts as success, not as an error.
            Return True
        End If

        '----解凍
        resEntity = AdDao.Unzip(s_AttachFile, dirName)
        If (Not resEntity.Result) Then

            '----返却
            Return False
        End If

        Try
            ' The delete runs only after a successful extraction. If it throws, False is returned
            ' even though the files are already extracted.
            IO.File.Delete(s_AttachFile)
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

End Module
