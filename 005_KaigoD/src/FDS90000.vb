''' <summary>
''' バージョン情報
''' </summary>
Public Class FDS90000

    Private Sub FDS90000_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Name and version come from the running application's assembly attributes.
        lblMessage.Text = Application.ProductName & vbCrLf & vbCrLf & "Version " & Application.ProductVersion

    End Sub

End Class
