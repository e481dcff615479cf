' Shows a support screen that renders environment and contact details as a generated HTML page in
' a WebBrowser control. It also copies those details to the clipboard, prints them, registers a
' serial number and collects log files into a zip archive. Load fetches a SupportInfoEntity from
' SupportDao, writes System.html beside the executable and navigates to it; each button handler
' fetches the entity again instead of keeping it. The blVendor flag, set once in Load, decides
' whether serial number, contact and homepage data appear on screen, in the clipboard text and in
' the archived info file, and whether the print and serial buttons stay visible. Printing writes a
' CSV, runs PCPP01.ReportPrint on a worker thread through fields it shares with PrintBrowse, and
' keeps the FDS09901 dialog open until that worker closes it.
Imports KDS_DL_SUPPORT
Imports KDS_DL_COMMON
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.IO.Compression

Public Class FDZ10000
    '
    ' ローカル変数定義
    '
    Private blVendor As Boolean
    ''' <summary>
    ''' sXmlFile and sCsvFile are assigned by cmd_print_Click before the print thread starts and are
    ''' read by PrintBrowse on that thread, so both paths must be final before Start is called.
    ''' </summary>
    Private sXmlFile As String
    Private sCsvFile As String
    ''' <summary>
    ''' Printer name returned by PCPP01_GetPrinter; an empty result stops printing before the CSV is
    ''' written.
    ''' </summary>
    Private strPrintName As String
    ''' <summary>
    ''' Mode handed to ReportPrint; cmd_print_Click always sets it to 1.
    ''' </summary>
    Private lngPrintMode As Integer
    ''' <summary>
    ''' Recreated with capacity 1024 on each print; ReportPrint receives it, and its text is shown
    ''' in the failure message after the thread has ended.
    ''' </summary>
    Private strErrMessage As StringBuilder

    ''' <summary>
    ''' Error code from the PCPP01 calls, shown together with strErrMessage when lngRet is nonzero.
    ''' </summary>
    Private iErrCode As Integer
    ''' <summary>
    ''' cmd_print_Click polls this thread's ThreadState to know when PrintBrowse has finished.
    ''' </summary>
    Private PrintThread As System.Threading.Thread
    ''' <summary>
    ''' ReportPrint result, written on the worker thread and read on the UI thread only after the
    ''' wait loop has seen that thread Stopped.
    ''' </summary>
    Private lngRet As Integer
    '
    '   Form  move common
    '
    '   起動時読込　フォーム
    '
    Dim FDS09901 As New FDS09901
    ''' <summary>
    ''' Parameterless delegate that PrintBrowse uses with BeginInvoke to run PrintPreviewFormClose
    ''' on the thread that owns FDS09901.
    ''' </summary>
    Private Delegate Sub VoidDelegate()
    '
    ' Form Load
    '
    Private Sub FDZ10000_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim intTopMost As Integer
        Dim strFileName As String
        Dim HtmlMessage As String

        ' Passed to SetWindowPos as the insert-after handle; with SWP_NOMOVE and SWP_NOSIZE the
        ' call changes only the z-order, and 0 puts the form on top without making it topmost.
        intTopMost = 0                      '標準表示

        ' The page is always written to this fixed local file so the WebBrowser can navigate to a
        ' path; GfsoTff is used below to remove any copy from an earlier run.
        strFileName = Application.StartupPath & "\System.html"  'Html専用テンポラリファイルPBL2-1005
        GfsoTff = CreateObject("Scripting.FileSystemObject")

        ' A Vendor release hides the serial number table, the contact table, the homepage table
        ' and two buttons; any other release type shows them.
        If GFnc_GetReleaseType() = "Vendor" Then
            blVendor = True
        Else
            blVendor = False
        End If

        '環境情報の取得
        Dim supDao As SupportDao = New SupportDao()
        Dim SupportEntity As SupportInfoEntity = New SupportInfoEntity()
        ' When ErrorCode is not empty the message is shown, but loading goes on and the page is
        ' still built from whatever fields the entity holds.
        SupportEntity = supDao.SupportInfoGet()
        If SupportEntity.ErrorCode <> "" Then
            MDZ99999.GFnc_Message(SupportEntity.ErrorCode, SupportEntity.ErrorMessage, MessageBoxDefaultButton.Button1)
        End If

        ' Form Start Position Move
        SetWindowPos(Me.Handle.ToInt32, intTopMost, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)

        '新デザインに伴い、ヘルプ処理を変更
        HtmlMessage = Space(0) & "<html>"
        ' The markup is built by plain concatenation; the td-1, td-2, td-hd and td-list classes in
        ' the style block fix label, value and header widths at 120px, 320px and 460px, so the
        ' tables line up.
        HtmlMessage = HtmlMessage & "<head>"
        HtmlMessage = HtmlMessage & "<title>" & "サポート" & "</title>"
        HtmlMessage = HtmlMessage & "</head>"
        HtmlMessage = HtmlMessage & "<style type = 'text/css'>"
        HtmlMessage = HtmlMessage & "body {"
        HtmlMessage = HtmlMessage & "    background-color:        #dfecfd;"
        HtmlMessage = HtmlMessage & "    font-family:    'ＭＳ Ｐゴシック';"
        HtmlMessage = HtmlMessage & "    font-size:                12px;"
        HtmlMessage = HtmlMessage & "}"
        HtmlMessage = HtmlMessage & ":link"
        HtmlMessage = HtmlMessage & "{"
        HtmlMessage = HtmlMessage & "    color:                #0000FF;"
        HtmlMessage = HtmlMessage & "}"
        HtmlMessage = HtmlMessage & ":visited"
        HtmlMessage = HtmlMessage & "{"
        HtmlMessage = HtmlMessage & "    color:                #0000FF;"
        HtmlMessage = HtmlMessage & "}"
        HtmlMessage = HtmlMessage & "table {"
        HtmlMessage = HtmlMessage & "    font-size:                12px;"
        HtmlMessage = HtmlMessage & "}"
        HtmlMessage = HtmlMessage & ".td-1 {"
        HtmlMessage = HtmlMessage & "    text-align:                right;"
        HtmlMessage = HtmlMessage & "    width:                    120px;"
        HtmlMessage = HtmlMessage & "    background-color:        #CCCCFF;"
        HtmlMessage = HtmlMessage & "}"
        HtmlMessage = HtmlMessage & ".td-2 {"
        HtmlMessage = HtmlMessage & "    text-align:                left;"
        HtmlMessage = HtmlMessage & "    width:                    320px;"
        HtmlMessage = HtmlMessage & "    background-color:        #FFFFFF;"
        HtmlMessage = HtmlMessage & "}"
        HtmlMessage = HtmlMessage & ".td-hd {"
        HtmlMessage = HtmlMessage & "    font-size:                15px;"
        HtmlMessage = HtmlMessage & "    text-align:               center;"
        HtmlMessage = HtmlMessage & "    width:                     460px;"
        HtmlMessage = HtmlMessage & "    background-color:         #335ADC;"
        HtmlMessage = HtmlMessage & "    color:                    #FFFFFF;"
        HtmlMessage = HtmlMessage & "}"
        HtmlMessage = HtmlMessage & ".td-list {"
        HtmlMessage = HtmlMessage & "    text-align:                left;"
        HtmlMessage = HtmlMessage & "    width:                    326px;"
        HtmlMessage = HtmlMessage & "    background-color:        #FFFFFF;"
        HtmlMessage = HtmlMessage & "}"
        HtmlMessage = HtmlMessage & "</style>"
        ' Returning false from oncontextmenu suppresses the browser's right-click menu on this
        ' page.
        HtmlMessage = HtmlMessage & "<body oncontextmenu = 'return false'>"
        HtmlMessage = HtmlMessage & "<div align = 'center'>"
        ' Serial number and contact tables exist only outside vendor mode.
        If Not blVendor Then
            HtmlMessage = HtmlMessage & "<table border = 1>"
            HtmlMessage = HtmlMessage & "    <tr>"
            HtmlMessage = HtmlMessage & "        <td class = 'td-hd' colspan = 2>シリアルナンバー"
            HtmlMessage = HtmlMessage & "        </td>"
            HtmlMessage = HtmlMessage & "    </tr>"
            HtmlMessage = HtmlMessage & "    <tr>"
            HtmlMessage = HtmlMessage & "        <td class = 'td-1'>シリアルナンバー"
            HtmlMessage = HtmlMessage & "        </td>"
            ' A Nothing or empty serial number shows 未設定 in red instead. The id SerialNo on this
            ' cell is what cmd_serialnoregist_Click looks up to refresh the value after
            ' registration.
            If String.IsNullOrEmpty(SupportEntity.SerialNo) Then
                HtmlMessage = HtmlMessage & "        <td id = ""SerialNo"" class = 'td-2'><font color = ""red"">未設定"
            Else
                HtmlMessage = HtmlMessage & "        <td id = ""SerialNo"" class = 'td-2'>" & SupportEntity.SerialNo
            End If
            HtmlMessage = HtmlMessage & "        </td>"
            HtmlMessage = HtmlMessage & "    </tr>"
            HtmlMessage = HtmlMessage & "</table>"
            HtmlMessage = HtmlMessage & "<br>"
            HtmlMessage = HtmlMessage & "<table border = 1>"
            HtmlMessage = HtmlMessage & "    <tr>"
            HtmlMessage = HtmlMessage & "        <td class = 'td-hd' colspan = 2>お問い合わせ先"
            HtmlMessage = HtmlMessage & "        </td>"
            HtmlMessage = HtmlMessage & "    </tr>"
            HtmlMessage = HtmlMessage & "    <tr>"
            HtmlMessage = HtmlMessage & "        <td class = 'td-1'>電話番号"
            HtmlMessage = HtmlMessage & "        </td>"
            HtmlMessage = HtmlMessage & "        <td class = 'td-2'>" & SupportEntity.Tel
            HtmlMessage = HtmlMessage & "        </td>"
            HtmlMessage = HtmlMessage & "    </tr>"
            HtmlMessage = HtmlMessage & "    <tr>"
            HtmlMessage = HtmlMessage & "        <td class = 'td-1'>FAX番号"
            HtmlMessage = HtmlMessage & "        </td>"
            HtmlMessage = HtmlMessage & "        <td class = 'td-2'>" & SupportEntity.Fax
            HtmlMessage = HtmlMessage & "        </td>"
            HtmlMessage = HtmlMessage & "    </tr>"
            HtmlMessage = HtmlMessage & "    <tr>"
            HtmlMessage = HtmlMessage & "        <td class = 'td-1'>E-Mail"
            HtmlMessage = HtmlMessage & "        </td>"
            ' Email fills both the mailto target and the visible link text.
            HtmlMessage = HtmlMessage & "        <td class = 'td-2'><a href='mailto:" & SupportEntity.Email & "' target='_blank'>" & SupportEntity.Email & "</a>"
            HtmlMessage = HtmlMessage & "        </td>"
            HtmlMessage = HtmlMessage & "    </tr>"
            HtmlMessage = HtmlMessage & "</table>"
        End If
        ' The environment table is built in both modes.
        HtmlMessage = HtmlMessage & "<br>"
        HtmlMessage = HtmlMessage & "<table border = 1>"
        HtmlMessage = HtmlMessage & "    <tr>"
        HtmlMessage = HtmlMessage & "        <td class = 'td-hd' colspan = 2>環境情報"
        HtmlMessage = HtmlMessage & "        </td>"
        HtmlMessage = HtmlMessage & "    </tr>"
        HtmlMessage = HtmlMessage & "    <tr>"
        ' rowspan 2 lets the OS label cover both the OS name row and the service pack row below
        ' it.
        HtmlMessage = HtmlMessage & "        <td class = 'td-1' rowspan = 2 >OS"
        HtmlMessage = HtmlMessage & "        </td>"
        HtmlMessage = HtmlMessage & "        <td class = 'td-2'>" & SupportEntity.OS
        HtmlMessage = HtmlMessage & "        </td>"
        HtmlMessage = HtmlMessage & "    </tr>"
        HtmlMessage = HtmlMessage & "    <tr>"
        HtmlMessage = HtmlMessage & "        <td class = 'td-2'>" & SupportEntity.ServicePack
        HtmlMessage = HtmlMessage & "        </td>"
        HtmlMessage = HtmlMessage & "    </tr>"
        HtmlMessage = HtmlMessage & "    <tr>"
        HtmlMessage = HtmlMessage & "        <td class = 'td-1'>ブラウザ(バージョン)"
        HtmlMessage = HtmlMessage & "        </td>"
        HtmlMessage = HtmlMessage & "        <td class = 'td-2'>" & SupportEntity.BrowserInfo
        HtmlMessage = HtmlMessage & "        </td>"
        HtmlMessage = HtmlMessage & "    </tr>"
        HtmlMessage = HtmlMessage & "    <tr>"
        HtmlMessage = HtmlMessage & "        <td class = 'td-1'>伝送通信ソフト"
        HtmlMessage = HtmlMessage & "        </td>"
        HtmlMessage = HtmlMessage & "        <td class = 'td-2'>" & SupportEntity.Kaigo_D_Version
        HtmlMessage = HtmlMessage & "        </td>"
        HtmlMessage = HtmlMessage & "    </tr>"
        HtmlMessage = HtmlMessage & "</table>"
        '2020/12/21 無保守者のデータを非表示に仕様変更
        If Not blVendor Then
            HtmlMessage = HtmlMessage & "<br>"
            HtmlMessage = HtmlMessage & "<table border = 1>"
            HtmlMessage = HtmlMessage & "    <tr>"
            HtmlMessage = HtmlMessage & "        <td class = 'td-hd' colspan = 2>ホームページ"
            HtmlMessage = HtmlMessage & "        </td>"
            HtmlMessage = HtmlMessage & "    </tr>"
            HtmlMessage = HtmlMessage & "    <tr>"
            HtmlMessage = HtmlMessage & "        <td class = 'td-1'>介護伝送ソフト<br>ヘルプデスク"
            HtmlMessage = HtmlMessage & "        </td>"
            ' href '#' keeps a click from leaving the page; WebBrowser1_DocumentCompleted attaches
            ' link_help_Click to the id link_help, and that handler acts on this element's text.
            HtmlMessage = HtmlMessage & "        <td class='td-2'><a id =""link_help"" href='#'>" & SupportEntity.SoftwareHPAdress & "</a>"
            HtmlMessage = HtmlMessage & "        </td>"
            HtmlMessage = HtmlMessage & "    </tr>"
            HtmlMessage = HtmlMessage & "</table>"
        End If
        HtmlMessage = HtmlMessage & "</div>"
        HtmlMessage = HtmlMessage & "</body>"
        HtmlMessage = HtmlMessage & "</html>"

        ' Any existing file is removed before the new page is written.
        If GfsoTff.FileExists(strFileName) = True Then
            GfsoTff.DeleteFile(strFileName)
        End If

        Dim comMan As CommonManager = New CommonManager()
        comMan.OutputTextFile(strFileName, HtmlMessage)
        ' Navigation completes asynchronously, so the link handler can only be attached once
        ' DocumentCompleted fires.
        WebBrowser1.Navigate(strFileName)
        If blVendor Then
            cmd_print.Visible = False
            cmd_serialnoregist.Visible = False
        End If
    End Sub
    Private Sub cmd_serialnoregist_Click(sender As Object, e As EventArgs) Handles cmd_serialnoregist.Click
        Try
            ' The registration dialog opens modally with DispMode 2 and is disposed as soon as
            ' ShowDialog returns; only its result is used afterwards.
            Dim Frm As New FDZ10001
            Frm.DispMode = 2
            Dim frmResult = Frm.ShowDialog()
            Frm.Dispose()
            '<3.0.2.0>--------------------------------------
            If frmResult = Windows.Forms.DialogResult.OK Then
                Dim he = WebBrowser1.Document.GetElementById("SerialNo")
                Dim supDao As SupportDao = New SupportDao()
                Dim SupportEntity As SupportInfoEntity = New SupportInfoEntity()
                SupportEntity = supDao.SupportInfoGet()
                he.InnerText = SupportEntity.SerialNo
            End If
            '----------------------------------------------
        Catch ex As Exception
            ' Any exception, including one from the DOM lookup, is reported with the full
            ' ex.ToString text.
            MDZ99999.GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" &
                                    vbNewLine & "伝送通信ソフトを終了し、再度実施してください。" & vbNewLine & vbNewLine & ex.ToString, MessageBoxDefaultButton.Button1)
        End Try

    End Sub


    Private Sub cmd_print_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmd_print.Click
        Dim sFile As StreamWriter
        Dim sCsvData As String
        Dim iResult As Integer

        Try

            '変数初期化
            sXmlFile = ""
            sCsvFile = ""
            sCsvData = ""

            strPrintName = ""
            lngPrintMode = 1
            strErrMessage = New StringBuilder(1024)

            '帳票印字データファイル設定
            strPrintName = PCPP01.PCPP01_GetPrinter(iErrCode, strErrMessage.ToString())

            ' Without a printer name the method stops with WD4001 and no CSV is written.
            If strPrintName = "" Then
                MDZ99999.GFnc_Message("WD4001", "プリンタ情報が設定されていません。" &
                                        vbNewLine & vbNewLine & "プリンタ設定後に再度実施してください。", MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            Dim supDao As SupportDao = New SupportDao()
            Dim SupportEntity As SupportInfoEntity = New SupportInfoEntity()
            SupportEntity = supDao.SupportInfoGet()

            ' The CSV is overwritten on every print (append False) in UTF-8; Encoding.UTF8 writes
            ' a byte order mark at the start.
            sCsvFile = Application.StartupPath & "\FAXSND.csv"
            sFile = New StreamWriter(sCsvFile, False, System.Text.Encoding.UTF8)

            'ファイルに1行ずつ書き込む
            sCsvData = "M,,,,,,,,,,,"
            ' Records are written in the fixed order M, H1, D1, E; the M and E lines each carry 12
            ' fields, the record type followed by 11 empty ones.
            sFile.WriteLine(sCsvData)
            'PBL2-1008 -----------------------------------------
            sCsvData = "H1," & SupportEntity.Fax & "," & SupportEntity.Email & "," & SupportEntity.SoftwareHPAdress
            ' H1 has 4 fields: the type, then fax, email and homepage address.
            sFile.WriteLine(sCsvData)
            ' D1 has 8 fields: D1, today's date as yyyy/MM/dd, OS and service pack joined by a
            ' space, browser info, the version prefixed with 伝送 and a space, two empty fields,
            ' then the serial number.
            sCsvData = "D1,"
            sCsvData = sCsvData & Format(Now, "yyyy/MM/dd") & ","
            sCsvData = sCsvData & SupportEntity.OS & " " & SupportEntity.ServicePack & ","
            sCsvData = sCsvData & SupportEntity.BrowserInfo & ","
            sCsvData = sCsvData & "伝送 " & SupportEntity.Kaigo_D_Version & ","
            sCsvData = sCsvData & ","
            sCsvData = sCsvData & "," & SupportEntity.SerialNo
            sFile.WriteLine(sCsvData)
            '--------------------------------------------------
            sCsvData = "E,,,,,,,,,,,"
            sFile.WriteLine(sCsvData)

            '終了処理
            sFile.Close()

            'ファイルパス名の設定
            sXmlFile = Application.StartupPath & "\FAXSND.xml"
            ' The CSV path is set again to the same value. The XML must already exist beside the
            ' executable; if it is missing the method exits after the CSV has been written, and
            ' nothing is printed.
            sCsvFile = Application.StartupPath & "\FAXSND.csv"

            '印刷ファイル存在チェック
            If System.IO.File.Exists(sXmlFile) = False Then
                MDZ99999.GFnc_Message("WD4002", "インストール時に設定したファイルが存在しません。" &
                                        vbNewLine & vbNewLine & "伝送通信ソフトを再インストールしてください。", MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            Try
                '印刷実行
                PrintThread = New Thread(AddressOf PrintBrowse)
                ' PrintBrowse runs on the new thread and reads the fields assigned above.
                PrintThread.Start()
                '印刷してます　フォーム表示(Thread処理中)
                FDS09901.ShowDialog()
                '自身をDisable
                Me.Enabled = False
                'スレッドが終了するまで待つ
                While (PrintThread.ThreadState <> ThreadState.Stopped)
                    ' ShowDialog returns once PrintBrowse has closed FDS09901 after ReportPrint
                    ' finishes. This loop then waits, polling every 100 ms and pumping messages,
                    ' until the thread itself has stopped, and only then is lngRet read.
                    Sleep(100)
                    Application.DoEvents()
                End While
                ' Cursor, focus and Enabled state are restored before any result is reported.
                Me.Cursor = Cursors.Default
                'フォーカス設定
                Me.Activate()
                '自身を使用可
                Me.Enabled = True
                ' A nonzero lngRet is reported as ED4003 with the code and reason that ReportPrint
                ' left in iErrCode and strErrMessage.
                If lngRet <> 0 Then
                    MDZ99999.GFnc_Message("ED4003", _
                                        String.Format("印刷に失敗しました。" & vbCrLf & vbCrLf & "Code={0}  Reason={1}" & vbCrLf & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。", _
                                                        iErrCode, strErrMessage.ToString()), MessageBoxDefaultButton.Button1)
                End If

            Catch exp As Exception
                ' Exceptions while starting or waiting for the thread are reported under the same
                ' ED4003 code, using Err.Number and the exception message instead.
                MDZ99999.GFnc_Message("ED4003", _
                                        String.Format("印刷に失敗しました。" & vbCrLf & vbCrLf & "Code={0}  Reason={1}" & vbCrLf & vbCrLf & "伝送通信ソフトを終了し、再度実施してください。", _
                                                        Err.Number, exp.Message), MessageBoxDefaultButton.Button1)
            End Try

        Catch ex As Exception
            'キャッチした例外の処理
            MDZ99999.GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" &
                                    vbNewLine & "伝送通信ソフトを終了し、再度実施してください。" & vbNewLine & vbNewLine & ex.Message, MessageBoxDefaultButton.Button1)
        End Try

    End Sub
    '
    ' 印刷プレビュー関連処理 
    '
    Private Sub PrintBrowse()

        ' Runs on the worker thread. It writes lngRet, iErrCode and strErrMessage, which
        ' cmd_print_Click reads only after this thread has stopped.
        lngRet = PCPP01.ReportPrint(sXmlFile, sCsvFile, lngPrintMode, strPrintName, iErrCode, strErrMessage)

        ' FDS09901 belongs to the UI thread, so from the worker InvokeRequired is True and the
        ' close is queued with BeginInvoke; the direct Close branch serves a call already on that
        ' thread.
        If FDS09901.InvokeRequired Then ' 印刷を終了し、印刷中フォームを閉じる
            FDS09901.BeginInvoke(New VoidDelegate(AddressOf PrintPreviewFormClose))
        Else ' 閉じる
            FDS09901.Close()
        End If
    End Sub
    '
    ' Cross-thread operation not valid エラーの回避
    '
    Public Sub PrintPreviewFormClose()
        ' Runs on the UI thread through BeginInvoke. A form closed after ShowDialog is hidden
        ' rather than disposed, so the same FDS09901 instance can be shown again on the next
        ' print.
        FDS09901.Close()
    End Sub

    Private Sub cmd_copy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmd_copy.Click
        Try
            Dim sdata As String
            Dim dataObj As DataObject = New DataObject()
            ' The clipboard is emptied first, so if a later step throws it is left empty.
            Clipboard.Clear()
            sdata = Space(0)

            '環境情報の取得
            Dim supDao As SupportDao = New SupportDao()
            Dim SupportEntity As SupportInfoEntity = New SupportInfoEntity()
            SupportEntity = supDao.SupportInfoGet()

            '2020/12/21 無保守者のデータを非表示に仕様変更
            If Not blVendor Then
                ' The serial line is left out in vendor mode; the labels are padded so the colons
                ' line up.
                sdata = sdata & "シリアルナンバー    :" & SupportEntity.SerialNo & vbNewLine
            End If
            sdata = sdata & "OS                  :" & SupportEntity.OS & Space(1) & SupportEntity.ServicePack & vbNewLine
            sdata = sdata & "ブラウザ(バージョン):" & SupportEntity.BrowserInfo & vbNewLine
            sdata = sdata & "伝送通信ソフト      :" & SupportEntity.Kaigo_D_Version & vbNewLine
            ' A 環境情報 heading and a newline go before sdata, so the text holds the heading, then
            ' the optional serial line and the OS, browser and version lines, each ending in a
            ' newline.
            dataObj.SetData(DataFormats.Text, "環境情報" & System.Environment.NewLine & sdata)

            Clipboard.SetDataObject(dataObj)
            MDZ99999.GFnc_Message("ID0009", "環境情報をコピーしました。" &
                                    vbNewLine & vbNewLine & "コピーした情報はメール本文等に貼り付けることができます。", MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            MDZ99999.GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" &
                                    vbNewLine & "伝送通信ソフトを終了し、再度実施してください。" & vbNewLine & vbNewLine & ex.ToString, MessageBoxDefaultButton.Button1)

        End Try
    End Sub

    Private Sub cmd_ok_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmd_ok.Click
        Me.Close()
    End Sub

    Private Sub cmd_LogCopy_Click(sender As Object, e As EventArgs) Handles cmd_LogCopy.Click
        Dim fbDialog As New FolderBrowserDialog()
        fbDialog.SelectedPath = String.Empty
        fbDialog.ShowNewFolderButton = False
        fbDialog.Description = "保存先のフォルダを選択して下さい。"
        Dim folderPath As String = String.Empty
        If fbDialog.ShowDialog() = DialogResult.OK Then
            ' A trailing backslash is added only when missing, so the zip name can be appended
            ' directly; a drive root such as C:\ already ends with one.
            If Not fbDialog.SelectedPath.EndsWith("\") Then
                folderPath = fbDialog.SelectedPath & "\"
            Else
                folderPath = fbDialog.SelectedPath
            End If

            'ログファイルコピー用ディレクトリ作成
            Dim targetDateStr As String = DateTime.Now.ToString("yyyyMMdd")
            Dim zipFileName As String = "Kaigo_D_Log_" & targetDateStr & ".zip"
            ' The temporary folder is PATH_KAIGO_D\Temp_Log\Kaigo_D_Log_yyyyMMdd; CopyFiles builds
            ' its MailBox copy paths under this same folder.
            Dim folderName As String = CommonGlobalObject.PATH_KAIGO_D & "Temp_Log\" & "Kaigo_D_Log_" & targetDateStr
            ' Order matters: empty folder first, then the info file and log copies inside it, then
            ' zipping, and the folder is deleted last.
            CreateDirectory(folderName)
            'ログの中に環境情報を作成
            CreateEnvironmentInfoFile(folderName)
            'Kaigo_Dシステムフォルダからログファイル
            CopyFiles(folderName, True)

            '選択されたフォルダに指定したログファイルがあれば削除する
            Dim selectFileName As String = folderPath & zipFileName
            ' ZipFile.CreateFromDirectory throws if the destination file already exists, so a zip
            ' from an earlier run is removed first.
            If IO.File.Exists(selectFileName) Then
                IO.File.Delete(selectFileName)
            End If
            '作成したログファイルをzipに圧縮
            ZipFile.CreateFromDirectory(folderName, selectFileName, CompressionLevel.Optimal, True, System.Text.Encoding.GetEncoding("Shift_JIS"))

            'ログファイルコピー用ディレクトリ削除
            Directory.Delete(folderName, True)
            ' The message shows the folder as selected, without the backslash added above.
            selectFileName = fbDialog.SelectedPath
            MDZ99999.GFnc_Message("ID0010", String.Format("ログファイルを採取し以下に保存しました。" & vbNewLine & vbNewLine &
                                                          "ファイル名：{0}" & vbNewLine &
                                                          "保存先　：{1}" & vbNewLine & vbNewLine &
                                                          "お問い合わせの際、メールに添付してご送付ください。",
                                                          zipFileName, selectFileName),
                                                          MessageBoxDefaultButton.Button1)
        End If
    End Sub

    ''' <summary>
    ''' An existing folder is deleted with all its contents and then recreated, so the caller always
    ''' gets an empty folder. CopyFiles calls it only for folders that do not yet exist, so there it
    ''' only creates them.
    ''' </summary>
    Private Sub CreateDirectory(folderPath As String)
        If (IO.Directory.Exists(folderPath)) Then
            IO.Directory.Delete(folderPath, True)
        End If
        If IO.Directory.Exists(folderPath) = False Then
            IO.Directory.CreateDirectory(folderPath)
        End If
    End Sub

    Private Sub CreateEnvironmentInfoFile(folderPath As String)
        Try
            Dim sdata As String
            Dim dataObj As DataObject = New DataObject()
            Clipboard.Clear()
            sdata = Space(0)

            '環境情報の取得
            Dim supDao As SupportDao = New SupportDao()
            Dim SupportEntity As SupportInfoEntity = New SupportInfoEntity()
            SupportEntity = supDao.SupportInfoGet()
            ' Here the heading is the first line of sdata itself, and only sdata is written to the
            ' file.
            sdata = "環境情報" & vbNewLine
            If Not blVendor Then
                sdata = sdata & "シリアルナンバー    :" & SupportEntity.SerialNo & vbNewLine
            End If
            sdata = sdata & "OS                  :" & SupportEntity.OS & Space(1) & SupportEntity.ServicePack & vbNewLine
            sdata = sdata & "ブラウザ(バージョン):" & SupportEntity.BrowserInfo & vbNewLine
            sdata = sdata & "伝送通信ソフト      :" & SupportEntity.Kaigo_D_Version & vbNewLine
            dataObj.SetData(DataFormats.Text, "環境情報" & System.Environment.NewLine & sdata)

            ' The file sits at the top of the temporary folder, so it ends up at the top of the
            ' archive's base folder.
            Dim fileName As String = "環境情報.txt"
            Dim filePath As String = folderPath & "\" & fileName
            If IO.File.Exists(filePath) Then
                IO.File.Delete(filePath)
            End If
            ' Errors are shown but not rethrown, so cmd_LogCopy_Click goes on and builds the zip
            ' without this file.
            CreateFile(filePath, sdata)
        Catch ex As Exception
            MDZ99999.GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" &
                                    vbNewLine & "伝送通信ソフトを終了し、再度実施してください。" & vbNewLine & vbNewLine & ex.ToString, MessageBoxDefaultButton.Button1)

        End Try
    End Sub

    Private Sub CreateFile(filePath As String, data As String)
        Dim writer As StreamWriter = Nothing
        Try
            ' File.Create truncates an existing file. Closing the Shift_JIS writer also closes its
            ' stream, and the Finally block does this even when Write throws.
            writer = New StreamWriter(File.Create(filePath), System.Text.Encoding.GetEncoding("Shift_JIS"))
            writer.Write(data)
        Finally
            If (writer IsNot Nothing) Then
                writer.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies the newest Error*.log files from the Log folder into folderPath, overwriting when
    ''' force is True. It then copies the newest *.log files found under each
    ''' MailBox\&lt;name&gt;\log folder into a mirrored tree below the temporary folder.
    ''' </summary>
    Private Sub CopyFiles(folderPath As String, force As Boolean)

        ' === Kaigo_Dシステム/Log フォルダから　エラーログ取得		 '
        Dim targetFolder As String = CommonGlobalObject.PATH_KAIGO_D & "Log"
        ' A missing Log folder is created, so GetFiles below returns an empty array rather than
        ' throwing.
        If Not IO.Directory.Exists(targetFolder) Then
            CreateDirectory(targetFolder)
        End If

        '[ErrorDetail20190227134111.log]型式でファイル名を取得する
        Dim fileNames() As String = System.IO.Directory.GetFiles(targetFolder, "Error*.log")
        Dim files As New List(Of IO.FileInfo)
        For Each fileName As String In fileNames
            files.Add(New IO.FileInfo(fileName))
        Next

        ' Files are ordered newest first by LastWriteTime, so the count limit below keeps the most
        ' recent ones.
        Dim query As IOrderedEnumerable(Of IO.FileInfo) = From errorLogFile As IO.FileInfo In files
                                                          Order By errorLogFile.LastWriteTime Descending
        Dim fileList = (From errorLogFile In query Select errorLogFile).ToList()

        Dim count As Integer = 0

        For Each errFile As IO.FileInfo In fileList
            ' count starts at 0 and the loop exits once 10 files are copied, so at most the 10
            ' newest are taken; with 3 matching files all 3 are copied.
            If count > 9 Then
                Exit For
            End If
            Dim newFilePath As String = Nothing
            If folderPath.EndsWith("\") Then
                newFilePath = folderPath & errFile.Name
            Else
                newFilePath = folderPath & "\" & errFile.Name
            End If
            ' force is True from the only caller, so a file of the same name in the target is
            ' overwritten.
            IO.File.Copy(errFile.FullName, newFilePath, force)
            count = count + 1
        Next errFile

        ' === Kaigo_Dシステム/Mailbox フォルダから　検証ログを取得																													'
        ' ★★★ Mailboxフォルダの配下に「\(管理番号)\log\」　のホルダが作成され、この中にログファイル(VZU10040_Log.log VZU10050_Log.log)が保存される ★★★

        Dim AppStatus As String

        ' === MailBoxフォルダ内の「\(管理番号)\log\」に存在する　ログファイル(*.log) を取得 ===
        AppStatus = Dir(Application.StartupPath & "\config\", FileAttribute.Archive)	'PBL2-1005

        Dim DIRLIST As String = ""
        Dim files2 As IEnumerable(Of IO.FileInfo) = Nothing

        Dim targetDir As String = CommonGlobalObject.PATH_KAIGO_D & "MailBox"

        Dim folderCnt As Integer = 0

        While AppStatus <> ""
            '対象ホルダから　status_map.xml/DAIRININ_JIGYOSYO.xml以外のホルダを取得	'PBL2-1005
            'status.xmlに関する制御がキャンセルされていることから　status_map.xml関する条件を連動
            If Not (String.Equals(AppStatus, "DAIRININ_JIGYOSYO.xml") Or String.Equals(AppStatus, "status_map.xml")) Then
                ' Each name Dir returns from the config folder, apart from the two XML names
                ' excluded above, is used as a subfolder name under MailBox, giving
                ' MailBox\<name>\log as the folder searched.
                DIRLIST = AppStatus
                Dim targetLogFolder As String = targetDir & "\" & DIRLIST & "\" & "log"	'PBL2-1005

                Dim logFileInfoEnumerable As IEnumerable(Of IO.FileInfo)

                ' === logフォルダ内のログファイル(*.log)をリストアップ
                If IO.Directory.Exists(targetLogFolder) Then
                    Dim dirInfo As New IO.DirectoryInfo(targetLogFolder)
                    ' EnumerateFiles is lazy, and AllDirectories also takes files in nested
                    ' folders; nothing is listed until query2 is enumerated after the loop.
                    logFileInfoEnumerable = dirInfo.EnumerateFiles("*.log", IO.SearchOption.AllDirectories)

                    '	log フォルダ内のlogファイル(*.log) を取得
                    If IsNothing(files2) Then
                        files2 = logFileInfoEnumerable
                    Else
                        files2 = files2.Concat(logFileInfoEnumerable)
                    End If
                    ' folderCnt counts log folders that exist; the copy step below runs only when
                    ' it is above zero.
                    folderCnt = folderCnt + 1
                End If
            End If
            ' Dir with no arguments continues the same listing and returns an empty string when it
            ' is exhausted, which ends the loop.
            AppStatus = Dir()
        End While

        '　log コピー先のホルダ作成

        count = 0

        Dim targetDateStr As String = DateTime.Now.ToString("yyyyMMdd")
        ' This relative part replaces MailBox in each source path; with root R, R\MailBox\A\log
        ' becomes R\Temp_Log\Kaigo_D_Log_yyyyMMdd\A\log, inside the folder cmd_LogCopy_Click zips.
        Dim copyMailBoxFolder As String = "Temp_Log\" & "Kaigo_D_Log_" & targetDateStr

        ' === 上記ログファイル全体を最終更新が新しい順に並び変え ===
        Dim query2 As IOrderedEnumerable(Of IO.FileInfo)
        ' With no log folders, query2 stays unassigned and the copy loop below is skipped.
        If folderCnt > 0 Then
            query2 = From x In files2
                     Order By x.LastWriteTime Descending
        End If

        ' === 更新が新しい順の最新10件をコピー ===
        If folderCnt > 0 Then
            For Each logFile In query2
                ' The 10-file limit applies to all MailBox log folders taken together, newest
                ' first.
                If count > 9 Then
                    Exit For
                End If
                '新しいディレクトリパスを作成
                Dim dirPath As String = Replace(logFile.DirectoryName, "MailBox", copyMailBoxFolder)
                ' 新しいディレクトリが存在しないなら作成する
                If Not IO.Directory.Exists(dirPath) Then
                    CreateDirectory(dirPath)
                End If
                If dirPath.EndsWith("\") Then
                    dirPath = dirPath & logFile.Name
                Else
                    dirPath = dirPath & "\" & logFile.Name
                End If
                ' Copies without overwrite; the target tree lies inside the temporary folder,
                ' which was emptied at the start of the log collection.
                IO.File.Copy(logFile.FullName, dirPath)
                count += 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' DocumentCompleted can fire more than once, so the handler is detached before being attached
    ''' to keep a single click handler; in vendor mode the link is absent and nothing is attached.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        Dim elm As HtmlElement = WebBrowser1.Document.GetElementById("link_help")

        If elm IsNot Nothing Then
            elm.DetachEventHandler("onclick", AddressOf link_help_Click)
            elm.AttachEventHandler("onclick", AddressOf link_help_Click)
        End If
    End Sub

    Private Sub link_help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The link's inner HTML is the SoftwareHPAdress text written in Load, and it is handed to
        ' Browser_Execute.
        Browser_Execute(WebBrowser1.Document.GetElementById("link_help").InnerHtml.ToString())

    End Sub
End Class
