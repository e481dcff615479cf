Imports System.IO

''' <summary>
''' 伝送管理XMLファイル（MailBox\[利用者IDまたは事業所番号]\ の1ファイル）。
''' ルート要素の下にレコード要素が並ぶ。削除フラグが"1"のレコードはゴミ箱にあるレコード。
''' </summary>
Public MustInherit Class DataXmlFile

    ''' <summary>
    ''' The root element name used when a file is created from scratch. DataXmlRootEntity writes its
    ''' attributes onto this element.
    ''' </summary>
    Friend Const ROOT_NAME As String = "管理データ"
    Friend Const DELETE_FLAG As String = "削除フラグ"

    ''' <summary>XMLファイルのパス</summary>
    Protected ReadOnly FilePath As String

    Protected Sub New(ByVal sFolder As String, ByVal sFileName As String)
        ' Each file's path is the mailbox folder, then the user or office folder, then the file
        ' name.
        FilePath = Path.Combine(CommonGlobalObject.PATH_MAILBOX, sFolder, sFileName)
    End Sub

    Protected Function Load() As XDocument
        ' Every operation reloads the file, so no state is kept between calls.
        If File.Exists(FilePath) Then Return XDocument.Load(FilePath)
        ' A missing file reads as an empty root. Queries then return nothing, and the first Save
        ' creates the file.
        Return New XDocument(New XElement(ROOT_NAME))
    End Function

    Protected Sub Save(ByVal doc As XDocument)
        ' Creates the folder first, so saving into a new mailbox folder does not fail.
        Directory.CreateDirectory(Path.GetDirectoryName(FilePath))
        doc.Save(FilePath)
    End Sub

    ''' <summary>
    ''' 削除フラグが"1"のレコードを物理削除する
    ''' </summary>
    ''' <param name="sRecordName">レコードの要素名</param>
    ''' <param name="keyNames">キー属性名</param>
    ''' <param name="keyValues">キー値（空のキーは条件にしない。すべて空なら削除フラグの立った全件）</param>
    Protected Sub CleanRecords(ByVal sRecordName As String, ByVal keyNames As IList(Of String), ByVal keyValues As String())
        Dim doc As XDocument = Load()
        Dim targets As New List(Of XElement)
        For Each e As XElement In doc.Root.Elements(sRecordName)
            ' Only records whose delete-flag element reads "1" are candidates. A missing element
            ' reads as Nothing and the record is skipped.
            If CStr(e.Element(DELETE_FLAG)) <> "1" Then Continue For
            Dim bMatch As Boolean = True
            For i As Integer = 0 To keyValues.Length - 1
                ' Names and values are paired by index. For example, names {No, YearMon} with
                ' values {"5", ""} remove trashed records with No=5, whatever their month.
                If Not String.IsNullOrEmpty(keyValues(i)) AndAlso CStr(e.Attribute(keyNames(i))) <> keyValues(i) Then bMatch = False
            Next
            If bMatch Then targets.Add(e)
        Next
        ' When nothing matched, the file is not rewritten.
        If targets.Count = 0 Then Return
        ' Targets are collected first and removed afterwards, because removing elements while
        ' enumerating Elements would cut the enumeration short.
        targets.ForEach(Sub(e) e.Remove())
        Save(doc)
    End Sub

End Class

''' <summary>
''' 利用者の追加時に作る伝送管理XMLファイル
''' </summary>
Public MustInherit Class DataXmlRootFile
    Inherits DataXmlFile

    Protected Sub New(ByVal sFolder As String, ByVal sFileName As String)
        MyBase.New(sFolder, sFileName)
    End Sub

    ''' <summary>
    ''' XMLファイルを作成する（既にあればルートの属性だけ設定する）
    ''' </summary>
    ''' <param name="entity">ルートの属性（利用者ID）</param>
    Public Sub Create(ByVal entity As DataXmlEntity)
        Dim doc As XDocument = Load()
        ' Only set items are written, so the existing records in the file stay, and the root's
        ' attributes are added or replaced.
        entity.WriteTo(doc.Root, True)
        Save(doc)
    End Sub

End Class

