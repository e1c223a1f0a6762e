''' <summary>
''' Keyed collection of one TubingSystem's PmvKit items. Each kit reaches its page and indoor units
''' through the system held here, and DisposeItems detaches and disposes every kit unless the
''' collection is already disposed.
''' </summary>
<Serializable()> _
Public Class PmvKits
	Inherits SpgDocumentCountKeyCollectionBase(Of PmvKits, PmvKit)
	' 所属トレイ
	<NonSerialized()> _
	Private _ts As TubingSystem = Nothing

	Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
		MyBase.New(document)

		_objectType = ObjectTypeKeys.PMVキット
		_ts = ts
	End Sub

	Public ReadOnly Property TubingSystem As TubingSystem
		Get
			Return _ts
		End Get
	End Property

	Protected Overrides Function CreateItem(ByVal key As Integer) As Object
		' 追加の時だけ呼ばれる。InternalAddのみのため。
		Return New PmvKit(Me, key)
	End Function

	Public Sub DisposeItems()
		If Not disposed Then
			For Each item As PmvKit In items
				item.Shape = Nothing
				item.Dispose()
			Next
		End If
	End Sub
End Class
