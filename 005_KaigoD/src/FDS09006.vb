''' <summary>
''' サポート期限終了のお知らせ（サポート期限を過ぎたとき起動時に表示する）
''' </summary>
Public Class FDS09006

    Private Sub FDS09006_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Uses the same date parsing and display as the upcoming-limit notice, worded as already
        ' ended.
        lblMessage.Text = String.Format("本ソフトのサポートは{0}で終了しました。",
                                        Date.Parse(CommonGlobalObject.SUPPORT_LIMIT_DATE).ToString("yyyy年M月d日"))

    End Sub

End Class
