''' <summary>
''' Ties each member of SdoActionModes to an SdoActionModeItem through generic fixed-key base
''' classes. The collection's constructor registers the keys. CreateItem is the override that builds
''' an item for a given key. Each item is handed this collection as its owner, so the items and the
''' collection refer to each other. Both classes are marked Serializable, so anything they hold must
''' also be serializable.
''' </summary>
<Serializable()> _
Public Class SdoActionModeItem
    Inherits BaseCollections.DataFixedKeyObjectItemBase(Of SdoActionModeItemCollection, SdoActionModes, SdoActionModeItem)

    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <param name="ownerCollection">所有コレクション</param>
    ''' <param name="key">キー</param>
    Public Sub New(ByVal ownerCollection As SdoActionModeItemCollection, _
                   ByVal key As SdoActionModes)
        MyBase.New(ownerCollection, key)

    End Sub
End Class

<Serializable()> _
Public Class SdoActionModeItemCollection
    Inherits BaseCollections.DataFixedKeyCollectionBase(Of SdoActionModeItemCollection, SdoActionModes, SdoActionModeItem)

    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    Public Sub New()
        ' Twenty keys are registered in this fixed order, each exactly once. Each call pairs the
        ' enum member with a string identical to the member's own name. Adding a new
        ' SdoActionModes member needs a matching Add line here.
        Add(SdoActionModes.選択, "選択")
        Add(SdoActionModes.単線, "単線")
        Add(SdoActionModes.折線, "折線")
        Add(SdoActionModes.長方形の線分, "長方形の線分")
        Add(SdoActionModes.円弧, "円弧")
        Add(SdoActionModes.円弧2, "円弧2")
        Add(SdoActionModes.長方形, "長方形")
        Add(SdoActionModes.円, "円")
        Add(SdoActionModes.楕円, "楕円")
        Add(SdoActionModes.ポリライン, "ポリライン")
        Add(SdoActionModes.直角ポリライン, "直角ポリライン")
        Add(SdoActionModes.スプライン, "スプライン")
        Add(SdoActionModes.点, "点")
        Add(SdoActionModes.図面間表示位置同期点, "図面間表示位置同期点")
        Add(SdoActionModes.領域, "領域")
        Add(SdoActionModes.テキスト, "テキスト")
        Add(SdoActionModes.貼り付け, "貼り付け")
        Add(SdoActionModes.接続ポイント, "接続ポイント")
        Add(SdoActionModes.所在ポイント, "所在ポイント")
        Add(SdoActionModes.計測, "計測")
    End Sub

    ''' <summary>
    ''' 指定したキーに対し、アイテムを作成して返します。
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <returns>アイテム</returns>
    Protected Overrides Function CreateItem(ByVal key As SdoActionModes) As Object
        ' Returned as Object to fit the base signature. The item constructor forwards this
        ' collection and the key unchanged to its base constructor.
        Return New SdoActionModeItem(Me, key)
    End Function

End Class
