Imports System.IO

''' <summary>
''' インターネット伝送の共通処理
''' </summary>
Public Class CommonInternetFunc

    ''' <summary>
    ''' Shared by every instance, so the read, increment and write of DENSONO happen one at a time
    ''' within this process; separate processes are not coordinated.
    ''' </summary>
    Private Shared ReadOnly o_NumberLock As New Object

    ''' <summary>
    ''' 仮到達番号の採番。Kaigo_D.iniの[LAST]DENSONOを1つ進め、受付番号の初期値4桁に続けて14桁にする。
    ''' </summary>
    ''' <returns>新しい仮到達番号</returns>
    Public Function GFNC_GET_DENSONUMBER() As String
        Dim cmMg As New CommonManager
        Dim sIniPath As String = Path.Combine(Application.StartupPath, "Kaigo_D.ini")
        SyncLock o_NumberLock
            Dim lNo As Long
            ' A missing file, a missing key or an unparsable value leaves lNo at 0, so numbering
            ' then starts at 1.
            Long.TryParse(cmMg.ProfileGet("LAST", "DENSONO", "0", sIniPath), lNo)
            lNo += 1
            ' The new number is saved before it is returned, so it is used up even if the caller
            ' later fails.
            cmMg.ProfileSet("LAST", "DENSONO", lNo.ToString(), sIniPath)
            ' DENSONO=41 gives 42, zero-padded to ACCEPT_NO_LENGH minus the prefix length; PadLeft
            ' never truncates.
            Return CommonGlobalObject.ACCEPT_NO_INIT4 & lNo.ToString().PadLeft(CommonGlobalObject.ACCEPT_NO_LENGH - CommonGlobalObject.ACCEPT_NO_INIT4.Length, "0"c)
        End SyncLock
    End Function

    ''' <summary>
    ''' フォルダの中身をすべて削除する（フォルダが無ければ作成する）
    ''' </summary>
    ''' <param name="sFolder">フォルダ</param>
    ''' <returns>正常ならTrue</returns>
    Public Function GSUB_FOLDER_CLEAR(ByVal sFolder As String) As Boolean
        Try
            ' Creating the folder first means a missing folder ends up empty and returns True. Any
            ' exception returns False and may leave some entries already deleted.
            Directory.CreateDirectory(sFolder)
            For Each sFile As String In Directory.GetFiles(sFolder)
                File.Delete(sFile)
            Next
            For Each sDir As String In Directory.GetDirectories(sFolder)
                Directory.Delete(sDir, True)
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' フォルダ内のファイルを別のフォルダへ移動する（移動先が無ければ作成し、同名ファイルは置き換える）
    ''' </summary>
    ''' <param name="sSrcFolder">移動元フォルダ</param>
    ''' <param name="sDestFolder">移動先フォルダ</param>
    ''' <param name="sMovedFile">(OUT)失敗したファイル名</param>
    ''' <returns>正常ならTrue</returns>
    Public Function GSUB_MOVE_FILE(ByVal sSrcFolder As String, ByVal sDestFolder As String, ByRef sMovedFile As String) As Boolean
        Dim cmMg As New CommonManager
        Directory.CreateDirectory(sDestFolder)
        For Each sFile As String In Directory.GetFiles(sSrcFolder)
            ' Set before each move so that on failure it names the file that failed. After success
            ' it holds the last file moved, and it is unchanged when the folder has no files.
            sMovedFile = Path.GetFileName(sFile)
            If Not cmMg.FileMove(sSrcFolder, sDestFolder, sMovedFile) Then Return False
        Next
        Return True
    End Function

End Class
