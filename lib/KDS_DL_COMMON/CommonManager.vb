Imports System.IO
Imports System.Text
Imports System.Windows.Forms

''' <summary>
''' 共通処理クラス
''' </summary>
Public Class CommonManager

    ''' <summary>
    ''' 利用者種別。利用者IDの先頭文字で決まる（CommonGlobalObject.UserKindと同じ値）。
    ''' </summary>
    Public Enum UserKind
        ''' <summary>未設定・判定不可</summary>
        NONE = CommonGlobalObject.UserKind.NONE
        ''' <summary>ISDN事業所利用者（J）：データは.dknファイル</summary>
        ISDNJIGYOSYOUSER = CommonGlobalObject.UserKind.ISDNJIGYOSYOUSER
        ''' <summary>インターネット事業所利用者（KJ）：メールボックスは利用者ID</summary>
        IJIGYOSYOUSER = CommonGlobalObject.UserKind.IJIGYOSYOUSER
        ''' <summary>介護支援専門員利用者・代理人（HD）：メールボックスは事業所番号ごと</summary>
        DAIRININUSER = CommonGlobalObject.UserKind.DAIRININUSER
    End Enum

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
        ' The whole file is read on each call. A missing file gives an empty list, so the lookup
        ' fails and the default is returned.
        Dim lines As List(Of String) = IniRead(sIniPath)
        Dim iKey As Integer = IniFindKey(lines, sSection, sKey)
        If iKey < 0 Then
            ' A Nothing default is turned into "", so callers never get Nothing back.
            Return If(sDefault, "")
        End If
        ' The value is everything after the first '=', trimmed, so "a = b=c" yields "b=c".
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
        ' The file is rewritten in full on every call. Comment and blank lines survive, but line
        ' endings become CRLF with one trailing newline.
        Dim lines As List(Of String) = IniRead(sIniPath)
        Dim sLine As String = sKey & "=" & If(sValue, "")
        Dim iKey As Integer = IniFindKey(lines, sSection, sKey)
        If iKey >= 0 Then
            ' The whole line is replaced by key=value using the key spelling passed in, not the
            ' one found.
            lines(iKey) = sLine
        Else
            Dim iSection As Integer = IniFindSection(lines, sSection)
            If iSection < 0 Then
                ' A missing section is appended at the end of the file, which is also how a
                ' missing file gets created.
                lines.Add("[" & sSection & "]")
                lines.Add(sLine)
            Else
                'セクションの最後の値の後ろに追加する
                Dim iLast As Integer = iSection
                ' The scan stops at the next section header, and iLast tracks the last non-blank
                ' line. With [A] at 0, x=1 at 1, a blank at 2 and [B] at 3, the key goes in at 2,
                ' before the blank line.
                For i As Integer = iSection + 1 To lines.Count - 1
                    If IniIsSection(lines(i)) Then Exit For
                    If lines(i).Trim() <> "" Then iLast = i
                Next
                lines.Insert(iLast + 1, sLine)
            End If
        End If
        ' Write errors are not caught and propagate to the caller, so True is the only value ever
        ' returned.
        File.WriteAllText(sIniPath, String.Join(vbCrLf, lines) & vbCrLf, IniEncoding)
        Return True
    End Function

    ''' <summary>
    ''' ファイル存在チェック
    ''' </summary>
    ''' <param name="sFilePath">ファイルパス</param>
    ''' <returns>存在すればTrue</returns>
    Public Function FileExistCheck(ByVal sFilePath As String) As Boolean
        ' Nothing or "" gives False instead of being passed to File.Exists.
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
        ' Kaigo_D.ini is tested first, so 1 wins when both files are present.
        If File.Exists(Path.Combine(Application.StartupPath, "Kaigo_D.ini")) Then
            Return 1
        ElseIf File.Exists(Path.Combine(Application.StartupPath, "Kaigo_L.ini")) Then
            Return 2
        End If
        Return 0
    End Function

    ''' <summary>
    ''' 利用者種別の判定（KJ:インターネット事業所、HD:代理人、J:ISDN事業所）
    ''' </summary>
    ''' <param name="sUserId">利用者ID（入力途中の文字列でもよい）</param>
    Public Function UserKindGet(ByVal sUserId As String) As UserKind
        ' Prefixes are tested in a fixed order and the first match wins. A partly typed ID shorter
        ' than a prefix matches none and yields NONE.
        If String.IsNullOrEmpty(sUserId) Then Return UserKind.NONE
        If sUserId.StartsWith(CommonGlobalObject.INTERNET_JIGYOSYO_USER, StringComparison.Ordinal) Then Return UserKind.IJIGYOSYOUSER
        If sUserId.StartsWith(CommonGlobalObject.INTERNET_DAIRININ_USER, StringComparison.Ordinal) Then Return UserKind.DAIRININUSER
        If sUserId.StartsWith(CommonGlobalObject.ISDN_JIGYOSYO_USER, StringComparison.Ordinal) Then Return UserKind.ISDNJIGYOSYOUSER
        Return UserKind.NONE
    End Function

    ''' <summary>
    ''' 保存されたパスワードを戻す。保存値は、Shift_JISのバイトをキーの各バイトと順に排他的論理和した値の16進文字列。
    ''' </summary>
    ''' <param name="sXorHex">保存値</param>
    ''' <param name="sKey">キー</param>
    Public Function XorBack(ByVal sXorHex As String, ByVal sKey As String) As String
        Dim key As Byte() = IniEncoding.GetBytes(sKey)
        ' Each pair of hex digits becomes one byte, so an odd trailing digit is ignored. Key bytes
        ' repeat cyclically through the data.
        Dim data(sXorHex.Length \ 2 - 1) As Byte
        For i As Integer = 0 To data.Length - 1
            ' For example, stored "61" with key byte 0x20 gives 0x61 Xor 0x20 = 0x41.
            data(i) = CByte(Convert.ToInt32(sXorHex.Substring(i * 2, 2), 16) Xor key(i Mod key.Length))
        Next
        Return IniEncoding.GetString(data)
    End Function

    ''' <summary>
    ''' パスワードを保存値にする（XorBackの逆）
    ''' </summary>
    ''' <param name="sPlain">パスワード</param>
    ''' <param name="sKey">キー</param>
    Public Function XorEncode(ByVal sPlain As String, ByVal sKey As String) As String
        Dim key As Byte() = IniEncoding.GetBytes(sKey)
        Dim data As Byte() = IniEncoding.GetBytes(sPlain)
        Dim sb As New StringBuilder
        For i As Integer = 0 To data.Length - 1
            ' Each byte becomes two uppercase hex digits, so the output is twice the Shift_JIS
            ' byte count. A double-byte character therefore takes four digits.
            sb.Append((data(i) Xor key(i Mod key.Length)).ToString("X2"))
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' 保存用の現在日時（yyyyMMddHHmmss）
    ''' </summary>
    Public Function SystemDateEdit() As String
        ' Local time on a 24-hour clock, which is the 14-digit form that FormatDate parses first.
        Return DateTime.Now.ToString("yyyyMMddHHmmss")
    End Function

    ''' <summary>
    ''' 保存日時の表示編集（yyyyMMddHHmmss → yyyy/MM/dd HH:mm:ss、yyyyMMdd → yyyy/MM/dd、"0"・空 → 空）
    ''' </summary>
    Public Function FormatDate(ByVal sDate As String) As String
        Dim d As DateTime
        If String.IsNullOrEmpty(sDate) OrElse sDate = "0" Then Return ""
        ' Only exact 14- or 8-digit forms are converted, and anything else is returned unchanged.
        ' With no provider, "/" and ":" in the output become the current culture's separators.
        If DateTime.TryParseExact(sDate, "yyyyMMddHHmmss", Nothing, Globalization.DateTimeStyles.None, d) Then Return d.ToString("yyyy/MM/dd HH:mm:ss")
        If DateTime.TryParseExact(sDate, "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, d) Then Return d.ToString("yyyy/MM/dd")
        Return sDate
    End Function

    ''' <summary>
    ''' 年月の表示編集（yyyyMM → yyyy/MM、"0"・空 → 空）
    ''' </summary>
    Public Function FormatYM(ByVal sYM As String) As String
        Dim d As DateTime
        If String.IsNullOrEmpty(sYM) OrElse sYM = "0" Then Return ""
        ' Only an exact six-digit yyyyMM converts, so "20245" or "2024/05" is returned as given.
        If DateTime.TryParseExact(sYM, "yyyyMM", Nothing, Globalization.DateTimeStyles.None, d) Then Return d.ToString("yyyy/MM")
        Return sYM
    End Function

    ''' <summary>
    ''' 保存されたドライブ付きのパスを、現在のインストール先のドライブに読み替える
    ''' </summary>
    Public Function ConvertDrivePath(ByVal sPath As String) As String
        ' Only paths starting with a drive letter, a colon and a separator are rewritten; UNC and
        ' relative paths pass through. Substring(3) drops that drive part, so "D:\data\a.txt"
        ' becomes PATH_ROOT_KAIGO_D followed by "data\a.txt", with no separator added between
        ' them.
        If String.IsNullOrEmpty(sPath) OrElse Not System.Text.RegularExpressions.Regex.IsMatch(sPath, "^[A-Za-z]:[\\/]") Then Return sPath
        Return CommonGlobalObject.PATH_ROOT_KAIGO_D & sPath.Substring(3)
    End Function

    ''' <summary>
    ''' パスをフォルダ（末尾の区切りなし）とファイル名に分ける
    ''' </summary>
    Public Sub FilePathNameGet(ByVal sFullPath As String, ByRef sFolder As String, ByRef sFileName As String)
        sFolder = FilePathGet(sFullPath)
        sFileName = FileNameGet(sFullPath)
    End Sub

    ''' <summary>パスのファイル名部分</summary>
    Public Function FileNameGet(ByVal sFullPath As String) As String
        ' With no separator, LastSeparator returns -1, so the whole string is the file name.
        Return sFullPath.Substring(LastSeparator(sFullPath) + 1)
    End Function

    ''' <summary>パスのフォルダ部分（末尾の区切りなし）</summary>
    Public Function FilePathGet(ByVal sFullPath As String) As String
        ' Math.Max turns a missing separator into 0, giving "". "C:\a.txt" gives "C:", since the
        ' trailing separator is always dropped.
        Return sFullPath.Substring(0, Math.Max(LastSeparator(sFullPath), 0))
    End Function

    ''' <summary>フォルダパスの末尾に区切り（\）を付ける</summary>
    Public Function FilePathEdit(ByVal sFolder As String) As String
        ' Either slash counts as a trailing separator; otherwise a backslash is added, so ""
        ' becomes "\".
        If sFolder.EndsWith("\") OrElse sFolder.EndsWith("/") Then Return sFolder
        Return sFolder & "\"
    End Function

    ''' <summary>ファイル名を引用符で囲む</summary>
    Public Function AddQuotesToFN(ByVal sFileName As String) As String
        Return """" & sFileName & """"
    End Function

    ''' <summary>
    ''' ファイルコピー（上書き）
    ''' </summary>
    ''' <returns>0:正常、1:失敗</returns>
    Public Function FileCopy(ByVal sSrcFile As String, ByVal sDestFile As String) As Integer
        Try
            ' An existing destination is overwritten. Any failure returns 1 and the exception is
            ' discarded.
            File.Copy(sSrcFile, sDestFile, True)
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' ファイル移動（移動先フォルダが無ければ作成し、同名ファイルは置き換える）
    ''' </summary>
    ''' <param name="sSrcFolder">移動元フォルダ（末尾\付き）</param>
    ''' <param name="sDestFolder">移動先フォルダ（末尾\付き）</param>
    ''' <param name="sFileName">ファイル名</param>
    ''' <returns>正常ならTrue</returns>
    Public Function FileMove(ByVal sSrcFolder As String, ByVal sDestFolder As String, ByVal sFileName As String) As Boolean
        Try
            Directory.CreateDirectory(sDestFolder)
            Dim sDest As String = Path.Combine(sDestFolder, sFileName)
            ' File.Move throws when the destination exists, so it is deleted first. A failed move
            ' after that delete leaves neither copy at the destination.
            If File.Exists(sDest) Then File.Delete(sDest)
            ' Path.Combine joins correctly whether or not the folders end with a separator.
            File.Move(Path.Combine(sSrcFolder, sFileName), sDest)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' フォルダ削除（配下も含めて削除する）
    ''' </summary>
    ''' <returns>0:正常、1:失敗</returns>
    Public Function FolderDelete(ByVal sFolder As String) As Integer
        Try
            ' A folder that is already missing counts as success and returns 0.
            If Directory.Exists(sFolder) Then Directory.Delete(sFolder, True)
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' フォルダが存在し、空であればTrue
    ''' </summary>
    Public Function FolderEmptyCheck(ByVal sFolder As String) As Boolean
        ' A missing folder gives False, not "empty". Hidden files and subfolders count as content.
        Return Directory.Exists(sFolder) AndAlso Directory.GetFileSystemEntries(sFolder).Length = 0
    End Function

    ''' <summary>
    ''' テキストファイル出力（Shift_JIS、上書き）
    ''' </summary>
    Public Sub OutputTextFile(ByVal sFilePath As String, ByVal sText As String)
        File.WriteAllText(sFilePath, sText, IniEncoding)
    End Sub

    Private Shared Function LastSeparator(ByVal sPath As String) As Integer
        ' Both separators are checked, so mixed "\" and "/" paths split at the last one of either.
        Return sPath.LastIndexOfAny(New Char() {"\"c, "/"c})
    End Function

#Region "iniファイル操作"

    Private Shared Function IniRead(ByVal sIniPath As String) As List(Of String)
        If String.IsNullOrEmpty(sIniPath) OrElse Not File.Exists(sIniPath) Then
            Return New List(Of String)
        End If
        Dim sText As String = File.ReadAllText(sIniPath, IniEncoding)
        ' CRLF is normalised to LF before splitting, so files with either ending give the same
        ' lines.
        Dim lines As New List(Of String)(sText.Replace(vbCrLf, vbLf).Split(CChar(vbLf)))
        ' This drops the empty item left by the final newline, so repeated ProfileSet calls do not
        ' add a blank line each time.
        If lines.Count > 0 AndAlso lines(lines.Count - 1) = "" Then lines.RemoveAt(lines.Count - 1)
        Return lines
    End Function

    Private Shared Function IniIsSection(ByVal sLine As String) As Boolean
        Dim s As String = sLine.Trim()
        ' Leading spaces are allowed, and a line needs both "[" and a later "]" to count as a
        ' header.
        Return s.StartsWith("[") AndAlso s.Contains("]")
    End Function

    Private Shared Function IniFindSection(ByVal lines As List(Of String), ByVal sSection As String) As Integer
        For i As Integer = 0 To lines.Count - 1
            If IniIsSection(lines(i)) Then
                Dim s As String = lines(i).Trim()
                ' The name is the text between "[" and the first "]", trimmed and compared
                ' case-insensitively. With duplicate sections, only the first is ever used.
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
            ' Lines starting with ";" are skipped, and iEq > 0 excludes lines that begin with "=".
            ' Keys match case-insensitively and only within their own section, and the first match
            ' wins.
            If iEq > 0 AndAlso Not lines(i).TrimStart().StartsWith(";") AndAlso
               String.Equals(lines(i).Substring(0, iEq).Trim(), sKey, StringComparison.OrdinalIgnoreCase) Then
                Return i
            End If
        Next
        Return -1
    End Function

#End Region

End Class
