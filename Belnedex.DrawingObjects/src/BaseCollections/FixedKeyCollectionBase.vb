' Keeps an ordered set of items, each identified by a value-type key, in two containers that must
' stay in step: a list that fixes order and enumeration, and a dictionary that maps each key to
' its item. Every mutating method updates both, clears the saved flag and then raises Changed
' through OnChanged, which stays silent while ChangedEnabled is False. Derived classes supply new
' items through CreateItem, and the position methods on items call back into SetIndex here. Clone
' and Import rebuild one collection from another by key, and LoadXml and WriteXml round-trip the
' items as Item elements.
Imports System.Xml
Imports System.Collections.ObjectModel
Imports Belnedex.DrawingObjects.Utilities.XmlTools

Namespace BaseCollections
    <Serializable> _
    Public MustInherit Class FixedKeyCollectionBase(Of TCollection As {FixedKeyCollectionBase(Of TCollection, TKey, TItem)}, TKey As Structure, TItem As {FixedKeyObjectItemBase(Of TCollection, TKey, TItem)})
        Implements IEnumerable(Of TItem), IEnumerable, IDisposable

#Region " PROPERTIES "
        Protected _disposed As Boolean = False
        ''' <summary>
        ''' Source of order for enumeration, Count, IndexOf and ItemAt; every item in it must also
        ''' be in _keyItems under its Key.
        ''' </summary>
        Protected _items As Collection(Of TItem) = Nothing
        ''' <summary>
        ''' Key lookup for the same items; a key can appear only once, because Dictionary.Add throws
        ''' ArgumentException on a duplicate.
        ''' </summary>
        Protected _keyItems As Dictionary(Of TKey, TItem) = Nothing
        ''' <summary>
        ''' Collection-level dirty flag, set False by each add, insert, remove and non-empty Clear,
        ''' and combined with the items' own flags in Saved.
        ''' </summary>
        Protected _saved As Boolean = True

        Public Event Changed As CollectionBaseEventHandler
        ''' <summary>
        ''' Read by OnChanged; Import switches it off during its bulk work and always sets it back
        ''' to True at the end, whatever it was before.
        ''' </summary>
        Public ChangedEnabled As Boolean = True
#End Region 'PROPERTIES 

#Region " CONSTRUCTORS "
        Public Sub New()
            CreateObjects()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
        ''' <summary>
        ''' Only drops the container references and does not dispose the items; afterwards any
        ''' member that touches _items or _keyItems meets Nothing and throws NullReferenceException,
        ''' so the collection must not be used after disposal.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me._disposed Then
                '====================================================================
                ' Free your own state (unmanaged objects).
                ' Set large fields to null.
                '====================================================================
                Me._items = Nothing
                Me._keyItems = Nothing

                '====================================================================
                Me._disposed = True
            End If
        End Sub
        Public Overridable ReadOnly Property ItemType As Type
            Get
                Return GetType(TItem)
            End Get
        End Property
        ''' <summary>
        ''' Called by the constructor and again by Clone, which needs fresh containers so that the
        ''' clone does not share the source's list and dictionary.
        ''' </summary>
        Protected Overridable Sub CreateObjects()
            '====================================================================
            ' Creating items and base collections.
            '====================================================================
            Me._items = New Collection(Of TItem)
            Me._keyItems = New Dictionary(Of TKey, TItem)

        End Sub
#End Region 'CONSTRUCTORS 

#Region " PUBLIC PROPERITES "
        Public Overridable ReadOnly Property Count() As Integer
            Get
                Return Me._items.Count
            End Get
        End Property

        Public Overridable Function Contains(key As TKey) As Boolean
            Return Me._keyItems.ContainsKey(key)
        End Function
        Public Overridable Function Contains(item As TItem) As Boolean
            Return Me._items.Contains(item)
        End Function

        Private Function IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements IEnumerable.GetEnumerator
            Return Me._items.GetEnumerator()
        End Function
        Public Overridable Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of TItem) Implements IEnumerable(Of TItem).GetEnumerator
            Return Me._items.GetEnumerator
        End Function
