' Gathers support details for display: a serial number from a shared config ini, contact entries
' and web addresses from a constant ini, the OS caption and version through WMI, browser
' information, and product versions read from Windows Installer product keys in the registry.
' SupportInfoGet drives the work and first calls SerialNoGet, stopping with that call's error code
' and message if it fails. SerialNoSet writes the same CONFIG/SerialNoV9 entry that SerialNoGet
' reads. Each public method builds a fresh result entity with Result False and sets it True only
' at its normal end. On an exception, each one fills code EC9991 with the exception text, then
' logs or shows a message depending on SoftSbtGet.
Imports KDS_DL_COMMON
Imports KDS_DL_COMMONLOG
Imports KDS_DL_RESULTINFO

Imports Microsoft.Win32
Imports System.IO
Imports System.Management
Imports System.Windows.Forms

Public Class SupportDao

    ''' <summary>
    ''' Version(16進数→10進数＋"."形式)
    ''' </summary>
    ''' <param name="strHexVersion">16進数Version</param>
    ''' <returns>Version(10進数+各ピリオド区切り)</returns>
    ''' <remarks></remarks>
    Private Function LFnc_Convert_HexToDec_Version(strHexVersion As String) As String

        ' Turns an eight-digit hex string into "major.minor.inner". Digits 1–2 and 3–4 become the
        ' first two parts and digits 5–8 the third, each parsed as hex through the &H prefix and
        ' written in decimal. For example, "0302000A" gives 3, 2 and 0x000A = 10, so "3.2.10".
        ' With shorter input, Mid returns too few or no digits, and any parse failure returns an
        ' empty string instead of throwing.
        Try
            '引数の長さは「8」のみ
            'Ex:引数strVersion="00030203":return="3.2.3"

            Dim strVersion As String
            Dim strMajorVersion As String       'Majorバージョン
            Dim strMinorVersion As String       'Minorバージョン
            Dim strInnerVersion As String       'Innerバージョン

            Dim intMajorVersion As Integer      'Majorバージョン
            Dim intMinorVersion As Integer      'Minorバージョン
            Dim intInnerVersion As Integer      'Innerバージョン


            strMajorVersion = Mid(strHexVersion, 1, 2)
            intMajorVersion = CInt("&H" & strMajorVersion)

            strMinorVersion = Mid(strHexVersion, 3, 2)
            intMinorVersion = CInt("&H" & strMinorVersion)

            ' The inner part takes four hex digits, so it can reach 65535, while major and minor
            ' stop at 255.
            strInnerVersion = Mid(strHexVersion, 5, 4)
            intInnerVersion = CInt("&H" & strInnerVersion)

            strVersion = intMajorVersion & "." & intMinorVersion & "." & intInnerVersion

            Return strVersion

        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' サポート情報の取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SupportInfoGet() As SupportInfoEntity

        ' Every lookup after the serial number writes straight into rtnEntity, so a later
        ' exception still returns the fields already filled, with Result False.
        Const C_INI_CONST = "KDS_Constant.ini"

        Dim oneData As ManagementBaseObject

        Dim rtnEntity As New SupportInfoEntity
        Dim serialEntity As New SerialNoEntity
        rtnEntity.Result = False

        Dim strConstIniPath As String
        Dim strDIniPath As String
        Dim clsCM As New CommonManager
        Dim clsCLM As New CommonLogManager
        Dim intSoftSBT As Integer

        '20230602 ADD start
        Dim KeyName As String
        Dim Software As String
        Dim RegKey As RegistryKey
        Dim VersionValue As Integer
        Dim VersionHex As String
        Dim Version() As String
        '20230602 ADD end

        Try

            ' シリアル番号の取得
            serialEntity = Me.SerialNoGet()
            ' A serial failure ends the call here and passes the inner error code and message
            ' through unchanged; SerialNoGet has already logged or shown any exception.
            If serialEntity.Result = False Then
                rtnEntity.ErrorCode = serialEntity.ErrorCode
                rtnEntity.ErrorMessage = serialEntity.ErrorMessage
                Return rtnEntity
            End If
            rtnEntity.SerialNo = serialEntity.SerialNo

            'KDS_Constant.iniのPATHを取得
            strConstIniPath = Path.GetFullPath(Path.Combine(Application.StartupPath, "..\..\"))
            ' The constant ini sits in a Common folder two levels above the executable's folder.
            ' With a startup path of C:\A\B\C, GetFullPath resolves to C:\A\ and the file becomes
            ' C:\A\Common\KDS_Constant.ini.
            strConstIniPath = Path.Combine(strConstIniPath, "Common")
            strConstIniPath = Path.Combine(strConstIniPath, C_INI_CONST)
            'KDS_Constant.ini存在チェック
            intSoftSBT = clsCM.SoftSbtGet
            ' Both branches set EC9901 and differ only in the message chosen by SoftSbtGet; the
            ' method carries on to the reads below with this path.
            If clsCM.FileExistCheck(strConstIniPath) = False Then
                If intSoftSBT = 1 Then
                    rtnEntity.ErrorCode = "EC9901"
                    rtnEntity.ErrorMessage = "ファイルが存在しません。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。"
                Else
                    rtnEntity.ErrorCode = "EC9901"
                    rtnEntity.ErrorMessage = "インストール時に設定したファイルが存在しません。" & vbCrLf & vbCrLf & _
                                            "簡易入力ソフトを再インストールしてください。"
                End If
            End If

            'E-Mail
            rtnEntity.Tel = clsCM.ProfileGet("CONST", "TelNo", "", strConstIniPath)
            ' Each contact entry and site address is read from the CONST section with an empty
            ' default, while the top page address below is fixed in code.
            rtnEntity.Fax = clsCM.ProfileGet("CONST", "FaxNo", "", strConstIniPath)
            rtnEntity.Email = clsCM.ProfileGet("CONST", "E-Mail", "", strConstIniPath)
            rtnEntity.SoftwareHPAdress = clsCM.ProfileGet("CONST", "KaigoSoftURL", "", strConstIniPath)
            rtnEntity.MasterHPAdress = clsCM.ProfileGet("CONST", "KaigoMasterURL", "", strConstIniPath)
            rtnEntity.KaigoTOPAdress = "https://www.kokuho.or.jp/kaigosoft/index.html"

            '【OS】【ServicePack】
            Dim objSrch As ManagementObjectSearcher
            ' Values are assigned once per returned instance, so if WMI returns more than one, the
            ' last one's values remain. ServicePack joins the version number and CSDVersion with a
            ' space.
            objSrch = New ManagementObjectSearcher("Select * From Win32_OperatingSystem")

            Dim objResults As ManagementObjectCollection = objSrch.Get()
            For Each oneData In objResults
                rtnEntity.OS = oneData("Caption")
                rtnEntity.ServicePack = CStr(oneData("Version")) & " " & CStr(oneData("CSDVersion"))
            Next
            objResults.Dispose()
            objSrch.Dispose()

            '【ブラウザ】
            Dim strBrowser As String
            strBrowser = MDZ88888.GFnc_Browser("SUPPORT")
            ' GFnc_Browser's results "0005" and "0006" map to EC0005/EC0006 with a placeholder
            ' version text; any other result is stored as the browser description. These errors do
            ' not stop the method.
            If strBrowser.Equals("0005") Then
                rtnEntity.ErrorCode = "EC0005"
                rtnEntity.ErrorMessage = "KDS_Browser.iniファイルが見つかりません。" & vbCrLf & "介護伝送ソフトヘルプデスクにご連絡ください。"
                rtnEntity.BrowserInfo = "(Ver.不明)"

            ElseIf strBrowser.Equals("0006") Then
                rtnEntity.ErrorCode = "EC0006"
                rtnEntity.ErrorMessage = "KDS_BrowserConfig.iniファイルが見つかりません。" & vbCrLf & "介護伝送ソフトヘルプデスクにご連絡ください。"
                rtnEntity.BrowserInfo = "(Ver.不明)"

            Else
                rtnEntity.BrowserInfo = strBrowser

            End If

            '20230602 ADD start
            KeyName = "Version"
            ' The D version is looked up under one Installer product key, then under a second if
            ' the first is absent. If neither exists, the version is an empty string.
            Software = "Installer\Products\E39C6E845FA91704699D0FAD0ABCC06D"
            RegKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(Software)
            If RegKey Is Nothing Then
                Software = "Installer\Products\00BC37D798DF150439EA0505C457C473"
                RegKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(Software)
                If RegKey Is Nothing Then
                    rtnEntity.Kaigo_D_Version = ""
                End If
            End If
            If Not RegKey Is Nothing Then
                ' If the Version value is missing, GetValue returns Nothing, which CInt turns into
                ' 0, giving "0.0.0". The number is written as hex, left-padded with zeros and cut
                ' to its rightmost eight digits, so the converter always gets eight: 0x0302000A
                ' becomes "302000A", then "0302000A".
                VersionValue = CInt(RegKey.GetValue(KeyName))
                VersionHex = VersionValue.ToString("X")
                VersionHex = "00000000" & VersionHex
                VersionHex = VersionHex.Substring(VersionHex.Length - 8)
                rtnEntity.Kaigo_D_Version = LFnc_Convert_HexToDec_Version(VersionHex)
                RegKey.Close()
            End If

            ' The L version has a single product key with no fallback, and its conversion mirrors
            ' the D branch.
            Software = "Installer\Products\0CFB22F5A5550D54297E0B29F22AFDBC"
            RegKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(Software)
            If RegKey Is Nothing Then
                rtnEntity.Kaigo_L_Version = ""
            Else
                VersionValue = CInt(RegKey.GetValue(KeyName))
                VersionHex = VersionValue.ToString("X")
                VersionHex = "00000000" & VersionHex
                VersionHex = VersionHex.Substring(VersionHex.Length - 8)
                rtnEntity.Kaigo_L_Version = LFnc_Convert_HexToDec_Version(VersionHex)
                RegKey.Close()
            End If

            ' The API version pads each part to at least two digits: "3.2.10" becomes "03.02.10",
            ' and a part such as "515" keeps its length. An empty Kaigo_D_Version splits into one
            ' empty part, which becomes "00".
            Version = rtnEntity.Kaigo_D_Version.Split("."c)
            For i = 0 To (Version.Length - 1)
                Version(i) = Version(i).PadLeft(2, "0"c)
            Next
            rtnEntity.Kaigo_D_Version_API = String.Join(".", Version)

            ' Kaigo_D.ini is read from the executable's own folder, not the Common folder. Its
            ' absence is reported only when SoftSbtGet is 1, and the VENDOR read below still runs.
            strDIniPath = Application.StartupPath & "\" & "Kaigo_D.ini"
            If clsCM.FileExistCheck(strDIniPath) = False Then
                If intSoftSBT = 1 Then
                    rtnEntity.ErrorCode = "EC9901"
                    rtnEntity.ErrorMessage = "ファイルが存在しません。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。"
                End If
            End If
            ' A VENDOR value of "TRUE" in any letter case appends "-1"; anything else, including
            ' the empty default, appends "-0". For example, "03.02.10" becomes "03.02.10-1" or
            ' "03.02.10-0".
            If String.Equals(clsCM.ProfileGet("OPTION", "VENDOR", "", strDIniPath), "TRUE", StringComparison.InvariantCultureIgnoreCase) Then
                rtnEntity.Kaigo_D_Version_API &= "-1"
            Else
                rtnEntity.Kaigo_D_Version_API &= "-0"
            End If

            rtnEntity.Result = True
            Return rtnEntity

        Catch ex As Exception
            rtnEntity.ErrorCode = "EC9991"
            rtnEntity.ErrorMessage = "アプリケーションでエラーが発生しました。" & vbCrLf & _
                                    "伝送通信ソフトを終了し、再度実施してください。" & vbCrLf & vbCrLf & _
                                    ex.ToString

            ' SoftSbtGet is read again because the exception may have come before the earlier
            ' read. Values 1 and 2 are passed to OutputLog, and any other value shows the message
            ' through GFnc_MessageFromDLL.
            intSoftSBT = clsCM.SoftSbtGet
            If intSoftSBT = 1 Then
                clsCLM.OutputLog(1, ex, "")
            ElseIf intSoftSBT = 2 Then
                clsCLM.OutputLog(2, ex, "")
            Else
                GFnc_MessageFromDLL("EC9991", "アプリケーションでエラーが発生しました。" & _
                                                vbCrLf & _
                                                "伝送通信ソフトを終了し、再度実施してください。" & _
                                                vbCrLf & _
                                                vbCrLf & _
                                                ex.ToString, MessageBoxDefaultButton.Button1)

            End If
            Return rtnEntity
        End Try


    End Function

    ''' <summary>
    ''' シリアル番号の取得（Ver.8～）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SerialNoGet() As SerialNoEntity

        ' Reads the serial number from the SerialNoV9 entry in the CONFIG section of
        ' KDS_Config.ini, which sits in the same Common folder as the constant ini. A missing file
        ' returns EC9901 with Result False. An existing file without the entry yields the empty
        ' default with Result True.
        Const C_INI_CONFIG = "KDS_Config.ini"
        Dim rtnEntity As New SerialNoEntity
        Dim strConfigIniPath As String
        Dim clsCM As New CommonManager
        Dim clsCLM As New CommonLogManager

        rtnEntity.Result = False
        Try

            'KDS_Config.iniのPATHを取得
            strConfigIniPath = Path.GetFullPath(Path.Combine(Application.StartupPath, "..\..\"))
            strConfigIniPath = Path.Combine(strConfigIniPath, "Common")
            strConfigIniPath = Path.Combine(strConfigIniPath, C_INI_CONFIG)
            'KDS_Config.ini存在チェック
            If clsCM.FileExistCheck(strConfigIniPath) = False Then
                rtnEntity.ErrorCode = "EC9901"
                rtnEntity.ErrorMessage = "ファイルが存在しません。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。"
                Return rtnEntity
            End If
            'シリアル番号の取得
            rtnEntity.SerialNo = clsCM.ProfileGet("CONFIG", "SerialNoV9", "", strConfigIniPath)

            rtnEntity.Result = True
            Return rtnEntity

        Catch ex As Exception
            rtnEntity.ErrorCode = "EC9991"
            rtnEntity.ErrorMessage = "アプリケーションでエラーが発生しました。" & vbCrLf & _
                                    "伝送通信ソフトを終了し、再度実施してください。" & vbCrLf & vbCrLf & _
                                    ex.ToString

            ' SoftSbtGet is consulted only on failure here: 1 or 2 go to the log, and other values
            ' show a message box.
            Dim intSoftSBT As Integer = clsCM.SoftSbtGet

            If intSoftSBT = 1 Then
                clsCLM.OutputLog(1, ex, "")
            ElseIf intSoftSBT = 2 Then
                clsCLM.OutputLog(2, ex, "")
            Else
                GFnc_MessageFromDLL("EC9991", "アプリケーションでエラーが発生しました。" & _
                                                vbCrLf & _
                                                "伝送通信ソフトを終了し、再度実施してください。" & _
                                                vbCrLf & vbCrLf & _
                                                ex.ToString, MessageBoxDefaultButton.Button1)

            End If
            Return rtnEntity
        End Try

    End Function

    ''' <summary>
    ''' シリアル番号の設定（Ver.8～）
    ''' </summary>
    ''' <param name="sSerialNo">シリアル番号</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SerialNoSet(sSerialNo As String) As DataSourceResultInfoEntity

        ' Writes the given serial to the CONFIG/SerialNoV9 entry that SerialNoGet reads, after
        ' checking that the file exists; the value is passed on as is. Result becomes True once
        ' ProfileSet returns without throwing, since its outcome is not inspected.
        Const C_INI_CONFIG = "KDS_Config.ini"

        Dim rtnEntity As New DataSourceResultInfoEntity
        rtnEntity.Result = False

        Dim strConfigIniPath As String
        Dim clsCM As New CommonManager
        Dim clsCLM As New CommonLogManager
        Dim intSoftSBT As Integer
        Try

            'KDS_Config.iniのPATHを取得
            strConfigIniPath = Path.GetFullPath(Path.Combine(Application.StartupPath, "..\..\"))
            strConfigIniPath = Path.Combine(strConfigIniPath, "Common")
            strConfigIniPath = Path.Combine(strConfigIniPath, C_INI_CONFIG)
            'KDS_Config.ini存在チェック
            If clsCM.FileExistCheck(strConfigIniPath) = False Then
                rtnEntity.ErrorCode = "EC9901"
                rtnEntity.ErrorMessage = "ファイルが存在しません。" & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。"

                Return rtnEntity
            End If
            'シリアルNoの設定
            Call clsCM.ProfileSet("CONFIG", "SerialNoV9", sSerialNo, strConfigIniPath)

            rtnEntity.Result = True
            Return rtnEntity
        Catch ex As Exception
            rtnEntity.ErrorCode = "EC9991"
            rtnEntity.ErrorMessage = "アプリケーションでエラーが発生しました。" & vbCrLf & _
                                    "伝送通信ソフトを終了し、再度実施してください。" & vbCrLf & vbCrLf & _
                                    ex.ToString

            ' Failure handling matches the other public methods: EC9991 with the exception text,
            ' then logging for 1 or 2, or a message for any other value.
            intSoftSBT = clsCM.SoftSbtGet
            If intSoftSBT = 1 Then
                clsCLM.OutputLog(1, ex, "")
            ElseIf intSoftSBT = 2 Then
                clsCLM.OutputLog(2, ex, "")
            Else
                GFnc_MessageFromDLL("EC9991", "アプリケーションでエラーが発生しました。" & _
                                                vbCrLf & _
                                                "伝送通信ソフトを終了し、再度実施してください。" & _
                                                vbCrLf & vbCrLf & _
                                                ex.ToString, MessageBoxDefaultButton.Button1)

            End If
            Return rtnEntity
        End Try

    End Function



End Class
