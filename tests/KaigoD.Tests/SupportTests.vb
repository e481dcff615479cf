Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' J19: the support information window (FDZ10000) from the Help menu. Its page is written to System.html beside the
''' program (Mono has no browser engine to show it); the inquiry sheet goes to the ReportPrinter stand-in with the
''' shipped layout FAXSND.xml and the data FAXSND.csv beside the program.
''' </summary>
Public Class SupportTests

    ''' <summary>The settings the support information reads, the files the window writes beside the program.</summary>
    Private Shared Sub LayOut(ByVal ui As ProgramUi)
        ui.Layout.Ship("KDS_Constant.ini", "KDS_Config.ini", "KDS_Browser.ini", "KDS_BrowserConfig.ini")
        ui.Layout.ShipProgram("FAXSND.xml")
        For Each sName In {"System.html", "FAXSND.csv"}
            ui.Layout.WriteFile(Path.Combine(Application.StartupPath, sName), "")
        Next
        ui.Layout.ProgramFolder("Temp_Log")
        PrintTests.SetPrinter(ui, "OfficePrinter,winspool,Ne00:")
    End Sub

    ''' <summary>Answers FDZ10000 by clicking its buttons in turn, then 閉じる.</summary>
    Private Shared Sub ClickButtons(ByVal ui As ProgramUi, ByVal ParamArray names() As String)
        ui.Answer("FDZ10000", Sub(f) f.BeginInvoke(Sub()
                                                       For Each sName In names
                                                           CType(f.Controls(sName), Button).PerformClick()
                                                       Next
                                                       CType(f, Kaigo_D.FDZ10000).cmd_ok.PerformClick()
                                                   End Sub))
    End Sub

    Private Shared Function Codes(ByVal ui As ProgramUi) As String()
        Return ui.Shown.Select(Function(s) s.Substring(0, s.IndexOf(":"c))).ToArray()
    End Function

    <Fact>
    Public Sub Support_information_shows_the_page_changes_the_serial_number_prints_copies_and_collects_the_logs()
        Using ui As New ProgramUi
            LayOut(ui)
            Dim sZipFolder As String = Path.Combine(ui.Layout.WorkFolder, "zip")
            Directory.CreateDirectory(sZipFolder)
            Dim bDialogDisposed As Boolean = False
            ui.Answer("FDZ10001", Sub(f) f.BeginInvoke(Sub()
                                                           AddHandler f.Disposed, Sub() bDialogDisposed = True
                                                           CType(f, Kaigo_D.FDZ10001).txtSerialNo.Text = "1012345"
                                                           CType(f, Kaigo_D.FDZ10001).cmdRegist.PerformClick()
                                                       End Sub))
            ui.Answer("DialogForm", Sub(f)
                                        CType(f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), FolderBrowserDialog).SelectedPath = sZipFolder
                                        f.DialogResult = DialogResult.OK
                                    End Sub)
            ' (collecting the logs empties the clipboard, so the copy comes last)
            ClickButtons(ui, "cmd_serialnoregist", "cmd_print", "cmd_LogCopy", "cmd_copy")
            Dim main = ui.Main()

            ui.Click(main, "mnuSupport")

            ' Mono has no browser engine: the page has no document, so putting the new number into it fails (ED9991)
            ' after the number is stored
            Assert.Equal({"FDZ10000", "FDZ10001", "ED9991", "DialogForm", "ID0010", "ID0009"}, Codes(ui).Where(Function(s) s <> "FDS09901"))
            ' the dialog is disposed on that path too: left to the finalizer with a message box it owned (ID0001 after a
            ' refused number), it is laid out with a finalized font and the program ends (the test host runs on through a
            ' finalizer's exception, legacyUnhandledExceptionPolicy, so the test sees the dispose itself)
            Assert.True(bDialogDisposed)
            Dim sPage As String = File.ReadAllText(Path.Combine(Application.StartupPath, "System.html"))
            Assert.Contains("helpdesk@example.com", sPage)
            Assert.Equal("1012345", New KDS_DL_SUPPORT.SupportDao().SerialNoGet().SerialNo)
            Dim record = ui.Layout.Opened().Split(CChar(vbTab))
            Assert.Equal({"ReportPrint", "FAXSND.xml", "FAXSND.csv", "OfficePrinter"},
                         {record(0), Path.GetFileName(record(1).Replace("\", "/")), Path.GetFileName(record(2).Replace("\", "/")), record(3)})
            Assert.EndsWith("," & "1012345", File.ReadAllLines(Path.Combine(Application.StartupPath, "FAXSND.csv"))(2))
            Assert.StartsWith("環境情報" & Environment.NewLine & "シリアルナンバー    :1012345", Clipboard.GetText())
            Using zip = ZipFile.Open(Path.Combine(sZipFolder, "Kaigo_D_Log_" & Date.Today.ToString("yyyyMMdd") & ".zip"), ZipArchiveMode.Read, Text.Encoding.GetEncoding("Shift_JIS"))
                Assert.Contains(zip.Entries, Function(e) e.Name = "環境情報.txt")
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Without_a_default_printer_the_inquiry_sheet_is_not_printed_WD4001()
        Using ui As New ProgramUi
            LayOut(ui)
            PrintTests.SetPrinter(ui, Nothing)
            ClickButtons(ui, "cmd_print")

            ui.Click(ui.Main(), "mnuSupport")

            Assert.Equal({"FDZ10000", "WD4001"}, Codes(ui))
            Assert.False(File.Exists(ui.Layout.RecordFile))
        End Using
    End Sub

    <Fact>
    Public Sub Without_the_installed_layout_FAXSND_xml_the_inquiry_sheet_is_not_printed_WD4002()
        Using ui As New ProgramUi
            LayOut(ui)
            File.Delete(Path.Combine(Application.StartupPath, "FAXSND.xml"))
            ClickButtons(ui, "cmd_print")

            ui.Click(ui.Main(), "mnuSupport")

            Assert.Equal({"FDZ10000", "WD4002"}, Codes(ui))
            Assert.False(File.Exists(ui.Layout.RecordFile))
        End Using
    End Sub

    <Fact>
    Public Sub A_serial_number_not_of_seven_digits_starting_10_is_refused_ID0001()
        Using ui As New ProgramUi
            LayOut(ui)
            ui.Answer("FDZ10001", Sub(f) f.BeginInvoke(Sub()
                                                           Dim d = CType(f, Kaigo_D.FDZ10001)
                                                           d.txtSerialNo.Text = "2012345"
                                                           d.cmdRegist.PerformClick()
                                                           d.cmdCancel.PerformClick()
                                                       End Sub))
            ClickButtons(ui, "cmd_serialnoregist")

            ui.Click(ui.Main(), "mnuSupport")

            Assert.Equal({"FDZ10000", "FDZ10001", "ID0001"}, Codes(ui))
            Assert.Equal("", New KDS_DL_SUPPORT.SupportDao().SerialNoGet().SerialNo)
        End Using
    End Sub

End Class
