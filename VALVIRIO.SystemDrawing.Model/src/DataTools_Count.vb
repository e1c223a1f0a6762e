' Integer-keyed collections and items that hand out the next free key automatically, plus
' reflection wrappers for driving such collections and items when only an Object is at hand.
' CountKeyCollectionBase keeps a running _newKey on top of FixedKeyCollectionBase: its Add
' overloads raise it past each key added, Clear resets it to the start value, and Import copies
' both counters from the source. DataCountKeyCollectionBase and DataCountKeyObjectItemBase add
' Text and Note strings, lookup by text and unique-text generation, and extend the base item's XML
' load and save. The Invoke classes call members by name through Type.InvokeMember, so a missing
' or renamed member fails only at run time.
Imports System.Drawing
Imports System.Reflection
Imports System.Xml

''' <summary>
''' 以數值做為鍵值的集合類別基礎類別
''' 
''' </summary>
<Serializable()> _
Public MustInherit Class CountKeyCollectionBase(Of TCollection As CountKeyCollectionBase(Of TCollection, TItem), TItem As CountKeyObjectItemBase(Of TCollection, TItem))
  Inherits FixedKeyCollectionBase(Of TCollection, Integer, TItem)

  ''' <summary>
  ''' Value that _newKey returns to on Clear; the parameterless constructor sets it to 1.
  ''' </summary>
  Protected _startKey As Integer = 0
  ''' <summary>
  ''' Key that the parameterless Add() will use next. It is raised past each key added through the
  ''' Add overloads, e.g. start 1, add key 5, then Add() creates key 6. The NewKey setter and Import
  ''' can also set it to any value.
  ''' </summary>
  Protected _newKey As Integer = 0

  ''' <summary>
  ''' 初始化類別實體
  ''' </summary>
  Public Sub New()
    Me.New(1)
  End Sub

  ''' <summary>
  ''' 初始化類別實體
  ''' </summary>
  Public Sub New(ByVal startKey As Integer)
    MyBase.New()
    _startKey = startKey
    _newKey = startKey
  End Sub

  ''' <summary>
  ''' A lower value is not checked against existing keys, so the next Add() may then reach a key
  ''' already in the dictionary, and Dictionary.Add throws ArgumentException for a duplicate key.
  ''' </summary>
  Public Property NewKey As Integer
    Get
      Return _newKey
    End Get
    Set(value As Integer)
      _newKey = value
    End Set
  End Property

  ''' <summary>
  ''' 清空集合
  ''' </summary>
  Public Overrides Sub Clear()
    MyBase.Clear()
    ' Runs after the base clear, so the next generated key starts over at _startKey.
    _newKey = _startKey
  End Sub

  ''' <summary>
  ''' 增加集合項目
  ''' </summary>
  ''' <param name="item">欲增加之項目物件</param>
  Public Overrides Sub Add(ByVal item As TItem)
    MyBase.Add(item)
    ' Covers items built outside the collection, so a following Add() does not reuse their key.
    If item.Key >= _newKey Then
      _newKey = item.Key + 1
    End If
  End Sub

  ''' <summary>
  ''' 建立新增集合項目
  ''' </summary>
  Public Overloads Function Add() As TItem
    ' Uses the counter; the key-based overload then moves _newKey one past it.
    Return Add(_newKey)
  End Function

  ''' <summary>
  ''' 建立新增集合項目
  ''' </summary>
  ''' <param name="key">新項目鍵值</param>
  Public Overrides Function Add(ByVal key As Integer) As TItem
    Return Add(key, Nothing)
  End Function

  ''' <summary>
  ''' 建立新增集合項目
  ''' </summary>
  ''' <param name="key">新項目鍵值</param>
  ''' <param name="image">欲增加之圖片(顯示用)</param>
  Public Overrides Function Add(ByVal key As Integer, ByVal image As Image) As TItem
    ' The base Add builds the item through CreateItem and stores it through the overridable
    ' Add(item), which already advances _newKey for this key. The check below therefore finds the
    ' counter already past key.
    Add = MyBase.Add(key, image)
    If key >= _newKey Then
      _newKey = key + 1
    End If
  End Function

  ''' <summary>
  ''' 匯入資料
  ''' </summary>
  Public Overrides Sub Import(ByVal collection As TCollection)
    MyBase.Import(collection)
    ' MyBase.Import cleared and re-added items, which moved _newKey. The source's counters then
    ' replace both values, so both collections generate the same next key.
    _startKey = collection._startKey
    _newKey = collection._newKey
  End Sub

