''' <summary>
''' 関連付けられたプログラムで開く（Windows の ShellExecute "open"）と、プログラムの起動（Visual Basic の Shell）の代替（stand-in）。
''' Process.Start(ファイルまたはURL) は、Mono 6.6 以降では xdg-open に渡されず失敗する（mono/mono#19836）ので、
''' Unix では xdg-open を起動する（パスの区切りは / にして渡す）。Windows ではそのまま Process.Start に渡す。
''' Shell は Unix で Windows のプログラム（.exe）を起動できない（Mono の Shell は何も起動しない）ので、.NET のプログラムは
''' mono で起動する。グローバル名前空間のモジュールなので、呼出し側の Shell(…) は書き換えずにこちらを使う。
''' </summary>
Public Module ShellOpen

    Public Function Start(ByVal sFileOrUrl As String) As Process
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Return Process.Start("xdg-open", """" & sFileOrUrl.Replace("\"c, "/"c) & """")
        End If
        Return Process.Start(sFileOrUrl)
    End Function

    Public Function Shell(ByVal PathName As String, Optional ByVal Style As AppWinStyle = AppWinStyle.MinimizedFocus,
                          Optional ByVal Wait As Boolean = False, Optional ByVal Timeout As Integer = -1) As Integer
        If Environment.OSVersion.Platform <> PlatformID.Unix Then
            Return Interaction.Shell(PathName, Style, Wait, Timeout)
        End If
        Dim p As Process = Process.Start("mono", """" & PathName.Replace("\"c, "/"c) & """")
        If Wait Then p.WaitForExit(Timeout)
        Return p.Id
    End Function

End Module
