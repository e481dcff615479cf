''' <summary>
''' PDFリーダー（AcroRd32.exe）の代替（stand-in for the PDF reader）。
''' 引数「/A "page=N" "ファイル"」を読み、開くように渡されたファイルとページを記録ファイルに
''' 「AcroRd32[TAB]ファイル[TAB]ページ」と書く（Record.vb）。/A の無いときページは空。
''' </summary>
Module AcroRd32

    Sub Main(ByVal args() As String)
        Dim sPage As String = ""
        Dim i As Integer = 0
        While i < args.Length
            If String.Equals(args(i), "/A", StringComparison.OrdinalIgnoreCase) AndAlso i + 1 < args.Length Then
                '開くときのパラメータ（&区切り）からページを取り出す
                For Each sParam As String In args(i + 1).Split("&"c)
                    ' Other open parameters, such as zoom, are ignored here.
                    If sParam.StartsWith("page=", StringComparison.OrdinalIgnoreCase) Then sPage = sParam.Substring(5)
                Next
                i += 2
            Else
                Record.Write("AcroRd32", args(i), sPage)
                i += 1
            End If
        End While
    End Sub

End Module
