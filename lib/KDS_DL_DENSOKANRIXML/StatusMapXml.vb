Imports System.IO

''' <summary>
''' ステータスの表示名（config\status_map.xml）
''' </summary>
Public Class StatusMapXml

    ''' <summary>
    ''' ステータスコードの表示名を取得する
    ''' </summary>
    ''' <param name="sCode">ステータスコード</param>
    ''' <param name="kind">0:基本ステータス、1:従ステータス</param>
    ''' <returns>表示名（無ければ空）</returns>
    Public Function SubGetStatusName(ByVal sCode As String, ByVal kind As CommonGlobalObject.StatusKind) As String
        ' Any kind other than KIHONSTATUS looks in the sub-status elements.
        Dim sElement As String = If(kind = CommonGlobalObject.StatusKind.KIHONSTATUS, "基本ステータス", "従ステータス")
        ' The config file is loaded again on every call.
        Dim root As XElement = XDocument.Load(Path.Combine(CommonGlobalObject.PATH_CONFIG, CommonGlobalObject.STATUS_XML_FILE)).Root
        Dim status As XElement = root.Elements(sElement).FirstOrDefault(Function(e) CStr(e.Attribute("コード")) = sCode)
        ' Returns the element's text, or "" when no element has a matching code attribute.
        Return If(status Is Nothing, "", status.Value)
    End Function

End Class
