' Picks and launches the browser used to show files, driven by two INI files in a Common folder
' two levels above the startup folder. GFnc_Browser reads a browser key from KDS_Browser.ini and
' maps it through the CodeName section of KDS_BrowserConfig.ini. For programId "SUPPORT" it builds
' a name-and-version label; for any other programId it builds an "exe,code name" pair for
' launching. GetDefaultBrowser can resolve the user's HTTP handler into a name, and
' CreateLocalBrowsersList finds the executable and its file version under the StartMenuInternet
' registry key. Browser_Execute calls GFnc_Browser, opens the file, and turns the "0005" and
' "0006" codes into messages when opening fails.
Option Explicit On

Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports System.Text.RegularExpressions

Module MDZ88888
    '*******************************************************************************
    '機能　　　：　ブラウザ
    '*******************************************************************************
    ' グローバル定数宣言
    Public Const FILE_COMMON = "Common"
    Public Const FILE_BROWSER_INI_NAME = "KDS_Browser.ini"
    Public Const FILE_BROWSERCONFIG_INI_NAME = "KDS_BrowserConfig.ini"

    Public Const GCNS_EXTENSION_HTML As String = ".html"
    Public Const GCNS_EXTENSION_HTM As String = ".htm"

    Public Const SCTION_BROWSERSET = "Browser"
    Public Const SCTION_CODENAME = "CodeName"

    Public Const KEY_BROWSER = "Browser"

    ''' <summary>
    ''' Win32 INI reader: it copies at most nSize minus one characters of the value into the buffer,
    ''' uses lpDefault when the key is absent, and returns the count copied, so callers treat a
    ''' result above zero as a value found.
    ''' </summary>
    Public Declare Auto Function GetPrivateProfileString Lib "KERNEL32.DLL" _
                                                     (ByVal lpAppName As String, _
                                                      ByVal lpKeyName As String, _
                                                      ByVal lpDefault As String, _
                                                      ByVal lpReturnedString As StringBuilder, _
                                                      ByVal nSize As Integer, _
                                                      ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Plain data holder filled by CreateLocalBrowsersList; any field may stay Nothing when no
    ''' registry entry matches.
    ''' </summary>
    Public Class Browser
        Private strName As String
        Private strPath As String
        Private strExeName As String
        Private strVersion As String
        Public Property Name As String
            Get
                Name = strName
            End Get
            Set(value As String)
                strName = value
            End Set
        End Property
        Public Property Path As String
            Get
                Path = strPath
            End Get
            Set(value As String)
                strPath = value
            End Set
        End Property
        Public Property ExeName As String
            Get
                ExeName = strExeName
            End Get
            Set(value As String)
                strExeName = value
            End Set
        End Property
        Public Property Version As String
            Get
                Version = strVersion
            End Get
            Set(value As String)
                strVersion = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' 機能　　：　ブラウザを検索します。
    ''' </summary>
    ''' <param name="programId">プログラムID</param>
    Public Function GFnc_Browser(ByVal programId As String) As String
        Dim p_Buffer As StringBuilder
        p_Buffer = New StringBuilder
        ' Both INI reads share this buffer, so the second read overwrites the first, and values
        ' longer than 63 characters come back cut short.
        p_Buffer.Capacity = 64

        ' 変数定義
        Dim strUserBrowserInitFile As String
        Dim strBrowsers As String
        Dim RtnVal As String
        ' This text is both the label Browser_Execute looks for and the launch result when no code
        ' name applies.
        Dim strDefaultBrowser = "既定ブラウザ"

        'デフォルトブラウザ
        strUserBrowserInitFile = Path.GetFullPath(Path.Combine(Application.StartupPath(), "..\..\"))
        strUserBrowserInitFile = Path.Combine(strUserBrowserInitFile, FILE_COMMON)
        strUserBrowserInitFile = Path.Combine(strUserBrowserInitFile, FILE_BROWSER_INI_NAME)

        ' ブラウザの設定ファイルのチェック
        If File.Exists(strUserBrowserInitFile) = False Then
            ' The codes "0005" and "0006" are returned in place of a browser string;
            ' Browser_Execute checks for them only when opening fails.
            Return "0005"
        End If

        strBrowsers = ""

        ' If the Browser key is absent, the empty default makes the count zero, and strBrowsers
        ' stays empty.
        If GetPrivateProfileString(SCTION_BROWSERSET, KEY_BROWSER, "", p_Buffer, p_Buffer.Capacity, strUserBrowserInitFile) > 0 Then
            strBrowsers = p_Buffer.ToString()

            If InStr(1, strBrowsers, vbNullChar) = 0 Then
            Else
                strBrowsers = strBrowsers.Substring(1, InStr(1, strBrowsers, vbNullChar) - 1)
            End If
        Else
            strBrowsers = ""
        End If

        'ブラウザコード名称設定ファイル
        Dim strBrowserConfigInitFile As String
        strBrowserConfigInitFile = Path.GetFullPath(Path.Combine(Application.StartupPath(), "..\..\"))
        strBrowserConfigInitFile = Path.Combine(strBrowserConfigInitFile, FILE_COMMON)
        strBrowserConfigInitFile = Path.Combine(strBrowserConfigInitFile, FILE_BROWSERCONFIG_INI_NAME)

        ' ブラウザコード設定ファイルのチェック
        If File.Exists(strBrowserConfigInitFile) = False Then
            Return "0006"
        End If

        Dim strResult = ""

        ' The value read from KDS_Browser.ini is used as the key name inside the CodeName section
        ' of the second file.
        If GetPrivateProfileString(SCTION_CODENAME, strBrowsers, "", p_Buffer, p_Buffer.Capacity, strBrowserConfigInitFile) > 0 Then

            strResult = p_Buffer.ToString()

            If InStr(1, strResult, vbNullChar) = 0 Then
            Else
                strResult = strResult.Substring(1, InStr(1, strResult, vbNullChar) - 1)
            End If
        Else
            ' "ブラウザ" means no code name was found. The SUPPORT branch tests for this exact text
            ' and reports an unknown version; the launch branch opens the default browser.
            strResult = "ブラウザ"
        End If


        Dim objBrowser As Browser = Nothing
        ' 戻り値設定
        If programId.Equals("SUPPORT") Then
            If strResult.Equals("ブラウザ") Then
                RtnVal = "(Ver.不明)"
            Else
                '別メソッドへいく
                objBrowser = GetDefaultBrowser(strResult)
                ' A Browser from a failed ProgId match in GetDefaultBrowser carries Version "－",
                ' which is not empty, so the label becomes an empty name followed by "(Ver.－)".
                If String.IsNullOrEmpty(objBrowser.Version) Then
                    RtnVal = objBrowser.Name & "(Ver.－)"
                Else
                    RtnVal = objBrowser.Name & "(Ver." & objBrowser.Version & ")"
                End If
            End If
        Else
            ' 取得したブラウザから表示するブラウザを選択する。コード名称がない（"ブラウザ"）時は既定ブラウザ。
            If Not strResult.Equals(strDefaultBrowser) AndAlso Not strResult.Equals("ブラウザ") Then
                objBrowser = CreateLocalBrowsersList(strResult)
                ' For an ExeName of b.exe and code name X this gives "b.exe,X"; Browser_Execute
                ' starts part 0 and names part 1 in its error message. If no registry entry
                ' matched, ExeName is Nothing and the string begins with the comma.
                strDefaultBrowser = objBrowser.ExeName & "," & strResult
            End If
            ' 戻り値設定
            RtnVal = strDefaultBrowser
        End If

        Return RtnVal
    End Function

    ''' <summary>
    ''' 機能　　：　ブラウザを検索します。
    ''' </summary>
    ''' <param name="browserName">ブラウザ</param>
    Private Function GetDefaultBrowser(ByVal browserName As String) As Browser
        Dim objBrowser As New Browser
        Dim key As String = Nothing
        Dim progId As String = Nothing
        '-----------------------------------------------
        'Edge(Windows8.1からIEより上位にきました)
        'OS:Windows10
        key = "MSEdgeHTM"
        ' The user's HTTP handler is looked up only when no name is given or the name contains
        ' "既定ブラウザ". Otherwise the given name goes straight to the machine registry lookup.
        ' Without a chosen handler the ProgId is empty and matches no browser below.
        If String.IsNullOrEmpty(browserName) OrElse browserName.Contains("既定ブラウザ") Then
            ' レジストリ呼び出し
            Using userChoice As RegistryKey = Registry.CurrentUser _
              .OpenSubKey("Software\Microsoft\Windows\Shell\Associations\UrlAssociations\HTTP\UserChoice")
                progId = Convert.ToString(userChoice?.GetValue("ProgId"))
            End Using
            ' The ProgId fragments are tried in order and the first match sets the display name
            ' that CreateLocalBrowsersList compares with registry entries.
            If progId.Contains(key) Then
                browserName = "Microsoft Edge"
            Else
                '-----------------------------------------------

                'IE
                key = "IE.HTTP"
                If progId.Contains(key) Then
                    browserName = "Internet Explorer"
                Else
                    'Chrome
                    key = "ChromeHTML"
                    If progId.Contains(key) Then
                        browserName = "Google Chrome"
                    Else
                        'FireFox
                        key = "FirefoxURL"
                        If progId.Contains(key) Then
                            browserName = "Mozilla Firefox"
                        Else
                            'Safari
                            key = "Safari"
                            If progId.Contains(key) Then
                                browserName = "Safari"
                            Else
                                'Sleipnir(スレイプニール)
                                key = "Sleipnir"
                                If progId.Contains(key) Then
                                    browserName = "Sleipnir"
                                Else
                                    '上手くいかないとき
                                    objBrowser.Name = ""
                                    objBrowser.Version = "－"     '文字列
                                    Return objBrowser
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Reached with either the name resolved from the ProgId or the caller's name unchanged.
        objBrowser = CreateLocalBrowsersList(browserName)
        Return objBrowser
    End Function

    ''' <summary>
    ''' 機能　　：　規定のブラウザ関連情報を検索します。
    ''' </summary>
    ''' <param name="browserName">ブラウザ</param>
    Private Function CreateLocalBrowsersList(ByVal browserName As String) As Browser
        Dim objBrowser As New Browser
        objBrowser.Name = browserName
        ' 試行
        Try
            ' The key under WOW6432Node is tried first; the plain key is used only when that one
            ' does not exist.
            Dim regkey = Registry.LocalMachine _
                              .OpenSubKey("SOFTWARE\WOW6432Node\Clients\StartMenuInternet")
            If regkey Is Nothing Then
                regkey = Registry.LocalMachine _
                                 .OpenSubKey("SOFTWARE\Clients\StartMenuInternet")
            End If

            For Each subKeyName In regkey.GetSubKeyNames
                Dim newKey = regkey.OpenSubKey(subKeyName)
                ' A subkey matches when its default value equals browserName exactly, case
                ' included. If none matches, the result keeps only Name, with Path, Version and
                ' ExeName left Nothing.
                If String.Equals(browserName, newKey.GetValue("").ToString()) Then
                    objBrowser.Name = newKey.GetValue("").ToString()

                    Dim Comkey = newKey.OpenSubKey _
                                     ("shell\open\command")

                    'ブラウザの実行ファイルパスを取得
                    objBrowser.Path = Comkey.GetValue("").ToString()
                    Comkey.Close()

                    '前後の半角ダブルクォーテーションを削除する
                    objBrowser.Path = Regex.Replace(objBrowser.Path, "^[""]+", "")
                    objBrowser.Path = Regex.Replace(objBrowser.Path, "[""]+$", "")

                    'バージョン取得
                    If objBrowser.Path IsNot Nothing Then
                        objBrowser.Version = FileVersionInfo.GetVersionInfo(objBrowser.Path).FileVersion
                        ' Takes the text after the last backslash: for C:\X\y.exe, LastIndexOf
                        ' gives 4, so Substring(5, 10 - 4 - 1) yields y.exe.
                        objBrowser.ExeName = objBrowser.Path.Substring(objBrowser.Path.LastIndexOf("\") + 1,
                                      objBrowser.Path.Length - objBrowser.Path.LastIndexOf("\") - 1)
                    Else
                        objBrowser.Version = "－"
                        objBrowser.ExeName = ""
                    End If
                End If
                newKey.Close()
            Next
            regkey.Close()
        Catch
            objBrowser.ExeName = ""
            objBrowser.Version = "不明"
            If String.IsNullOrEmpty(browserName) = True Then
                objBrowser.Name = ""
            Else
                objBrowser.Name = browserName
            End If
        End Try
        Return objBrowser
    End Function

    ''' <summary>
    ''' 機能　　：　ブラウザを起動します。
    ''' </summary>
    ''' <param name="s_FullFilePath">ファイル名</param>
    Public Sub Browser_Execute(s_FullFilePath As String)
        Dim strBrowser As String
        ' "KAIGO_D" is not "SUPPORT", so the result is "既定ブラウザ", an "exe,code name" pair or an
        ' error code.
        strBrowser = GFnc_Browser("KAIGO_D")
        '実行
        Try
            ' The default browser is reached through ShellOpen. A configured browser is started
            ' directly only for .html and .htm files, compared without regard to case.
            If strBrowser.Contains("既定ブラウザ") Then
                'ブラウザを開く
                ShellOpen.Start(s_FullFilePath)
            Else
                Dim fileExtension = Path.GetExtension(s_FullFilePath)
                '拡張子判定
                If String.Compare(fileExtension, GCNS_EXTENSION_HTML, True) = 0 Or
                   String.Compare(fileExtension, GCNS_EXTENSION_HTM, True) = 0 Then

                    ' The path is wrapped in quotes so that a path with spaces reaches the browser
                    ' as one argument.
                    System.Diagnostics.Process.Start(strBrowser.Split(","c)(0), """" & s_FullFilePath & """")
                Else
                    'ブラウザを開く
                    ShellOpen.Start(s_FullFilePath)
                End If
            End If
        Catch
            '既定の方法でファイルを開くことができない場合はエラーメッセージを表示する。
            If strBrowser.Contains("既定ブラウザ") Then
                GFnc_Message("ED9931", String.Format("{0}が起動できません。" & vbCrLf & "介護伝送ソフトヘルプデスクにご連絡ください。", "既定ブラウザ"), MessageBoxDefaultButton.Button1)
            ElseIf strBrowser.Contains("0005") Then
                GFnc_Message("ED9932", "KDS_Browser.iniファイルが見つかりません。" & vbCrLf & "介護伝送ソフトヘルプデスクにご連絡ください。", MessageBoxDefaultButton.Button1)
            ElseIf strBrowser.Contains("0006") Then
                GFnc_Message("ED9933", "KDS_BrowserConfig.iniファイルが見つかりません。" & vbCrLf & "介護伝送ソフトヘルプデスクにご連絡ください。", MessageBoxDefaultButton.Button1)
            Else
                ' Part 1 of the launch string is the code name read from KDS_BrowserConfig.ini,
                ' shown as the browser that could not start.
                GFnc_Message("ED9931", String.Format("{0}が起動できません。" & vbCrLf & "介護伝送ソフトヘルプデスクにご連絡ください。", strBrowser.Split(","c)(1)), MessageBoxDefaultButton.Button1)
            End If
        End Try

    End Sub
End Module
