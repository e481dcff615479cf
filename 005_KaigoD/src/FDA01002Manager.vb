' Opens one entry of the processing-status list: TransmitInfo.xml goes to the FDA02004 form, any
' other file goes to MDZ88888.Browser_Execute, and exceptions end in the ED9991 message.
Option Strict On

Imports System.Windows.Forms

'**********************************************************************
''' <summary>
''' Kaigo_D.FDA01002Manager（処理状況一覧）
''' </summary>
''' <remarks>
''' 処理状況一覧(Manager)
''' </remarks>
'**********************************************************************
Public Class FDA01002Manager

    Public Sub New()

    End Sub

    Public Sub Gsub_ShellExecute(ByVal s_FileName As String, ByVal s_FilePath As String)

        Try

            ' The name match is exact and case-sensitive. Folder and name are joined with a
            ' backslash, so C:\out and TransmitInfo.xml give C:\out\TransmitInfo.xml.
            If s_FileName = "TransmitInfo.xml" Then
                Dim wForm As New FDA02004
                wForm.TransmitInfo_Path = s_FilePath & "\" & s_FileName
                wForm.ShowDialog()
                ' The form is disposed explicitly because a form shown with ShowDialog is not
                ' disposed automatically when closed.
                wForm.Dispose()
            Else
                MDZ88888.Browser_Execute(s_FilePath & "\" & s_FileName)
            End If

        Catch ex As Exception
            Call GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" & ControlChars.CrLf &
                              "伝送通信ソフトを終了し、再度実施してください。" & ControlChars.CrLf & ControlChars.CrLf &
                              ex.ToString, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

End Class
