' Wraps the Ionic.Zip library to create a zip from a directory, extract a zip, test whether a file
' is a zip, and list a zip's entry names, with each public method returning a result entity
' instead of throwing. Every public method starts the result as False, sets it True only after the
' library call finishes, and on an exception fills an error code and a message that includes
' ex.ToString(). The catch blocks then route the exception by the software kind from SoftSbtGet:
' kinds 1 and 2 go to OutputLog, and any other kind goes to GFnc_MessageFromDLL. Creating and
' reading both use Encoding.Default for entry names, so archives made here list and extract with
' the same names.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Ionic.Zip

''' <summary>
''' アーカイブ（圧縮）制御クラス
''' </summary>
Public Class ArchiveDao

    ''' <summary>
    ''' Zipファイル作成処理
    ''' </summary>
    ''' <param name="sSrcPath">対象ディレクトリパス</param>
    ''' <param name="sDestPath">生成Zipファイルパス</param>
    ''' <returns>結果情報</returns>
    Public Function Packzip(ByVal sSrcPath As String, ByVal sDestPath As String) As KDS_DL_RESULTINFO.DataSourceResultInfoEntity

        '結果情報クラス
        Dim rsltEnt As New KDS_DL_RESULTINFO.DataSourceResultInfoEntity
        ' Starts as failure, so every path through the Catch block returns Result = False without
        ' setting it again.
        rsltEnt.Result = False

        '共通クラス
        Dim cmCmn As New KDS_DL_COMMON.CommonManager

        '共通ログ処理クラス
        Dim comLogDao As New KDS_DL_COMMONLOG.CommonLogManager '2021/11/05 追加

        Try

            '処理開始
            Using zip As New ZipFile(System.Text.Encoding.Default)
                'ZIPに追加して圧縮ファイルの作成
                zip.AddDirectory(sSrcPath)
                ' The Using block disposes the ZipFile after Save, so the archive handle is
                ' released even when Save throws and control moves to the Catch.
                zip.Save(sDestPath)
            End Using

            '処理結果
            rsltEnt.Result = True
            Return rsltEnt

        Catch ex As Exception
            '【ZipError】品質への影響は低い為、OSログ出力は行わない

            '結果情報設定
            rsltEnt.ErrorCode = "EC9991"
            rsltEnt.ErrorMessage = "アプリケーションでエラーが発生しました。" & vbNewLine &
                                   "伝送通信ソフトを終了し、再度実施してください。" & vbNewLine & vbNewLine & ex.ToString()

            'ソフト種類取得
            Select Case cmCmn.SoftSbtGet()
                ' SoftSbtGet decides where the error goes. Values 1 and 2 are passed straight to
                ' OutputLog as its first argument, and any other value falls to the message call
                ' below, so a new kind must be added here to be logged.
                Case 1 '2021/11/05 変更
                    'KDSログ出力 2021/11/05 処理追加
                    comLogDao.OutputLog(1, ex, "")
                Case 2 '2021/11/05 変更
                    'MDSログ出力 2021/11/05 処理追加
                    comLogDao.OutputLog(2, ex, "")
                Case Else
                    ' The text passed here is the same text stored in ErrorMessage, with the
                    ' exception detail appended.
                    Call MDZ99999.GFnc_MessageFromDLL("EC9991", "アプリケーションでエラーが発生しました。" & vbNewLine &
                                                      "伝送通信ソフトを終了し、再度実施してください。" & vbNewLine & vbNewLine & ex.ToString(), MessageBoxDefaultButton.Button1)
            End Select

            '処理結果
            Return rsltEnt

        End Try

    End Function

    ''' <summary>
    ''' Zipファイル解凍処理
    ''' </summary>
    ''' <param name="sSrcPath">Zipファイルパス</param>
    ''' <param name="sDestPath">解凍対象ディレクトリパス</param>
    ''' <returns>結果情報</returns>
    Public Function Unzip(ByVal sSrcPath As String, ByVal sDestPath As String) As KDS_DL_RESULTINFO.DataSourceResultInfoEntity

        'ZipEntryリード用
        Dim readOpti As New ReadOptions

        '結果情報クラス
        Dim rsltEnt As New KDS_DL_RESULTINFO.DataSourceResultInfoEntity
        rsltEnt.Result = False

        '共通クラス
        Dim cmCmn As New KDS_DL_COMMON.CommonManager

        '共通ログ処理クラス
        Dim comLogDao As New KDS_DL_COMMONLOG.CommonLogManager '2021/11/05 追加

        Try

            '文字エンコード設定
            readOpti.Encoding = Encoding.Default

            '処理開始
            Using zip As ZipFile = ZipFile.Read(sSrcPath, readOpti)
                '解凍先ディレクトリ外を指すエントリの確認
                Dim sDestFull As String = Path.GetFullPath(If(String.IsNullOrEmpty(sDestPath), ".", sDestPath))
                ' All entries are checked before any is extracted, so a single entry resolving
                ' outside the destination aborts the whole call with nothing written.
                For Each Entry As ZipEntry In zip
                    If Not IsInsideFolder(sDestFull, Entry.FileName) Then
                        Throw New InvalidDataException("Zip entry is outside the destination folder: " & Entry.FileName)
                    End If
                Next
                For Each Entry As ZipEntry In zip
                    ' Existing files at the target are replaced without a prompt.
                    Entry.Extract(sDestPath, ExtractExistingFileAction.OverwriteSilently)
                Next
                rsltEnt.Result = True
                ' Returning inside Using still disposes the archive before the caller receives the
                ' result.
                Return rsltEnt
            End Using

        Catch ex As Exception
            '【ZipError】品質への影響は低い為、OSログ出力は行わない

            '結果情報設定
            rsltEnt.ErrorCode = "EC9915"
            rsltEnt.ErrorMessage = "ファイルの解凍に失敗しました。" & vbNewLine &
                                   "伝送通信ソフトを終了し、再度実施してください。" & vbNewLine & vbNewLine & ex.ToString()

            'ソフト種類取得
            Select Case cmCmn.SoftSbtGet()
                Case 1 '2021/11/05 変更
                    'KDSログ出力 2021/11/05 処理追加
                    comLogDao.OutputLog(1, ex, "")
                Case 2 '2021/11/05 変更
                    'MDSログ出力 2021/11/05 処理追加
                    comLogDao.OutputLog(2, ex, "")
                Case Else
                    Call MDZ99999.GFnc_MessageFromDLL("EC9991", "アプリケーションでエラーが発生しました。" & vbNewLine &
                                                      "伝送通信ソフトを終了し、再度実施してください。" & vbNewLine & vbNewLine & ex.ToString(), MessageBoxDefaultButton.Button1)
            End Select

            '処理結果
            Return rsltEnt

        End Try

    End Function

    ''' <summary>
    ''' エントリ名が基準ディレクトリ内に収まるかどうかの判定
    ''' </summary>
    ''' <param name="sBaseFull">基準ディレクトリフルパス</param>
    ''' <param name="sEntryName">エントリ名</param>
    ''' <returns>判定結果</returns>
    Private Shared Function IsInsideFolder(ByVal sBaseFull As String, ByVal sEntryName As String) As Boolean
        ' The trailing separator makes the prefix match whole folder names only, so C:\outside
        ' does not count as inside C:\out.
        Dim sPrefix As String = sBaseFull.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        ' Path.Combine returns sEntryName alone when it is rooted, and GetFullPath collapses ".."
        ' segments and normalizes "/", so the test sees where the entry actually lands.
        Dim sFull As String = Path.GetFullPath(Path.Combine(sBaseFull, sEntryName))
        Dim sFullDir As String = sFull.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        ' With base C:\out, "a/b.txt" gives C:\out\a\b.txt, which starts with C:\out\ and passes,
        ' while "..\x.txt" gives C:\x.txt and fails. An entry naming the base itself gives C:\out,
        ' which passes only through the second test once its separator is added. Case is ignored,
        ' matching Windows paths.
        Return sFull.StartsWith(sPrefix, StringComparison.OrdinalIgnoreCase) OrElse
               String.Equals(sFullDir, sPrefix, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Zipファイルかどうかのチェック
    ''' </summary>
    ''' <param name="sFileName">Zipファイルフルパス</param>
    ''' <returns>チェック結果</returns>
    Public Function ZipArchiveCheck(ByVal sFileName As String) As KDS_DL_RESULTINFO.DataSourceResultInfoEntity
        '結果情報クラス
        Dim rsltEnt As New KDS_DL_RESULTINFO.DataSourceResultInfoEntity
        rsltEnt.Result = False

        '共通クラス
        Dim cmCmn As New KDS_DL_COMMON.CommonManager

        '共通ログ処理クラス
        Dim comLogDao As New KDS_DL_COMMONLOG.CommonLogManager '2021/11/05 追加

        Try

            ' Result carries the check's answer directly. ErrorCode is set only when the check
            ' throws, so a False Result with no ErrorCode means the file is not a zip.
            rsltEnt.Result = ZipFile.IsZipFile(sFileName)
            Return rsltEnt

        Catch ex As Exception

            '結果情報設定
            rsltEnt.ErrorCode = "EC9991"
            rsltEnt.ErrorMessage = "アプリケーションでエラーが発生しました。" & vbNewLine &
                                   "伝送通信ソフトを終了し、再度実施してください。" & vbNewLine & vbNewLine & ex.ToString()

            'ソフト種類取得
            Select Case cmCmn.SoftSbtGet()
                Case 1 '2021/11/05 変更
                    'KDSログ出力 2021/11/05 処理追加
                    comLogDao.OutputLog(1, ex, "")
                Case 2 '2021/11/05 変更
                    'MDSログ出力 2021/11/05 処理追加
                    comLogDao.OutputLog(2, ex, "")
                Case Else
                    Call MDZ99999.GFnc_MessageFromDLL("EC9991", "アプリケーションでエラーが発生しました。" & vbNewLine &
                                                      "伝送通信ソフトを終了し、再度実施してください。" & vbNewLine & vbNewLine & ex.ToString(), MessageBoxDefaultButton.Button1)
            End Select

            '処理結果
            Return rsltEnt

        End Try

    End Function
    ''' <summary>
    ''' Zip圧縮ファイル解凍ファイル一覧生成処理
    ''' </summary>
    ''' <param name="sSrcPath">Zipファイルパス</param>
    ''' <param name="sUnzipList">圧縮ファイル一覧</param>
    ''' <returns>結果情報</returns>
    Public Function UnzipList(ByVal sSrcPath As String, ByVal sUnzipList As List(Of String)) As KDS_DL_RESULTINFO.DataSourceResultInfoEntity

        '結果情報クラス
        Dim rsltEnt As New KDS_DL_RESULTINFO.DataSourceResultInfoEntity

        'ZipEntryリード用
        Dim readOpti As New ReadOptions

        rsltEnt.Result = False

        '共通クラス
        Dim cmCmn As New KDS_DL_COMMON.CommonManager

        '共通ログ処理クラス
        Dim comLogDao As New KDS_DL_COMMONLOG.CommonLogManager '2021/11/05 追加

        Try

            '文字エンコード設定
            readOpti.Encoding = Encoding.Default

            '処理開始
            Using zip As ZipFile = ZipFile.Read(sSrcPath, readOpti)

                ' Names are appended to the caller's list, which must already exist, and a Nothing
                ' list throws on Add and is reported through the Catch. Existing items are not
                ' cleared, and names added before a failure stay in the list.
                For Each e As ZipEntry In zip.Entries
                    sUnzipList.Add(e.FileName)
                Next

                rsltEnt.Result = True
                Return rsltEnt
            End Using

        Catch ex As Exception

            '結果情報設定
            rsltEnt.ErrorCode = "EC9991"
            rsltEnt.ErrorMessage = "アプリケーションでエラーが発生しました。" & vbNewLine & "伝送通信ソフトを終了し、再度実施してください。" & vbNewLine & vbNewLine & ex.ToString()

            'ソフト種類取得
            Select Case cmCmn.SoftSbtGet()
                Case 1 '2021/11/05 変更
                    'KDSログ出力 2021/11/05 処理追加
                    comLogDao.OutputLog(1, ex, "")
                Case 2 '2021/11/05 変更
                    'MDSログ出力 2021/11/05 処理追加
                    comLogDao.OutputLog(2, ex, "")
                Case Else
                    Call MDZ99999.GFnc_MessageFromDLL("EC9991", "アプリケーションでエラーが発生しました。" & vbNewLine &
                                                      "伝送通信ソフトを終了し、再度実施してください。" & vbNewLine & vbNewLine & ex.ToString(), MessageBoxDefaultButton.Button1)
            End Select

            '処理結果
            Return rsltEnt

        End Try

    End Function
End Class