End Class

''' <summary>
''' Late-bound view of a count-keyed collection held as Object. Each member looks up the public
''' member of the same name on the runtime type and invokes it, returning the result as Object or
''' converting it with CType.
''' </summary>
Public Class CountKeyCollectionInvoke
  Private collection As Object = Nothing
  Private collectionType As Type = Nothing

  Public Sub New(ByVal collection As Object)
    Me.collection = collection
    collectionType = collection.GetType
  End Sub

  Public ReadOnly Property ItemType As Type
    Get
      Return CType(collectionType.InvokeMember("ItemType", _
                                                BindingFlags.GetProperty, Nothing, collection, Nothing), Type)
    End Get
  End Property

  Public Function Contains(ByVal key As Integer) As Boolean
    Return CType(collectionType.InvokeMember("Contains", _
                          BindingFlags.InvokeMethod, Nothing, collection, New Object() {key}), Boolean)
  End Function

  Default Public ReadOnly Property Item(ByVal key As Integer) As Object
    Get
      Return collectionType.InvokeMember("Item", _
                                         BindingFlags.GetProperty, Nothing, collection, New Object() {key})
    End Get
  End Property

  Public Function Add() As Object
    ' Passes no arguments, so the call binds to the parameterless Add, which uses the collection's
    ' NewKey.
    Return collectionType.InvokeMember("Add", _
                  BindingFlags.InvokeMethod, Nothing, collection, Nothing)
  End Function

  Public Sub Remove(ByVal key As Integer)
    collectionType.InvokeMember("Remove", _
                                BindingFlags.InvokeMethod, Nothing, collection, New Object() {key})

  End Sub

End Class

''' <summary>
''' 以數值做為鍵值的集合項目類別基礎類別
''' 
''' </summary>
<Serializable()> _
Public MustInherit Class CountKeyObjectItemBase(Of TCollection As CountKeyCollectionBase(Of TCollection, TItem), _
                                                    TItem As CountKeyObjectItemBase(Of TCollection, TItem))
  Inherits FixedKeyObjectItemBase(Of TCollection, Integer, TItem)

  Public Sub New(ByVal ownerCollection As TCollection, ByVal key As Integer)
    MyBase.New(ownerCollection, key)
  End Sub

End Class

''' <summary>
''' Late-bound view of a single item held as Object, forwarding Key, IndexOf, SetIndex and Import to
''' the runtime type by name.
''' </summary>
Public Class CountKeyObjectItemInvoke
  Private _item As Object = Nothing
  Private itemType As Type = Nothing

  Public Sub New(ByVal item As Object)
    _item = item
    itemType = item.GetType
  End Sub

  Public Shared Function CreateInstance(ByVal itemType As Type, ByVal key As Integer) As Object
    ' Calls the item type's constructor with a Nothing owner and the key, matching the
    ' (ownerCollection, key) constructors here. The new item belongs to no collection, so its
    ' IndexOf reads 0 and SetIndex does nothing.
    CreateInstance = itemType.InvokeMember(Nothing, _
                                              BindingFlags.CreateInstance, Nothing, Nothing, New Object() {Nothing, key})
  End Function

  Public ReadOnly Property Item As Object
    Get
      Return _item
    End Get
  End Property

  Public ReadOnly Property Key As Integer
    Get
      Return CType(itemType.InvokeMember("Key", _
                                         BindingFlags.GetProperty, Nothing, _item, Nothing), Integer)
    End Get
  End Property

  Public ReadOnly Property IndexOf As Integer
    Get
      Return CType(itemType.InvokeMember("IndexOf", _
                                         BindingFlags.GetProperty, Nothing, _item, Nothing), Integer)
    End Get
  End Property

  Public Sub SetIndex(ByVal index As Integer)
    itemType.InvokeMember("SetIndex", _
                          BindingFlags.InvokeMethod, Nothing, _item, New Object() {index})
  End Sub

  Public Sub Import(ByVal item As Object)
    itemType.InvokeMember("Import", _
                          BindingFlags.InvokeMethod, Nothing, _item, New Object() {item})
  End Sub

End Class

<Serializable()> _
Public MustInherit Class DataCountKeyCollectionBase(Of TCollection As DataCountKeyCollectionBase(Of TCollection, TItem), _
                                                      TItem As DataCountKeyObjectItemBase(Of TCollection, TItem))
  Inherits CountKeyCollectionBase(Of TCollection, TItem)

  Protected Sub New()
    MyBase.New()
  End Sub

  Public Overridable Overloads Function Add(ByVal text As String) As TItem
    ' Takes the next counter key; the key-based Add chain then raises the counter past it.
    Add = Add(_newKey, text)
  End Function

  Public Overridable Overloads Function Add(ByVal key As Integer, ByVal text As String) As TItem
    Add = Add(key, text, Nothing)
  End Function

  Public Overridable Overloads Function Add(ByVal key As Integer, ByVal text As String, ByVal image As Image) As TItem
    ' The base Add creates the item, stores it and advances the counter. Text is set afterwards
    ' through its setter, so any text other than empty marks the item unsaved.
    Add = MyBase.Add(key, image)
    Add.Text = text
  End Function

  Public Overridable Function ItemOfText(ByVal text As String) As TItem
    ItemOfText = Nothing
    ' Linear scan in collection order that returns the first match, or Nothing if none matches. VB
    ' string equality treats Nothing and an empty string as equal, so either one finds an item
    ' whose text is empty.
    For Each item As TItem In Me
      If item.Text = text Then
        ItemOfText = item
        Exit For
      End If
    Next
  End Function

  Public Overridable Function GetUniqueText(ByVal prefixText As String) As String
    Dim result As String = prefixText
    ' Returns prefixText unchanged when no item carries it. Otherwise it applies
    ' TextTools.NumberIncrement again and again until ItemOfText finds no match.
    While ItemOfText(result) IsNot Nothing
      result = TextTools.NumberIncrement(result)
    End While
    Return result
  End Function

End Class

<Serializable()> _
Public MustInherit Class DataCountKeyObjectItemBase(Of TCollection As DataCountKeyCollectionBase(Of TCollection, TItem), _
                                                      TItem As DataCountKeyObjectItemBase(Of TCollection, TItem))
  Inherits CountKeyObjectItemBase(Of TCollection, TItem)

  Protected _text As String = ""
  Protected _note As String = ""

  Public Sub New(ByVal ownerCollection As TCollection, ByVal key As Integer)
    MyBase.New(ownerCollection, key)
  End Sub

  Public Overrides Function ToString() As String
    Return _text
  End Function

  Public Overridable Property Text As String
    Get
      Return _text
    End Get
    Set(ByVal value As String)
      ' Assigning the same text does nothing and leaves Saved as it was; any change clears Saved.
      If _text = value Then Exit Property
      _text = value
      Saved = False
    End Set
  End Property

  Public Overridable Property Note As String
    Get
      Return _note
    End Get
    Set(ByVal value As String)
      If _note = value Then Exit Property
      _note = value
      Saved = False
    End Set
  End Property

  Public Overridable Function GetUniqueText(ByVal prefixText As String) As String
    GetUniqueText = prefixText
    ' An item with no owner, such as one made by CountKeyObjectItemInvoke.CreateInstance, has no
    ' other items to check against and returns the prefix as is.
    If OwnerCollection IsNot Nothing Then
      GetUniqueText = OwnerCollection.GetUniqueText(prefixText)
    End If
  End Function

  Public Overrides Sub Import(ByVal item As TItem)
    MyBase.Import(item)
    ' Copies the fields directly and skips the setters, so Saved keeps the value the base Import
    ' copied from the source.
    _text = item.Text
    _note = item.Note
  End Sub

  Public Overrides Sub LoadXml(ByVal parent As XmlElement)
    MyBase.LoadXml(parent)
    ' Reads back the Text and Note values that AppendXml writes, after the base has read the key.
    _text = XmlTools.GetValue(parent, "Text")
    _note = XmlTools.GetValue(parent, "Note")
  End Sub

  Public Overrides Sub AppendXml(ByVal parent As XmlElement)
    MyBase.AppendXml(parent)
    XmlTools.AppendValue(parent, "Text", _text)
    XmlTools.AppendValue(parent, "Note", _note)
  End Sub

End Class
