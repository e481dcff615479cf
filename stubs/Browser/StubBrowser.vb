''' <summary>
''' ブラウザの代替（stand-in for a web browser）。
''' 開くように渡された URL を 1 件ずつ記録ファイルに「StubBrowser[TAB]URL」と書く（Record.vb）。URL なしの起動は「StubBrowser」とだけ書く。
''' このexeのファイルバージョンは MDZ88888.GFnc_Browser("SUPPORT") が「名前(Ver.x)」に使う。
''' </summary>
Module StubBrowser

    Sub Main(ByVal args() As String)
        ' URL なしで起動されたとき（ホームページを開く）は、起動されたことだけを記録する
        If args.Length = 0 Then Record.Write("StubBrowser")
        For Each sUrl As String In args
            Record.Write("StubBrowser", sUrl)
        Next
    End Sub

End Module
