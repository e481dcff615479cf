''' <summary>
''' 伝送管理XMLの1項目（属性または要素）。Keyは属性名・要素名。
''' </summary>
Public Class DataXmlItem

    ''' <summary>属性名・要素名</summary>
    Public ReadOnly Key As String

    ''' <summary>属性か要素か</summary>
    Public ReadOnly ItemType As CommonGlobalObject.XmlItemType

    ''' <summary>値が設定された（更新の対象になる）</summary>
    Friend IsSet As Boolean

    ''' <summary>
    ''' Starts empty, so an item that was never read or assigned gives "" rather than Nothing.
    ''' </summary>
    Private sValue As String = ""

    Public Sub New(ByVal sKey As String, Optional ByVal itemType As CommonGlobalObject.XmlItemType = CommonGlobalObject.XmlItemType.ELEMENT)
        Me.Key = sKey
        Me.ItemType = itemType
    End Sub

    ''' <summary>値</summary>
    Public Property Value As String
        Get
            Return sValue
        End Get
        Set(ByVal value As String)
            ' Nothing is stored as "". Any assignment, even of the same value, marks the item for
            ' update.
            sValue = If(value, "")
            IsSet = True
        End Set
    End Property

End Class
