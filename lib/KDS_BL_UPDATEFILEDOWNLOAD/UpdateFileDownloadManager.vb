Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports KDS_DL_COMMONLOG

''' <summary>
''' プログラム更新（更新プログラムのダウンロード）
''' </summary>
''' <remarks>
''' ダウンロード元は定数ファイル（..\..\Common\KDS_Constant.ini）[CONST] の StorageURL と Pub_containerName
''' （StorageURL/Pub_containerName/ファイル名）。サーバのバージョンファイル [Version] FILE が更新プログラムの
''' ファイル名で、インストール済プログラムのバージョンファイル（起動フォルダの kaigo_d_v.ini）の FILE と
''' 異なれば更新ありとする。
''' </remarks>
Public Class UpdateFileDownloadManager

    ''' <summary>サーバのバージョンファイル名（ダウンロード先にも同じ名前で置く）</summary>
    Private Const SVR_VERSION_FILENAME As String = "skaigo100_d_v.ini"
    ''' <summary>インストール済プログラムのバージョンファイル名（起動フォルダ）</summary>
    Private Const CLI_VERSION_FILENAME As String = "kaigo_d_v.ini"

    ''' <summary>
    ''' 更新プログラムがあれば、バージョンファイルとともに ..\Download にダウンロードする
    ''' </summary>
    ''' <param name="blKind">業務種別</param>
    ''' <param name="dlKind">ダウンロード種別（介護伝送ソフトのファイルを使う）</param>
    ''' <returns>1:ダウンロードした、0:更新なし、-1:エラー（ログ出力済）</returns>
    Public Function UpdateFileDownload(ByVal blKind As Enums.BlKind,
                                       ByVal dlKind As KDS_DL_MANUAL.Enums.DlKind) As Integer

        Dim cmCommon As New CommonManager
        Dim cmLog As New CommonLogManager

        Try
            ''ダウンロード元URL
            Dim sConstIni As String = Path.Combine(Path.GetFullPath(Path.Combine(Application.StartupPath, "..\..\")), "Common", "KDS_Constant.ini")
            ' TrimEnd keeps exactly one slash between the base and the container, so a base of "x"
            ' or "x/" with container "pub" both give "x/pub/", and each file name is then appended
            ' to it.
            Dim sUrl As String = cmCommon.ProfileGet("CONST", "StorageURL", "", sConstIni).TrimEnd("/"c) & "/" &
                                 cmCommon.ProfileGet("CONST", "Pub_containerName", "", sConstIni) & "/"

            ' The folder is created first so DownloadFile can write into it. The server version
            ' file is saved there under its own name and stays there even when the result is 0.
            Directory.CreateDirectory(CommonGlobalObject.PATH_DOWNLOAD)
            Dim sSvrVersionIni As String = Path.Combine(CommonGlobalObject.PATH_DOWNLOAD, SVR_VERSION_FILENAME)

            Using wc As New WebClient
                ''サーバのバージョンファイル取得
                wc.DownloadFile(sUrl & SVR_VERSION_FILENAME, sSvrVersionIni)

                ''更新プログラムのファイル名比較
                Dim sSvrFile As String = cmCommon.ProfileGet("Version", "FILE", "", sSvrVersionIni)
                ' If the installed version file or its key is missing, ProfileGet returns "". Any
                ' non-empty server FILE then counts as an update, while an empty server FILE
                ' always means no update.
                Dim sCliFile As String = cmCommon.ProfileGet("Version", "FILE", "", Path.Combine(Application.StartupPath, CLI_VERSION_FILENAME))
                If sSvrFile = "" OrElse sSvrFile = sCliFile Then
                    Return 0
                End If

                ''更新プログラム取得
                wc.DownloadFile(sUrl & sSvrFile, Path.Combine(CommonGlobalObject.PATH_DOWNLOAD, sSvrFile))
            End Using

            Return 1

        Catch ex As Exception
            ' A failed download, an IO error or any other exception ends here. How it is reported
            ' depends only on which ini file SoftSbtGet finds in the startup folder, and the
            ' caller gets -1 in every case.
            Select Case cmCommon.SoftSbtGet()
                Case 1 : cmLog.OutputLog(1, ex, "") '介護伝送ソフト利用者の場合、エラーログ出力(スタンドアローン)
                Case 2 : cmLog.OutputLog(2, ex, "") 'ASP利用者の場合、エラーログ出力(ASP)
                Case Else : MDZ99999.GFnc_MessageFromDLL("EC9991",
                                    "アプリケーションでエラーが発生しました。" & vbCrLf &
                                    "伝送通信ソフトを終了し、再度実施してください。" & vbCrLf & vbCrLf &
                                    ex.ToString(), MessageBoxDefaultButton.Button1) '上記以外の場合、メッセージ表示
            End Select
            Return -1
        End Try

    End Function

End Class
