' Adds a tree structure to keyed item collections by giving each item the key of its parent, in
' two parallel forms: one with Integer keys and one generic over any structure key. Each
' collection's Add overloads create the item through the inherited Add(key, image), then fill in
' its parent key and text. Each item type stores the parent key, returns its Text from ToString,
' and carries the parent key through Import and through its XML element, next to the fields its
' base writes. The parent key is only a stored value, and no member here resolves it to an item.
Imports System.Drawing
Imports System.Xml

<Serializable()> _
Public MustInherit Class NodeCountKeyCollectionBase(Of TCollection As NodeCountKeyCollectionBase(Of TCollection, TItem), _
                                                       TItem As NodeCountKeyObjectItemBase(Of TCollection, TItem))
  Inherits DataCountKeyCollectionBase(Of TCollection, TItem)

  Protected Sub New()
    MyBase.New()
  End Sub

  Public Overridable Overloads Function Add(ByVal parentItem As TItem, ByVal text As String) As TItem
    ' Passes the inherited _newKey field as the key, so the caller gives no key.
    Return Add(parentItem, _newKey, text)
  End Function

  Public Overridable Overloads Function Add(ByVal parentItem As TItem, ByVal key As Integer, ByVal text As String) As TItem
    Return Add(parentItem, key, text, Nothing)
  End Function

  Public Overridable Overloads Function Add(ByVal parentItem As TItem, ByVal key As Integer, ByVal text As String, ByVal image As Image) As TItem
    ' A Nothing parent is stored as 0, which marks a root item. The parent key is not checked
    ' against the collection.
    Add = MyBase.Add(key, image)
    ' Add here is the function's implicit return variable, holding the item MyBase.Add already
    ' registered. The assignments below change that registered item, and it is what the caller
    ' receives.
    If parentItem Is Nothing Then
      Add.ParentItemKey = 0
    Else
      ' Example: Add(Nothing, 5, "Top") gives key 5 with parent 0, and Add(top, 6, "Child") then
      ' gives key 6 with parent 5.
      Add.ParentItemKey = parentItem.Key
    End If
    Add.Text = text
  End Function

End Class

<Serializable()> _
Public Class NodeCountKeyObjectItem(Of TCollection As NodeCountKeyCollectionBase(Of TCollection, NodeCountKeyObjectItem(Of TCollection)))
  Inherits NodeCountKeyObjectItemBase(Of TCollection, NodeCountKeyObjectItem(Of TCollection))

  Public Sub New(ByVal ownerCollection As TCollection, ByVal key As Integer)
    MyBase.New(ownerCollection, key)
  End Sub

End Class

<Serializable()> _
Public MustInherit Class NodeCountKeyObjectItemBase(Of TCollection As NodeCountKeyCollectionBase(Of TCollection, TItem), TItem As NodeCountKeyObjectItemBase(Of TCollection, TItem))
  Inherits DataCountKeyObjectItemBase(Of TCollection, TItem)

  ''' <summary>
  ''' 0 means the item has no parent.
  ''' </summary>
  Protected _parentItemKey As Integer = 0

  Public Sub New(ByVal ownerCollection As TCollection, ByVal key As Integer)
    MyBase.New(ownerCollection, key)
  End Sub

  ''' <summary>
  ''' Returns the inherited Text rather than the key.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Text
  End Function

  ''' <summary>
  ''' 取得或設定父項目鍵值
  ''' </summary>
  Public Property ParentItemKey As Integer
    Get
      Return _parentItemKey
    End Get
    Set(ByVal value As Integer)
      ' The setter only stores the value and does not clear _saved.
      _parentItemKey = value
    End Set
  End Property

  Public Overrides Sub Import(ByVal item As TItem)
    MyBase.Import(item)
    ' The collection's Import re-creates each item through Add(key), which leaves the new item's
    ' parent key at its initial 0. This line is what carries the parent over to the copy.
    _parentItemKey = item.ParentItemKey
  End Sub

  Public Overrides Sub LoadXml(ByVal parent As XmlElement)
    ' The base reads Key first. The parent key then comes from the same element's ParentItemKey
    ' value.
    MyBase.LoadXml(parent)
    ' Uses the same Int32 conversion as Key, so the parent key must be numeric text.
    _parentItemKey = ConvertStringToTKey(XmlTools.GetValue(parent, "ParentItemKey"))
  End Sub
  Public Overrides Sub AppendXml(ByVal parent As XmlElement)
    MyBase.AppendXml(parent)
    ' Written into the same element as the base fields and matching what LoadXml reads, so a saved
    ' tree reloads with its parent links. A root item writes 0.
    XmlTools.AppendValue(parent, "ParentItemKey", ConvertTKeyToString(_parentItemKey))
  End Sub

