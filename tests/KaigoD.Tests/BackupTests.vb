Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' J12: backup and restore (FDA06001) from the Tools menu and the backup reminder (FDS09003) on close. The program's
''' root is the folder above the test host: Backup\ holds the .kaigo archives (LZH, through the UnLHA32 stand-in),
''' Save\Lzh\ is the work folder, Save\Before\ keeps what a restore replaced.
''' </summary>
Public Class BackupTests
    Implements IDisposable

    Private Shared ReadOnly BackupFolder As String = Path.GetFullPath(Path.Combine(Application.StartupPath, "..", "Backup"))
    Private ReadOnly before As New HashSet(Of String)

    Public Sub New()
        If Directory.Exists(BackupFolder) Then before.UnionWith(Directory.GetFiles(BackupFolder))
    End Sub

    ''' <summary>The archives a test made go again.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Directory.Exists(BackupFolder) Then Return
        For Each s In Directory.GetFiles(BackupFolder).Where(Function(f) Not before.Contains(f))
            File.Delete(s)
        Next
    End Sub

    ''' <summary>
    ''' The program's folders as the build lays them out (Application\config with the status map it ships, the empty
    ''' MailBox and Datarcv), one user with a file in its mailbox and nothing received yet.
    ''' </summary>
    Private Shared Function LayOut(ByVal ui As ProgramUi) As String
        Dim user = ui.AddUser()
        Dim sConfig As String = ui.Layout.ProgramFolder(Path.Combine("Application", "config"))
        File.Copy(Path.Combine(TestLayout.Repository, "005_KaigoD", "src", "config", "status_map.xml"), Path.Combine(sConfig, "status_map.xml"), True)
        ui.Layout.ProgramFolder("Datarcv")
        ui.Layout.ProgramFolder("Backup")
        ui.Layout.ProgramFolder("Save")
        ' a backup writes its date beside the program
        ui.Layout.WriteFile(Path.Combine(Application.StartupPath, "kaigo_d_s.ini"), "")
        Dim sFile As String = Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_MAILBOX, user.UserID, "ContactBody", "0001.txt")
        File.WriteAllText(sFile, "連絡文書の本文")
        Return sFile
    End Function

    ''' <summary>
    ''' Answers FDA06001 by running it (restoring the archive named) and then closing it. A restore ends the program
    ''' (Application.Exit from the main window), whose clock then stops.
    ''' </summary>
    Private Shared Sub RunDialog(ByVal ui As ProgramUi, ByVal main As Kaigo_D.FDA01001, Optional ByVal sArchive As String = Nothing)
        ui.Answer("FDA06001", Sub(f) f.BeginInvoke(Sub()
                                                       Dim d = CType(f, Kaigo_D.FDA06001)
                                                       If sArchive IsNot Nothing Then d.cmbDateTime.SelectedItem = Kaigo_D.FDA06001.ToJapaneseTime(sArchive.Substring(0, 14))
                                                       d.cmdOk.PerformClick()
                                                       If d.Visible AndAlso d.DialogResult = DialogResult.None Then d.cmdCancel.PerformClick()
                                                       If Not main.Visible Then main.Timer1.Enabled = False
                                                   End Sub))
    End Sub

    ''' <summary>The archives made since the test began.</summary>
    Private ReadOnly Property Backups As String()
        Get
            Return Directory.GetFiles(BackupFolder, "*.kaigo").Where(Function(s) Not before.Contains(s)).Select(Function(s) Path.GetFileName(s)).ToArray()
        End Get
    End Property

    Private Shared Function Codes(ByVal ui As ProgramUi) As String()
        Return ui.Shown.Select(Function(s) s.Substring(0, s.IndexOf(":"c))).ToArray()
    End Function

    ''' <summary>What the user does in the main window: a backup, a change to the mailbox's file, a restore of the backup.</summary>
    Private Sub BackUpChangeRestore(ByVal ui As ProgramUi, ByVal main As Kaigo_D.FDA01001, ByVal sFile As String)
        ui.WaitForBackgroundWork()
        RunDialog(ui, main)
        ui.Click(main, "mnuBackup")
        File.WriteAllText(sFile, "changed")
        RunDialog(ui, main, Backups.Single())
        ' no pumping after it: the window's own loop takes the end of the program
        main.mnuRestore.PerformClick()
    End Sub

    <Fact>
    Public Sub A_backup_on_a_new_install_then_a_restore_brings_the_data_back_and_ends_the_program()
        Using ui As New ProgramUi
            Dim sFile As String = LayOut(ui)
            ui.Answer("FDA01001", Sub(f) f.BeginInvoke(Sub() BackUpChangeRestore(ui, CType(f, Kaigo_D.FDA01001), sFile)))

            ' the program from its start; if the restore did not end it, its window's loop would wait for ever
            Using watchdog As New Threading.Timer(Sub(state) Environment.FailFast("the program did not end after the restore"), Nothing, 120000, Threading.Timeout.Infinite)
                Kaigo_D.MDZ00000.Main()
            End Using

            Assert.Equal({"FDA06001", "QD8001", "ID8001", "FDA06001", "QD8002", "ID8002"}, Codes(ui).SkipWhile(Function(c) c <> "FDA06001"))
            Dim sBackup As String = Assert.Single(Backups)
            Assert.Matches("^" & Date.Today.ToString("yyyyMMdd") & "\d{6}-[0-9.]*-D\.kaigo$", sBackup)
            Assert.Equal(Date.Today.ToString("yyyyMMdd"), New KDS_DL_COMMON.CommonManager().ProfileGet("BACKUP", "BACKUPDATE", "", Path.Combine(Application.StartupPath, "kaigo_d_s.ini")))
            Dim sUnpacked As String = Path.Combine(ui.Layout.WorkFolder, "unpacked")
            Assert.True(Kaigo_D.MDZ00000.subUnlha(0, Path.Combine(BackupFolder, sBackup), sUnpacked & "\"))
            Dim listed = Directory.GetFiles(sUnpacked, "*", SearchOption.AllDirectories).Select(Function(s) s.Substring(sUnpacked.Length + 1).Replace("\", "/")).ToList()
            Assert.Contains("Kaigo_D/Application/config/status_map.xml", listed)
            Assert.Contains("Kaigo_D/Application/kaigo_d_s.ini", listed)
            Assert.Contains("Kaigo_D/" & sFile.Substring(sFile.IndexOf("MailBox")).Replace("\", "/"), listed)
            Assert.Equal("連絡文書の本文", File.ReadAllText(sFile))
            Assert.Equal("changed", File.ReadAllText(sFile.Replace(KDS_DL_COMMON.CommonGlobalObject.PATH_MAILBOX, Path.Combine(Application.StartupPath, "..", "Save", "Before", "MailBox") & Path.DirectorySeparatorChar)))
        End Using
    End Sub

    <Fact>
    Public Sub A_damaged_archive_is_not_restored_ED8002()
        Using ui As New ProgramUi
            Dim sFile As String = LayOut(ui)
            Const ARCHIVE As String = "20200101000000-1.0.0-D.kaigo"
            File.WriteAllText(Path.Combine(BackupFolder, ARCHIVE), "not an LZH archive")
            Dim f = ui.Main()
            RunDialog(ui, f, ARCHIVE)

            ui.Click(f, "mnuRestore")

            Assert.Equal({"FDA06001", "QD8002", "ED8002"}, Codes(ui))
            Assert.Equal("連絡文書の本文", File.ReadAllText(sFile))
            Assert.True(f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub Closing_the_backup_dialog_prunes_the_oldest_backups_beyond_MAXBACKUP()
        Using ui As New ProgramUi
            LayOut(ui)
            ui.Layout.WriteFile(Path.GetFullPath(Path.Combine(Application.StartupPath, "..", "Application", "kaigo_d_s.ini")),
                                "[BACKUP]" & vbCrLf & "BACKUPDATE=" & Date.Today.ToString("yyyyMMdd") & vbCrLf & "MAXBACKUP=1" & vbCrLf)
            For Each sName In {"20010101000000-1.0.0-D.kaigo", "20991231235959-1.0.0-D.kaigo"}
                File.WriteAllText(Path.Combine(BackupFolder, sName), "")
            Next
            Dim f = ui.Main()
            ui.Answer("FDA06001", Sub(d) d.BeginInvoke(Sub() CType(d, Kaigo_D.FDA06001).cmdCancel.PerformClick()))

            ui.Click(f, "mnuBackup")

            Assert.Equal({"FDA06001", "QD8003"}, Codes(ui))
            Assert.Equal({"20991231235959-1.0.0-D.kaigo"}, Backups)
        End Using
    End Sub

    <Fact>
    Public Sub Closing_the_program_three_months_after_the_last_backup_offers_one_and_stays_open()
        Using ui As New ProgramUi
            LayOut(ui)
            ui.Layout.WriteFile(Path.GetFullPath(Path.Combine(Application.StartupPath, "..", "Application", "kaigo_d_s.ini")),
                                "[BACKUP]" & vbCrLf & "BACKUPDATE=" & Date.Today.AddMonths(-4).ToString("yyyyMMdd") & vbCrLf)
            Dim f = ui.Main()
            ui.Answer("FDS09003", Sub(d) d.DialogResult = DialogResult.Yes)

            f.Close()
            ui.Pump()

            Assert.Equal({"FDS09003", "FDA06001"}, Codes(ui))
            Assert.True(f.Visible)
        End Using
    End Sub

End Class
