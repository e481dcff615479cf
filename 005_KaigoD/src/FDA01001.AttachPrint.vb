' Handles the attachment of the entry selected in lsvInfo: saving it under a name the user picks,
' extracting an LZH archive, printing it, opening PDFs from its folder, and moving the entry to a
' trash folder. The attachment folder comes from one of two sources: clsDenso3, loaded from
' Ls_Tbl_OrignalPath at the selected index, or a DataContactPXmlRenrakuEntity held in the item's
' Tag. File paths found there are collected into the shared Gary_AttachFile array, and element 0
' is the file that gets processed. For printing, sXcpFile, lngPrintMode, strPrintName, iPrtErrCode
' and sPrtErrMessage are set on the UI thread before PrintThread runs PrintBrowse. PrintBrowse
' writes intPrtRet and then closes FDS09901, while the caller pumps messages until the thread
' stops. Every routine reads lsvInfo.SelectedItems(0), so an item must be selected before any of
' them is called.
Imports KDS_DL_COMMON
Imports KDS_DL_DENSOKANRIXML
Imports DALVERO
Imports KDS_DL_QA
Imports KDS_DL_MANUAL
Imports KDS_DL_RESULTINFO
Imports System.Text
Imports System.IO

Partial Public Class FDA01001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the attachment folder through clsDenso3, lists its files, and shows FDA01002. The
    ''' outcome is read back from globals: Gb_LZH_F chooses between copying one file to
    ''' Gs_Save_File_NEW and extracting Gs_Save_File_LZH into Gs_Save_Path_LZH.
    ''' </summary>
    Private Sub Lsub_Attach_Save()

        Dim objCmnMng As New CommonManager
        Dim Cls_denso3 As clsDenso3
        Dim strTemp As String

        Dim Ls_filepath_destination As String = ""        '展開先ファイルパス
        Dim Ls_filename_destination As String = ""        '展開先ファイル名
        Dim Ls_Filepath_SendData As String = ""
        ' Any runtime error from here to the end, including Kill, FileCopy and the extraction
        ' calls, jumps to Err1.
        On Error GoTo Err1

        Cls_denso3 = New clsDenso3()
        ' Contact_Attach, Regist_Result and TestRegist_Result are tested in that order, so only
        ' the first one that is True decides which folder is used.
        Cls_denso3.DknFile = Ls_Tbl_OrignalPath(lsvInfo.SelectedItems(0).Index)
        If Cls_denso3.Contact_Attach = True Then                        '添付ファイルがある場合
            Ls_Filepath_SendData = Cls_denso3.Contact_FilePath & "\"

            ' The array grows by one slot after each name, so after the loop its last slot is
            ' always unset. For example, two files give a length of 3 with index 2 empty, and an
            ' empty folder leaves a length of 1 with index 0 empty.
            ReDim Gary_AttachFile(0)
            ' Dir with a folder path ending in "\" returns the first normal file in it. Each Dir()
            ' call with no arguments continues the same listing and returns "" when no files are
            ' left.
            strTemp = Dir(Ls_Filepath_SendData, FileAttribute.Normal)
            While strTemp <> ""
                Gary_AttachFile(UBound(Gary_AttachFile)) = Ls_Filepath_SendData & strTemp
                ReDim Preserve Gary_AttachFile(UBound(Gary_AttachFile) + 1)
                strTemp = Dir()
            End While
        ElseIf Cls_denso3.Regist_Result = True Then
            ' When Regist_MaxFile is negative, nothing is listed: Ls_Filepath_SendData stays ""
            ' and Gary_AttachFile keeps whatever an earlier call left in it.
            If Cls_denso3.Regist_MaxFile >= 0 Then
                Ls_Filepath_SendData = Cls_denso3.Regist_FilePath & "\"

                ReDim Gary_AttachFile(0)
                ' An empty folder path skips the listing, so the array keeps a single empty slot
                ' instead of listing from a bare "\".
                If Cls_denso3.Regist_FilePath <> "" Then
                    strTemp = Dir(Ls_Filepath_SendData, FileAttribute.Normal)
                    While strTemp <> ""
                        Gary_AttachFile(UBound(Gary_AttachFile)) = Ls_Filepath_SendData & strTemp
                        ReDim Preserve Gary_AttachFile(UBound(Gary_AttachFile) + 1)
                        strTemp = Dir()
                    End While
                End If
            End If

        ElseIf Cls_denso3.TestRegist_Result = True Then
            ' Same handling as the registration branch, applied to the test-registration fields.
            If Cls_denso3.TestRegist_MaxFile >= 0 Then
                Ls_Filepath_SendData = Cls_denso3.TestRegist_FilePath & "\"

                ReDim Gary_AttachFile(0)
                If Cls_denso3.TestRegist_FilePath <> "" Then
                    strTemp = Dir(Ls_Filepath_SendData, FileAttribute.Normal)
                    While strTemp <> ""
                        Gary_AttachFile(UBound(Gary_AttachFile)) = Ls_Filepath_SendData & strTemp
                        ReDim Preserve Gary_AttachFile(UBound(Gary_AttachFile) + 1)
                        strTemp = Dir()
                    End While
                End If
            End If
        End If

        ' Cleared before the dialog so that, if nothing is set during it, the non-LZH branch finds
        ' Gs_Save_File_NEW empty and does nothing.
        Gs_Save_File_OLD = ""
        Gs_Save_File_NEW = ""
        Gs_Save_File_LZH = ""
        Gb_LZH_F = False

        lsvInfo.Enabled = True
        Dim frmFDA01002 As FDA01002

        Dim fileName As String

        frmFDA01002 = New FDA01002
        ' ShowDialog blocks until FDA01002 closes. A form shown modally is not disposed when it
        ' closes, which is why Dispose is called explicitly.
        frmFDA01002.ShowDialog()
        frmFDA01002.Dispose()

        If Gb_LZH_F = False Then                                        '添付ファイルがＬＺＨ以外の１ファイルの場合
            If Gs_Save_File_NEW <> "" Then                              '保存ファイルが選択された場合
                ' If a file with that name already exists, OK deletes it so the copy can proceed.
                ' Cancel jumps to Exit_Proc, which leaves without releasing Cls_denso3 or
                ' refocusing the list.
                If objCmnMng.FileExistCheck(Gs_Save_File_NEW) = True Then                    '同じファイル名のファイルが存在する場合

                    If MDZ99999.GFnc_Message("QD4001", "同名のファイルが存在します。上書きしますか？", MessageBoxDefaultButton.Button1) = DialogResult.OK Then
                        Kill(Gs_Save_File_NEW)
                    Else                    '上書きを拒否した場合は処理を抜ける
                        GoTo Exit_Proc
                    End If
                End If

                objCmnMng.FilePathNameGet(Gs_Save_File_NEW, Ls_filepath_destination, Ls_filename_destination)

                ' The source is the attachment folder joined with Gs_Save_File_OLD, so that value
                ' is treated as a name inside the folder. A nonzero result is reported as a
                ' failure, and nothing is retried.
                If objCmnMng.FileCopy(Ls_Filepath_SendData & Gs_Save_File_OLD, Gs_Save_File_NEW) <> 0 Then
                    MDZ99999.GFnc_Message("ED4001", "添付ファイル展開時、ファイルの移動に失敗しました。" & vbNewLine & vbNewLine & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
                End If
            End If
        Else                                                            '添付ファイルがＬＺＨの１ファイルの場合
            ' Resolving through Uri and taking LocalPath gives a local-form path. When the
            ' attachment folder is absolute, the startup-folder base is ignored.
            Dim uriCurrentDir As New Uri(Application.StartupPath)
            Dim uriFile As New Uri(uriCurrentDir, Ls_Filepath_SendData & Gs_Save_File_LZH)
            fileName = uriFile.LocalPath

            ' The file is checked as LZH before extraction. A trailing separator is appended to
            ' the global target folder before it is passed to subUnlha.
            If MDZ00000.subUnlhaCheckArchive(fileName) = True Then
                Gs_Save_Path_LZH = Gs_Save_Path_LZH & "\"
                Call MDZ00000.subUnlha(Me.Handle.ToInt32, fileName, Gs_Save_Path_LZH)
            Else
                MDZ99999.GFnc_Message("ED4002", "添付ファイルの形式がＬＺＨではありません。", MessageBoxDefaultButton.Button1)
            End If

        End If

        Cls_denso3 = Nothing

        lsvInfo.Enabled = True
        lsvInfo.Focus()

        Exit Sub

Exit_Proc:

        Exit Sub

' Any runtime error in this procedure lands here. The error is shown, and the list is re-enabled
' and refocused.
Err1:
        MDZ99999.GFnc_Message("ED9991", "アプリケーションでエラーが発生しました。" & vbNewLine & "伝送通信ソフトを終了し、再度実施してください。" & vbNewLine & vbNewLine & Err.Description, MessageBoxDefaultButton.Button1)
        Cls_denso3 = Nothing

        lsvInfo.Enabled = True
        lsvInfo.Focus()

    End Sub

    ''' <summary>
    ''' Prints the attachment described by the entity in the selected item's Tag. It requires the
    ''' entity to exist, PAttachFileFlg to be "1" and the folder to exist. A ZIP or LZH file is
    ''' extracted into PATH_TEMP_PRINT and the first extracted file is printed; any other file is
    ''' printed directly.
    ''' </summary>
    Private Sub Lsub_Print_Process_i()
        Dim sPrintedDocIndex As String = String.Empty
        Dim sPrintedStatosyoIndex As String = String.Empty

        ' 介護の事業所を取得する関数内容
        Dim sJigyosyo As String = String.Empty
        Dim objCmnMng As New CommonManager
        If CommonManager.UserKind.DAIRININUSER = objCmnMng.UserKindGet(cmbJigyosyo.Text) Then
            If Not String.IsNullOrEmpty(CommonGlobalObject.Gs_SeletedJigyosyoNo) Then
                sJigyosyo = CommonGlobalObject.Gs_SeletedJigyosyoNo
            End If

        End If

        Dim objAttachFileInfo As DataContactPXmlRenrakuEntity
        objAttachFileInfo = Nothing
        ' A Tag of another type, or Nothing, leaves objAttachFileInfo as Nothing, and the next
        ' check reports ED9901.
        If TypeOf (lsvInfo.SelectedItems(0).Tag) Is DataContactPXmlRenrakuEntity Then
            objAttachFileInfo = CType(lsvInfo.SelectedItems(0).Tag, DataContactPXmlRenrakuEntity)
        End If
        If objAttachFileInfo Is Nothing Then
            MDZ99999.GFnc_Message("ED9901", "ファイルが存在しません。" & vbNewLine & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
            Return
        End If

        ' Only the exact value "1" counts as having an attachment; any other value, including
        ' empty, stops here.
        If Not String.Equals(objAttachFileInfo.PAttachFileFlg.Value, "1") Then
            MDZ99999.GFnc_Message("ED9901", "ファイルが存在しません。" & vbNewLine & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
            Return
        End If

        Dim sAttachDir As String = String.Empty
        sAttachDir = objAttachFileInfo.PFilePath.Value
        sAttachDir = objCmnMng.ConvertDrivePath(sAttachDir)

        ReDim Gary_AttachFile(0)

        If Not Directory.Exists(sAttachDir) Then
            MDZ99999.GFnc_Message("ED9901", "ファイルが存在しません。" & vbNewLine & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
            Return
        End If

        Dim objFiles As String()
        ' GetFiles does not guarantee any order, so with several files in the folder, which one
        ' lands in Gary_AttachFile(0) depends on the file system.
        objFiles = Directory.GetFiles(sAttachDir)
        For Each sFile As String In objFiles
            Gary_AttachFile(UBound(Gary_AttachFile)) = sFile
            ReDim Preserve Gary_AttachFile(UBound(Gary_AttachFile) + 1)
        Next

        Dim SendFileName As String = Gary_AttachFile(0)

        ' GetExtension keeps the dot, and lowering it makes the checks case-insensitive, so
        ' "A.ZIP" gives ".ZIP" and then ".zip".
        Dim extDln As String = Path.GetExtension(SendFileName)

        ' クリア
        Dim objCmnConst As New CommonInternetFunc
        ' The print folder is emptied first so that, after extraction, GetFiles sees only this
        ' archive's contents and objFiles(0) is one of them.
        objCmnConst.GSUB_FOLDER_CLEAR(CommonGlobalObject.PATH_TEMP_PRINT)

        If String.Equals(extDln.ToLower, ".zip") Then
            Dim objDao As ArchiveDao
            objDao = New ArchiveDao
            Dim result As DataSourceResultInfoEntity
            result = New DataSourceResultInfoEntity

            ' A successful unzip takes the first file in the print folder as sXcpFile, so an
            ' archive holding several files prints only one of them.
            result = objDao.Unzip(SendFileName, CommonGlobalObject.PATH_TEMP_PRINT)
            If result.Result Then
                objFiles = Directory.GetFiles(CommonGlobalObject.PATH_TEMP_PRINT)
                sXcpFile = objFiles(0)
            Else
                MDZ99999.GFnc_Message("ED9915", "ファイルの解凍に失敗しました。" & vbNewLine & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

        ElseIf String.Equals(extDln.ToLower, ".lzh") Then
            ' Here LZH is extracted without checking the archive first. A False result is reported
            ' as ED9901 and the method ends.
            If MDZ00000.subUnlha(Me.Handle.ToInt32, SendFileName, CommonGlobalObject.PATH_TEMP_PRINT) = True Then

                objFiles = Directory.GetFiles(CommonGlobalObject.PATH_TEMP_PRINT)
                sXcpFile = objFiles(0)

            Else
                MDZ99999.GFnc_Message("ED9901", "ファイルが存在しません。" & vbNewLine & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        Else
            ' Any other extension is printed straight from the attachment folder.
            sXcpFile = SendFileName

        End If

        Try
            ' These fields are set before PrintThread starts because PrintBrowse reads them from
            ' the worker thread.
            lngPrintMode = 1
            sPrtErrMessage = New System.Text.StringBuilder(1024)
            ' An empty printer name ends the method before any thread is created.
            strPrintName = PCPP01.PCPP01_GetPrinter(iPrtErrCode, sPrtErrMessage.ToString)
            If strPrintName = "" Then
                MDZ99999.GFnc_Message("WD4001", "プリンタ情報が設定されていません。" & vbNewLine & vbNewLine & "プリンタ設定後に再度実施してください。", MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            PrintThread = New System.Threading.Thread(AddressOf PrintBrowse)

            PrintThread.Start()

            ' ShowDialog blocks while the worker prints. PrintBrowse closes FDS09901 when
            ' ReportPrintXcp returns, which ends this call.
            Me.FDS09901.ShowDialog()
            Me.Enabled = False

            ' If the dialog is closed before printing ends, this loop keeps the form disabled and
            ' pumps messages every 100 ms until the worker stops. That way intPrtRet is read only
            ' after PrintBrowse has written it.
            Do Until (PrintThread.ThreadState = Threading.ThreadState.Stopped)
                Sleep(100)
                System.Windows.Forms.Application.DoEvents()
            Loop
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.Activate()
            Me.Enabled = True

            ' On a nonzero intPrtRet, the code and text returned by the print call are shown.
            If intPrtRet <> 0 Then          ' 印刷に失敗した場合
                MDZ99999.GFnc_Message("ED4003", "印刷に失敗しました。" & vbNewLine & vbNewLine &
                                     String.Format("Code={0}  Reason={1}", iPrtErrCode, sPrtErrMessage.ToString) & vbNewLine & vbNewLine &
                                 "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
            End If

        Catch objEx As Exception
            ' Exceptions raised while preparing or waiting for the print job are reported with
            ' Err.Number and the exception message.
            MDZ99999.GFnc_Message("ED4003", "印刷に失敗しました。" & vbNewLine & vbNewLine &
                                 String.Format("Code={0}  Reason={1}", Err.Number, objEx.Message) & vbNewLine & vbNewLine &
                                 "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' Prints the attachment located through clsDenso3's contact fields only. Registration and
    ''' test-registration entries are not considered here, so for them Contact_Attach False leads to
    ''' ED9901.
    ''' </summary>
    Private Sub Lsub_Print_Process()
        Dim Cls_denso3 As clsDenso3
        Dim strTemp As String

        Dim Ls_Filepath_SendData As String = ""

        Try
            Cls_denso3 = New clsDenso3()
            Cls_denso3.DknFile = Ls_Tbl_OrignalPath(lsvInfo.SelectedItems(0).Index)

            If Cls_denso3.Contact_Attach = True Then                        '添付ファイルがある場合
                Ls_Filepath_SendData = Cls_denso3.Contact_FilePath & "\"

                ReDim Gary_AttachFile(0)
                strTemp = Dir(Ls_Filepath_SendData, FileAttribute.Normal)
                While strTemp <> ""
                    Gary_AttachFile(UBound(Gary_AttachFile)) = Ls_Filepath_SendData & strTemp
                    ReDim Preserve Gary_AttachFile(UBound(Gary_AttachFile) + 1)
                    strTemp = Dir()
                End While
            Else                                                            '添付ファイルがない場合
                MDZ99999.GFnc_Message("ED9901", "ファイルが存在しません。" & vbNewLine & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            Dim SendFileName As String = Gary_AttachFile(0)
            ' Takes the text after the last "." with no dot, so "C:\d\a.LZH" gives "LZH", which is
            ' lowered to "lzh". A name with no dot gives LastIndexOf -1, and Substring(0) then
            ' returns the whole string.
            Dim extDln As String = SendFileName.Substring(SendFileName.LastIndexOf(".") + 1)

            Dim uriCurrentDir As New Uri(Application.StartupPath)
            ' Resolved the same way as in Lsub_Attach_Save, so an absolute path comes back in
            ' local form.
            Dim uriFile As New Uri(uriCurrentDir, SendFileName)
            SendFileName = uriFile.LocalPath

            ' クリア
            Dim objCmnConst As New CommonInternetFunc
            objCmnConst.GSUB_FOLDER_CLEAR(CommonGlobalObject.PATH_TEMP_PRINT)

            If String.Equals(extDln.ToLower, "lzh") Then
                ' If extraction fails, ED9915 is shown and nothing is printed.
                If Not MDZ00000.subUnlha(Me.Handle.ToInt32, SendFileName, CommonGlobalObject.PATH_TEMP_PRINT) Then
                    MDZ99999.GFnc_Message("ED9915", "ファイルの解凍に失敗しました。" & vbNewLine & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If

                ' ファイルは一つ
                strTemp = Dir(CommonGlobalObject.PATH_TEMP_PRINT, FileAttribute.Normal)
                ' The folder constant is joined directly to the name from Dir, so PATH_TEMP_PRINT
                ' must end with a separator for this path to be valid.
                sXcpFile = CommonGlobalObject.PATH_TEMP_PRINT & strTemp
            Else
                sXcpFile = SendFileName

            End If

            ' This inner Try covers only printing and exits on error. The outer Try catches
            ' failures from the earlier steps, such as extraction or path resolution.
            Try
                lngPrintMode = 1
                sPrtErrMessage = New System.Text.StringBuilder(1024)
                strPrintName = PCPP01.PCPP01_GetPrinter(iPrtErrCode, sPrtErrMessage.ToString)
                If strPrintName = "" Then
                    MDZ99999.GFnc_Message("WD4001", "プリンタ情報が設定されていません。" & vbNewLine & vbNewLine & "プリンタ設定後に再度実施してください。", MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                PrintThread = New System.Threading.Thread(AddressOf PrintBrowse)

                PrintThread.Start()

                Me.FDS09901.ShowDialog()
                Me.Enabled = False

                Do Until (PrintThread.ThreadState = Threading.ThreadState.Stopped)
                    Sleep(100)
                    System.Windows.Forms.Application.DoEvents()
                Loop
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Me.Activate()
                Me.Enabled = True

                If intPrtRet <> 0 Then          ' 印刷に失敗した場合
                    MDZ99999.GFnc_Message("ED4003", "印刷に失敗しました。" & vbNewLine & vbNewLine &
                                         String.Format("Code={0}  Reason={1}", iPrtErrCode, sPrtErrMessage.ToString) & vbNewLine & vbNewLine &
                                         "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
                End If
            Catch objEx As Exception
                MDZ99999.GFnc_Message("ED4003", "印刷に失敗しました。" & vbNewLine & vbNewLine &
                                     String.Format("Code={0}  Reason={1}", Err.Number, objEx.Message) & vbNewLine & vbNewLine &
                                     "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)

                Exit Sub
            End Try

        Catch objEx As Exception
            MDZ99999.GFnc_Message("ED4003", "印刷に失敗しました。" & vbNewLine & vbNewLine &
                                 String.Format("Code={0}  Reason={1}", Err.Number, objEx.Message) & vbNewLine & vbNewLine &
                                 "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    ''' <summary>
    ''' 処理ステータス
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CheckTempFile() As String
        ' Goes through the attachment folder returned by GetTempFile, opening every PDF and every
        ' PDF inside a ZIP that ZipCheck classifies as ".pdf". ".xcp" is recorded only while the
        ' result is still empty, whereas a PDF or a failed ZIP overwrites it. For example, a.xcp
        ' followed by b.pdf gives ".pdf".
        Dim strResult As String = String.Empty
        Dim strExtRet As String = ""
        Dim strTempDir As String
        Dim strFileName As String
        Dim strExt As String
        Dim Success As Boolean

        strResult = ""
        ' An empty folder path means GetTempFile has already shown its message, so "" is returned
        ' without another one.
        strTempDir = GetTempFile()
        If strTempDir <> "" Then
            For Each strFileName In Directory.GetFiles(strTempDir)
                strExt = System.IO.Path.GetExtension(strFileName).ToLower
                Select Case strExt
                    Case ".xcp"
                        If strResult = "" Then
                            strResult = strExt
                        End If
                    Case ".pdf"
                        ShellOpen.Start(strFileName)
                        strResult = strExt
                    Case ".zip"
                        Dim fileList As New List(Of String)
                        strExtRet = ""
                        ' ZipCheck fills fileList with the archive's entries and strExtRet with
                        ' their kind. A result other than ".pdf" or ".xcp" leaves strResult
                        ' unchanged.
                        Success = ZipCheck(strFileName, fileList, strExtRet)
                        If Success Then
                            If String.Compare(strExtRet, ".pdf", True) = 0 Then
                                ' PDFファイルが含まれていればZIPを解凍して開く。
                                If ZipUnzip(strFileName, strTempDir) Then
                                    For Each innerFile As String In fileList
                                        Dim strInnerPath As String = IO.Path.Combine(strTempDir, innerFile)
                                        If String.Compare(IO.Path.GetExtension(strInnerPath), ".pdf", True) = 0 Then
                                            ShellOpen.Start(strInnerPath)
                                            strResult = strExtRet
                                        End If
                                    Next
                                Else            ' 解凍失敗
                                    strResult = strExt
                                    MDZ99999.GFnc_Message("ED9915", "ファイルの解凍に失敗しました。" & vbNewLine & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
                                End If
                            ElseIf String.Compare(strExtRet, ".xcp", True) = 0 Then
                                If strResult = "" Then
                                    strResult = ".xcp"
                                End If
                            End If
                        Else            ' 開くファイルが判別できない
                            strResult = strExt
                            MDZ99999.GFnc_Message("ED9915", "ファイルの解凍に失敗しました。" & vbNewLine & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
                        End If
                End Select
            Next
        End If

        Return strResult
    End Function

    ''' <summary>
    ''' Returns the attachment folder of the entity in the selected item's Tag, after
    ''' ConvertDrivePath. It returns "" after showing ED9901 when there is no entity, the flag is
    ''' not "1", or the folder does not exist. It also resets Gary_AttachFile to a single slot.
    ''' </summary>
    Private Function GetTempFile() As String

        Dim Ls_Filepath_SendData As String = ""
        Dim sJigyosyo As String = ""

        Dim objCmnMng As New CommonManager
        If CommonManager.UserKind.DAIRININUSER = objCmnMng.UserKindGet(cmbJigyosyo.Text) Then
            If Not String.IsNullOrEmpty(CommonGlobalObject.Gs_SeletedJigyosyoNo) Then
                sJigyosyo = CommonGlobalObject.Gs_SeletedJigyosyoNo
            End If

        End If

        Dim objAttachFileInfo As DataContactPXmlRenrakuEntity
        objAttachFileInfo = Nothing
        If TypeOf (lsvInfo.SelectedItems(0).Tag) Is DataContactPXmlRenrakuEntity Then
            objAttachFileInfo = CType(lsvInfo.SelectedItems(0).Tag, DataContactPXmlRenrakuEntity)
        End If
        If objAttachFileInfo Is Nothing Then
            MDZ99999.GFnc_Message("ED9901", "ファイルが存在しません。" & vbNewLine & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
            Return Ls_Filepath_SendData
        End If

        If Not String.Equals(objAttachFileInfo.PAttachFileFlg.Value, "1") Then
            MDZ99999.GFnc_Message("ED9901", "ファイルが存在しません。" & vbNewLine & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
            Return Ls_Filepath_SendData
        End If

        Ls_Filepath_SendData = objAttachFileInfo.PFilePath.Value

        Ls_Filepath_SendData = objCmnMng.ConvertDrivePath(Ls_Filepath_SendData)

        ReDim Gary_AttachFile(0)

        If Not Directory.Exists(Ls_Filepath_SendData) Then
            MDZ99999.GFnc_Message("ED9901", "ファイルが存在しません。" & vbNewLine & "伝送通信ソフトを終了し、再度実施してください。", MessageBoxDefaultButton.Button1)
            Return ""
        End If

        Return Ls_Filepath_SendData

    End Function

    ''' <summary>
    ''' 印刷プレビューフォームの閉じる処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PrintPreviewFormClose()

        Me.FDS09901.Close()

    End Sub

    ''' <summary>
    ''' Runs on PrintThread: it stores ReportPrintXcp's return value in intPrtRet and the error
    ''' details in the shared fields, then closes FDS09901.
    ''' </summary>
    Private Sub PrintBrowse()

        intPrtRet = PCPP01.ReportPrintXcp(sXcpFile, lngPrintMode, strPrintName, iPrtErrCode, sPrtErrMessage)

        ' Called from the worker thread, InvokeRequired is True, so BeginInvoke queues the Close
        ' on the UI thread, which is pumping messages inside ShowDialog, and returns without
        ' waiting.
        If Me.FDS09901.InvokeRequired Then
            Me.FDS09901.BeginInvoke(New VoidDelegate(AddressOf PrintPreviewFormClose))
        Else
            Me.FDS09901.Close()
        End If

    End Sub

    ''' <summary>
    ''' For IJIGYOSYOUSER and DAIRININUSER users the work is handed to Lsub_Trash_Delete_Resert_i
    ''' with the item's Tag. Otherwise the entry's file is moved into the "Trash" folder returned by
    ''' Lfnc_Get_Dir_SendData.
    ''' </summary>
    Private Sub Lsub_Trash_File()
        Dim objCmnMng As New CommonManager
        Dim Cls_denso3 As clsDenso3
        Dim strTrashFolder As String
        Dim Ls_filepath As String = ""
        Dim Ls_filename As String = ""

        If CommonManager.UserKind.IJIGYOSYOUSER = objCmnMng.UserKindGet(cmbJigyosyo.Text) OrElse CommonManager.UserKind.DAIRININUSER = objCmnMng.UserKindGet(cmbJigyosyo.Text) Then
            Lsub_Trash_Delete_Resert_i(lsvInfo.SelectedItems(0).Tag, True)
            Exit Sub
        End If

        ' An empty original path means the list row has no file behind it, so nothing is done.
        If Ls_Tbl_OrignalPath(lsvInfo.SelectedItems(0).Index) <> "" Then
            Cls_denso3 = New clsDenso3()
            Cls_denso3.DknFile = Ls_Tbl_OrignalPath(lsvInfo.SelectedItems(0).Index)
            ' The original path and the current system date are recorded on the entry before it is
            ' moved.
            Cls_denso3.Trash_ORIGINAL_PATH = Cls_denso3.DknFile
            Cls_denso3.Trash_Date = objCmnMng.SystemDateEdit()

            strTrashFolder = Lfnc_Get_Dir_SendData(cmbJigyosyo.Text, "Trash") & "\"

            ' For an entry whose Create_Type is "Delete", the entry it was created from is loaded
            ' and its Create_Delete_Trash is set to "Trash".
            If Cls_denso3.Create_Type = "Delete" Then
                Dim Cls_denso3_Original As New clsDenso3()
                Cls_denso3_Original.DknFile = Cls_denso3.Create_Original
                Cls_denso3_Original.Create_Delete_Trash = "Trash"
            End If

            objCmnMng.FilePathNameGet(Cls_denso3.DknFile, Ls_filepath, Ls_filename)
            ' The file keeps its name and moves from its own folder into the trash folder.
            objCmnMng.FileMove(Ls_filepath & "\", strTrashFolder, Ls_filename)

            Cls_denso3 = Nothing
        End If

    End Sub
End Class
