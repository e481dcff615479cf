' Lists the file names found in the config folder under the startup path, leaving out two fixed
' XML files, and lets the user pick one. Load fills the list and selects the first entry. The four
' buttons share one click handler, which stores the button's trailing digit and, for nonzero
' digits with a selection, the chosen name in shared variables before closing. i_dx keeps the last
' selected row so a mouse click that clears the selection restores it.
Partial Public Class FDA02001
	Inherits System.Windows.Forms.Form
    Public cmdEdit() As Button
    Private i_dx As Integer
    Private Sub FDA02001_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dir_name As String

        lsvUser.Items.Clear()

        ' The array order matches the trailing digit of each button name, which the click handler
        ' reads.
        cmdEdit = New Button() {_cmdEdit_0, _cmdEdit_1, _cmdEdit_2, _cmdEdit_3}

        ' Later Dir() calls return the next match, and an empty string ends the loop.
        dir_name = Dir(Application.StartupPath & "\config\", FileAttribute.Archive)

        Do While dir_name <> ""
            If Not (String.Equals(dir_name, "DAIRININ_JIGYOSYO.xml") OrElse String.Equals(dir_name, "status_map.xml")) Then
                lsvUser.Items.Add(dir_name)
            End If
            dir_name = Dir()
        Loop

        If lsvUser.Items.Count = 0 Then

            ' With no files, buttons 1 and 2 are disabled, leaving only buttons 0 and 3.
            cmdEdit(1).Enabled = False
            cmdEdit(2).Enabled = False
            Exit Sub
        End If

        lsvUser.Items(0).Selected = True

        Return

    End Sub

    Private Sub cmdEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _cmdEdit_0.Click, _cmdEdit_1.Click, _
                                                 _cmdEdit_2.Click, _cmdEdit_3.Click

        'cmdEdit(Index)のName属性
        Gi_Edit_Parm = CType(Strings.Right(CType(sender, Button).Name, 1), Short)

        ' Button 0 never sets the user name, so Gs_Edit_User keeps its earlier value.
        If lsvUser.SelectedItems.Count <> 0 AndAlso Gi_Edit_Parm <> 0 Then
            Gs_Edit_User = lsvUser.SelectedItems(0).Text
        End If

        Me.Close()


    End Sub

    Private Sub lsvUser_MouseUp(ByVal sender As Object,
                                ByVal e As System.Windows.Forms.MouseEventArgs) Handles lsvUser.MouseUp
        If lsvUser.Items.Count > 0 Then
            If lsvUser.SelectedItems.Count = 0 Then
                ' Clicking empty space clears the selection, and this reselects the row recorded
                ' by SelectedIndexChanged.
                lsvUser.Items(i_dx).Selected = True
            End If
        End If

    End Sub

    Private Sub lsvUser_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lsvUser.SelectedIndexChanged
        If lsvUser.SelectedIndices.Count > 0 Then
            i_dx = lsvUser.SelectedIndices(0)
        End If

    End Sub
End Class
