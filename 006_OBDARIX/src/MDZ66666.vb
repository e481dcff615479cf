''' <summary>
''' Checks and extracts zip attachments through DALVERO.ArchiveDao, waiting on each archive call's
''' Result. ZipCheck fills the caller's list with the entry names and picks which extension to use,
''' with PDF taking precedence over XCP. ZipUnzip extracts into a folder and then deletes the zip.
''' The two functions share no state.
''' </summary>
Public Module MDZ66666

#Region "取込EDI情報データ登録・更新処理"
    ''' <summary>
    ''' ZIPチェック処理
    ''' </summary>
    ''' <param name="get_AttachFile">zipファイル名（フルパス）</param>
    ''' <param name="set_ziplist">(OUT)解凍ファイル名リスト</param>
    ''' <param name="set_zipExt">(OUT)設定拡張子名（"xcp"、"pdf"など）</param>
    ''' <returns>True:OK、False:NG</returns>
    ''' <remarks></remarks>
    Public Function ZipCheck(get_AttachFile As String, ByVal set_ziplist As List(Of String), ByRef set_zipExt As String) As Boolean

        Dim dao As New DALVERO.ArchiveDao

        'zipファイルの解凍（チェック用）
        Dim EndResult As Boolean = dao.UnzipList(get_AttachFile, set_ziplist).Result
        ' On a failed listing, set_zipExt keeps whatever value the caller passed in.
        If EndResult = False Then
            ZipCheck = False
        Else
            'zip内のファイル拡張子のチェック（xcp → pdf）
            set_zipExt = ""
            ' A .xcp match keeps scanning but a .pdf match stops the loop, so .pdf wins in any
            ' order: {a.xcp, b.pdf} gives ".pdf". If neither is found the result stays "". The
            ' extension keeps its dot and the entry's own casing, e.g. ".PDF".
            For i As Integer = 0 To set_ziplist.Count - 1
                Dim chkExt As String = System.IO.Path.GetExtension(set_ziplist(i))
                If String.Compare(chkExt, ".xcp", True) = 0 Then
                    set_zipExt = chkExt
                ElseIf String.Compare(chkExt, ".pdf", True) = 0 Then
                    set_zipExt = chkExt
                    Exit For
                End If
            Next i

            ZipCheck = True
        End If
    End Function

#End Region

#Region "添付ファイル解凍処理"
    ''' <summary>
    ''' ZIP解凍処理
    ''' </summary>
    ''' <param name="s_AttachFile">zipファイル名（フルパス）</param>
    ''' <param name="s_AttachPath">解凍フォルダパス</param>
    ''' <returns>True:OK、False:NG</returns>
    ''' <remarks></remarks>
    Public Function ZipUnzip(ByVal s_AttachFile As String, ByVal s_AttachPath As String) As Boolean
        Dim dao As New DALVERO.ArchiveDao

        ' A missing zip is reported as success, not failure.
        If System.IO.File.Exists(s_AttachFile) = False Then
            ZipUnzip = True
            Exit Function
        End If

        'ファイル解凍
        Dim EndResult As Boolean = dao.Unzip(s_AttachFile, s_AttachPath).Result
        If EndResult = False Then
            ZipUnzip = False
            Exit Function
        Else
            '解凍処理終了後、Zipファイルは削除する
            Try
                ' If the delete fails the result is False, even though the files were already
                ' extracted.
                System.IO.File.Delete(s_AttachFile)
                ZipUnzip = True
            Catch ex As Exception

                ZipUnzip = False
            End Try
        End If
    End Function

#End Region

End Module
