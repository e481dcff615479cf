Imports System.IO
Imports System.Text
Imports System.Windows.Forms

''' <summary>
''' 共通処理クラス
''' </summary>
Public Class CommonManager

    ''' <summary>
    ''' iniファイルの文字コード（Shift_JIS）。kernel32の代替(stubs/kernel32)も同じ文字コードで読み書きする。
    ''' </summary>
    Public Shared ReadOnly IniEncoding As Encoding = Encoding.GetEncoding(932)

    ''' <summary>
    ''' iniファイルから値を取得する
    ''' </summary>
    ''' <param name="sSection">セクション名</param>
    ''' <param name="sKey">キー名</param>
    ''' <param name="sDefault">既定値</param>
    ''' <param name="sIniPath">iniファイルパス</param>
    ''' <returns>値（ファイル、セクション、キーが無い場合は既定値）</returns>
    Public Function ProfileGet(ByVal sSection As String, ByVal sKey As String, ByVal sDefault As String, ByVal sIniPath As String) As String
        Dim lines As List(Of String) = IniRead(sIniPath)
        Dim iKey As Integer = IniFindKey(lines, sSection, sKey)
        If iKey < 0 Then
            Return If(sDefault, "")
        End If
        Dim sValue As String = lines(iKey).Substring(lines(iKey).IndexOf("="c) + 1).Trim()
        '前後が同じ引用符で囲まれている場合は取り除く
        If sValue.Length >= 2 AndAlso (sValue.StartsWith("""") AndAlso sValue.EndsWith("""") OrElse sValue.StartsWith("'") AndAlso sValue.EndsWith("'")) Then
            sValue = sValue.Substring(1, sValue.Length - 2)
        End If
        Return sValue
    End Function

    ''' <summary>
    ''' iniファイルに値を設定する（ファイル、セクションが無い場合は作成する）
    ''' </summary>
    ''' <param name="sSection">セクション名</param>
    ''' <param name="sKey">キー名</param>
    ''' <param name="sValue">値</param>
    ''' <param name="sIniPath">iniファイルパス</param>
    ''' <returns>正常終了ならTrue</returns>
    Public Function ProfileSet(ByVal sSection As String, ByVal sKey As String, ByVal sValue As String, ByVal sIniPath As String) As Boolean
        Dim lines As List(Of String) = IniRead(sIniPath)
        Dim sLine As String = sKey & "=" & If(sValue, "")
        Dim iKey As Integer = IniFindKey(lines, sSection, sKey)
        If iKey >= 0 Then
            lines(iKey) = sLine
        Else
            Dim iSection As Integer = IniFindSection(lines, sSection)
            If iSection < 0 Then
                lines.Add("[" & sSection & "]")
                lines.Add(sLine)
            Else
                'セクションの最後の値の後ろに追加する
                Dim iLast As Integer = iSection
                For i As Integer = iSection + 1 To lines.Count - 1
                    If IniIsSection(lines(i)) Then Exit For
                    If lines(i).Trim() <> "" Then iLast = i
                Next
                lines.Insert(iLast + 1, sLine)
            End If
        End If
        File.WriteAllText(sIniPath, String.Join(vbCrLf, lines) & vbCrLf, IniEncoding)
        Return True
    End Function

    ''' <summary>
    ''' ファイル存在チェック
    ''' </summary>
    ''' <param name="sFilePath">ファイルパス</param>
    ''' <returns>存在すればTrue</returns>
    Public Function FileExistCheck(ByVal sFilePath As String) As Boolean
        Return Not String.IsNullOrEmpty(sFilePath) AndAlso File.Exists(sFilePath)
    End Function

    ''' <summary>
    ''' フォルダ存在チェック
    ''' </summary>
    ''' <param name="sFolderPath">フォルダパス</param>
    ''' <returns>存在すればTrue</returns>
    Public Function FolderExistCheck(ByVal sFolderPath As String) As Boolean
        Return Not String.IsNullOrEmpty(sFolderPath) AndAlso Directory.Exists(sFolderPath)
    End Function

    ''' <summary>
    ''' 実行中のソフト種別を取得する。起動フォルダにあるソフト固有のiniファイルで判定する。
    ''' </summary>
    ''' <returns>1:介護伝送ソフト(Kaigo_D.ini)、2:Kaigo_L(Kaigo_L.ini)、0:その他</returns>
    Public Function SoftSbtGet() As Integer
        If File.Exists(Path.Combine(Application.StartupPath, "Kaigo_D.ini")) Then
            Return 1
        ElseIf File.Exists(Path.Combine(Application.StartupPath, "Kaigo_L.ini")) Then
            Return 2
        End If
        Return 0
    End Function

#Region "iniファイル操作"

    Private Shared Function IniRead(ByVal sIniPath As String) As List(Of String)
        If String.IsNullOrEmpty(sIniPath) OrElse Not File.Exists(sIniPath) Then
            Return New List(Of String)
        End If
        Dim sText As String = File.ReadAllText(sIniPath, IniEncoding)
        Dim lines As New List(Of String)(sText.Replace(vbCrLf, vbLf).Split(CChar(vbLf)))
        If lines.Count > 0 AndAlso lines(lines.Count - 1) = "" Then lines.RemoveAt(lines.Count - 1)
        Return lines
    End Function

    Private Shared Function IniIsSection(ByVal sLine As String) As Boolean
        Dim s As String = sLine.Trim()
        Return s.StartsWith("[") AndAlso s.Contains("]")
    End Function

    Private Shared Function IniFindSection(ByVal lines As List(Of String), ByVal sSection As String) As Integer
        For i As Integer = 0 To lines.Count - 1
            If IniIsSection(lines(i)) Then
                Dim s As String = lines(i).Trim()
                s = s.Substring(1, s.IndexOf("]"c) - 1).Trim()
                If String.Equals(s, sSection, StringComparison.OrdinalIgnoreCase) Then Return i
            End If
        Next
        Return -1
    End Function

    Private Shared Function IniFindKey(ByVal lines As List(Of String), ByVal sSection As String, ByVal sKey As String) As Integer
        Dim iSection As Integer = IniFindSection(lines, sSection)
        If iSection < 0 Then Return -1
        For i As Integer = iSection + 1 To lines.Count - 1
            If IniIsSection(lines(i)) Then Exit For
            Dim iEq As Integer = lines(i).IndexOf("="c)
            If iEq > 0 AndAlso Not lines(i).TrimStart().StartsWith(";") AndAlso
               String.Equals(lines(i).Substring(0, iEq).Trim(), sKey, StringComparison.OrdinalIgnoreCase) Then
                Return i
            End If
        Next
        Return -1
    End Function

#End Region

End Class
