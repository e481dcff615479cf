Imports System.Reflection

''' <summary>
''' 伝送管理XMLの1レコード。公開フィールドのDataXmlItemが項目、List(Of 派生エンティティ)が子レコードになる。
''' </summary>
Public MustInherit Class DataXmlEntity

    ''' <summary>レコードの要素名</summary>
    Friend ReadOnly RecordName As String

    Protected Sub New(ByVal sRecordName As String)
        ' Each subclass passes its element name here. A new instance of the class is also how
        ' other code finds that name.
        RecordName = sRecordName
    End Sub

    ''' <summary>項目（宣言順）</summary>
    Friend Function Items() As List(Of DataXmlItem)
        Dim lst As New List(Of DataXmlItem)
        ' Takes every public instance field of type DataXmlItem, so adding such a field to an
        ' entity adds an XML item. Properties are not picked up.
        For Each f As FieldInfo In Me.GetType().GetFields(BindingFlags.Public Or BindingFlags.Instance)
            If f.FieldType Is GetType(DataXmlItem) Then lst.Add(CType(f.GetValue(Me), DataXmlItem))
        Next
        Return lst
    End Function

    ''' <summary>キー項目（属性）</summary>
    Friend Function KeyItems() As List(Of DataXmlItem)
        ' The keys are exactly the attribute items. Update matches on all of them, and Clean uses
        ' them as its filter in this order.
        Return Items().FindAll(Function(i) i.ItemType = CommonGlobalObject.XmlItemType.ATTRIBUTE)
    End Function

    ''' <summary>子レコードのリスト</summary>
    Friend Function ChildLists() As List(Of IList)
        Dim lst As New List(Of IList)
        For Each f As FieldInfo In Me.GetType().GetFields(BindingFlags.Public Or BindingFlags.Instance)
            ' A field counts as a child list only when it is a generic IList whose first type
            ' argument derives from DataXmlEntity. A List(Of String) field is ignored.
            If GetType(IList).IsAssignableFrom(f.FieldType) AndAlso f.FieldType.IsGenericType AndAlso
               GetType(DataXmlEntity).IsAssignableFrom(f.FieldType.GetGenericArguments()(0)) Then
                lst.Add(CType(f.GetValue(Me), IList))
            End If
        Next
        Return lst
    End Function

    ''' <summary>レコード要素を作る</summary>
    Friend Function ToElement() As XElement
        Dim e As New XElement(RecordName)
        ' With bSetOnly False every item is written, so unset items appear as empty attributes or
        ' elements.
        WriteTo(e, False)
        Return e
    End Function

    ''' <summary>
    ''' 項目をレコード要素へ書く（bSetOnly=Trueなら値が設定された項目だけ。子レコードは1件以上ある時だけ置き換える）
    ''' </summary>
    Friend Sub WriteTo(ByVal e As XElement, ByVal bSetOnly As Boolean)
        For Each item As DataXmlItem In Items()
            ' In update mode, items that were never assigned are left as they are in the file, so
            ' a partly filled entity changes only what was assigned.
            If bSetOnly AndAlso Not item.IsSet Then Continue For
            If item.ItemType = CommonGlobalObject.XmlItemType.ATTRIBUTE Then
                e.SetAttributeValue(item.Key, item.Value)
            ElseIf e.Element(item.Key) Is Nothing Then
                e.Add(New XElement(item.Key, item.Value))
            Else
                e.Element(item.Key).Value = item.Value
            End If
        Next
        For Each children As IList In ChildLists()
            ' An empty list leaves the existing children alone, so this path cannot clear
            ' children.
            If children.Count = 0 Then Continue For
            ' A new instance of the child type supplies the element name, so the child type needs
            ' a public parameterless constructor.
            Dim sChildName As String = CType(Activator.CreateInstance(children.GetType().GetGenericArguments()(0)), DataXmlEntity).RecordName
            ' All existing children with that name are removed before the list is written, so the
            ' list replaces them as a whole.
            e.Elements(sChildName).Remove()
            For Each child As DataXmlEntity In children
                e.Add(child.ToElement())
            Next
        Next
    End Sub

    ''' <summary>レコード要素から項目を読む</summary>
    Friend Sub ReadFrom(ByVal e As XElement)
        For Each item As DataXmlItem In Items()
            If item.ItemType = CommonGlobalObject.XmlItemType.ATTRIBUTE Then
                ' Setting Value marks the item as set. An entity read from a file and passed to
                ' Update therefore rewrites every item that was present.
                If e.Attribute(item.Key) IsNot Nothing Then item.Value = e.Attribute(item.Key).Value
            ElseIf e.Element(item.Key) IsNot Nothing Then
                item.Value = e.Element(item.Key).Value
            End If
        Next
        For Each children As IList In ChildLists()
            Dim childType As Type = children.GetType().GetGenericArguments()(0)
            Dim sChildName As String = CType(Activator.CreateInstance(childType), DataXmlEntity).RecordName
            ' Each matching child element becomes a new entity added to the list. The list is not
            ' cleared first.
            For Each c As XElement In e.Elements(sChildName)
                Dim child As DataXmlEntity = CType(Activator.CreateInstance(childType), DataXmlEntity)
                child.ReadFrom(c)
                children.Add(child)
            Next
        Next
    End Sub

End Class
