''' <summary>
''' 名前でのプロセス一覧（Process.GetProcessesByName）の代替（stand-in）。Mono では自分のプロセス名はエントリの
''' アセンブリ名（Kaigo_D）になるが、ほかの Mono のプログラムは実行ファイルの名前（mono-sgen）で一覧されるので、
''' フレームワークの一覧では二重起動が見つからない。Unix では、プログラムが「名前.exe」の Mono のプロセスを
''' /proc のコマンドラインから一覧する。Windows ではそのままフレームワークの一覧を返す。
''' </summary>
Public Module Processes

    Public Function GetProcessesByName(ByVal processName As String) As Process()
        If Environment.OSVersion.Platform <> PlatformID.Unix Then
            Return Process.GetProcessesByName(processName)
        End If
        Dim found As New List(Of Process)
        For Each p As Process In Process.GetProcesses()
            Dim args As String()
            Try
                args = IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Split(ChrW(0))
            Catch ex As Exception
                Continue For ' 終了したプロセス
            End Try
            ' Non-Mono processes are skipped, so a native program of that name is never returned.
            If Not IO.Path.GetFileName(args(0)).StartsWith("mono") Then Continue For
            ' mono の後のオプションでない最初の引数がプログラム
            Dim sProgram As String = args.Skip(1).FirstOrDefault(Function(a) Not a.StartsWith("-"))
            If sProgram IsNot Nothing AndAlso
               String.Equals(IO.Path.GetFileName(sProgram.Replace("\"c, "/"c)), processName & ".exe", StringComparison.OrdinalIgnoreCase) Then
                found.Add(p)
            End If
        Next
        Return found.ToArray()
    End Function

End Module
