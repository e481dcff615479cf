' Checks the format of a serial number and stores it through SupportDao.SerialNoSet. Each of three
' format checks shows message ID0001 and returns False on failure. After the checks, the DAO
' result decides the outcome: True on success, or the DAO's own error code and message and False.
' Any exception shows ED9991 and returns False.
Option Strict On

Imports System.Text.RegularExpressions
Imports KDS_DL_RESULTINFO
Imports KDS_DL_SUPPORT
Imports System.Windows.Forms

'**********************************************************************
''' <summary>
''' Kaigo_D.FDZ10001Manager
''' </summary>
''' <remarks>
''' システムログインパスワード入力画面(Manager)
''' </remarks>
'**********************************************************************
Public Class FDZ10001Manager

#Region " コンストラクタ "

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' 処理なし

    End Sub

#End Region

    '********************************************************************************
    ''' <summary>
    ''' RegistSerialNo
    ''' </summary>
    ''' <param name="strSerialNo">   シリアルナンバー</param>
    ''' <returns>         シリアルナンバー登録処理結果(True:成功、False:失敗)</returns>
    ''' <remarks>
    ''' シリアルナンバー登録処理を行う
    ''' </remarks>
    '********************************************************************************
    Public Function RegistSerialNo(ByVal strSerialNo As String) As Boolean

        Try
            '①データチェック
            If strSerialNo.Length <> 7 Then
                Call GFnc_Message("ID0001", "シリアルナンバーに誤りがあります。" & ControlChars.CrLf &
                                            ControlChars.CrLf &
                                            "介護伝送ソフトインストールCDに同封されている" & ControlChars.CrLf &
                                            "シリアルナンバーを入力してください。", MessageBoxDefaultButton.Button1)
                Return False
            Else
                '②数字チェック
                If System.Text.RegularExpressions.Regex.IsMatch(strSerialNo, "^[0-9]+$") = False Then
                    Call GFnc_Message("ID0001", "シリアルナンバーに誤りがあります。" & ControlChars.CrLf &
                                                ControlChars.CrLf &
                                                "介護伝送ソフトインストールCDに同封されている" & ControlChars.CrLf &
                                                "シリアルナンバーを入力してください。", MessageBoxDefaultButton.Button1)
                    Return False
                Else
                    '③先頭10チェック
                    If strSerialNo.StartsWith("10") = False Then
                        Call GFnc_Message("ID0001", "シリアルナンバーに誤りがあります。" & ControlChars.CrLf &
                                                    ControlChars.CrLf &
                                                    "介護伝送ソフトインストールCDに同封されている" & ControlChars.CrLf &
                                                    "シリアルナンバーを入力してください。", MessageBoxDefaultButton.Button1)
                        Return False
                    End If
                End If
            End If

            ' The format checks have all passed by this point, so only a seven-digit number
            ' starting with 10 reaches the DAO.
            Dim dao_support As New SupportDao

            Dim ens_result As New DataSourceResultInfoEntity

            'シリアルナンバー登録処理を行う
            ens_result = dao_support.SerialNoSet(strSerialNo)

            ' The entity created above is replaced by the DAO result, whose Result flag alone
            ' decides the return value.
            If ens_result.Result = True Then
                Return True
            Else
                ' The code and text shown come from the DAO result, so they vary with the cause of
                ' the failure.
                Call GFnc_Message(ens_result.ErrorCode, ens_result.ErrorMessage, MessageBoxDefaultButton.Button1)
                Return False
            End If

        Catch ex As Exception
            Call GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" & ControlChars.CrLf &
                              "伝送通信ソフトを終了し、再度実施してください。" & ControlChars.CrLf & ControlChars.CrLf &
                              ex.ToString, MessageBoxDefaultButton.Button1)
            ' The caller sees False for exceptions as well as for format and DAO failures, so
            ' False alone does not tell which step failed.
            Return False
        End Try

    End Function

End Class
