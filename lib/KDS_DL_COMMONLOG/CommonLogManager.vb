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
        ' The time is read once, so the line's time stamp and the seconds in the file name always
        ' agree.
        Dim now As DateTime = DateTime.Now
        Dim sb As New StringBuilder
        sb.AppendLine(now.ToString("yyyy/MM/dd HH:mm:ss") & " [" & iSoftSbt & "] " & sMessage)
        If ex IsNot Nothing Then sb.AppendLine(ex.ToString())
        ' The file name goes down to the second, so each call usually starts a new file. Two calls
        ' within the same second append to the same file.
        WriteLog("ErrorDetail" & now.ToString("yyyyMMddHHmmss") & ".log", sb.ToString())
    End Sub

    ''' <summary>
    ''' デバッグログ出力（Kaigo_D.iniの[LAST]DEBUGLOGがONの時だけ、Log\Debug yyyyMMdd .logに出力）
    ''' </summary>
    ''' <param name="sMessage">メッセージ</param>
    Public Sub OutputDebugLog(ByVal sMessage As String)
        ' When the shared debug switch is off, this returns at once and writes nothing.
        If Not KDS_DL_COMMON.CommonGlobalObject.Gb_DebugLog Then Return
        WriteLog("Debug" & DateTime.Now.ToString("yyyyMMdd") & ".log", DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & " " & sMessage & vbCrLf)
    End Sub

    ''' <summary>
    ''' デバッグログ出力（API呼出の引数と結果）
    ''' </summary>
    ''' <param name="sApiName">API名</param>
    ''' <param name="sArgs">引数</param>
    ''' <param name="objResult">APIの結果</param>
    Public Sub OutputDebugLog(ByVal sApiName As String, ByVal sArgs As String(), ByVal objResult As Object)
        OutputDebugLog("〔" & sApiName & "〕　" & String.Join(",", sArgs) & " → " & ResultText(objResult))
    End Sub

    ''' <summary>
    ''' API例外ログ出力（Log\ErrorAPI yyyyMMdd .log）
    ''' </summary>
    ''' <param name="sApiName">API名</param>
    ''' <param name="ex">例外</param>
    Public Sub OutputAPILog(ByVal sApiName As String, ByVal ex As Exception)
        ' Uses the same daily file as the other OutputAPILog overload. The line with the API name
        ' is followed by the full exception text.
        WriteLog("ErrorAPI" & DateTime.Now.ToString("yyyyMMdd") & ".log", DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & " 〔" & sApiName & "〕" & vbCrLf & ex.ToString() & vbCrLf)
    End Sub

    ''' <summary>
    ''' APIエラーログ出力（Log\ErrorAPI yyyyMMdd .log）
    ''' </summary>
    ''' <param name="sMessage">APIのメッセージ</param>
    ''' <param name="sMessageId">APIのメッセージID</param>
    ''' <param name="sArgs">APIの引数</param>
    ''' <param name="sAddMessage">付加メッセージ</param>
    Public Sub OutputAPILog(ByVal sMessage As String, ByVal sMessageId As String, ByVal sArgs As String(), ByVal sAddMessage As String)
        ' A Nothing argument array is written as empty parentheses, for example "[ID] msg ()
        ' extra".
        WriteLog("ErrorAPI" & DateTime.Now.ToString("yyyyMMdd") & ".log", DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & " [" & sMessageId & "] " & sMessage &
                 " (" & String.Join(",", If(sArgs, New String() {})) & ") " & sAddMessage & vbCrLf)
    End Sub

    ''' <summary>APIの結果の公開項目を「名前=値」で並べる</summary>
    Private Shared Function ResultText(ByVal objResult As Object) As String
        ' A Nothing result is written as the literal text "Nothing", not as an empty string.
        If objResult Is Nothing Then Return "Nothing"
        Dim items As New List(Of String)
        ' Public fields are listed first, then properties. Each value goes through
        ' Convert.ToString, so a Nothing value prints as empty.
        For Each f As Reflection.FieldInfo In objResult.GetType().GetFields()
            items.Add(f.Name & "=" & Convert.ToString(f.GetValue(objResult)))
        Next
        For Each p As Reflection.PropertyInfo In objResult.GetType().GetProperties()
            ' Indexed properties are skipped because reading them needs index arguments.
            If p.GetIndexParameters().Length = 0 Then items.Add(p.Name & "=" & Convert.ToString(p.GetValue(objResult, Nothing)))
        Next
        Return String.Join(",", items)
    End Function

    Private Sub WriteLog(ByVal sFileName As String, ByVal sText As String)
        ' Resolves to a Log folder that sits beside the startup folder, one level up.
        ' CreateDirectory does nothing when the folder already exists.
        Dim sFolder As String = Path.GetFullPath(Path.Combine(Application.StartupPath, "..", "Log"))
        Directory.CreateDirectory(sFolder)
        ' Appends to the file, creating it if needed, always in code page 932, so every call
        ' writes the Japanese text in the same encoding.
        File.AppendAllText(Path.Combine(sFolder, sFileName), sText, Encoding.GetEncoding(932))
    End Sub

End Class
