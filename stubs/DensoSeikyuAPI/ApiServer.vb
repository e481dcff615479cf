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
    Friend Function LoginError(Of T As {ResultClass.ApiResult, New})(ByVal sUserId As String) As T
        Dim sPasswordFile As String = ServerPath("users", If(sUserId, ""), "password.txt")
        If Not SilentModeManager.Enabled OrElse String.IsNullOrEmpty(sUserId) OrElse Not File.Exists(sPasswordFile) OrElse
           File.ReadAllText(sPasswordFile).Trim() <> SilentModeManager.Password Then
            Return Failure(Of T)(MSGID_LOGIN, "利用者資格の確認に失敗しました。利用者IDまたはパスワードが正しくありません。")
        End If
        Return Nothing
    End Function

    ''' <summary>FatalErrorの結果</summary>
    Friend Function Failure(Of T As {ResultClass.ApiResult, New})(ByVal sMessageId As String, ByVal sMessage As String) As T
        Return New T With {.result = [Enum].Result.FatalError, .messageId = sMessageId, .message = sMessage}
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

    ''' <summary>
    ''' 結果ファイル（位置0のMemoryStream、結果が無ければNothing）。結果のフォルダの kekka.txt（kindCode、syoriDate、
    ''' tenkenKekka、errorCode、gaibuErrorCode、yosikiError）から作る interface.xml をルートに置き、
    ''' フォルダのほかのファイルを同じ階層で入れたzip。
    ''' </summary>
    ''' <param name="sFolder">結果のフォルダ</param>
    ''' <param name="sEntryPrefix">ほかのファイルを入れるzipの中のフォルダ（空ならルート）</param>
    Friend Function ResultZip(ByVal sFolder As String, ByVal sEntryPrefix As String) As MemoryStream
        Dim sKekka As String = Path.Combine(sFolder, "kekka.txt")
        If Not File.Exists(sKekka) Then Return Nothing
        Dim kekka As Dictionary(Of String, String) = ReadValues(sKekka)
        Dim files As List(Of String) = Directory.GetFiles(sFolder, "*", SearchOption.AllDirectories).
            Where(Function(f) f <> sKekka).OrderBy(Function(f) f, StringComparer.Ordinal).ToList()
        Dim entryNames As List(Of String) = files.Select(Function(f) sEntryPrefix & f.Substring(sFolder.Length + 1).Replace(Path.DirectorySeparatorChar, "/"c)).ToList()

        '受信したファイルの説明（TransmitInfo.txt は伝送ソフトが別に扱うので一覧に入れない）
        Dim ifXml As New XElement("interface",
            New XElement("種別コード", Value(kekka, "kindCode")),
            New XElement("処理日時", Value(kekka, "syoriDate")),
            New XElement("点検結果", Value(kekka, "tenkenKekka")),
            New XElement("エラーコード", Value(kekka, "errorCode")),
            New XElement("外部エラーコード", Value(kekka, "gaibuErrorCode")),
            New XElement("様式エラー", Value(kekka, "yosikiError")),
            New XElement("添付ファイル一覧", entryNames.Where(Function(n) Not n.EndsWith("TransmitInfo.txt")).Select(Function(n) New XElement("ファイル名", n))))

        Dim ms As New MemoryStream
        Using zip As New ZipArchive(ms, ZipArchiveMode.Create, True)
            Using es As Stream = zip.CreateEntry("interface.xml").Open()
                Call New XDocument(New XDeclaration("1.0", "utf-8", Nothing), ifXml).Save(es)
            End Using
            For i As Integer = 0 To files.Count - 1
                Using es As Stream = zip.CreateEntry(entryNames(i)).Open(), fs As New FileStream(files(i), FileMode.Open, FileAccess.Read)
                    fs.CopyTo(es)
                End Using
            Next
        End Using
        ms.Position = 0
        Return ms
    End Function

    ''' <summary>フォルダのファイル（名前順、フォルダが無ければ空）</summary>
    Friend Function FilesIn(ByVal sFolder As String) As String()
        If Not Directory.Exists(sFolder) Then Return New String() {}
        Dim files As String() = Directory.GetFiles(sFolder)
        Array.Sort(files, StringComparer.Ordinal)
        Return files
    End Function

End Module
