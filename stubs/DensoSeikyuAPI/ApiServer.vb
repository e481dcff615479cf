''' <summary>
''' 伝送請求APIの代替（stand-in）: 請求サーバの代わりにするフォルダ。
''' サーバは作り直さず、フォルダの中のファイルをサーバが持つものとして読み書きする（README「伝送請求APIの代替」に構成）。
''' フォルダは環境変数 DENSOSEIKYU_API_SERVER、無ければ一時フォルダの DensoSeikyuAPI_server。
''' テキストファイルは UTF-8 で、1行に「名前=値」。
''' </summary>
Friend Module ApiServer

    Friend Const SERVER_ENV As String = "DENSOSEIKYU_API_SERVER"

    ''' <summary>利用者資格確認エラー（パスワード違い、サイレントモード未設定）</summary>
    Friend Const MSGID_LOGIN As String = "S1MNM0030E"
    ''' <summary>代替独自: 到達番号の請求が無い</summary>
    Friend Const MSGID_NO_CLAIM As String = "DSAPI0001E"
    ''' <summary>代替独自: 復号できない（.kcps でない）</summary>
    Friend Const MSGID_DECODE As String = "DSAPI0002E"

    ''' <summary>サーバのフォルダ（またはその下のパス）</summary>
    Friend Function ServerPath(ByVal ParamArray parts() As String) As String
        Dim sRoot As String = Environment.GetEnvironmentVariable(SERVER_ENV)
        If String.IsNullOrEmpty(sRoot) Then sRoot = Path.Combine(Path.GetTempPath(), "DensoSeikyuAPI_server")
        Return Path.Combine(New String() {sRoot}.Concat(parts).ToArray())
    End Function

    ''' <summary>
    ''' 利用者資格確認。サイレントモードで渡されたパスワードを、サーバにある利用者のパスワードと比べる。
    ''' サイレントモードでない時は、本物ならAPIがログイン画面を出すが、代替には画面が無いので確認できない。
    ''' </summary>
    ''' <returns>エラーの結果（確認できればNothing）</returns>
    Friend Function LoginError(Of T As New)(ByVal sUserId As String) As T
        Dim sPasswordFile As String = ServerPath("users", If(sUserId, ""), "password.txt")
        If Not SilentModeManager.Enabled OrElse String.IsNullOrEmpty(sUserId) OrElse Not File.Exists(sPasswordFile) OrElse
           File.ReadAllText(sPasswordFile).Trim() <> SilentModeManager.Password Then
            Return Failure(Of T)(MSGID_LOGIN, "利用者資格の確認に失敗しました。利用者IDまたはパスワードが正しくありません。")
        End If
        Return Nothing
    End Function

    ''' <summary>FatalErrorの結果</summary>
    Friend Function Failure(Of T As New)(ByVal sMessageId As String, ByVal sMessage As String) As T
        Dim rslt As Object = New T
        rslt.result = [Enum].Result.FatalError
        rslt.messageId = sMessageId
        rslt.message = sMessage
        Return CType(rslt, T)
    End Function

    ''' <summary>「名前=値」のファイルを読む（無ければ空）</summary>
    Friend Function ReadValues(ByVal sFile As String) As Dictionary(Of String, String)
        Dim values As New Dictionary(Of String, String)
        If Not File.Exists(sFile) Then Return values
        For Each sLine As String In File.ReadAllLines(sFile, Text.Encoding.UTF8)
            Dim iEq As Integer = sLine.IndexOf("="c)
            If iEq > 0 Then values(sLine.Substring(0, iEq).Trim()) = sLine.Substring(iEq + 1).Trim()
        Next
        Return values
    End Function

    ''' <summary>「名前=値」のファイルを書く</summary>
    Friend Sub WriteValues(ByVal sFile As String, ByVal values As Dictionary(Of String, String))
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        File.WriteAllLines(sFile, values.Select(Function(v) v.Key & "=" & v.Value), Text.Encoding.UTF8)
    End Sub

    ''' <summary>値（無ければ空）</summary>
    Friend Function Value(ByVal values As Dictionary(Of String, String), ByVal sName As String) As String
        Dim sValue As String = Nothing
        Return If(values.TryGetValue(sName, sValue), sValue, "")
    End Function

    ''' <summary>ファイルの中身（位置0のMemoryStream）</summary>
    Friend Function FileStreamOf(ByVal sFile As String) As MemoryStream
        Return New MemoryStream(File.ReadAllBytes(sFile))
    End Function

    ''' <summary>フォルダのファイル（名前順、フォルダが無ければ空）</summary>
    Friend Function FilesIn(ByVal sFolder As String) As String()
        If Not Directory.Exists(sFolder) Then Return New String() {}
        Dim files As String() = Directory.GetFiles(sFolder)
        Array.Sort(files, StringComparer.Ordinal)
        Return files
    End Function

End Module
