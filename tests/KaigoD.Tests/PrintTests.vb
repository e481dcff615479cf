Imports System.IO
Imports System.Windows.Forms
Imports KDS_DL_DENSOKANRIXML
Imports Xunit

''' <summary>
''' J8: printing an attachment of a print (印刷物) from the main window. The default printer is win.ini [windows]
''' device (the kernel32 stand-in reads $KERNEL32_WIN_INI); the printer is the ReportPrinter stand-in, which records
''' what it was asked to print.
''' </summary>
Public Class PrintTests

    ''' <summary>A print with its attachment files in the user's mailbox, listed under 連絡文書 and selected.</summary>
    Friend Shared Function ShowPrint(ByVal ui As ProgramUi, ByVal ParamArray files() As String) As Kaigo_D.FDA01001
        ' AddUser supplies the mailbox owner. Its UserID names the folder under PATH_MAILBOX and
        ' is the cmbJigyosyo item picked below, so the print's row is listed only after that user
        ' is selected.
        Dim user = ui.AddUser()
        ui.Layout.ProgramFolder("Temp_Print")
        ' The last folder, "0001", is the same value as Attr_No below, and PFilePath stores this
        ' whole path. Tests that delete this folder or add files to it change what the print finds
        ' at that path.
        Dim sFolder As String = Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_MAILBOX, user.UserID, "Attachment", "ContactpAttach", "0001")
        Directory.CreateDirectory(sFolder)
        For Each sFile In files
            ' Each attachment holds short text built from its name. The print records only a path,
            ' so the content does not matter; the file only has to exist.
            File.WriteAllText(Path.Combine(sFolder, sFile), "printable " & sFile)
        Next
        Dim print As New DataContactPXmlRenrakuEntity
        print.Attr_No.Value = "0001"
        print.PTitle.Value = "審査状況一覧の送付"
        print.PReceDate.Value = DateTime.Now.ToString("yyyyMMddHHmmss")
        print.PFilePath.Value = sFolder
        ' PAttachFileFlg is "1" and PFilePath is the folder above, so the print carries its
        ' attachment folder; the first test expects mnuPrint to be enabled for it.
        print.PAttachFileFlg.Value = "1"
        ' Create stores the print in the user's contact data before Main opens the window, so the
        ' 連絡文書 list is built from it.
        Call New DataContactPXmlRenraku(user.UserID).Create(print)

        Dim f = ui.Main()
        ' The user is selected first and messages are pumped so the combo's change handler runs
        ' before the tree node is chosen. Row 0 is then the only print created here.
        f.cmbJigyosyo.SelectedItem = user.UserID
        ui.Pump()
        ui.SelectNode(f, KDS_DL_COMMON.CommonGlobalObject.NODE_VALUE_RENRAKU_BUNSYO)
        ui.SelectRow(f, 0)
        Return f
    End Function

    ''' <summary>win.ini with the default printer (or none), for this test only.</summary>
    Friend Shared Sub SetPrinter(ByVal ui As ProgramUi, ByVal sDevice As String)
        Dim sWinIni As String = Path.Combine(ui.Layout.WorkFolder, "win.ini")
        ' A Nothing device writes an empty win.ini with no [windows] device entry. Otherwise the
        ' entry is name,driver,port, and the tests expect only the part before the first comma
        ' ("OfficePrinter") in the print record.
        ui.Layout.WriteFile(sWinIni, If(sDevice Is Nothing, "", "[windows]" & vbCrLf & "device=" & sDevice & vbCrLf))
        ' The variable applies to the whole process, so each test sets it again instead of relying
        ' on an earlier test's file.
        Environment.SetEnvironmentVariable("KERNEL32_WIN_INI", sWinIni)
    End Sub

    <Fact>
    Public Sub Print_sends_an_xcp_attachment_to_the_default_printer()
        Using ui As New ProgramUi
            SetPrinter(ui, "OfficePrinter,winspool,Ne00:")
            Dim f = ShowPrint(ui, "form.xcp")
            Assert.True(f.mnuPrint.Enabled)

            ui.Click(f, "mnuPrint")

            ' The only windows allowed are those whose Shown entry starts with FDS09901; any other
            ' entry would mean a message or dialog appeared during the print.
            Assert.Empty(ui.Shown.Where(Function(s) Not s.StartsWith("FDS09901")))
            ' Opened() returns the last recorded launch as tab-separated fields. Here those are
            ' the print method, the file path and the printer name.
            Dim record = ui.Layout.Opened().Split(CChar(vbTab))
            Assert.Equal("ReportPrintXcp", record(0))
            ' Backslashes are turned into slashes so GetFileName can split the recorded
            ' Windows-style path on this platform.
            Assert.Equal("form.xcp", Path.GetFileName(record(1).Replace("\", "/")))
            Assert.Equal("OfficePrinter", record(2))
            Assert.True(f.Enabled)
            ' the printing form is shown again for the next print: its window is there for the next print's thread
            Assert.True(CType(GetType(Kaigo_D.FDA01001).GetField("FDS09901", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), Form).IsHandleCreated)
            ui.Click(f, "btnPrint")
            ' The record file gets one line per print. Two lines mean both mnuPrint and btnPrint
            ' reached the printer.
            Assert.Equal(2, File.ReadAllLines(ui.Layout.RecordFile).Length)
            Assert.Empty(ui.Shown.Where(Function(s) Not s.StartsWith("FDS09901")))
        End Using
    End Sub

    <Fact>
    Public Sub A_right_click_on_a_print_row_opens_its_menu_whose_print_item_prints_it()
        Using ui As New ProgramUi
            SetPrinter(ui, "OfficePrinter,winspool,Ne00:")
            Dim f = ShowPrint(ui, "form.xcp")
            Dim row = f.lsvInfo.Items(0).Bounds
            ' The point is 10 pixels into the first row and halfway down its height. It is
            ' converted to screen coordinates because the click goes through the X server, not
            ' straight to the control.
            Dim pt = f.lsvInfo.PointToScreen(New Drawing.Point(row.Left + 10, row.Top + row.Height \ 2))

            ' the user's right click, through the X server
            Process.Start("xdotool", String.Format("mousemove {0} {1} click 3", pt.X, pt.Y)).WaitForExit()
            ' Messages are pumped until the menu shows; otherwise the asserts could run before the
            ' right click has been handled.
            ui.PumpUntil(Function() f.mpContactContextMenu.Visible)

            Assert.True(f.mpContactContextMenu.Visible)
            Assert.True(f.mPrintCont.Enabled)
            f.mPrintCont.PerformClick()
            ui.Pump()
            Assert.Equal("ReportPrintXcp", ui.Layout.Opened().Split(CChar(vbTab))(0))
        End Using
    End Sub

    <Fact>
    Public Sub An_xcp_inside_a_zip_is_unpacked_into_Temp_Print_and_printed()
        Using ui As New ProgramUi
            SetPrinter(ui, "OfficePrinter,winspool,Ne00:")
            ' No files are passed, so the attachment folder exists but is empty, and the zip
            ' written next is its only attachment.
            Dim f = ShowPrint(ui)
            Dim sFolder As String = Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_MAILBOX, f.cmbJigyosyo.Text, "Attachment", "ContactpAttach", "0001")
            Using zip = IO.Compression.ZipFile.Open(Path.Combine(sFolder, "forms.zip"), IO.Compression.ZipArchiveMode.Create)
                Using w As New StreamWriter(zip.CreateEntry("form.xcp").Open())
                    w.Write("printable form.xcp")
                End Using
            End Using

            ui.Click(f, "mnuPrint")

            Dim record = ui.Layout.Opened().Split(CChar(vbTab))
            Assert.Equal("ReportPrintXcp", record(0))
            ' The xcp is expected under PATH_TEMP_PRINT. Both sides use forward slashes, and
            ' doubled slashes are collapsed so separators from Path.Combine and the recorded path
            ' compare equal.
            Assert.Equal(Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_TEMP_PRINT, "form.xcp").Replace("\", "/"), record(1).Replace("\", "/").Replace("//", "/"))
            Assert.Empty(ui.Shown.Where(Function(s) Not s.StartsWith("FDS09901")))
        End Using
    End Sub

    <Fact>
    Public Sub A_PDF_attachment_is_opened_in_the_viewer_not_printed()
        Using ui As New ProgramUi
            SetPrinter(ui, "OfficePrinter,winspool,Ne00:")
            Dim f = ShowPrint(ui, "notice.pdf")

            ui.Click(f, "btnPrint")

            Dim record = ui.Layout.Opened().Split(CChar(vbTab))
            ' A pdf is launched with xdg-open rather than a print method, and no window at all is
            ' shown, not even FDS09901.
            Assert.Equal("xdg-open", record(0))
            Assert.Equal("notice.pdf", Path.GetFileName(record(1).Replace("\", "/")))
            Assert.Empty(ui.Shown)
            ' A single record line means the viewer launch was the only thing recorded.
            Assert.Single(File.ReadAllLines(ui.Layout.RecordFile))
        End Using
    End Sub

    <Fact>
    Public Sub A_print_whose_attachment_folder_is_gone_shows_ED9901_and_prints_nothing()
        Using ui As New ProgramUi
            SetPrinter(ui, "OfficePrinter,winspool,Ne00:")
            Dim f = ShowPrint(ui, "form.xcp")
            ' The folder is deleted after the row is listed, so the row can still be selected
            ' while its files are gone.
            Directory.Delete(Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_MAILBOX, f.cmbJigyosyo.Text, "Attachment", "ContactpAttach", "0001"), True)

            ui.Click(f, "mnuPrint")

            ' Each Shown entry reads "ID: title". The text before the first colon is the ID, so
            ' exactly one ED9901 must appear.
            Assert.Equal({"ED9901"}, ui.Shown.Select(Function(s) s.Substring(0, s.IndexOf(":"c))))
            ' No record file at all means nothing was printed or opened.
            Assert.False(File.Exists(ui.Layout.RecordFile))
        End Using
    End Sub

    <Fact>
    Public Sub Without_a_default_printer_print_shows_WD4001_and_prints_nothing()
        Using ui As New ProgramUi
            SetPrinter(ui, Nothing)
            Dim f = ShowPrint(ui, "form.xcp")

            ui.Click(f, "mnuPrint")

            ' Here too exactly one message appears, WD4001, and no record file is written.
            Assert.Equal({"WD4001"}, ui.Shown.Select(Function(s) s.Substring(0, s.IndexOf(":"c))))
            Assert.False(File.Exists(ui.Layout.RecordFile))
        End Using
    End Sub

End Class
