''' <summary>
''' Holds one TubingSystem's FlowSelector items as a keyed collection and removes them from the
''' drawing. RemoveRelevantAll reaches the page and comments through the owning system set in the
''' constructor. It deletes the selector's name text, its related tagged shapes, its room name text
''' and its own shape, then drops the selector from the system. DisposeItems only detaches and
''' disposes the items.
''' </summary>
<Serializable()> _
Public Class FlowSelectors
	Inherits SpgDocumentCountKeyCollectionBase(Of FlowSelectors, FlowSelector)
	' 所属トレイ
	<NonSerialized()> _
	Private _ts As TubingSystem = Nothing

	Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
		MyBase.New(document)

		_objectType = ObjectTypeKeys.電磁弁
		_ts = ts
	End Sub

	Public ReadOnly Property TubingSystem As TubingSystem
		Get
			Return _ts
		End Get
	End Property

	Protected Overrides Function CreateItem(ByVal key As Integer) As Object
		' 追加の時だけ呼ばれる。InternalAddのみのため。
		Return New FlowSelector(Me, key)
	End Function

	Public Sub DisposeItems()
		If Not disposed Then
			For Each item As FlowSelector In items
				item.Shape = Nothing
				item.Dispose()
			Next
		End If
	End Sub

	''' <summary>
	''' FlowSelectorと関わる図形を関連するすべての名前テキスト、室内配管要領など含めて削除する。
	''' </summary>
	''' <param name="fs"></param>
	''' <remarks></remarks>
	Public Sub RemoveRelevantAll(ByVal fs As FlowSelector)
		Dim ts As TubingSystem = Me.TubingSystem

		' Without an owning system or page nothing is removed, not even the selector itself.
		If ts IsNot Nothing AndAlso ts.SdoPage IsNot Nothing Then
			Dim page As Belnedex.DrawingObjects.SdoPage = ts.SdoPage

			If fs.NameText IsNot Nothing Then
				Dim name As Comment = fs.NameText
				Dim shape As Belnedex.DrawingObjects.SdoTextShape = name.Shape
				Dim key As Integer = name.Key

				' A text shape is taken off the page only while its comment is still registered.
				If ts.Comments.Contains(key) Then
					If page.Shapes.Contains(shape) Then page.Shapes.Remove(shape, True)
					If ts.Comments.Contains(key) Then ts.Comments.Remove(key)
				End If
			End If

			If Aggregate f In fs.Options Into Any Then	' 室内機のみにオプションがある
				If fs.Shape IsNot Nothing Then
					Dim floorKey As Integer = ts.ConvertToFloorLayerKey(ReservedLayerKeys.IndoorUnit, fs.FloorKey)
					' The query is lazy and runs again on every Count and ElementAtOrDefault call:
					' it picks shapes on the selector's indoor-unit floor layer that are tagged
					' with it, except its own shape.
					Dim list As IEnumerable(Of Belnedex.DrawingObjects.SdoShape) = _
						From s As Belnedex.DrawingObjects.SdoShape In page.Shapes _
						Where (s.LayerKey = floorKey) AndAlso (s.Tag IsNot Nothing) AndAlso (s.Tag Is fs) AndAlso If(fs.Shape IsNot Nothing, s IsNot fs.Shape, True)
					If Aggregate s In list Into Any Then	' 室内配管要領あり
						' Counting down keeps the indices valid as the re-run query shrinks: with
						' two matches, i = 1 removes the second, then the query yields one and i =
						' 0 removes it.
						For i As Integer = list.Count - 1 To 0 Step -1	' Media　と　電磁弁は両方ともFlowSelectorと関連するので、両方削除する必要がある。
							Dim s As Belnedex.DrawingObjects.SdoShape = list.ElementAtOrDefault(i)

							page.Shapes.Remove(s, True)
						Next
					End If
				End If
			End If

			If fs.RoomNameText IsNot Nothing Then
				Dim room As Comment = fs.RoomNameText
				Dim shape As Belnedex.DrawingObjects.SdoTextShape = room.Shape
				Dim key As Integer = room.Key

				If ts.Comments.Contains(key) Then
					If page.Shapes.Contains(shape) Then page.Shapes.Remove(shape, True)
					If ts.Comments.Contains(key) Then ts.Comments.Remove(key)
				End If
			End If

			If page.Shapes.Contains(fs.Shape) Then page.Shapes.Remove(fs.Shape, True)

			If ts.FlowSelectors.Contains(fs) Then
				' FlowSelectors に登録されている場合、削除
				ts.FlowSelectors.Remove(fs)
			End If
		End If
	End Sub
End Class