End Class

<Serializable()> _
Public MustInherit Class NodeFixedKeyCollectionBase(Of TCollection As NodeFixedKeyCollectionBase(Of TCollection, TKey, TItem), _
                                                              TKey As Structure, _
                                                              TItem As NodeFixedKeyObjectItemBase(Of TCollection, TKey, TItem))
  Inherits DataFixedKeyCollectionBase(Of TCollection, TKey, TItem)

  Protected Sub New()
    MyBase.New()
  End Sub

  Public Overridable Overloads Function Add(ByVal parentItem As TItem, ByVal key As TKey, ByVal text As String) As TItem
    Return Add(parentItem, key, text, Nothing)
  End Function

  Public Overridable Overloads Function Add(ByVal parentItem As TItem, ByVal key As TKey, ByVal text As String, ByVal image As Image) As TItem
    ' A Nothing parent is stored as the default key value, for example 0 for Integer. The parent
    ' key is not checked against the collection.
    Add = MyBase.Add(key, image)
    If parentItem Is Nothing Then
      ' Assigning Nothing gives the default of TKey, the same value a new item starts with.
      Add.ParentItemKey = Nothing
    Else
      Add.ParentItemKey = parentItem.Key
    End If
    ' Text is set last, after the item is already indexed by key in both the list and the
    ' dictionary.
    Add.Text = text
  End Function

End Class

<Serializable()> _
Public Class NodeFixedKeyObjectItem(Of TCollection As NodeFixedKeyCollectionBase(Of TCollection, TKey, NodeFixedKeyObjectItem(Of TCollection, TKey)), TKey As Structure)
  Inherits NodeFixedKeyObjectItemBase(Of TCollection, TKey, NodeFixedKeyObjectItem(Of TCollection, TKey))

  Public Sub New(ByVal ownerCollection As TCollection, ByVal key As TKey)
    MyBase.New(ownerCollection, key)
  End Sub

End Class

<Serializable()> _
Public MustInherit Class NodeFixedKeyObjectItemBase(Of TCollection As NodeFixedKeyCollectionBase(Of TCollection, TKey, TItem), _
                                                        TKey As Structure, _
                                                        TItem As NodeFixedKeyObjectItemBase(Of TCollection, TKey, TItem))
  Inherits DataFixedKeyObjectItemBase(Of TCollection, TKey, TItem)

  ''' <summary>
  ''' The default key value means the item has no parent.
  ''' </summary>
  Protected _parentItemKey As TKey = Nothing

  Public Sub New(ByVal ownerCollection As TCollection, ByVal key As TKey)
    MyBase.New(ownerCollection, key)
  End Sub

  Public Overrides Function ToString() As String
    Return Text
  End Function

  ''' <summary>
  ''' 取得或設定父項目鍵值
  ''' </summary>
  Public Property ParentItemKey As TKey
    Get
      Return _parentItemKey
    End Get
    Set(ByVal value As TKey)
      _parentItemKey = value
    End Set
  End Property

  Public Overrides Sub Import(ByVal item As TItem)
    MyBase.Import(item)
    ' Needed for the same reason as the Integer version: the collection's Import creates each copy
    ' through Add(key) with a default parent key.
    _parentItemKey = item.ParentItemKey
  End Sub

  Public Overrides Sub LoadXml(ByVal parent As XmlElement)
    MyBase.LoadXml(parent)
    ' Parsed with the same conversion as Key, so any override of ConvertStringToTKey also applies
    ' here.
    _parentItemKey = ConvertStringToTKey(XmlTools.GetValue(parent, "ParentItemKey"))
  End Sub
  Public Overrides Sub AppendXml(ByVal parent As XmlElement)
    MyBase.AppendXml(parent)
    ' A root writes the default key through ConvertTKeyToString. With the Int32 conversion that is
    ' "0", which LoadXml reads back as the default again.
    XmlTools.AppendValue(parent, "ParentItemKey", ConvertTKeyToString(_parentItemKey))
  End Sub

End Class
