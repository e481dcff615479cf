Imports System.Windows.Forms

''' <summary>
''' メッセージ表示モジュール。メッセージコードの1文字目で種類を決める
''' （Q:確認(OK/キャンセル)、E:エラー、W:警告、I:情報）。
''' </summary>
Public Module MDZ99999

    ''' <summary>
    ''' メッセージ表示
    ''' </summary>
    ''' <param name="sMsgCode">メッセージコード</param>
    ''' <param name="sMsgText">メッセージ本文</param>
    ''' <param name="defaultButton">既定のボタン</param>
    ''' <returns>押されたボタン</returns>
    Public Function GFnc_Message(ByVal sMsgCode As String, ByVal sMsgText As String,
                                 Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
        ' Only codes whose first letter is Q get OK and Cancel. Every other prefix shows a single
        ' OK button, so only Q messages can hand Cancel back to the caller.
        Dim buttons As MessageBoxButtons = MessageBoxButtons.OK
        Dim icon As MessageBoxIcon
        ' The prefix check ignores case, so "q010" and "Q010" both show a question box. An empty
        ' code gives an empty prefix and falls through to Information.
        Select Case Left(sMsgCode, 1).ToUpper()
            Case "Q"
                buttons = MessageBoxButtons.OKCancel
                icon = MessageBoxIcon.Question
            Case "E"
                icon = MessageBoxIcon.Error
            Case "W"
                icon = MessageBoxIcon.Warning
            Case Else
                icon = MessageBoxIcon.Information
        End Select
        ' The caption is the product name followed by the whole code in brackets. For example,
        ' code "E001" gives "<product> [E001]".
        Return MessageBox.Show(sMsgText, Application.ProductName & " [" & sMsgCode & "]", buttons, icon, defaultButton)
    End Function

    ''' <summary>
    ''' メッセージ表示（DLLから）
    ''' </summary>
    Public Function GFnc_MessageFromDLL(ByVal sMsgCode As String, ByVal sMsgText As String, ByVal defaultButton As MessageBoxDefaultButton) As DialogResult
        ' Behaves exactly like GFnc_Message, except that the caller must always pass the default
        ' button.
        Return GFnc_Message(sMsgCode, sMsgText, defaultButton)
    End Function

End Module