#End Region 'PUBLIC PROPERITES 

#Region " PUBLIC FUNCTION "
        Protected Overridable Sub OnChanged(e As EventArgs)
            If ChangedEnabled Then
                RaiseEvent Changed(Me, e)
            End If
        End Sub
        ''' <summary>
        ''' An empty collection raises no event and keeps its saved flag; items are dropped without
        ''' being disposed, unlike Remove.
        ''' </summary>
        Public Overridable Sub Clear()
            If Me._items.Count <> 0 Then
                Me._items.Clear()
                Me._keyItems.Clear()
                Me._saved = False
                OnChanged(New EventArgs)
            End If
        End Sub

        ''' <summary>
        ''' Derived classes build a new item for the key; the returned Object is converted to TItem
        ''' by the callers, so returning another type throws InvalidCastException.
        ''' </summary>
        Protected MustOverride Function CreateItem(key As TKey) As Object

        ''' <summary>
        ''' Appends at the end; an item whose key is already present makes the dictionary throw
        ''' ArgumentException.
        ''' </summary>
        Protected Overridable Sub Add(item As TItem)
            Me._items.Add(item)
            Me._keyItems.Add(item.Key, item)
            Me._saved = False
            OnChanged(New EventArgs)
        End Sub
        Public Overridable Function Add(key As TKey) As TItem
            Dim item As TItem = CreateItem(key)
            Add(item)
            Return item
        End Function
        Public Overridable Function Add(key As TKey, image As Image) As TItem
            Dim item As TItem = CreateItem(key)
            item.Image = image
            Add(item)
            Return item
        End Function

        ''' <summary>
        ''' An index at or past Count appends instead of failing; a negative index makes
        ''' Collection.Insert throw ArgumentOutOfRangeException.
        ''' </summary>
        Protected Overridable Sub Insert(index As Integer, item As TItem)
            If index < Me._items.Count Then
                Me._items.Insert(index, item)
            Else
                Me._items.Add(item)
            End If
            Me._keyItems.Add(item.Key, item)
            Me._saved = False
            OnChanged(New EventArgs)
        End Sub
        ''' <summary>
        ''' The item is disposed first, which clears its owner and image reference, and only then
        ''' taken out of both containers, so callers must not reuse it afterwards.
        ''' </summary>
        Public Overridable Sub Remove(item As TItem)
            item.Dispose()
            Me._keyItems.Remove(item.Key)
            Me._items.Remove(item)
            Me._saved = False
            OnChanged(New EventArgs)
        End Sub
        Public Overridable Sub Remove(key As TKey)
            Me.Remove(Me._keyItems.Item(key))
        End Sub
        Public Overridable Sub RemoveAt(Index As Integer)
            Me.Remove(Me._items.Item(Index))
        End Sub

        Default Public Overridable ReadOnly Property Item(key As TKey) As TItem
            Get
                Return Me._keyItems.Item(key)
            End Get
        End Property

        Public Overridable Function IndexOf(item As TItem) As Integer
            Return Me._items.IndexOf(item)
        End Function
        ''' <summary>
        ''' Looks the item up by key first, so a missing key throws KeyNotFoundException instead of
        ''' returning -1.
        ''' </summary>
        Public Overridable Function IndexOf(key As TKey) As Integer
            Return IndexOf(Me(key))
        End Function

#End Region 'PUBLIC FUNCTION 