''' <summary>
''' 伝送管理XMLファイルのルートの属性（利用者ID）。DataXmlRootFile.Create に渡す
''' </summary>
Public MustInherit Class DataXmlRootEntity
    Inherits DataXmlEntity

    ''' <summary>
    ''' An attribute on the root element. Assign it before Create, because Create skips unassigned
    ''' items.
    ''' </summary>
    Public UserId As New DataXmlItem("ユーザID", CommonGlobalObject.XmlItemType.ATTRIBUTE)

    Public Sub New()
        MyBase.New(DataXmlFile.ROOT_NAME)
    End Sub

End Class

''' <summary>
''' 伝送管理XMLファイルの中の1種類のレコードを扱う
''' </summary>
''' <typeparam name="T">レコードのエンティティ</typeparam>
Public MustInherit Class DataXmlStore(Of T As {DataXmlEntity, New})
    Inherits DataXmlFile

    ''' <summary>
    ''' A new T is built once per store to learn the element name. Every query, Update and Clean is
    ''' limited to elements with that name.
    ''' </summary>
    Private ReadOnly sRecordName As String = New T().RecordName

    Protected Sub New(ByVal sFolder As String, ByVal sFileName As String)
        MyBase.New(sFolder, sFileName)
    End Sub

    ''' <summary>
    ''' ゴミ箱にないレコードから条件に合う最初の1件を取得する
    ''' </summary>
    ''' <param name="attrCondition">属性の条件（属性名, 値）</param>
    ''' <param name="elemCondition">要素の条件（要素名, 値）</param>
    ''' <returns>レコード（無ければNothing）</returns>
    Public Function SearchSingle(ByVal attrCondition As Dictionary(Of String, String), ByVal elemCondition As Dictionary(Of String, String)) As T
        Dim lst As List(Of T) = SearchList(attrCondition, elemCondition, False)
        ' bDeleted False means records in the trash are never returned.
        Return If(lst.Count = 0, Nothing, lst(0))
    End Function

    ''' <summary>
    ''' 条件に合うレコードを取得する（値が空の条件は絞り込まない）
    ''' </summary>
    ''' <param name="attrCondition">属性の条件（属性名, 値）</param>
    ''' <param name="elemCondition">要素の条件（要素名, 値）</param>
    ''' <param name="bDeleted">True:削除フラグの立ったレコード（ゴミ箱）、False:それ以外</param>
    ''' <param name="sSortKey">並べ替える要素名（空なら登録順）</param>
    Public Function SearchList(ByVal attrCondition As Dictionary(Of String, String), ByVal elemCondition As Dictionary(Of String, String),
                               ByVal bDeleted As Boolean, Optional ByVal sSortKey As String = "") As List(Of T)
        ' Comparing the flag test to bDeleted picks either the trash (True) or everything else
        ' (False). A record without the flag element counts as not deleted.
        Dim records As IEnumerable(Of XElement) = Load().Root.Elements(sRecordName).Where(
            Function(e) (CStr(e.Element(DELETE_FLAG)) = "1") = bDeleted AndAlso
                        Matches(attrCondition, Function(k) CStr(e.Attribute(k))) AndAlso
                        Matches(elemCondition, Function(k) CStr(e.Element(k))))
        ' The sort is ordinal on the element's text, so numbers sort as strings ("10" comes before
        ' "9"). Records that lack the element sort first.
        If Not String.IsNullOrEmpty(sSortKey) Then records = records.OrderBy(Function(e) CStr(e.Element(sSortKey)), StringComparer.Ordinal)
        ' Each match becomes a new entity filled by ReadFrom, so every item found in the XML is
        ' marked as set.
        Return records.Select(Function(e)
                                  Dim entity As New T
                                  entity.ReadFrom(e)
                                  Return entity
                              End Function).ToList()
    End Function

    ''' <summary>
    ''' レコードを追加する
    ''' </summary>
    Public Sub Create(ByVal entity As T)
        Dim doc As XDocument = Load()
        ' Appends without checking keys, so calling Create twice adds two records with the same
        ' key. Use Update when records should be matched on their keys.
        doc.Root.Add(entity.ToElement())
        Save(doc)
    End Sub

    ''' <summary>
    ''' キー属性が同じレコードの、値が設定された項目を更新する（レコードが無ければ追加する）
    ''' </summary>
    Public Sub Update(ByVal entity As T)
        Dim doc As XDocument = Load()
        Dim keys As List(Of DataXmlItem) = entity.KeyItems()
        ' A record matches when every attribute item of the entity equals the element's attribute.
        ' With no attribute items, the first record of this kind matches.
        Dim target As XElement = doc.Root.Elements(sRecordName).FirstOrDefault(
            Function(e) keys.TrueForAll(Function(k) CStr(e.Attribute(k.Key)) = k.Value))
        If target Is Nothing Then
            ' When no record matches, all items are written, including unset ones as empty values.
            doc.Root.Add(entity.ToElement())
        Else
            ' When a record matches, only assigned items and non-empty child lists are written.
            ' The rest of the record stays as it was.
            entity.WriteTo(target, True)
        End If
        Save(doc)
    End Sub

    ''' <summary>
    ''' ゴミ箱から削除する：削除フラグの立ったレコードを物理削除する
    ''' </summary>
    ''' <param name="keyValues">キー属性の値（エンティティのキーの順。空のキーは条件にしない。すべて空ならゴミ箱の全件）</param>
    Public Sub Clean(ByVal ParamArray keyValues As String())
        ' The key names come from a new T in field order and are paired with keyValues by
        ' position.
        CleanRecords(sRecordName, New T().KeyItems().ConvertAll(Function(k) k.Key), keyValues)
    End Sub

    Private Shared Function Matches(ByVal condition As Dictionary(Of String, String), ByVal valueOf As Func(Of String, String)) As Boolean
        ' A Nothing dictionary means no filter.
        If condition Is Nothing Then Return True
        ' Entries with an empty value are ignored. For example, {"番号": ""} matches every record,
        ' and an empty dictionary matches everything too.
        Return condition.All(Function(c) String.IsNullOrEmpty(c.Value) OrElse valueOf(c.Key) = c.Value)
    End Function

End Class
