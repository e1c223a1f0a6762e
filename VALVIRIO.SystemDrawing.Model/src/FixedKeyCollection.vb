' Base for ordered collections whose items each carry a value-type key fixed at creation, with
' lookup by key, reordering, a dirty flag and XML round-tripping. The collection keeps two views
' in step: items holds the order and keyItems maps each key to its item, so adding, inserting and
' removing each touch both. New items come from the MustOverride CreateItem factory and hold a
' reference back to their owning collection; the item's IndexOf, SetIndex and Move methods simply
' forward to that owner. Saved combines the collection's own flag with every item's flag, and
' Clone, Import and LoadXml all rebuild contents through Add, so derived overrides of Add see each
' item.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Xml

<Serializable()> _
Public MustInherit Class FixedKeyCollectionBase(Of TCollection As FixedKeyCollectionBase(Of TCollection, TKey, TItem), _
                                                  TKey As Structure, _
                                                  TItem As FixedKeyObjectItemBase(Of TCollection, TKey, TItem))
  Implements IEnumerable(Of TItem), IDisposable

  Protected disposed As Boolean = False
  ''' <summary>
  ''' Holds the order used by enumeration, ItemAt, IndexOf and the XML output.
  ''' </summary>
  Protected items As Collection(Of TItem) = Nothing
  ''' <summary>
  ''' Key lookup for Contains, Item and Remove(key); Dictionary.Add throws ArgumentException if the
  ''' same key is added twice.
  ''' </summary>
  Protected keyItems As Dictionary(Of TKey, TItem) = Nothing
  ''' <summary>
  ''' Covers changes to membership and order only; edits inside items show up through each item's
  ''' own Saved.
  ''' </summary>
  Protected _saved As Boolean = True

  ''' <summary>
  ''' Must return a new TItem for the key. LoadXml calls it with the default key and lets the item
  ''' overwrite that key from XML.
  ''' </summary>
  Protected MustOverride Function CreateItem(ByVal key As TKey) As Object

  Public Sub New()
    CreateObjects()
  End Sub

  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    ' Drops only the references to both containers. The items are not disposed, and any later
    ' member that touches items or keyItems raises NullReferenceException.
    If Not disposed Then
      items = Nothing
      keyItems = Nothing
      disposed = True
    End If
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

  Public Overridable ReadOnly Property ItemType As Type
    Get
      Return GetType(TItem)
    End Get
  End Property

  Protected Overridable Sub CreateObjects()
    items = New Collection(Of TItem)
    keyItems = New Dictionary(Of TKey, TItem)
  End Sub

  Public Overridable ReadOnly Property Count As Integer
    Get
      Return items.Count
    End Get
  End Property

  Public Overridable Function Contains(ByVal key As TKey) As Boolean
    Return keyItems.ContainsKey(key)
  End Function

  Public Overridable Function GetEnumerator() As IEnumerator(Of TItem) Implements IEnumerable(Of TItem).GetEnumerator
    Return items.GetEnumerator
  End Function

  Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
    Return items.GetEnumerator
  End Function

  Public Overridable Sub Clear()
    ' Clearing an empty collection leaves Saved as it is.
    If items.Count <> 0 Then
      items.Clear()
      keyItems.Clear()
      _saved = False
    End If
  End Sub

  Public Overridable Sub Add(ByVal item As TItem)
    items.Add(item)
    keyItems.Add(item.Key, item)
    _saved = False
  End Sub

  Public Overridable Function Add(ByVal key As TKey) As TItem
    Return Add(key, Nothing)
  End Function

  Public Overridable Function Add(ByVal key As TKey, ByVal image As Image) As TItem
    ' The factory result is cast with DirectCast, so CreateItem must return a TItem or this throws
    ' InvalidCastException.
    Dim item As TItem = DirectCast(CreateItem(key), TItem)
    item.Image = image
    ' Calls the overridable Add(item), so a derived Add(item) also runs for items created here.
    Add(item)
    Return item
  End Function

  Protected Overridable Sub Insert(ByVal index As Integer, ByVal item As TItem)
    items.Insert(index, item)
    keyItems.Add(item.Key, item)
    _saved = False
  End Sub

  Public Overridable Sub Remove(ByVal item As TItem)
    keyItems.Remove(item.Key)
    items.Remove(item)
    _saved = False
  End Sub

  Public Overridable Sub Remove(ByVal key As TKey)
    ' Throws KeyNotFoundException when the key is absent.
    Remove(keyItems(key))
  End Sub

  Public Overridable Sub RemoveAt(ByVal Index As Integer)
    Remove(items(Index))
  End Sub

  Default Public Overridable ReadOnly Property Item(ByVal key As TKey) As TItem
    Get
      Return keyItems(key)
    End Get
  End Property

  Public Overridable Function IndexOf(ByVal item As TItem) As Integer
    Return items.IndexOf(item)
  End Function

  Public Overridable Function IndexOf(ByVal key As TKey) As Integer
    Return IndexOf(Me(key))
  End Function

  Public Overridable Function ItemAt(ByVal index As Integer) As TItem
    Return items(index)
  End Function

  Public Overridable Sub SetIndex(ByVal item As TItem, ByVal index As Integer)
    ' Does nothing when the item is already at the index or the index lies past the end. Count
    ' still includes the item here but is one less after the removal, and Math.Min clamps the
    ' index to the new end. Example: with [A,B,C], SetIndex(A,3) removes A to leave [B,C], then
    ' inserts at Min(3,2)=2, giving [B,C,A].
    If IndexOf(item) <> index AndAlso index <= Count Then
      keyItems.Remove(item.Key)
      items.Remove(item)
      Insert(Math.Min(index, Count), item)
    End If
  End Sub

  Public Overridable Sub SetIndex(ByVal key As TKey, ByVal index As Integer)
    SetIndex(Me(key), index)
  End Sub

  Public Overridable Sub MovePositionBefore(ByVal item As TItem, ByVal afterKey As TKey)
    ' An unknown key falls through to the Nothing case, which moves the item to the end.
    If Contains(afterKey) Then
      MovePositionBefore(item, Me(afterKey))
    Else
      MovePositionBefore(item, CType(Nothing, TItem))
    End If
  End Sub

  Public Overridable Sub MovePositionBefore(ByVal item As TItem, ByVal afterItem As TItem)
    ' With no reference item the target is the end. Otherwise the item takes the reference's slot,
    ' one less when it now sits before the reference, because removing it shifts the reference
    ' left. Example: in [A,B,C,D], moving A before C: C is at 2 and A at 0, so the index is 1;
    ' removing A leaves [B,C,D], and inserting at 1 gives [B,A,C,D].
    Dim index As Integer = Count
    If afterItem IsNot Nothing Then
      index = IndexOf(afterItem)
      If IndexOf(item) >= 0 AndAlso IndexOf(item) < index Then
        index -= 1
      End If
    End If
    SetIndex(item, index)
  End Sub

  Public Overridable Sub MovePositionAfter(ByVal item As TItem, ByVal beforeKey As TKey)
    If Contains(beforeKey) Then
      MovePositionAfter(item, Me(beforeKey))
    Else
      MovePositionAfter(item, CType(Nothing, TItem))
    End If
  End Sub

  Public Overridable Sub MovePositionAfter(ByVal item As TItem, ByVal beforeItem As TItem)
    ' No reference item means the front. An item already after the reference goes to the
    ' reference's index plus one. Otherwise removing the item shifts the reference left, so the
    ' reference's current index is the right slot. Example: in [A,B,C,D], moving A after C gives
    ' index 2; removing A leaves [B,C,D], and inserting at 2 gives [B,C,A,D].
    Dim index As Integer = 0
    If beforeItem IsNot Nothing Then
      If IndexOf(item) > IndexOf(beforeItem) Then
        index = IndexOf(beforeItem) + 1
      Else
        index = IndexOf(beforeItem)
      End If
    End If
    SetIndex(item, index)
  End Sub

  Public Overridable Property Saved As Boolean
    Get
      ' True only if the collection's own flag and every item's flag are true; an empty collection
      ' reports just its own flag.
      Dim result As Boolean = _saved
      For Each item As TItem In Me
        result = result And item.Saved
      Next
      Return result
    End Get
    Set(ByVal value As Boolean)
      ' Pushes the same value to every item, so setting True marks the collection and all its
      ' items saved.
      _saved = value
      For Each item As TItem In Me
        item.Saved = value
      Next
    End Set
  End Property

  Public Overridable Function Clone() As TCollection
    ' MemberwiseClone copies the container references, so CreateObjects must give the clone its
    ' own containers before Import clears and refills them. Without it, the Clear inside Import
    ' would wipe the original's contents.
    Dim result As TCollection = CType(MemberwiseClone(), TCollection)
    result.CreateObjects()
    ' The clone gets new item objects, created through CreateItem and owned by the clone.
    result.Import(CType(Me, TCollection))
    Return result
  End Function

  Public Overridable Sub Import(ByVal collection As TCollection)
    Clear()
    For Each item As TItem In collection
      ' Creates a fresh item with the same key through this collection's factory, then copies the
      ' source item's contents into it.
      Add(item.Key).Import(item)
    Next
    ' Taken from the source's combined Saved, after the Adds above had cleared this flag.
    _saved = collection.Saved
  End Sub

  Public Overridable Sub LoadXml(ByVal parent As XmlElement)
    Clear()
    ' The loop casts each child node to XmlElement, so the parent must hold only element children.
    For Each element As XmlElement In parent.ChildNodes
      ' The item starts with the default key. Its LoadXml sets the real key, which has to happen
      ' before Add stores the item in keyItems.
      Dim item As TItem = DirectCast(CreateItem(Nothing), TItem)
      item.LoadXml(element)
      Add(item)
    Next
  End Sub

  Public Overridable Sub AppendXml(ByVal parent As XmlElement)
    For Each item As TItem In Me
      ' Writes one Item element per item in collection order, the order LoadXml restores.
      item.AppendXml(XmlTools.AppendElement(parent, "Item"))
    Next
  End Sub

End Class

<Serializable()> _
Public Class FixedKeyObjectItem(Of TCollection As FixedKeyCollectionBase(Of TCollection, TKey, FixedKeyObjectItem(Of TCollection, TKey)), TKey As Structure)
  Inherits FixedKeyObjectItemBase(Of TCollection, TKey, FixedKeyObjectItem(Of TCollection, TKey))

  Public Sub New(ByVal ownerCollection As TCollection, ByVal key As TKey)
    MyBase.New(ownerCollection, key)
  End Sub

End Class

<Serializable()> _
Public MustInherit Class FixedKeyObjectItemBase(Of TCollection As FixedKeyCollectionBase(Of TCollection, TKey, TItem), _
                                                  TKey As Structure, _
                                                  TItem As FixedKeyObjectItemBase(Of TCollection, TKey, TItem))
  Implements IDisposable

  ''' <summary>
  ''' Not serialized, so a deserialized item has no owner: its IndexOf returns 0 and its position
  ''' methods do nothing.
  ''' </summary>
  <NonSerialized()> _
  Protected _ownerCollection As TCollection = Nothing
  Protected _disposed As Boolean = False
  Protected _key As TKey = Nothing
  Protected _image As Image = Nothing
  Protected _saved As Boolean = True

  Public Sub New(ByVal ownerCollection As TCollection, ByVal key As TKey)
    _ownerCollection = ownerCollection
    _key = key
  End Sub

  Public Overridable Sub Dispose() Implements IDisposable.Dispose
    If Not _disposed Then
      _disposed = True
      _ownerCollection = Nothing
      _image = Nothing
    End If
  End Sub

  Public Overridable ReadOnly Property OwnerCollection As TCollection
    Get
      Return _ownerCollection
    End Get
  End Property

  Public Overridable ReadOnly Property Key As TKey
    Get
      Return _key
    End Get
  End Property

  Public Overrides Function ToString() As String
    Return _key.ToString
  End Function

  Public Overridable ReadOnly Property IndexOf As Integer
    Get
      Dim index As Integer = 0
      ' Returns 0 when there is no owner, the same as the first position, and -1 when the owner
      ' does not hold this item.
      If _ownerCollection IsNot Nothing Then
        index = _ownerCollection.IndexOf(CType(Me, TItem))
      End If
      Return index
    End Get
  End Property

  Public Overridable Sub SetIndex(ByVal index As Integer)
    If _ownerCollection IsNot Nothing Then
      _ownerCollection.SetIndex(CType(Me, TItem), index)
    End If
  End Sub

  Public Overridable Sub MovePositionBefore(ByVal afterKey As TKey)
    If _ownerCollection IsNot Nothing Then
      _ownerCollection.MovePositionBefore(CType(Me, TItem), afterKey)
    End If
  End Sub

  Public Overridable Sub MovePositionBefore(ByVal afterItem As TItem)
    If _ownerCollection IsNot Nothing Then
      _ownerCollection.MovePositionBefore(CType(Me, TItem), afterItem)
    End If
  End Sub

  Public Overridable Sub MovePositionAfter(ByVal beforeKey As TKey)
    If _ownerCollection IsNot Nothing Then
      _ownerCollection.MovePositionAfter(CType(Me, TItem), beforeKey)
    End If
  End Sub

  Public Overridable Sub MovePositionAfter(ByVal beforeItem As TItem)
    If _ownerCollection IsNot Nothing Then
      _ownerCollection.MovePositionAfter(CType(Me, TItem), beforeItem)
    End If
  End Sub

  Public Overridable Property Saved As Boolean
    Get
      Return _saved
    End Get
    Set(ByVal value As Boolean)
      _saved = value
    End Set
  End Property

  Public Overridable Property Image As Image
    Get
      Return _image
    End Get
    Set(ByVal value As Image)
      ' Unlike the text setters of the derived items, changing the image does not clear Saved.
      _image = value
    End Set
  End Property

  ''' <summary>
  ''' Copies only the image and the saved state; each item keeps the key it was created with.
  ''' </summary>
  Public Overridable Sub Import(ByVal item As TItem)
    _image = item.Image
    _saved = item.Saved
  End Sub

  Public Overridable Sub LoadXml(ByVal parent As XmlElement)
    ' Overwrites the key given at construction; the collection's LoadXml relies on this happening
    ' before the item is added.
    _key = ConvertStringToTKey(XmlTools.GetValue(parent, "Key"))
  End Sub

  Public Overridable Sub AppendXml(ByVal parent As XmlElement)
    XmlTools.AppendValue(parent, "Key", ConvertTKeyToString(_key))
  End Sub

  Protected Overridable Function ConvertStringToTKey(ByVal keyString As String) As TKey
    ' Converts the text through Int32 and unboxes the result to TKey, which works when TKey is
    ' Integer; other key types need overrides of both conversions. Convert.ToInt32 throws
    ' FormatException on text that is not a number.
    Return DirectCast(CObj(Convert.ToInt32(keyString)), TKey)
  End Function

  Protected Overridable Function ConvertTKeyToString(ByVal key As TKey) As String
    Return Convert.ToInt32(key).ToString
  End Function

End Class
