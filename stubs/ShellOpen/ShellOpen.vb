''' <summary>
''' 関連付けられたプログラムで開く（Windows の ShellExecute "open"）の代替（stand-in）。
''' Process.Start(ファイルまたはURL) は、Mono 6.6 以降では xdg-open に渡されず失敗する（mono/mono#19836）ので、
''' Unix では xdg-open を起動する。Windows ではそのまま Process.Start に渡す。
''' </summary>
Public Module ShellOpen

    Public Function Start(ByVal sFileOrUrl As String) As Process
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Return Process.Start("xdg-open", """" & sFileOrUrl & """")
        End If
        Return Process.Start(sFileOrUrl)
    End Function

End Module
