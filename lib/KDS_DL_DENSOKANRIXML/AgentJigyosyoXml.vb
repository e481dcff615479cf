Imports System.IO

''' <summary>
''' 代理人が入力する事業所（config\DAIRININ_JIGYOSYO.xml）
''' </summary>
Public Class AgentJigyosyoXml

    ''' <summary>
    ''' Built from the shared config path. Every read and the save in this class use this one file.
    ''' </summary>
    Private ReadOnly sFilePath As String = Path.Combine(CommonGlobalObject.PATH_CONFIG, CommonGlobalObject.DAIRININ_JIGYOSYO_XML_FILE)

    ''' <summary>
    ''' 代理人の事業所番号をすべて取得する
    ''' </summary>
    ''' <param name="sUserId">代理人の利用者ID</param>
    ''' <returns>事業所番号（無ければ空のリスト）</returns>
    Public Function SubGetAgentJigyosyoNo(ByVal sUserId As String) As List(Of String)
        ' Gathers the numbers from every agent element that has this user ID. A missing file gives
        ' an empty list.
        Return Agents().Where(Function(a) CStr(a.Attribute("ユーザID")) = sUserId).
                        SelectMany(Function(a) a.Elements("事業所番号")).Select(Function(e) e.Value).ToList()
    End Function

    ''' <summary>
    ''' 事業所番号が他の代理人に登録されているか
    ''' </summary>
    ''' <param name="sUserId">代理人の利用者ID</param>
    ''' <param name="sJigyosyoNo">事業所番号</param>
    ''' <returns>他の代理人に登録されていればTrue</returns>
    Public Function SubChkJigyosyoNoExist(ByVal sUserId As String, ByVal sJigyosyoNo As String) As Boolean
        ' True when some other user's element lists the number. The caller's own entries are
        ' ignored, so re-saving your own number is not reported as taken.
        Return Agents().Any(Function(a) CStr(a.Attribute("ユーザID")) <> sUserId AndAlso
                                        a.Elements("事業所番号").Any(Function(e) e.Value = sJigyosyoNo))
    End Function

    ''' <summary>
    ''' 代理人の事業所番号を保存する（空なら代理人を削除する）
    ''' </summary>
    ''' <param name="sUserId">代理人の利用者ID</param>
    ''' <param name="lstJigyosyoNo">事業所番号</param>
    Public Sub SubSetAgentJigyosyoNo(ByVal sUserId As String, ByVal lstJigyosyoNo As List(Of String))
        ' When the file does not exist yet, this starts a new document with just the root element.
        Dim doc As XDocument = If(File.Exists(sFilePath), XDocument.Load(sFilePath), New XDocument(New XElement("代理人事業所")))
        ' All existing elements for this user are dropped first, so a save replaces the user's
        ' numbers rather than merging with them.
        doc.Root.Elements("代理人").Where(Function(a) CStr(a.Attribute("ユーザID")) = sUserId).Remove()
        ' An empty list leaves the user out of the file altogether; this is how an agent is
        ' deleted.
        If lstJigyosyoNo.Count > 0 Then
            doc.Root.Add(New XElement("代理人", New XAttribute("ユーザID", sUserId), lstJigyosyoNo.Select(Function(no) New XElement("事業所番号", no))))
        End If
        ' Creates the config folder if needed, so the first save does not fail.
        Directory.CreateDirectory(Path.GetDirectoryName(sFilePath))
        doc.Save(sFilePath)
    End Sub

    Private Function Agents() As IEnumerable(Of XElement)
        ' The file is read fresh on every call, so lookups always see the latest save.
        If Not File.Exists(sFilePath) Then Return Enumerable.Empty(Of XElement)()
        Return XDocument.Load(sFilePath).Root.Elements("代理人")
    End Function

End Class
