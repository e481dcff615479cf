' Works out which browser should open a file, and starts it. GFnc_Browser reads the user's browser
' code from Common\KDS_Browser.ini, two folders above the startup folder. It maps that code
' through the CodeName section of KDS_BrowserConfig.ini to a browser display name. It then either
' reports that browser with its file version (program ID "SUPPORT") or returns the text used to
' launch it. CreateLocalBrowsersList finds the executable and version by matching the display name
' against the registered StartMenuInternet clients, and GetDefaultBrowser first turns the user's
' http ProgId into such a name when the default browser is meant. Browser_Execute relies on the
' texts GFnc_Browser returns ("0005", "0006", "既定ブラウザ", "exe,name") to choose between launching
' and each error message.
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32

Public Module MDZ88888

#Region "既定ブラウザ取得関数で使用するパラメータ"
    ''' <summary>
    ''' Folder name combined with the directory two levels above Application.StartupPath to locate
    ''' both INI files.
    ''' </summary>
    Public Const FILE_COMMON As String = "Common"
    ''' <summary>
    ''' Holds the user's browser code under [Browser] Browser=; if the file is absent, GFnc_Browser
    ''' returns "0005".
    ''' </summary>
    Public Const FILE_BROWSER_INI_NAME As String = "KDS_Browser.ini"
    ''' <summary>
    ''' Maps each browser code, used as a key in [CodeName], to a display name that must equal the
    ''' default value of a StartMenuInternet client key; if the file is absent, the result is
    ''' "0006".
    ''' </summary>
    Public Const FILE_BROWSERCONFIG_INI_NAME As String = "KDS_BrowserConfig.ini"
    Public Const SCTION_BROWSERSET As String = "Browser"
    Public Const SCTION_CODENAME As String = "CodeName"
    Public Const KEY_BROWSER As String = "Browser"

    ''' <summary>
    ''' Win32 INI reader: it copies at most nSize - 1 characters plus a terminating null and returns
    ''' the count copied, so with lpDefault "" a missing key or empty value returns 0.
    ''' </summary>
    Public Declare Auto Function GetPrivateProfileString Lib "KERNEL32.DLL" (
        ByVal lpAppName As String,
        ByVal lpKeyName As String,
        ByVal lpDefault As String,
        ByVal lpReturnedString As System.Text.StringBuilder,
        ByVal nSize As Integer,
        ByVal lpFileName As String) As Integer

#End Region

    ''' <summary>
    ''' 既定ブラウザを取得します。
    ''' </summary>
    ''' <param name="programId">ブラウザ取得の為のプログラムID</param>
    ''' <returns>文字列（ブラウザID,ブラウザ名,国際化可否 ）</returns>
    ''' <remarks>エラーの場合は空欄を返す</remarks>
    Public Function GFnc_Browser(programId As String) As String
        ' Every exit assigns one of these: "0005" or "0006" for a missing INI file, a
        ' "Name(Ver.x)" style text for "SUPPORT", or otherwise "既定ブラウザ" or "exe,name".
        GFnc_Browser = ""
        Dim s_browserName As String         'カレントユーザーのブラウザ名称
        Dim strBuf As System.Text.StringBuilder
        Dim strBrowser As String
        Dim strFileName As String
        Dim objBrowser As Browser

        strBuf = New System.Text.StringBuilder
        ' Capacity doubles as nSize in both INI reads, so values of 64 characters or more come
        ' back cut to 63.
        strBuf.Capacity = 64

        '**********************************************************************************************************************************************************************************************
        ' 既定ブラウザ設定からカレントユーザーのブラウザ取得
        '**********************************************************************************************************************************************************************************************

        'ファイルの存在チェック(KDS_Browser.ini)
        strFileName = Path.GetFullPath(Path.Combine(Application.StartupPath, "..\..\"))
        ' Example: a StartupPath of C:\App\bin\Release resolves through "..\..\" to C:\App, giving
        ' C:\App\Common\KDS_Browser.ini.
        strFileName = System.IO.Path.Combine(strFileName, FILE_COMMON)
        strFileName = System.IO.Path.Combine(strFileName, FILE_BROWSER_INI_NAME)

        If System.IO.File.Exists(strFileName) = False Then
            GFnc_Browser = "0005"
            Exit Function
        End If

        'カレントユーザーのブラウザを取得
        strBrowser = ""
        ' A missing key or empty value returns 0 and leaves strBrowser empty, and that empty text
        ' is then used as the key name in the CodeName lookup.
        If MDZ88888.GetPrivateProfileString(MDZ88888.SCTION_BROWSERSET, MDZ88888.KEY_BROWSER, "", strBuf, strBuf.Capacity, strFileName) > 0 Then
            strBrowser = strBuf.ToString
            '取得文字列から終端文字を取り除く
            If InStr(1, strBrowser, vbNullChar, vbBinaryCompare) = 0 Then
            Else
                strBrowser = strBrowser.Substring(1, InStr(1, strBrowser, vbNullChar, vbBinaryCompare) - 1)
            End If
        Else
            strBrowser = ""
        End If
        ' Default result for the launch branch, kept unless the code name maps to a specific
        ' browser.
        s_browserName = "既定ブラウザ"

        '**********************************************************************************************************************************************************************************************
        ' ブラウザの名称、パス、コマンド、バージョン情報をレジストリから取得する
        '**********************************************************************************************************************************************************************************************
        'ファイルの存在チェック(KDS_BrowserConfig.ini)
        strFileName = Path.GetFullPath(Path.Combine(Application.StartupPath, "..\..\"))
        strFileName = System.IO.Path.Combine(strFileName, FILE_COMMON)
        strFileName = System.IO.Path.Combine(strFileName, FILE_BROWSERCONFIG_INI_NAME)

        If System.IO.File.Exists(strFileName) = False Then
            GFnc_Browser = "0006"
            Exit Function
        End If

        'コードネームのブラウザを取得
        Dim strBrowserName As String
        ' The browser code read above is the key here, so its value in [CodeName] decides which
        ' browser follows.
        If MDZ88888.GetPrivateProfileString(MDZ88888.SCTION_CODENAME, strBrowser, "", strBuf, strBuf.Capacity, strFileName) > 0 Then
            strBrowserName = strBuf.ToString
            '取得文字列から終端文字を取り除く
            If InStr(1, strBrowserName, vbNullChar, vbBinaryCompare) = 0 Then
            Else
                strBrowserName = strBrowserName.Substring(1, InStr(1, strBrowserName, vbNullChar, vbBinaryCompare) - 1)
            End If
        Else
            ' "ブラウザ" is the fallback when the code name has no entry, and both branches below
            ' check for exactly this text.
            strBrowserName = "ブラウザ"
        End If

        'バージョン確認/バージョン出力の場合
        If programId.Equals("SUPPORT") Then
            If strBrowserName.Equals("ブラウザ") Then
                'ブラウザを特定できない場合
                GFnc_Browser = "(Ver.不明)"
            Else
                ' strBrowserName is the INI value here; if it is "既定ブラウザ", GetDefaultBrowser first
                ' resolves it from the user's http association.
                objBrowser = GetDefaultBrowser(strBrowserName)

                ' Version stays Nothing when no registered client has the given name, giving
                ' "Name(Ver.－)". An unrecognised ProgId returns Name "" and Version "－", which
                ' goes to the Else branch and also prints "(Ver.－)".
                If String.IsNullOrEmpty(objBrowser.Version) Then
                    GFnc_Browser = objBrowser.Name & "(Ver.－)"
                Else
                    GFnc_Browser = objBrowser.Name & "(Ver." & objBrowser.Version & ")"
                End If
            End If
        Else 'ブラウザを起動する場合
            'ブラウザ記録がない場合　or 既定ブラウザの指定がある場合
            If Not strBrowserName.Equals("既定ブラウザ") AndAlso Not strBrowserName.Equals("ブラウザ") Then
                objBrowser = CreateLocalBrowsersList(strBrowserName)
                ' Example: "chrome.exe,Google Chrome". ExeName is Nothing when no client matches
                ' and "" after a registry failure; either way the text starts with a comma, so
                ' Browser_Execute passes an empty program name to Process.Start and ends in its
                ' Catch.
                s_browserName = objBrowser.ExeName & "," & strBrowserName
            End If

            GFnc_Browser = s_browserName
        End If

    End Function

    ''' <summary>
    ''' Used only for the version report. A specific name goes straight to CreateLocalBrowsersList.
    ''' Otherwise the ProgId is mapped to one of six fixed display names, which must equal a
    ''' registered client name exactly for a path and version to be found.
    ''' </summary>
    Private Function GetDefaultBrowser(browserName As String) As Browser

        Dim wkBrowser As Browser = New Browser()

        ' The ProgId of the user's http association is only consulted when no browser name was
        ' given or it names the default browser. Names are matched by substring in the order
        ' below, and the first hit wins. Without a chosen association the ProgId is empty and
        ' matches none of them.
        Dim DefaultBrowserKey As String = Nothing
        Dim BrowserKey As String = Nothing

        BrowserKey = "MSEdgeHTM"
        If String.IsNullOrEmpty(browserName) OrElse browserName.Contains("既定ブラウザ") Then
            Using UserChoiceKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\Shell\Associations\UrlAssociations\HTTP\UserChoice")
                DefaultBrowserKey = Convert.ToString(UserChoiceKey?.GetValue("ProgId"))
            End Using
            ' Example: a ProgId of ChromeHTML fails the MSEdgeHTM and IE.HTTP tests and sets
            ' "Google Chrome".
            If DefaultBrowserKey.Contains(BrowserKey) Then
                browserName = "Microsoft Edge"
            Else
                BrowserKey = "IE.HTTP"
                If DefaultBrowserKey.Contains(BrowserKey) Then
                    browserName = "Internet Explorer"
                Else
                    BrowserKey = "ChromeHTML"
                    If DefaultBrowserKey.Contains(BrowserKey) Then
                        browserName = "Google Chrome"
                    Else
                        BrowserKey = "FirefoxURL"
                        If DefaultBrowserKey.Contains(BrowserKey) Then
                            browserName = "Mozilla Firefox"
                        Else
                            BrowserKey = "Safari"
                            If DefaultBrowserKey.Contains(BrowserKey) Then
                                browserName = "Safari"
                            Else
                                BrowserKey = "Sleipnir"
                                If DefaultBrowserKey.Contains(BrowserKey) Then
                                    browserName = "Sleipnir"
                                Else
                                    'すべて外れた場合（ブラウザなどをアンインストールされている場合、どのブラウザが起動するかは知らない）
                                    wkBrowser.Name = ""
                                    wkBrowser.Version = "－"
                                    Return wkBrowser
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        '本処理で情報を作る
        wkBrowser = CreateLocalBrowsersList(browserName)
        Return wkBrowser

    End Function

    ''' <summary>
    ''' Scans the registered browser clients for one whose default value equals browserName exactly,
    ''' case included, and fills Name, Path, Version and ExeName from it. The WOW6432Node view is
    ''' read when it exists, otherwise the native key. The loop has no exit on a match, so a later
    ''' matching client overwrites an earlier one. With no match, only Name is set.
    ''' </summary>
    Private Function CreateLocalBrowsersList(browserName As String) As Browser

        Dim wkBrowser As Browser = New Browser()

        wkBrowser.Name = browserName

        Try

            Dim openKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\WOW6432Node\Clients\StartMenuInternet")

            'nullが返ってきたら、WOW6432を見る必要がない
            If openKey Is Nothing Then
                openKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Clients\StartMenuInternet")
            End If

            ' If neither key exists, openKey is Nothing and this throws, which the Catch turns
            ' into Version "不明".
            For Each subKeyName As String In openKey.GetSubKeyNames()
                Dim subKey As RegistryKey = openKey.OpenSubKey(subKeyName)
                'ブラウザの取得
                If String.Equals(browserName, subKey.GetValue("").ToString()) Then
                    wkBrowser.Name = subKey.GetValue("").ToString()
                    Dim browserKey As RegistryKey = subKey.OpenSubKey("shell\open\command")
                    ' Only leading and trailing runs of quotes are removed below, so a command
                    ' with text after the path's closing quote keeps that inner quote, and
                    ' GetVersionInfo then fails, landing in the Catch.
                    wkBrowser.Path = browserKey.GetValue("").ToString()
                    browserKey.Close()
                    '先頭（開始）のダブルクォーテーションを除去
                    wkBrowser.Path = System.Text.RegularExpressions.Regex.Replace(wkBrowser.Path, "^[""]+", "")
                    '後尾（終端）のダブルクォーテーションを除去
                    wkBrowser.Path = System.Text.RegularExpressions.Regex.Replace(wkBrowser.Path, "[""]+$", "")

                    ' Example: a Path of C:\Browsers\b.exe gives ExeName b.exe, since
                    ' LastIndexOf("\") finds the last separator; a path with no backslash gives -1
                    ' + 1 = 0, so ExeName is the whole string.
                    If Not wkBrowser.Path Is Nothing Then
                        'バージョン
                        wkBrowser.Version = FileVersionInfo.GetVersionInfo(wkBrowser.Path).FileVersion
                        '実行ファイル名
                        wkBrowser.ExeName = wkBrowser.Path.Substring(wkBrowser.Path.LastIndexOf("\") + 1, wkBrowser.Path.Length - wkBrowser.Path.LastIndexOf("\") - 1)
                    Else
                        wkBrowser.Version = "－"
                        wkBrowser.ExeName = ""
                    End If
                End If
                subKey.Close()
            Next
            openKey.Close()

        Catch

            ' Fields set before the failure, such as Path, are kept; only ExeName, Version and
            ' Name are reset here.
            wkBrowser.ExeName = ""
            wkBrowser.Version = "不明"

            ' A Nothing browserName becomes "", so callers see an empty Name rather than Nothing.
            If String.IsNullOrEmpty(browserName) Then
                wkBrowser.Name = ""
            Else
                '取得が失敗する場合は、ブラウザを特定する
                wkBrowser.Name = browserName
            End If
        End Try

        Return wkBrowser

    End Function


    ''' <summary>
    ''' Opens s_FullFilePath in the browser chosen by GFnc_Browser. Program ID "KAIGO_D" is not
    ''' "SUPPORT", so it takes the launch branch and yields "既定ブラウザ", "exe,name", "0005" or "0006".
    ''' </summary>
    Public Sub Browser_Execute(s_FullFilePath As String)

        Dim stbrowser As String = MDZ88888.GFnc_Browser("KAIGO_D")

        Try

            'ユーザー登録がない場合　or 既定ブラウザの指定がある場合
            If stbrowser.Contains("既定ブラウザ") Then
                ' Starting the file itself leaves the choice of program to Process.Start instead
                ' of a configured executable.
                System.Diagnostics.Process.Start(s_FullFilePath)
            Else
                ' The part before the first comma is the executable name, and the file is passed
                ' as its argument. For "0005" or "0006" there is no comma, so the start is
                ' attempted with that code as the program, and if it throws the Catch reports the
                ' missing INI file.
                System.Diagnostics.Process.Start(stbrowser.Split(","c)(0), s_FullFilePath)
            End If

        Catch ex As Exception
            'エラーダイアログ表示
            If stbrowser.Contains("既定ブラウザ") Then
                ' The checks run in this order, so any text containing "既定ブラウザ" is reported as the
                ' default browser before the codes are tested.
                GFnc_Message("ED9931", "既定ブラウザ" & "が起動できません。" & vbCrLf & "介護伝送ソフトヘルプデスクにご連絡ください。", MessageBoxDefaultButton.Button1)
            ElseIf stbrowser.Contains("0005") Then
                GFnc_Message("ED9932", "KDS_Browser.iniファイルが見つかりません。" & vbCrLf & "介護伝送ソフトヘルプデスクにご連絡ください。", MessageBoxDefaultButton.Button1)
            ElseIf stbrowser.Contains("0006") Then
                GFnc_Message("ED9933", "KDS_BrowserConfig.iniファイルが見つかりません。" & vbCrLf & "介護伝送ソフトヘルプデスクにご連絡ください。", MessageBoxDefaultButton.Button1)
            Else
                ' Every other launch-branch result has the "exe,name" form, so index 1 is the
                ' display name.
                GFnc_Message("ED9931", stbrowser.Split(","c)(1) & "が起動できません。" & vbCrLf & "介護伝送ソフトヘルプデスクにご連絡ください。", MessageBoxDefaultButton.Button1)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Holder filled by CreateLocalBrowsersList and GetDefaultBrowser. Unset properties stay
    ''' Nothing, and besides a real file version, Version can carry the markers "－" or "不明".
    ''' </summary>
    Public Class Browser

        Private strName As String
        Private strPath As String
        Private strExeName As String
        Private strVersion As String

        Public Property Name() As String
            Get
                Return strName
            End Get
            Set(ByVal Value As String)
                strName = Value
            End Set
        End Property

        Public Property Path() As String
            Get
                Return strPath
            End Get
            Set(ByVal Value As String)
                strPath = Value
            End Set
        End Property

        Public Property ExeName() As String
            Get
                Return strExeName
            End Get
            Set(ByVal Value As String)
                strExeName = Value
            End Set
        End Property

        Public Property Version() As String
            Get
                Return strVersion
            End Get
            Set(ByVal Value As String)
                strVersion = Value
            End Set
        End Property

    End Class


End Module
