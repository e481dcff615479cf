Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Runs the program's windows inside a test (under Xvfb). The dialogs and message boxes the program shows
''' run modal loops on the test's thread; a timer on that thread answers each one and records it, as
''' "kind: text" (the message code for a message box, the form's class otherwise).
''' </summary>
Public Class ProgramUi
    Implements IDisposable

    Public ReadOnly Layout As New TestLayout
    Public ReadOnly Shown As New List(Of String)
    Private ReadOnly answers As New Dictionary(Of String, Action(Of Form))
    Private ReadOnly handled As New HashSet(Of Form)
    Private WithEvents timer As New Timer With {.Interval = 50}
    Private ReadOnly created As New List(Of String)
    Private ReadOnly mainForm As Kaigo_D.FDA01001 = Kaigo_D.My.MyProject.Forms.FDA01001
    Private mainShown As Boolean

    Public Sub New()
        NORVERO.PDZ10000.Gs_InitialININame = Path.Combine(Application.StartupPath, "Kaigo_D.ini")
        ' kaigo_d_s.ini is read from ..\Application beside the program
        Dim sApplication = Path.GetFullPath(Path.Combine(Application.StartupPath, "..", "Application"))
        If Not Directory.Exists(sApplication) Then
            Directory.CreateDirectory(sApplication)
            created.Add(sApplication)
        End If
        Layout.WriteFile(Path.Combine(sApplication, "kaigo_d_s.ini"), "[BACKUP]" & vbCrLf & "BACKUPDATE=" & Date.Today.ToString("yyyyMMdd") & vbCrLf)
        Layout.ShipConfig("status_map.xml")
        ' the one-time wipe of old send results has run
        Layout.WriteFile(Path.Combine(Application.StartupPath, "kaigo_d_firststartup.ini"), "")
        ' the main window's Shown handler (the program's own comes first) has started its background work
        AddHandler mainForm.Shown, Sub() mainShown = True
        timer.Start()
    End Sub

    ''' <summary>What to do with a dialog shown by its message code or form class (default: OK a message box, cancel a form).</summary>
    Public Sub Answer(ByVal key As String, ByVal action As Action(Of Form))
        answers(key) = action
    End Sub

    ''' <summary>A user of the program (config\[user ID]) with the password the claims server knows.</summary>
    Public Function AddUser() As KDS_DL_USERINFO.UserInfoEntity
        Dim user = Layout.OfficeUser()
        Dim sConfig = Path.Combine(KDS_DL_COMMON.CommonGlobalObject.PATH_CONFIG, user.UserID)
        Layout.WriteFile(sConfig, "[" & user.UserID & "]" & vbCrLf &
                         "PASS=" & New KDS_DL_COMMON.CommonManager().XorEncode(user.Password, "67256321") & vbCrLf)
        Return user
    End Function

    ''' <summary>The main window as the program shows it (its default instance, which MDZ00000.Main shows too), loaded with its users, its start done.</summary>
    Public Function Main() As Kaigo_D.FDA01001
        mainForm.Show()
        WaitForBackgroundWork()
        Return mainForm
    End Function

    ''' <summary>
    ''' Lets the windows work until the main window is shown and its background work has ended: the manual download
    ''' and the start-up receive it starts (the last to end gives the Tools menu back), and any receive on the timer.
    ''' </summary>
    Public Sub WaitForBackgroundWork()
        If Not PumpUntil(Function() mainShown AndAlso mainForm.mnuTool.Enabled AndAlso
                             Not (NORVERO.PDZ10000.Gb_ManualRcvFlg OrElse NORVERO.PDZ10000.Gb_StartupRcvFlg OrElse NORVERO.PDZ10000.Gb_AutoRcvFlg)) Then
            Throw New TimeoutException("the main window's background work did not end")
        End If
    End Sub

    ''' <summary>Lets the windows work until the condition holds (a minute at most); whether it holds.</summary>
    Public Function PumpUntil(ByVal condition As Func(Of Boolean)) As Boolean
        Dim watch = Stopwatch.StartNew()
        Do Until condition()
            If watch.Elapsed.TotalSeconds > 60 Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return True
    End Function

    ''' <summary>Lets the windows work for a while.</summary>
    Public Sub Pump(Optional ByVal milliseconds As Integer = 300)
        Dim watch = Stopwatch.StartNew()
        PumpUntil(Function() watch.ElapsedMilliseconds >= milliseconds)
    End Sub

    ''' <summary>Answers the program's next file dialog with these files.</summary>
    Public Sub ChooseFiles(ByVal ParamArray paths() As String)
        Answer("DialogForm", Sub(f)
                                 Dim dialog = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                                 Dim field = Function(name As String) CType(GetType(FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), Control)
                                 field("fileNameComboBox").Text = String.Join(" ", paths.Select(Function(p) """" & p & """"))
                                 ' clicked after this answer returns, so that the program's checks can show their messages
                                 f.BeginInvoke(New Action(AddressOf CType(field("openSaveButton"), Button).PerformClick))
                             End Sub)
    End Sub

    ''' <summary>Calls a private member of a window, as its menu or button does.</summary>
    Public Shared Function Invoke(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(target, args)
    End Function

    ''' <summary>Clicks a menu item or button of a window by its name.</summary>
    Public Sub Click(ByVal target As Form, ByVal name As String)
        Dim member = target.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        Dim item = member.GetValue(target, Nothing)
        If TypeOf item Is ToolStripItem Then CType(item, ToolStripItem).PerformClick() Else CType(item, Button).PerformClick()
        Pump()
    End Sub

    ''' <summary>Selects a folder of the tree (by its kind, under the first mailbox) as the user does.</summary>
    Public Sub SelectNode(ByVal f As Kaigo_D.FDA01001, ByVal sKind As String)
        f.sstInfo.SelectedNode = f.sstInfo.Nodes(0).Nodes(sKind)
        Pump()
    End Sub

    ''' <summary>Clicks a row of the list as the user does.</summary>
    Public Sub SelectRow(ByVal f As Kaigo_D.FDA01001, ByVal index As Integer)
        f.lsvInfo.Focus()
        f.lsvInfo.SelectedItems.Clear()
        f.lsvInfo.Items(index).Selected = True
        Invoke(f, "lsvInfo_Click", f.lsvInfo, EventArgs.Empty)
        Pump()
    End Sub

    Private Sub timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        handled.RemoveWhere(Function(f) Not f.Visible)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible OrElse Not f.Modal OrElse handled.Contains(f) Then Continue For
            handled.Add(f)
            Dim key As String = f.GetType().Name
            Dim text As String = f.Text
            If key = "MessageBoxForm" Then
                text = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                key = f.Text.Substring(f.Text.LastIndexOf("["c) + 1).TrimEnd("]"c)
            End If
            Shown.Add(key & ": " & text)
            If answers.ContainsKey(key) Then
                answers(key)(f)
            ElseIf f.GetType().Name = "MessageBoxForm" Then
                f.DialogResult = DialogResult.OK
            Else
                f.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            CloseMain()
        Finally
            timer.Stop()
            Kaigo_D.MDZ00000.Gl_UserInfo.Clear()
            NORVERO.PDZ10000.dictSikibetu.Clear()
            KDS_DL_COMMON.CommonGlobalObject.Gs_UserID = String.Empty
            Layout.Dispose()
            For Each s In created
                Directory.Delete(s, True)
            Next
        End Try
    End Sub

    Private Sub CloseMain()
        Answer("FDS09003", Sub(f) f.DialogResult = DialogResult.No)
        Try
            If mainForm.Visible Then
                ' no test ends while the window's background work still runs
                WaitForBackgroundWork()
                mainForm.Close()
                Pump(100)
            End If
        Finally
            mainForm.Dispose()
            Kaigo_D.My.MyProject.Forms.FDA01001 = Nothing
        End Try
    End Sub

End Class
