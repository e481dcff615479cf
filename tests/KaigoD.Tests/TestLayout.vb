Imports System.IO
Imports System.Windows.Forms
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The libraries read their settings relative to the running program: Common\ two folders above it
''' and Kaigo_D.ini beside it. Under the test runner that program is the test host, so each test lays
''' the files out there and takes them away again. The stand-in programs in stubs/ (run stubs/registry.sh
''' first) record what they were asked to open into a file of the test's own.
''' </summary>
Public Class TestLayout
    Implements IDisposable

    Public ReadOnly CommonFolder As String = Path.GetFullPath(Path.Combine(Application.StartupPath, "..", "..", "Common"))
    Public ReadOnly WorkFolder As String = Path.Combine(Path.GetTempPath(), "kaigo_test_" & Guid.NewGuid().ToString("N"))
    Public ReadOnly LogFolder As String = Path.GetFullPath(Path.Combine(Application.StartupPath, "..", "Log"))
    Public Shared ReadOnly Repository As String = GetType(TestLayout).Assembly.GetCustomAttributes(GetType(Reflection.AssemblyMetadataAttribute), False).
        Cast(Of Reflection.AssemblyMetadataAttribute)().First(Function(a) a.Key = "Repository").Value
    Public ReadOnly RecordFile As String = Path.Combine(WorkFolder, "opened.txt")
    Private ReadOnly logsBefore As New HashSet(Of String)
    ' A mailbox folder of this test's own (MailBox\<folder>\ above the program).
    Public ReadOnly MailBoxFolder As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 12)
    Private ReadOnly created As New List(Of String)
    Private ReadOnly createdFolders As New List(Of String)
    Private ReadOnly commonCreated As Boolean
    ' The claims server behind the stand-in of the claim-transmission API (stubs/DensoSeikyuAPI): a folder of this test's own.
    Public ReadOnly ServerFolder As String = Path.Combine(WorkFolder, "server")

    ' Set once what earlier runs left beside the test host is gone (a stopped run cannot take its files away).
    Private Shared earlierRunsRemoved As Boolean

    Public Sub New()
        If Not earlierRunsRemoved Then RemoveEarlierRuns()
        commonCreated = Not Directory.Exists(CommonFolder)
        Directory.CreateDirectory(CommonFolder)
        Directory.CreateDirectory(WorkFolder)
        logsBefore.UnionWith(NewLogs())
        '介護伝送ソフトとして動く（エラーはメッセージでなくログに出る）
        WriteFile(Path.Combine(Application.StartupPath, "Kaigo_D.ini"), "[OPTION]" & vbCrLf)
        'Process.Start of a file or URL runs xdg-open from PATH: the stand-in's comes first
        Environment.SetEnvironmentVariable("STUBS_RECORD", RecordFile)
        Environment.SetEnvironmentVariable("DENSOSEIKYU_API_SERVER", ServerFolder)
        Dim xdgOpen = Path.Combine(Repository, "stubs", "xdg-open")
        If Not Environment.GetEnvironmentVariable("PATH").StartsWith(xdgOpen & ":") Then
            Environment.SetEnvironmentVariable("PATH", xdgOpen & ":" & Environment.GetEnvironmentVariable("PATH"))
        End If
    End Sub

    ' The program's folders and files beside the test host, as an earlier run may have left them.
    Private Sub RemoveEarlierRuns()
        Dim sRoot As String = KDS_DL_COMMON.CommonGlobalObject.PATH_KAIGO_D
        For Each sFolder In {CommonFolder, KDS_DL_COMMON.CommonGlobalObject.PATH_CONFIG}.Concat(
            {"Application", "MailBox", "Backup", "Datarcv", "Datasend", "Download", "Log", "Manual", "Save", "Temp", "Temp_Print", "Temp_Log"}.Select(Function(s) Path.Combine(sRoot, s)))
            If Directory.Exists(sFolder) Then Directory.Delete(sFolder, True)
        Next
        For Each sFile In {"Kaigo_D.ini", "kaigo_d_firststartup.ini", "kaigo_d_s.ini", "kaigo_d_v.ini", "System.html", "FAXSND.csv", "FAXSND.xml", "KE99TEST.csv"}
            File.Delete(Path.Combine(Application.StartupPath, sFile))
        Next
        earlierRunsRemoved = True
    End Sub

    ' Puts a data file the program ships (005_KaigoD/src/config) into the program's config folder.
    Public Sub ShipConfig(ByVal sFileName As String)
        Directory.CreateDirectory(KDS_DL_COMMON.CommonGlobalObject.PATH_CONFIG)
        Dim sPath As String = Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_CONFIG, sFileName)
        If Not File.Exists(sPath) Then created.Add(sPath)
        File.Copy(Path.Combine(Repository, "005_KaigoD", "src", "config", sFileName), sPath, True)
    End Sub

    ' Puts a file the program ships beside it (005_KaigoD/src) beside the test host.
    Public Sub ShipProgram(ByVal sFileName As String)
        Dim sPath As String = Path.Combine(Application.StartupPath, sFileName)
        If Not File.Exists(sPath) Then created.Add(sPath)
        File.Copy(Path.Combine(Repository, "005_KaigoD", "src", sFileName), sPath, True)
    End Sub

    ' A folder of the program's root (StartupPath\..\<name>); taken away again when this layout made it.
    Public Function ProgramFolder(ByVal sName As String) As String
        Dim sPath As String = Path.GetFullPath(Path.Combine(Application.StartupPath, "..", sName))
        If Not Directory.Exists(sPath) Then
            Directory.CreateDirectory(sPath)
            createdFolders.Add(sPath)
        End If
        Return sPath
    End Function

    ' Copies settings files as they ship in the repository's Common\ folder.
    Public Sub Ship(ByVal ParamArray names() As String)
        For Each name In names
            If Not File.Exists(Common(name)) Then created.Add(Common(name))
            File.Copy(Path.Combine(Repository, "Common", name), Common(name), True)
        Next
    End Sub

    ' What the stand-in programs recorded, one line each; they run in processes of their own, so this waits for a line.
    Public Function Opened(Optional ByVal lines As Integer = 1) As String
        Dim watch = Stopwatch.StartNew()
        While watch.Elapsed.TotalSeconds < 30
            If File.Exists(RecordFile) AndAlso File.ReadAllText(RecordFile).EndsWith(vbLf) AndAlso
               File.ReadAllText(RecordFile).Split(CChar(vbLf)).Length > lines Then
                Return File.ReadAllText(RecordFile).TrimEnd(CChar(vbLf))
            End If
            Threading.Thread.Sleep(100)
        End While
        Return ""
    End Function

    Public Function Common(ByVal sFileName As String) As String
        Return Path.Combine(CommonFolder, sFileName)
    End Function

    ' Ini files are Shift_JIS; other files name their encoding.
    Public Sub WriteFile(ByVal sPath As String, ByVal sText As String, Optional ByVal encoding As Text.Encoding = Nothing)
        If Not File.Exists(sPath) Then created.Add(sPath)
        File.WriteAllText(sPath, sText, If(encoding, KDS_DL_COMMON.CommonManager.IniEncoding))
    End Sub

    ' The error logs written since this layout was made.
    Public Function NewLogs() As List(Of String)
        If Not Directory.Exists(LogFolder) Then Return New List(Of String)
        Return Directory.GetFiles(LogFolder, "Error*.log").Where(Function(f) Not logsBefore.Contains(f)).ToList()
    End Function

    ' An office user (KJ + its office number) whose password the claims server holds, with its mailbox laid out as
    ' the program's user settings make it (FDA02003). The mailbox, and what the send and the receive put beside it
    ' (Backup\<user>, Datasend\<user>, Datarcv\<office>), go again with the layout.
    Public Function OfficeUser() As KDS_DL_USERINFO.UserInfoEntity
        Dim sOffice As String = "13" & (Guid.NewGuid().GetHashCode() And &H7FFFFFFF).ToString("00000000").Substring(0, 8)
        Dim user As New KDS_DL_USERINFO.UserInfoEntity With {
            .UserID = "KJ" & sOffice, .JigyosyoNo = sOffice, .TodofukenNo = "13", .Password = "pw" & Guid.NewGuid().ToString("N")}
        Directory.CreateDirectory(Path.Combine(ServerFolder, "users", user.UserID))
        File.WriteAllText(Path.Combine(ServerFolder, "users", user.UserID, "password.txt"), user.Password)
        For Each sSub In {"ContactBody", "ContactpBody", Path.Combine("Attachment", "ResultAttach"), Path.Combine("Attachment", "ContactAttach"),
                          Path.Combine("Attachment", "ContactpAttach"), Path.Combine("Attachment", "RegistAttach")}
            Directory.CreateDirectory(Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_MAILBOX, user.UserID, sSub))
        Next
        createdFolders.AddRange({Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_MAILBOX, user.UserID),
                                 Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_BACKUP, user.UserID),
                                 Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_DATASEND, user.UserID),
                                 Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_DATARCV, sOffice)})
        Return user
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each s In createdFolders
            If Directory.Exists(s) Then Directory.Delete(s, True)
        Next
        For Each s In NewLogs()
            File.Delete(s)
        Next
        For Each s In created
            File.Delete(s)
        Next
        If commonCreated AndAlso Directory.GetFileSystemEntries(CommonFolder).Length = 0 Then Directory.Delete(CommonFolder)
        Directory.Delete(WorkFolder, True)
        Dim sMailBox As String = Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_MAILBOX, MailBoxFolder)
        If Directory.Exists(sMailBox) Then Directory.Delete(sMailBox, True)
    End Sub
