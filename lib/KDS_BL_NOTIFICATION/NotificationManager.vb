Imports System.IO
Imports System.Windows.Forms
Imports KDS_DL_RESULTINFO
Imports NORVERO

''' <summary>
''' 介護伝送ソフトホームページのお知らせ
''' </summary>
Public Class NotificationManager

    ''' <summary>
    ''' ホームページ更新通知。ホームページの更新日時が前回表示した更新日時
    ''' （..\..\Common\KDS_Config.ini [CONFIG] DispHPDate）と異なれば、ホームページ（お知らせ）を表示して
    ''' その更新日時を記録する。
    ''' </summary>
    ''' <param name="blnMsgDisp">エラー時にメッセージを表示するか</param>
    Public Sub Notification(ByVal blnMsgDisp As Boolean)

        Dim dao As New NotificationDao
        Dim cmCommon As New CommonManager

        ''HP更新日時取得
        Dim hpEntity As HPUpdateEntity = dao.HPUpdateDateGet()
        ' A failed lookup ends the check without showing the page, and the message appears only
        ' when the caller asks for it.
        If hpEntity.Result = False Then
            If blnMsgDisp Then
                Call GFnc_Message(hpEntity.ErrorCode, hpEntity.ErrorMessage, MessageBoxDefaultButton.Button1)
            End If
            Exit Sub
        End If

        ''前回表示したHP更新日時と比較
        Dim sConfigIni As String = Path.Combine(Path.GetFullPath(Path.Combine(Application.StartupPath, "..\..\")), "Common", "KDS_Config.ini")
        ' The time is formatted the way it is stored, so the check is a plain string match. A
        ' missing key gives an empty string, which never matches, so the first run shows the page.
        Dim sHPDate As String = hpEntity.HPUpdateTime.ToString("yyyy/MM/dd HH:mm:ss")
        If sHPDate = cmCommon.ProfileGet("CONFIG", "DispHPDate", "", sConfigIni) Then
            Exit Sub
        End If

        ''ホームページ表示
        Dim openEntity As DataSourceResultInfoEntity = dao.NotificationOpen()
        If openEntity.Result Then
            ' The time is recorded only after the page opened, so a failed open is retried on the
            ' next check.
            cmCommon.ProfileSet("CONFIG", "DispHPDate", sHPDate, sConfigIni)
        ElseIf blnMsgDisp Then
            Call GFnc_Message(openEntity.ErrorCode, openEntity.ErrorMessage, MessageBoxDefaultButton.Button1)
        End If

    End Sub

    ''' <summary>
    ''' ホームページ（お知らせ）表示
    ''' </summary>
    Public Sub NotificationOpen()

        ' Opens the page on request without comparing or recording the update time.
        Dim openEntity As DataSourceResultInfoEntity = New NotificationDao().NotificationOpen()
        If openEntity.Result = False Then
            Call GFnc_Message(openEntity.ErrorCode, openEntity.ErrorMessage, MessageBoxDefaultButton.Button1)
        End If

    End Sub

End Class
