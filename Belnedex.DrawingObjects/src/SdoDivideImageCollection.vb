''' <summary>
''' Keeps tile items in a list in the order they are added; Add and AddRange store the item objects
''' themselves, and Clear only empties the list. Both enumerators are the list's own, so the
''' collection must not change during a For Each.
''' </summary>
<[Serializable]> _
Public Class SdoDivideImageCollection
	Implements IEnumerable(Of SdoDivideImageItem)

	Private _items As List(Of SdoDivideImageItem) = New List(Of SdoDivideImageItem)

	Public ReadOnly Property Count() As Integer
		Get
			Return Me._items.Count
		End Get
	End Property

	Default Public ReadOnly Property Item(ByVal index As Integer) As SdoDivideImageItem
		Get
			Return Me._items(index)
		End Get
	End Property

	Public Sub Clear()
		Me._items.Clear()
	End Sub

	Public Sub Add(ByVal item As SdoDivideImageItem)
		Me._items.Add(item)
	End Sub

	Public Sub AddRange(ByVal collection As IEnumerable(Of SdoDivideImageItem))
		Me._items.AddRange(collection)
	End Sub

	''' <summary>
	''' 枚举
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetEnumerator() As IEnumerator(Of SdoDivideImageItem) Implements IEnumerable(Of SdoDivideImageItem).GetEnumerator
		Return Me._items.GetEnumerator()
	End Function

	Private Function IEnumerable_GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
		Return Me._items.GetEnumerator()
	End Function
End Class
