''' <summary>
''' サポート期限のお知らせ（サポート期限が近いとき起動時に表示する）
''' </summary>
Public Class FDS09005

    Private Sub FDS09005_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' SUPPORT_LIMIT_DATE is parsed with the current culture and shown as year, month and day
        ' without zero padding.
        lblMessage.Text = String.Format("本ソフトのサポート期限は{0}です。" & vbCrLf & vbCrLf &
                                        "サポート期限を過ぎると、ご利用いただけなくなる場合があります。",
                                        Date.Parse(CommonGlobalObject.SUPPORT_LIMIT_DATE).ToString("yyyy年M月d日"))

    End Sub

End Class