#Region " PUBLIC FUNCTION : POSITION CONTROL "
        Public Overridable Function ItemAt(index As Integer) As TItem
            Return Me._items.Item(index)
        End Function

        ''' <summary>
        ''' Moves the item into the slot of the item now at index by taking it out and reinserting
        ''' it before that item. Example with [A,B,C,D]: SetIndex(D, 1) picks B, removes D to get
        ''' [A,B,C], then inserts at IndexOf(B) = 1, giving [A,D,B,C]. An index at or past Count
        ''' appends; a negative index or an item already at index changes nothing.
        ''' </summary>
        Public Overridable Sub SetIndex(item As TItem, index As Integer)
            '====================================================================
            ' Find item instanct.
            '====================================================================
            If Me.IndexOf(item) <> index AndAlso index >= 0 Then 'Need Move.
                Dim beforeItem As TItem = Nothing
                '====================================================================
                ' Find key of the item will be located at before of target item.
                '====================================================================
                If index < Me._items.Count Then 'When index < maxIndex, beforeItem is beforeIndex item.
                    beforeItem = Me.ItemAt(index)
                End If

                '====================================================================
                ' Remove dictionary reference for reload.
                '====================================================================
                Me._keyItems.Remove(item.Key)
                Me._items.Remove(item)

                ' The index of beforeItem is looked up again because removing the moved item may
                ' have shifted it down by one.
                If beforeItem IsNot Nothing Then 'Found target item.
                    Me.Insert(Me.IndexOf(beforeItem), item)
                Else 'Not Found Target Item.
                    Me.Add(item)
                End If
            End If
        End Sub

        Public Overridable Sub SetIndex(key As TKey, index As Integer)
            Me.SetIndex(Me(key), index)
        End Sub

        ''' <summary>
        ''' A key that is not in the collection moves the item to the end.
        ''' </summary>
        Public Overridable Sub MovePositionBefore(item As TItem, afterKey As TKey)
            If Contains(afterKey) Then
                Me.MovePositionBefore(item, Me(afterKey))
            Else
                Me.MovePositionBefore(item, CType(Nothing, TItem))
            End If
        End Sub
        ''' <summary>
        ''' Passes afterItem's current index, so SetIndex puts item in that slot and afterItem
        ''' follows it; Nothing gives Count, which appends. Example: [A,B,C,D] with
        ''' MovePositionBefore(D, B) passes 1 and yields [A,D,B,C].
        ''' </summary>
        Public Overridable Sub MovePositionBefore(item As TItem, afterItem As TItem)
            Dim index As Integer = Me.Count
            If afterItem IsNot Nothing Then
                index = IndexOf(afterItem)
            End If
            SetIndex(item, index)
        End Sub

        ''' <summary>
        ''' A key that is not in the collection moves the item to the front.
        ''' </summary>
        Public Overridable Sub MovePositionAfter(item As TItem, beforeKey As TKey)
            If Contains(beforeKey) Then
                Me.MovePositionAfter(item, Me(beforeKey))
            Else
                Me.MovePositionAfter(item, CType(Nothing, TItem))
            End If
        End Sub
        ''' <summary>
        ''' Targets the slot just past beforeItem, or 0 when it is Nothing. Example: [A,B,C,D] with
        ''' MovePositionAfter(A, C) passes 3; SetIndex picks D, removes A to get [B,C,D] and inserts
        ''' at 2, giving [B,C,A,D]. When beforeItem is last, the index equals Count and the item is
        ''' appended.
        ''' </summary>
        Public Overridable Sub MovePositionAfter(item As TItem, beforeItem As TItem)
            Dim index As Integer = 0
            If beforeItem IsNot Nothing Then
                index = IndexOf(beforeItem) + 1
            End If
            SetIndex(item, index)
        End Sub
#End Region 'PUBLIC FUNCTION : POSITION CONTROL 

#Region " PUBLIC FUNCTION : COLLECTION CONTROL "
        ''' <summary>
        ''' Reads True only when the collection flag and every item's flag are True, so an empty
        ''' collection reports its own flag alone; setting pushes the same value down to every item.
        ''' </summary>
        Public Overridable Property Saved() As Boolean
            Get
                Dim IsSaved As Boolean = Me._saved
                For Each item As TItem In Me
                    IsSaved = IsSaved AndAlso item.Saved
                Next
                Return IsSaved
            End Get
            Set(value As Boolean)
                Me._saved = value
                For Each item As TItem In Me
                    item.Saved = value
                Next
            End Set
        End Property

        Public Overridable Function Clone() As TCollection
            ' MemberwiseClone shares the list and dictionary references with the source. It also
            ' copies the Changed handlers, so they are cleared to leave the clone with no
            ' subscribers.
            Dim clonedCollection As TCollection = Me.MemberwiseClone
            ' The base-typed variable is used to reach ChangedEvent, the backing field of the
            ' Changed event.
            Dim clonedBase As FixedKeyCollectionBase(Of TCollection, TKey, TItem) = clonedCollection
            clonedBase.ChangedEvent = Nothing
            ' Fresh containers are required before Import, since Import clears _items and
            ' _keyItems and would otherwise empty the ones still shared with the source.
            clonedCollection.CreateObjects()
            ' The clone starts empty, so Import creates a new item for each source key through
            ' CreateItem and copies that item's state; no item object is shared with the source.
            clonedCollection.Import(Me)
            Return clonedCollection
        End Function
        ''' <summary>
        ''' Makes this collection match the source by key while keeping existing item objects where
        ''' keys agree. Example: this [A,B,C] with source [C,D,A] ends as [C,D,A]; B is removed and
        ''' disposed, A and C are reused, and D is newly created. Only one Changed event is raised,
        ''' at the end.
        ''' </summary>
        Public Overridable Sub Import(sourceCollection As TCollection)
            Me.ChangedEnabled = False
            ' Walks backwards so that removing an entry does not shift the indexes still to be
            ' visited.
            For index As Integer = (Me.Count - 1) To 0 Step -1
                Dim item As TItem = Me.ItemAt(index)
                If Not sourceCollection.Contains(item.Key) Then
                    Me.Remove(item.Key)
                End If
            Next
            ' Snapshots the surviving items by key, so both containers can be cleared and refilled
            ' in the source's order without losing them.
            Dim holdingItems As New Dictionary(Of TKey, TItem)
            For Each keyItem As KeyValuePair(Of TKey, TItem) In Me._keyItems
                holdingItems.Add(keyItem.Key, keyItem.Value)
            Next
            Me._items.Clear()
            Me._keyItems.Clear()
            For Each sourceItem As TItem In sourceCollection
                Dim targetItem As TItem = Nothing
                If holdingItems.ContainsKey(sourceItem.Key) Then
                    targetItem = holdingItems(sourceItem.Key)
                    Me.Add(targetItem)
                Else
                    targetItem = Me.Add(sourceItem.Key)
                End If
                targetItem.Import(sourceItem)
            Next
            ' Copied after the Add calls, which had set the flag to False.
            Me._saved = sourceCollection._saved
            Me.ChangedEnabled = True
            OnChanged(EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' Clear runs first, so existing items are dropped without disposal. CreateItem gets the
        ''' default key value, and the item's LoadXml then reads its real key before Add files it in
        ''' the dictionary, so two elements with the same key make Add throw.
        ''' </summary>
        Public Overridable Sub LoadXml(parent As XmlElement, args As SdoReadXmlIOArgs)
            Me.Clear()
            For Each element As XmlElement In parent.ChildNodes
                If element.Name = "Item" Then
                    Dim newItem As TItem = CreateItem(Nothing)
                    newItem.LoadXml(element, args)
                    Me.Add(newItem)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Writes one Item element per item in list order, the form LoadXml reads back, so the
        ''' order survives a round trip.
        ''' </summary>
        Public Overridable Sub WriteXml(writer As XmlWriter, args As SdoWriteXmlIOArgs)
            For Each item As TItem In Me
                writer.WriteStartElement("Item")
                item.WriteXml(writer, args)
                writer.WriteEndElement() 'Item
            Next
        End Sub
#End Region ' PUBLIC FUNCTION : COLLECTION CONTROL
    End Class 'FixedKeyCollectionBase
End Namespace
