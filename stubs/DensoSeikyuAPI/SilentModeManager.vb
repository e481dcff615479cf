''' <summary>
''' 伝送請求APIの代替（stand-in）: サイレントモードの切替。
''' 本物と同じく、最後に設定されたパスワードをプロセスの中で持ち続け、以後の呼出しの利用者資格確認に使う。
''' 代替は警告を返さないので、警告の後の継続フラグは使わない。
''' </summary>
Public Class SilentModeManager

    Friend Shared Enabled As Boolean
    Friend Shared Password As String = ""

    ''' <summary>
    ''' サイレントモードにする
    ''' </summary>
    ''' <param name="password">パスワード</param>
    ''' <param name="continueFlag">警告の後も処理を続ける</param>
    ''' <param name="option1">呼出元はNothingを渡す（使わない）</param>
    ''' <param name="option2">呼出元はNothingを渡す（使わない）</param>
    Public Sub EnableSilentMode(ByVal password As String, ByVal continueFlag As Boolean, ByVal option1 As String, ByVal option2 As String)
        SilentModeManager.Password = If(password, "")
        Enabled = True
    End Sub

End Class