End Class

''' <summary>
''' The download server and the home page are not rebuilt: a test serves the files it needs on 127.0.0.1
''' (path → content, other paths 404, each answer with Last-Modified when set) and sees what was asked for.
''' </summary>
Public Class TestServer
    Implements IDisposable

    Public ReadOnly Files As New Dictionary(Of String, Byte())
    Public ReadOnly Requested As New List(Of String)
    Public LastModified As DateTime
    Public ReadOnly Url As String = "http://127.0.0.1:" & FreePort() & "/"
    Private ReadOnly listener As New Net.HttpListener

    Public Sub New()
        listener.Prefixes.Add(Url)
        listener.Start()
        listener.BeginGetContext(AddressOf Answer, Nothing)
    End Sub

    Private Sub Answer(ByVal ar As IAsyncResult)
        Dim ctx As Net.HttpListenerContext
        Try
            ctx = listener.EndGetContext(ar)
        Catch ex As Exception
            Return 'stopped
        End Try
        listener.BeginGetContext(AddressOf Answer, Nothing)
        Dim body As Byte() = Nothing
        SyncLock Requested
            Requested.Add(ctx.Request.Url.AbsolutePath)
        End SyncLock
        If Files.TryGetValue(ctx.Request.Url.AbsolutePath, body) Then
            If LastModified <> Nothing Then ctx.Response.Headers.Add("Last-Modified", LastModified.ToString("R"))
            ctx.Response.OutputStream.Write(body, 0, body.Length)
        Else
            ctx.Response.StatusCode = 404
        End If
        ctx.Response.Close()
    End Sub

    ' A port nothing listens on.
    Public Shared Function FreePort() As Integer
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim port = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Return port
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class
