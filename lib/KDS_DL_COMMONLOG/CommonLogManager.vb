Imports System.IO
Imports System.Text
Imports System.Windows.Forms

''' <summary>
''' 共通ログ出力クラス。ログは起動フォルダの1つ上のLogフォルダに出力する。
''' </summary>
Public Class CommonLogManager

    ''' <summary>
    ''' エラーログ出力（Log\ErrorDetail yyyyMMddHHmmss .log）
    ''' </summary>
    ''' <param name="iSoftSbt">ソフト種別（1:介護伝送ソフト、2:Kaigo_L）</param>
    ''' <param name="ex">例外</param>
    ''' <param name="sMessage">付加メッセージ</param>
    Public Sub OutputLog(ByVal iSoftSbt As Integer, ByVal ex As Exception, ByVal sMessage As String)
        Dim now As DateTime = DateTime.Now
        Dim sb As New StringBuilder
        sb.AppendLine(now.ToString("yyyy/MM/dd HH:mm:ss") & " [" & iSoftSbt & "] " & sMessage)
        If ex IsNot Nothing Then sb.AppendLine(ex.ToString())
        WriteLog("ErrorDetail" & now.ToString("yyyyMMddHHmmss") & ".log", sb.ToString())
    End Sub

    Private Sub WriteLog(ByVal sFileName As String, ByVal sText As String)
        Dim sFolder As String = Path.GetFullPath(Path.Combine(Application.StartupPath, "..", "Log"))
        Directory.CreateDirectory(sFolder)
        File.AppendAllText(Path.Combine(sFolder, sFileName), sText, Encoding.GetEncoding(932))
    End Sub

End Class
