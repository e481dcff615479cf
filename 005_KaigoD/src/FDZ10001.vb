' Shows and registers a serial number. On load, the stored number is read through SupportDao and
' put in the text box. Registering passes the box text to FDZ10001Manager.RegistSerialNo. The form
' closes with OK only when that call returns True, and Cancel closes it with Cancel. Load reads
' DispMode, so callers must set it before the form is shown.
Imports KDS_DL_RESULTINFO
Imports KDS_DL_SUPPORT

Public Class FDZ10001
    ''' <summary>表示項目の制御に使用します。1？ｼﾘｱﾙﾅﾝﾊﾞｰ登録画面2：サポート情報から起動した場合</summary>
    Public Property DispMode As Integer = 1

    ''' <summary>
    ''' フォームロード処理
    ''' </summary>
    Private Sub FDZ10001_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim oSupportDao As SupportDao = New SupportDao
        Dim oSeriaNoEntity As SerialNoEntity = New SerialNoEntity
        Try
            oSeriaNoEntity = oSupportDao.SerialNoGet
            ' When the read fails, the box keeps its designer text and the returned code and
            ' message are shown instead.
            If oSeriaNoEntity.Result = True Then
                If String.IsNullOrEmpty(oSeriaNoEntity.SerialNo) Then
                    txtSerialNo.Text = ""
                Else
                    txtSerialNo.Text = oSeriaNoEntity.SerialNo
                End If
            Else
                Call MDZ99999.GFnc_Message(oSeriaNoEntity.ErrorCode, oSeriaNoEntity.ErrorMessage, MessageBoxDefaultButton.Button1)
            End If
            If Me.DispMode = 2 Then
                '２：サポート情報から起動された場合はメッセージを非表示にする。
                lblMessage2.Visible = False
            End If
        Catch ex As Exception
            ' An exception here is reported with its full text, and the form still opens.
            MDZ99999.GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" & vbCrLf & _
                              "伝送通信ソフトを終了し、再度実施してください。" & vbCrLf & vbCrLf & ex.ToString, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' 登録Click処理
    ''' </summary>
    Private Sub cmdRegist_Click(sender As Object, e As EventArgs) Handles cmdRegist.Click
        Dim oFDZ10001Manager As FDZ10001Manager = New FDZ10001Manager
        Try
            ' A False result leaves the dialog open so the entry can be corrected.
            If oFDZ10001Manager.RegistSerialNo(Me.txtSerialNo.Text) Then
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            MDZ99999.GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" & vbCrLf & _
                              "伝送通信ソフトを終了し、再度実施してください。" & vbCrLf & vbCrLf & ex.ToString, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' キャンセルClick処理
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        ' Callers can tell a cancel from a successful registration by this result.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
