''' <summary>
''' 代替プログラム（StubBrowser、AcroRd32）が開くように渡されたものを記録する（stubs/xdg-open も同じ形で書く）。
''' 記録ファイルの場所は環境変数 STUBS_RECORD（既定は一時フォルダの stubs_record.txt）。
''' 1件1行、プログラム名と渡されたものをタブで区切る。
''' </summary>
Module Record

    Public Sub Write(ByVal ParamArray fields() As String)
        Dim sFile As String = Environment.GetEnvironmentVariable("STUBS_RECORD")
        If String.IsNullOrEmpty(sFile) Then
            sFile = IO.Path.Combine(IO.Path.GetTempPath(), "stubs_record.txt")
        End If
        IO.File.AppendAllText(sFile, String.Join(vbTab, fields) & vbLf, New Text.UTF8Encoding(False))
    End Sub

End Module
