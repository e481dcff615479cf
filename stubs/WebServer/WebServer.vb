Imports System.IO
Imports System.Net

''' <summary>
''' ホームページ（KaigoHelpURL_*）と配信サーバ（StorageURL：プログラム更新、マニュアル）の代替（stand-in）。
''' フォルダ（既定は stubs/www）のファイルを http://127.0.0.1:8080/ で返す。Last-Modified はファイルの更新日時。
''' 使い方: mono stubs/bin/WebServer.exe [フォルダ] [URL接頭辞]
''' </summary>
Module WebServer

    Sub Main(ByVal args() As String)
        Dim sRoot As String = Path.GetFullPath(If(args.Length > 0, args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "www")))
        Dim sPrefix As String = If(args.Length > 1, args(1), "http://127.0.0.1:8080/")
        Dim listener As New HttpListener
        listener.Prefixes.Add(sPrefix)
        listener.Start()
        Console.WriteLine(sRoot & " -> " & sPrefix)
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Dim sPath As String = Path.GetFullPath(Path.Combine(sRoot, Uri.UnescapeDataString(ctx.Request.Url.AbsolutePath).TrimStart("/"c)))
            If sPath.StartsWith(sRoot) AndAlso File.Exists(sPath) Then
                Dim data As Byte() = File.ReadAllBytes(sPath)
                ctx.Response.Headers.Add("Last-Modified", File.GetLastWriteTimeUtc(sPath).ToString("R"))
                ctx.Response.ContentType = If(sPath.EndsWith(".html"), "text/html; charset=utf-8", "application/octet-stream")
                ctx.Response.OutputStream.Write(data, 0, data.Length)
            Else
                ctx.Response.StatusCode = 404
            End If
            ctx.Response.Close()
        Loop
    End Sub

End Module
