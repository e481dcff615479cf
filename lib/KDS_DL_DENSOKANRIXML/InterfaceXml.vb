Imports System.IO

''' <summary>
''' 受信したinterface.xml（結果ファイルの説明）を読む
''' </summary>
Public Class InterfaceXml

    ''' <summary>
    ''' interface.xmlの内容を取得する
    ''' </summary>
    ''' <param name="sFilePath">interface.xmlのフルパス</param>
    ''' <returns>内容（ファイルが無い場合はNothing）</returns>
    Public Function SubGetIfInfo(ByVal sFilePath As String) As InterfaceXmlEntity
        ' A missing file returns Nothing, so callers must check the result before using it.
        If Not File.Exists(sFilePath) Then Return Nothing
        Dim root As XElement = XDocument.Load(sFilePath).Root
        Dim entity As New InterfaceXmlEntity
        ' Reads the element items directly from the document root. The root's name is not checked.
        entity.ReadFrom(root)
        Dim list As XElement = root.Element("添付ファイル一覧")
        If list IsNot Nothing Then
            ' File names come from the ファイル名 children of the list element. Without that element,
            ' the list stays empty.
            entity.AttachFileList.AddRange(list.Elements("ファイル名").Select(Function(e) e.Value))
        End If
        Return entity
    End Function

End Class

''' <summary>
''' interface.xmlの内容
''' </summary>
Public Class InterfaceXmlEntity
    Inherits DataXmlEntity

    Public KindCode As New DataXmlItem("種別コード")
    Public SyoriDate As New DataXmlItem("処理日時")
    Public TenkenRelt As New DataXmlItem("点検結果")
    Public ErrorCd As New DataXmlItem("エラーコード")
    Public GaibuErrorCd As New DataXmlItem("外部エラーコード")
    Public YosikiError As New DataXmlItem("様式エラー")
    ''' <summary>添付ファイル名</summary>
    Public AttachFileList As New List(Of String)

    Public Sub New()
        MyBase.New("interface")
    End Sub

End Class
